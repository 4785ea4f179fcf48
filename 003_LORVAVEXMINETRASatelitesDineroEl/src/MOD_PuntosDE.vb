Imports System.Configuration
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' What the points forms share: the invoice XML of the point of sale, read from the folder of
''' the setting CarpetaXML (relative to the program's folder), and the points documents (books DE_Ventas and DE_UsoPuntos).
''' </summary>
Public Module MOD_PuntosDE
    Public Function LeeComprobante(ByVal NombreXML As String) As CLS_ComprobanteInfo
        Return DeserializeConprobante(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("CarpetaXML"), NombreXML)))
    End Function

    ''' <summary>
    ''' Records the invoice as a document of the book, marked Procesado with its points, and
    ''' returns the document's number.
    ''' </summary>
    Public Function GuardaDocumentoPuntos(ByVal BookName As String, ByVal Comprobante As CLS_ComprobanteInfo, ByVal Tarjeta As String, ByVal Puntos As Double) As Integer
        Dim BookInfo = New CLS_Book().GetBook(BookName)
        Dim Documento As New CLS_Book_Document(BookInfo)
        Dim Row As DataRow = Documento.dtEnc.NewRow
        With Comprobante
            Row("PuntoVenta") = .PuntoVenta
            Row("FhaEmision") = .FhaEmision
            Row("NumHabt") = .NumHabt
            Row("NombreHuesp") = .NombreHuesp
            Row("FhaEntrada") = .FhaEntrada
            Row("FhaSalida") = .FhaSalida
            Row("NumReferencia") = .NumReferencia
            Row("TarjetaDE") = Tarjeta
            Row("totSinImpuestos") = .totSinImpuestos
            Row("totDescuento") = .totDescuento
            Row("propina") = .propina
            Row("IVA") = .IVA
            Row("ISH") = .ISH
            Row("totImporte") = .totImporte
        End With
        Row("Procesado") = True
        Row("DE_TotPuntos") = Puntos
        Documento.dtEnc.Rows.Add(Row)
        Documento.Save()
        Return CInt(Row("num_doc"))
    End Function
End Module
