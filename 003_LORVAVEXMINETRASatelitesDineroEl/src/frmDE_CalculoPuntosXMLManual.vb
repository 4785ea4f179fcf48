''' <summary>
''' Collects an electronic-money card number and an invoice number, checks that the invoice has not
''' already granted points, then hands both to frmDE_CalculoPuntosXML. The check queries the header
''' table of the "DE_Ventas" book for the invoice. Only if no matching processed row exists does it
''' build the XML file name and open the points form modally. This form closes once that form is
''' dismissed.
''' </summary>
Public Class frmDE_CalculoPuntosXMLManual

    Private Sub frmDE_CalculoPuntosXMLManual_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text

            ' Together with the KeyPress handler, this limits typed card numbers to 16 digits.
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("frmPagosPolizasCxC_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btnConsultar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnConsultar.ItemClick
        Dim TarjetaDeCliente As String = ""
        Dim nombreDeLaFactura As String = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Num_Referencia As String = NumFacturaTextBox1.Text

            ' This tests the untrimmed text, so a field holding only spaces passes here and is
            ' caught by the trimmed check below.
            If TarjetaDEClienteTextEdit.Text <> "" Then
                TarjetaDeCliente = TarjetaDEClienteTextEdit.Text.Trim

                If TarjetaDeCliente.Trim = "" Or Num_Referencia.Trim = "" Then
                    System.Windows.Forms.MessageBox.Show("Todos los campos deben estar llenos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim NumReferenciaValor As Long
                ' Only the parsed number goes into the query. For example, " 00123 " is queried as
                ' 123, while the file name keeps "00123".
                If Not Long.TryParse(Num_Referencia.Trim, NumReferenciaValor) Then
                    System.Windows.Forms.MessageBox.Show("El número de factura no es válido, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim oDT As DataTable = Nothing
                Dim NombreClase As String = "DE_Ventas"
                Dim BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(NombreClase)

                ' Any row for this reference with Procesado 'True' and num_doc above zero counts
                ' as points already granted. A Nothing result is treated as no prior grant.
                oDT = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM " & BookInfo.HeaderTableName & " WHERE NumReferencia=" & NumReferenciaValor.ToString() & " AND Procesado = 'True' AND num_doc>0", LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                If oDT IsNot Nothing Then
                    If oDT.Rows.Count > 0 Then
                        System.Windows.Forms.MessageBox.Show("La Factura Num.[" & Num_Referencia & "], ya otorgó Puntos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                End If

                ' For example, invoice "123" gives "XMLfactura123.xml".
                nombreDeLaFactura = "XMLfactura" & Num_Referencia.Trim & ".xml"

                Dim PuntosXML = New frmDE_CalculoPuntosXML
                PuntosXML.Prop_nombreXML = nombreDeLaFactura
                PuntosXML.Prop_CveTarjetaDE = TarjetaDeCliente
                ' ShowDialog blocks until the points form closes. This form then closes whatever
                ' happened there.
                PuntosXML.ShowDialog()

                Me.Close()

            Else
                System.Windows.Forms.MessageBox.Show("Favor de ingresar un número de Tarjeta de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            ' Runs on every exit, including the early Exit Sub and Return paths.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub TarjetaDEClienteTextEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        ' Control characters such as backspace still pass, so editing keeps working.
        If (Not Char.IsControl(e.KeyChar)) AndAlso (Not Char.IsNumber(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub
End Class
