Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>
''' Transmits to the electronic-money concentrator the invoices that the interfaces imported
''' (FacturaEncabezado), each serialized as a CLS_ComprobanteInfo, and shows what it answers.
''' </summary>
Public Class Frm_SendToDineroWeb
    ''' <summary>
    ''' Filled once at Load and bound to the grid, so the answers written into its Respuesta column
    ''' show in the grid as each invoice is sent.
    ''' </summary>
    Dim dtFacturas As DataTable

    Private Sub Frm_SendToDineroWeb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            dtFacturas = SqlHelper.ExecuteDatatable("SELECT id, Serie, NoFacturaFolio, Fecha, ReceptorRazonSocial, SubTotal, DescuentoImporte, IvaImporte, IshImporte, TotalFactura FROM FacturaEncabezado ORDER BY id", CONFIG.SystemConnectionString)
            ' Respuesta is a column added to the in-memory table only; the answers are not written
            ' back to FacturaEncabezado.
            dtFacturas.Columns.Add("Respuesta", GetType(String))
            FacturasDataGridView.DataSource = dtFacturas
        Catch ex As Exception
            MessageBox.Show("Frm_SendToDineroWeb_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub SendSimpleButton_Click(sender As Object, e As EventArgs) Handles SendSimpleButton.Click
        ' dtFacturas is Nothing when Load failed and empty when FacturaEncabezado has no rows;
        ' both stop here.
        If dtFacturas Is Nothing OrElse dtFacturas.Rows.Count = 0 Then
            MessageBox.Show("No hay facturas que transmitir.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim Cliente As New DineroElectronicoServiceClient()
        Try
            ' Mono's HTTP client hands the rest of a call to the caller's synchronization context: on this UI thread,
            ' which waits for the answer, the call would hang until its timeout. The calls are made without one.
            Dim Contexto = Threading.SynchronizationContext.Current
            Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
            Try
                For Each Row As DataRow In dtFacturas.Rows
                    ' Emission, entry and exit dates all take the invoice's Fecha. Val reads the
                    ' folio's leading number, so "00123" gives 123, "12A" gives 12 and a folio
                    ' starting with a letter gives 0. A DBNull amount makes CDec throw, which ends
                    ' the loop with the rows before it already answered.
                    Dim Comprobante As New CLS_ComprobanteInfo With {.PuntoVenta = Row("Serie").ToString, .NumReferencia = CLng(Val(Row("NoFacturaFolio").ToString)),
                        .FhaEmision = CDate(Row("Fecha")), .FhaEntrada = CDate(Row("Fecha")), .FhaSalida = CDate(Row("Fecha")), .NombreHuesp = Row("ReceptorRazonSocial").ToString,
                        .totSinImpuestos = CDec(Row("SubTotal")), .totDescuento = CDec(Row("DescuentoImporte")), .IVA = CDec(Row("IvaImporte")),
                        .ISH = CDec(Row("IshImporte")), .totImporte = CDec(Row("TotalFactura"))}
                    Row("Respuesta") = Cliente.SaveFacturaToDineroElectronico(SerializeConprobante(Comprobante)).ToString
                Next
                ' Close is reached only when every row was sent; the Catch blocks call Abort
                ' instead, since Close on a faulted WCF channel throws.
                Cliente.Close()
            Finally
                Threading.SynchronizationContext.SetSynchronizationContext(Contexto)
            End Try
            ' The count is the table's rows, shown only after all of them went through.
            MessageBox.Show("Facturas transmitidas: " & dtFacturas.Rows.Count & ".", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException
            Cliente.Abort()
            MessageBox.Show("No se pudo conectar con el concentrador de Dinero Electrónico: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Cliente.Abort()
            MessageBox.Show("Frm_SendToDineroWeb: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExitSimpleButton_Click(sender As Object, e As EventArgs) Handles ExitSimpleButton.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
