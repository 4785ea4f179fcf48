Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Public Class frmDE_CreditoSaldo

    ''' <summary>
    ''' Runs once when the form opens: the card box takes at most 16 characters and the
    ''' point-of-sale list is filled from catalogoPropiedadesPOS. Any exception is only shown, and
    ''' the form stays open with whatever was set before it.
    ''' </summary>
    Private Sub frmDE_CreditoSaldo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Text
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16
            PuntoDeVentaComboBox.DataSource = New CLS_ConsultaSaldoDEbal().catalogoPropiedadesPOS()
            PuntoDeVentaComboBox.DisplayMember = "DescripcionPOS"
            ' With ClavePOS as the value member, SelectedValue is the key that btnGuardar passes
            ' to CreditoSaldo, while the user sees DescripcionPOS.
            PuntoDeVentaComboBox.ValueMember = "ClavePOS"
        Catch ex As Exception
            MessageBox.Show("frmDE_CreditoSaldo_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnGuardar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            If TarjetaDEClienteTextEdit.Text.Trim = "" Or PuntoDeVentaComboBox.Text.Trim = "" Or NumReferenciaTextBox.Text.Trim = "" Or MontoCreditoTextBox.Text.Trim = "" Then
                MessageBox.Show("Todos los campos deben estar llenos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim Tarjeta As String = TarjetaDEClienteTextEdit.Text.Trim
            If Not TarjetaConCliente(Tarjeta) Then Exit Sub
            ' A text that is not a number, such as "12a", makes CDbl throw; the Catch below shows
            ' the error and nothing is sent.
            Dim Monto As Double = CDbl(MontoCreditoTextBox.Text)
            If Monto <= 0 Then
                MessageBox.Show("El monto debe ser mayor a cero.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim CreditoBAL As New CLS_CargaAybChequeBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
            ' Only a result of 1 counts as success and closes the form; any other result leaves it
            ' open with no message. CLng throws on a reference too long for a Long, and the Catch
            ' reports it.
            If CreditoBAL.CreditoSaldo(Tarjeta, PuntoDeVentaComboBox.SelectedValue, CLng(NumReferenciaTextBox.Text), Monto) = 1 Then
                MessageBox.Show("Crédito registrado correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            ' Finally also runs on the Exit Sub paths above, so the wait cursor is always reset.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the card and reference boxes: control keys such as Backspace pass, and any other
    ''' key that is not a digit is dropped.
    ''' </summary>
    Private Sub SoloDigitos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress, NumReferenciaTextBox.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class
