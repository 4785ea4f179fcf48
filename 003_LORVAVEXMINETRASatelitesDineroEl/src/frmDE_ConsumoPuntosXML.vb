Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>
''' Pays an invoice of the point of sale with points: its total is charged to the card and
''' recorded as a processed DE_UsoPuntos document, whose number DE_CancelaConsumoPuntos takes.
''' </summary>
Public Class frmDE_ConsumoPuntosXML
    Public Property Prop_nombreXML As String = ""
    ''' <summary>
    ''' Set at Load from the XML and left Nothing when it could not be read, which the save checks
    ''' first.
    ''' </summary>
    Private Comprobante As CLS_ComprobanteInfo

    Private Sub frmDE_ConsumoPuntosXML_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16
            NumReferenciaTextBox.ReadOnly = True
            PuntoVentaTextBox.ReadOnly = True
            PuntosTextBox.ReadOnly = True
            Comprobante = LeeComprobante(Prop_nombreXML)
            NumReferenciaTextBox.Text = Comprobante.NumReferencia.ToString
            PuntoVentaTextBox.Text = Comprobante.PuntoVenta
            ' The points to consume are the invoice's whole total, one point per unit of
            ' totImporte, with no percentage applied.
            PuntosTextBox.Text = Comprobante.totImporte.ToString("N2")
            ' Unlike the credit form, the card comes only from the XML and stays editable.
            TarjetaDEClienteTextEdit.Text = Comprobante.TarjetaDE
        Catch ex As Exception
            Comprobante = Nothing
            MessageBox.Show("No se pudo leer el archivo XML [" & Prop_nombreXML & "]: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnGuardar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            If Comprobante Is Nothing Then
                MessageBox.Show("No se pudo leer el archivo XML [" & Prop_nombreXML & "].", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim Tarjeta As String = TarjetaDEClienteTextEdit.Text.Trim
            If Not TarjetaConCliente(Tarjeta) Then Exit Sub
            Dim Puntos As Double = Comprobante.totImporte
            Dim Saldo As Double = New CLS_ConsultaSaldoDEbal().ConsultaSaldo(Tarjeta)
            ' The charge is refused when the balance is zero or below the total: a balance of
            ' 500.00 against a total of 620.50 stops here, while a balance equal to the total
            ' passes. The Saldo = 0 test only adds a refusal when the total itself is 0.
            If Saldo = 0 Or Saldo < Puntos Then
                MessageBox.Show("Saldo de Dinero Electrónico Insuficiente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim CargoBAL As New CLS_CargaAybChequeBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
            ' Only an answer of 1 counts as charged; then the DE_UsoPuntos document is saved and
            ' its num_doc shown, the number a cancellation takes. Any other answer saves nothing
            ' and leaves the form open.
            If CargoBAL.CargarCheque(Tarjeta, Comprobante.PuntoVenta, Comprobante.NumReferencia, Puntos) = 1 Then
                Dim NumDoc As Integer = GuardaDocumentoPuntos("DE_UsoPuntos", Comprobante, Tarjeta, Puntos)
                MessageBox.Show("Consumo de " & Puntos.ToString("N2") & " puntos registrado. Documento: " & NumDoc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Else
                MessageBox.Show("No se pudo registrar el consumo de puntos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TarjetaDEClienteTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        ' Same filter as the credit form: control keys and number characters only.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class
