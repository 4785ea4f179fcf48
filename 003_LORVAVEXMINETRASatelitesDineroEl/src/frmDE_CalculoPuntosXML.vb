Imports System.Configuration
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' Awards the points of an invoice of the point of sale to a card: PorcentajePuntos percent of
''' its total, credited to the card and recorded as a processed DE_Ventas document.
''' </summary>
Public Class frmDE_CalculoPuntosXML
    ''' <summary>
    ''' The XML file's name, which LeeComprobante reads from the folder of the CarpetaXML setting
    ''' when the form loads.
    ''' </summary>
    Public Property Prop_nombreXML As String = ""
    ''' <summary>The card, when the caller knows it (otherwise it is asked for).</summary>
    Public Property Prop_CveTarjetaDE As String = ""
    ''' <summary>
    ''' Comprobante and Puntos are set at Load and used at save; Comprobante stays Nothing when the
    ''' XML could not be read.
    ''' </summary>
    Private Comprobante As CLS_ComprobanteInfo
    Private Puntos As Double

    ''' <summary>
    ''' The connection of a company's electronic-money accounts: they live in the book database
    ''' (CONN_STRING_BOOK) with the rest of its accounting.
    ''' </summary>
    Public Function GetStringConexion_DE(ByVal IdEmpresa As Integer) As String
        ' IdEmpresa does not change the result: every company gets CONN_STRING_BOOK.
        Return CONFIG.CONN_STRING_BOOK
    End Function

    Private Sub frmDE_CalculoPuntosXML_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16
            NumReferenciaTextBox.ReadOnly = True
            PuntoVentaTextBox.ReadOnly = True
            TotalTextBox.ReadOnly = True
            PuntosTextBox.ReadOnly = True
            Comprobante = LeeComprobante(Prop_nombreXML)
            ' Points are PorcentajePuntos percent of the total, rounded to two decimals: a total
            ' of 1,250.40 at 3 percent gives 37.512, which is shown and credited as 37.51. A
            ' setting that does not convert to a number throws into the Catch below.
            Puntos = Math.Round(Comprobante.totImporte * CDbl(ConfigurationManager.AppSettings("PorcentajePuntos")) / 100, 2)
            NumReferenciaTextBox.Text = Comprobante.NumReferencia.ToString
            PuntoVentaTextBox.Text = Comprobante.PuntoVenta
            TotalTextBox.Text = Comprobante.totImporte.ToString("N2")
            PuntosTextBox.Text = Puntos.ToString("N2")
            ' A card passed by the caller wins over the one in the XML and is then locked;
            ' otherwise the XML's card is shown and can be changed.
            TarjetaDEClienteTextEdit.Text = If(Prop_CveTarjetaDE <> "", Prop_CveTarjetaDE, Comprobante.TarjetaDE)
            TarjetaDEClienteTextEdit.ReadOnly = Prop_CveTarjetaDE <> ""
        Catch ex As Exception
            Comprobante = Nothing
            MessageBox.Show("No se pudo leer el archivo XML [" & Prop_nombreXML & "]: " & ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnGuardar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Load leaves Comprobante Nothing on any failure, so nothing is credited for an unread
            ' XML.
            If Comprobante Is Nothing Then
                MessageBox.Show("No se pudo leer el archivo XML [" & Prop_nombreXML & "].", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim Tarjeta As String = TarjetaDEClienteTextEdit.Text.Trim
            If Not TarjetaConCliente(Tarjeta) Then Exit Sub
            Dim CreditoBAL As New CLS_CargaAybChequeBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
            ' Only an answer of 1 counts as credited, and then the DE_Ventas document is recorded
            ' with the same Puntos. Any other answer records nothing and keeps the form open to
            ' retry.
            If CreditoBAL.CreditoSaldo(Tarjeta, Comprobante.PuntoVenta, Comprobante.NumReferencia, Puntos) = 1 Then
                GuardaDocumentoPuntos("DE_Ventas", Comprobante, Tarjeta, Puntos)
                MessageBox.Show("Se otorgaron " & Puntos.ToString("N2") & " puntos a la Tarjeta " & Tarjeta & ".", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Else
                MessageBox.Show("Aviso: No se pudo conectar con DE, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TarjetaDEClienteTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        ' Only control keys and number characters get through, so backspace still works while
        ' letters are dropped.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class
