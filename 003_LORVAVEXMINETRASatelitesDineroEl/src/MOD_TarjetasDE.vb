Imports System.Configuration
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' What the cards' forms share: the check of a typed card, the invoice XML of the point of sale
''' (read from the folder of the setting CarpetaXML, relative to the program's folder) and the
''' points documents (books DE_Ventas and DE_UsoPuntos).
''' </summary>
Public Module MOD_TarjetasDE
    ''' <summary>Whether a card was typed and has a holder; otherwise says which is missing.</summary>
    Public Function TarjetaConCliente(ByVal Tarjeta As String) As Boolean
        If Tarjeta = "" Then
            MessageBox.Show("Favor de ingresar un número de Tarjeta de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        If New CLS_ConsultaSaldoDEbal().NombreClienteTarjeta(Tarjeta) Is Nothing Then
            MessageBox.Show("La Tarjeta " & Tarjeta & " no existe o no tiene cliente asignado.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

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
