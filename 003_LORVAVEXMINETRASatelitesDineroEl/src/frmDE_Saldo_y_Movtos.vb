Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer

Public Class frmDE_Saldo_y_Movtos
    ''' <summary>True for option DE_MVTOS: the card's movements are listed too.</summary>
    Public Property MuestraMovtos As Boolean

    ''' <summary>
    ''' Grid visibility is read from MuestraMovtos only here, so the property has to be set before
    ''' the form is shown. Both result boxes are read-only.
    ''' </summary>
    Private Sub frmDE_Saldo_y_Movtos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16
            NombreClienteTextBox.ReadOnly = True
            SaldoTextBox.ReadOnly = True
            MovimientosDataGridView.Visible = MuestraMovtos
        Catch ex As Exception
            MessageBox.Show("frmDE_Saldo_y_Movtos_Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the customer name, then the balance with two decimals and group separators (1234.5
    ''' shows as 1,234.50 under a US culture), then the movements when MuestraMovtos is true. If a
    ''' later call throws, the boxes already filled keep their new values.
    ''' </summary>
    Private Sub btnConsultar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnConsultar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Tarjeta As String = TarjetaDEClienteTextEdit.Text.Trim
            If Not TarjetaConCliente(Tarjeta) Then Exit Sub
            Dim ConsultaSaldoBAL As New CLS_ConsultaSaldoDEbal
            NombreClienteTextBox.Text = ConsultaSaldoBAL.NombreClienteTarjeta(Tarjeta)
            SaldoTextBox.Text = ConsultaSaldoBAL.ConsultaSaldo(Tarjeta).ToString("N2")
            If MuestraMovtos Then MovimientosDataGridView.DataSource = ConsultaSaldoBAL.MovimientosTarjeta(Tarjeta)
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Lets only digits and control keys such as Backspace into the card number.
    ''' </summary>
    Private Sub TarjetaDEClienteTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class
