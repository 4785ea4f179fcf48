' Imports pending invoice documents from the configured input folder, where each .dig header file
' is paired with a .CPO detail file of the same name and, when present, a .com foreign-trade file.
' ImportDocuments splits the pipe-delimited header into a CLS_InterfaseGenericOperationInfo, adds
' one detail object per qualifying .CPO line, and attaches a foreign-trade complement built from
' the .com data. After the readers are closed, the file set is moved into a per-month, per-series
' folder, and only then is the item passed to Insert. A failure on one file sends that file's set
' to the error handler, mails and logs the message, and the loop goes on to the next file.
Imports System.IO
Namespace DataLayer.Interfaces
Public Class CLS_InterfaseFenmerenDAO
    Inherits CLS_GenericSQLInterfaseDAO

#Region "Atributes"
    ''' <summary>
    ''' Backing field of the conv property. The constructor sets it to a new three-column table.
    ''' </summary>
    Private m_conv As DataTable
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Passes the connection string to the base DAO, then gives conv an empty table with three
    ''' String columns: Id, Fact and UnitNew. No rows are added here.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
        conv = New DataTable
        conv.Columns.Add("Id", GetType(String))
        conv.Columns.Add("Fact", GetType(String))
        conv.Columns.Add("UnitNew", GetType(String))
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Processes every .dig file in the input folder in one pass. Configuration errors (no
    ''' gSystemConfig, or an empty InputDirectory) throw before any file is touched. Errors on a
    ''' single file are caught by the inner Catch, so the remaining files still import.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' GetFiles returns an empty array, not Nothing, when no .dig file exists, so
                    ' in that case the loop is simply skipped.
                    Dim mFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")
                    If mFiles IsNot Nothing AndAlso mFiles.Length > 0 Then
                        For Each mFileName As String In mFiles
                            Dim fDig As FileInfo = New FileInfo(mFileName)
                            ' The folder the error handler takes the failed files from: the input
                            ' folder until the file's set has been moved to its series folder.
                            Dim destinationDirectory As String = gSystemConfig.InputDirectory
                            ' Declared outside the Try so that the Catch can close whichever
                            ' readers were opened before a failure.
                            Dim mHeaderStream As StreamReader = Nothing
                            Dim mFileStream As StreamReader = Nothing
                            Dim mFileComStream As StreamReader = Nothing
                            Try
                                ' A search pattern with a three-letter extension such as *.dig can
                                ' also match longer extensions such as .digx. The extension is
                                ' therefore checked again, case-insensitively, and any other file
                                ' is skipped without error.
                                If String.Compare(fDig.Extension, ".dig", True) = 0 Then
                                    Dim fileNameDig As String = fDig.FullName
                                    ' The companion names swap the extension in the full path, so
                                    ' C:\in\A1.dig gives C:\in\A1.CPO and C:\in\A1.com.
                                    Dim fileNameCpo As String = Replace(fDig.FullName, fDig.Extension, ".CPO")
                                    Dim fileNameCom As String = Replace(fDig.FullName, fDig.Extension, ".com")

                                    ' Both the header and the detail file are required. A .dig
                                    ' without its .CPO falls to the Else below and throws, which
                                    ' sends it to the error handler. The .com file is optional.
                                    If File.Exists(fileNameDig) AndAlso File.Exists(fileNameCpo) Then
                                        '--prepara los archivos a procesar
                                        mHeaderStream = New StreamReader(fileNameDig, System.Text.Encoding.UTF8)
                                        mFileStream = New StreamReader(fileNameCpo, System.Text.Encoding.UTF8)
                                        ' The .com file is read with the system default code page,
                                        ' while the header and detail files are read as UTF-8.
                                        If File.Exists(fileNameCom) Then mFileComStream = New StreamReader(fileNameCom, System.Text.Encoding.Default)
                                        If mHeaderStream IsNot Nothing Then
                                            ' The whole header file is read as one string, so only
                                            ' the pipe separates fields. A line break stays inside
                                            ' whichever field it falls in.
                                            Dim headerData As String = mHeaderStream.ReadToEnd
                                            If headerData IsNot Nothing Then
                                                ' Field positions count from the split result, so
                                                ' index 0 holds whatever comes before the first
                                                ' pipe. The mapping below starts at 1 and skips
                                                ' index 5.
                                                Dim mHeader As String() = headerData.Split("|")
                                                Dim item As New EntityObjects.CLS_InterfaseGenericOperationInfo()
                                                With item
                                                    .TipoComprobante.Descripcion = GetStringValue(mHeader, 1) 'el tipo de documento
                                                    .FolioNumber = GetDecimalValue(mHeader, 2)
                                                    .FolioSerie = GetStringValue(mHeader, 3)
                                                    ' The series is rebuilt as document type plus
                                                    ' series, both trimmed, so type "FA" and series " B"
                                                    ' give "FAB". Raw field 3 on its own is still used
                                                    ' later to name the archive folder.
                                                    .FolioSerie = .TipoComprobante.Descripcion.Trim() & .FolioSerie.Trim
                                                    ' The branch arrives as a decimal and is converted
                                                    ' to an integer. Convert.ToInt32 rounds half to even
                                                    ' (2.5 becomes 2) and throws for a value outside the
                                                    ' Int32 range.
                                                    .Sucursal.Id = Convert.ToInt32(GetDecimalValue(mHeader, 4))
                                                    .FormaPago = GetStringValue(mHeader, 6)
                                                    .CondicionesPago = GetStringValue(mHeader, 7)
                                                    .MetodoPago = GetStringValue(mHeader, 8)
                                                    .MotivoDescuento = GetStringValue(mHeader, 9)
                                                    .Moneda = GetStringValue(mHeader, 10)
                                                    .Paridad = GetDecimalValue(mHeader, 11)
                                                    .NumeroControl = GetStringValue(mHeader, 12)
                                                    .NumeroOrden = GetStringValue(mHeader, 13)
                                                    .NumeroRemision = GetStringValue(mHeader, 14)
                                                    .Receptor.ClaveCliente = GetStringValue(mHeader, 15)
                                                    ' When a .com file accompanies the header, the
                                                    ' receptor RFC from field 16 is ignored and a fixed
                                                    ' literal is stored instead.
                                                    .Receptor.Rfc = IIf(File.Exists(fileNameCom), "XEXX010101000", GetStringValue(mHeader, 16))
                                                    .Receptor.NombreComercial = GetStringValue(mHeader, 17)
                                                    .Receptor.RazonSocial = GetStringValue(mHeader, 18)
                                                    .Receptor.DomicilioFical.Calle = GetStringValue(mHeader, 19)
                                                    .Receptor.DomicilioFical.noExterior = GetStringValue(mHeader, 20)
                                                    .Receptor.DomicilioFical.noInterior = GetStringValue(mHeader, 21)
                                                    .Receptor.DomicilioFical.Referencia = GetStringValue(mHeader, 22)
                                                    .Receptor.DomicilioFical.Colonia = GetStringValue(mHeader, 23)
                                                    .Receptor.DomicilioFical.Localidad = GetStringValue(mHeader, 24)
                                                    .Receptor.DomicilioFical.Municipio = GetStringValue(mHeader, 25)
                                                    .Receptor.DomicilioFical.Estado = GetStringValue(mHeader, 26)
                                                    .Receptor.DomicilioFical.Pais = GetStringValue(mHeader, 27)
                                                    .Receptor.DomicilioFical.CodigoPostal = GetStringValue(mHeader, 28)
                                                    .Receptor.Email = GetStringValue(mHeader, 29)
                                                    .EntregarA.NombreComercial = GetStringValue(mHeader, 30)
                                                    .EntregarA.RazonSocial = GetStringValue(mHeader, 31)
                                                    .EntregarA.DomicilioFical.Calle = GetStringValue(mHeader, 32)
                                                    .EntregarA.DomicilioFical.Estado = GetStringValue(mHeader, 33)
                                                    .Subtotal = GetDecimalValue(mHeader, 34)
                                                    .DescuentoPorciento = GetDecimalValue(mHeader, 35)
                                                    .DescuentoImporte = GetDecimalValue(mHeader, 36)
                                                    .IvaRetenido = GetDecimalValue(mHeader, 37)
                                                    .IsrRetenido = GetDecimalValue(mHeader, 38)
                                                    .TasaIva = GetDecimalValue(mHeader, 39)
                                                    .TotalIva = GetDecimalValue(mHeader, 40)
                                                    ' ISH starts at zero. It is replaced only by fields
                                                    ' 56 and 57 when the header is long enough, or by
                                                    ' the HOTEL override further down.
                                                    .ISHPorciento = 0
                                                    .ISHImporte = 0
                                                    .TotalImporte = GetDecimalValue(mHeader, 41)
                                                    .Estatus = GetStringValue(mHeader, 42)
                                                    .Observaciones1 = GetStringValue(mHeader, 43)
                                                    .Observaciones2 = GetStringValue(mHeader, 44)
                                                    .Observaciones3 = GetStringValue(mHeader, 45)
                                                    .Observaciones4 = GetStringValue(mHeader, 46)
                                                    .Observaciones5 = GetStringValue(mHeader, 47)
                                                    .ExtraNumerico1 = GetDecimalValue(mHeader, 48)
                                                    .ExtraNumerico2 = GetDecimalValue(mHeader, 49)
                                                    .ExtraNumerico3 = GetDecimalValue(mHeader, 50)
                                                    .ExtraNumerico4 = GetDecimalValue(mHeader, 51)
                                                    .ExtraNumerico5 = GetDecimalValue(mHeader, 52)
                                                    ' Fields from 53 on are read only when the header
                                                    ' has that many entries, so shorter headers leave
                                                    ' these properties at their defaults. esEditable is
                                                    ' True only for exactly 1; 0, 2 or any other number
                                                    ' gives False.
                                                    If mHeader.Length > 53 Then .esEditable = IIf(GetDecimalValue(mHeader, 53) = 1, True, False)
                                                    If mHeader.Length > 54 Then .IepsPorciento = GetDecimalValue(mHeader, 54)
                                                    If mHeader.Length > 55 Then .IepsImporte = GetDecimalValue(mHeader, 55)
                                                    If mHeader.Length > 56 Then .ISHPorciento = GetDecimalValue(mHeader, 56)
                                                    If mHeader.Length > 57 Then .ISHImporte = GetDecimalValue(mHeader, 57)
                                                    .FacturakFileNameTXT = fDig.Name 'Esta propiedad sera desplegada en la grilla de pendientes
                                                    If mHeader.Length > 58 Then .NumCtaPago = GetStringValue(mHeader, 58)
                                                    If mHeader.Length > 59 Then .SerieFolioFiscalOriginal = GetStringValue(mHeader, 59)
                                                    If mHeader.Length > 60 Then .FolioFiscalOriginal = GetStringValue(mHeader, 60)
                                                    If mHeader.Length > 61 Then .MontoFolioFiscalOriginal = GetDecimalValue(mHeader, 61)
                                                    ' The original folio date is parsed only when field
                                                    ' 62 exists and is non-empty. An empty field leaves
                                                    ' the date unset instead of reaching the parser.
                                                    If mHeader.Length > 62 AndAlso Not String.IsNullOrEmpty(GetStringValue(mHeader, 62)) Then .FechaFolioFiscalOriginal = PROCNASA.BusinessLayer.CLS_DateTime.ParseExact(GetStringValue(mHeader, 62))
                                                    If mHeader.Length > 63 Then .Observaciones6 = GetStringValue(mHeader, 63)
                                                    If mHeader.Length > 64 Then .Observaciones7 = GetStringValue(mHeader, 64)
                                                    If mHeader.Length > 65 Then .Observaciones8 = GetStringValue(mHeader, 65)
                                                    If mHeader.Length > 66 Then .Observaciones9 = GetStringValue(mHeader, 66)
                                                    If mHeader.Length > 67 Then .Observaciones10 = GetStringValue(mHeader, 67)
                                                    If mHeader.Length > 68 Then .ExtraNumerico6 = GetDecimalValue(mHeader, 68)
                                                    If mHeader.Length > 69 Then .ExtraNumerico7 = GetDecimalValue(mHeader, 69)
                                                    If mHeader.Length > 70 Then .ExtraNumerico8 = GetDecimalValue(mHeader, 70)
                                                    If mHeader.Length > 71 Then .ExtraNumerico9 = GetDecimalValue(mHeader, 71)
                                                    If mHeader.Length > 72 Then .ExtraNumerico10 = GetDecimalValue(mHeader, 72)
                                                    If mHeader.Length > 73 Then .PDFFile = GetStringValue(mHeader, 73)
                                                    ' With the HOTEL prefix, the ISH rate and amount
                                                    ' come from extra numerics 1 and 2, overriding
                                                    ' whatever fields 56 and 57 supplied.
                                                    If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                        .ISHPorciento = .ExtraNumerico1
                                                        .ISHImporte = .ExtraNumerico2
                                                    End If
                                                End With
                                                ' Each qualifying .CPO line becomes one detail
                                                ' entry. headerData is reused as the line buffer;
                                                ' mHeader already holds the split header, so nothing
                                                ' needed later is lost.
                                                While Not mFileStream.EndOfStream
                                                    'Inicializa los datos del detalle del documento
                                                    headerData = mFileStream.ReadLine
                                                    Dim _linea As String() = Split(headerData, "|")
                                                    ' Only non-blank lines whose first character is a
                                                    ' pipe count as detail rows. Other lines, including
                                                    ' those with leading spaces, are skipped silently.
                                                    ' The blank test comes first, so Substring never
                                                    ' runs on an empty line.
                                                    If _linea IsNot Nothing AndAlso Not headerData.Trim() = String.Empty AndAlso headerData.Substring(0, 1) = "|" Then
                                                        Dim detail = New CLS_OperacionDetalleInfo
                                                        With detail
                                                            ' Because a detail row starts with a pipe, index 0
                                                            ' is empty and index 1 is not mapped. In
                                                            ' |x|3|PZA|..., the quantity is 3 and the unit is
                                                            ' PZA.
                                                            .Cantidad = GetDecimalValue(_linea, 2)
                                                            .Unidades = GetStringValue(_linea, 3)
                                                            .Identificacion = GetStringValue(_linea, 4)
                                                            .Codigo = GetStringValue(_linea, 5)
                                                            .Descripcion = GetStringValue(_linea, 6)
                                                            .ValorUnitario = GetDecimalValue(_linea, 7)
                                                            .DescuentoPorciento = GetDecimalValue(_linea, 8)
                                                            .DescuentoImporte = GetDecimalValue(_linea, 9)
                                                            .IvaPorciento = GetDecimalValue(_linea, 10)
                                                            .IvaImporte = GetDecimalValue(_linea, 11)
                                                            .Importe = GetDecimalValue(_linea, 12)
                                                            .Observaciones = GetStringValue(_linea, 13)
                                                            ' Fields from 14 on are optional and read only when
                                                            ' present, so shorter detail layouts still import
                                                            ' with the remaining properties at their defaults.
                                                            If _linea.Length > 14 Then .Pedimento = GetStringValue(_linea, 14)
                                                            If _linea.Length > 15 Then .FhaPedimento = GetStringValue(_linea, 15)
                                                            If _linea.Length > 16 Then .AduanaPedimento = GetStringValue(_linea, 16)
                                                            If _linea.Length > 17 Then .IepsPorcentaje = GetDecimalValue(_linea, 17)
                                                            If _linea.Length > 18 Then .IepsImporte = GetDecimalValue(_linea, 18)
                                                            If _linea.Length > 19 Then .Observaciones2 = GetStringValue(_linea, 19)
                                                            If _linea.Length > 20 Then .Observaciones3 = GetStringValue(_linea, 20)
                                                            If _linea.Length > 21 Then .Observaciones4 = GetStringValue(_linea, 21)
                                                            If _linea.Length > 22 Then .Observaciones5 = GetStringValue(_linea, 22)
                                                            If _linea.Length > 23 Then .ExtraNumerico1 = GetDecimalValue(_linea, 23)
                                                            If _linea.Length > 24 Then .ExtraNumerico2 = GetDecimalValue(_linea, 24)
                                                            If _linea.Length > 25 Then .ExtraNumerico3 = GetDecimalValue(_linea, 25)
                                                            If _linea.Length > 26 Then .ExtraNumerico4 = GetDecimalValue(_linea, 26)
                                                            If _linea.Length > 27 Then .ExtraNumerico5 = GetDecimalValue(_linea, 27)
                                                            ' The exclusion flags are numeric: Convert.ToBoolean
                                                            ' turns 0 into False and any non-zero value, such as
                                                            ' 1 or 2, into True.
                                                            If _linea.Length > 28 Then .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(_linea, 28))
                                                            If _linea.Length > 29 Then .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(_linea, 29))
                                                            If _linea.Length > 30 Then .Observaciones6 = GetStringValue(_linea, 30)
                                                            If _linea.Length > 31 Then .Observaciones7 = GetStringValue(_linea, 31)
                                                            If _linea.Length > 32 Then .Observaciones8 = GetStringValue(_linea, 32)
                                                            If _linea.Length > 33 Then .Observaciones9 = GetStringValue(_linea, 33)
                                                            If _linea.Length > 34 Then .Observaciones10 = GetStringValue(_linea, 34)
                                                            If _linea.Length > 35 Then .ExtraNumerico6 = GetDecimalValue(_linea, 35)
                                                            If _linea.Length > 36 Then .ExtraNumerico7 = GetDecimalValue(_linea, 36)
                                                            If _linea.Length > 37 Then .ExtraNumerico8 = GetDecimalValue(_linea, 37)
                                                            If _linea.Length > 38 Then .ExtraNumerico9 = GetDecimalValue(_linea, 38)
                                                            If _linea.Length > 39 Then .ExtraNumerico10 = GetDecimalValue(_linea, 39)
                                                        End With
                                                        ' Detail entries are added to the item in the same
                                                        ' order as their lines in the .CPO file.
                                                        item.Detalle.Add(detail)
                                                    End If
                                                End While
                                                ' The complement is built only when the .com file
                                                ' exists. In that case mFileComStream was opened
                                                ' above, so it is not Nothing here.
                                                If File.Exists(fileNameCom) Then
                                                    While Not mFileComStream.EndOfStream
                                                        ' ReadToEnd consumes the whole .com file, so the
                                                        ' loop body runs at most once and the entire file is
                                                        ' treated as a single pipe-delimited record.
                                                        headerData = mFileComStream.ReadToEnd
                                                        Dim _linea As String() = Split(headerData, "|")
                                                        ' The record must be non-blank and start with a
                                                        ' pipe. Otherwise no complement is attached and the
                                                        ' item is imported without one.
                                                        If _linea IsNot Nothing AndAlso Not headerData.Trim() = String.Empty AndAlso headerData.Substring(0, 1) = "|" Then
                                                            Dim _cce As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo)
                                                            Dim dCCE = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo

                                                            With dCCE
                                                                ' The version is a fixed value. Fields 3 to 29 are
                                                                ' read by direct index with no length check, so a
                                                                ' shorter .com record throws
                                                                ' IndexOutOfRangeException and the whole file set
                                                                ' goes to the error handler.
                                                                .Version = "1.0"
                                                                .TipoOperacion = _linea(3).Trim
                                                                .ClaveDePedimento = _linea(4).Trim
                                                                ' Certificate origin and subdivision stay unset when
                                                                ' their fields are empty. A non-numeric value makes
                                                                ' Convert.ToInt32 throw.
                                                                If Not String.IsNullOrEmpty(_linea(5).Trim) Then .CertificadoOrigen = Convert.ToInt32(_linea(5).Trim)
                                                                .NumCertificadoOrigen = _linea(6).Trim
                                                                .NumeroExportadorConfiable = _linea(7).Trim
                                                                .Incoterm = _linea(8).Trim
                                                                If Not String.IsNullOrEmpty(_linea(9).Trim) Then .Subdivision = Convert.ToInt32(_linea(9).Trim)
                                                                .Observaciones = _linea(10).Trim
                                                                ' An empty exchange rate or USD total becomes 0.
                                                                ' Convert.ToDecimal parses the text with the current
                                                                ' culture's number format.
                                                                .TipoCambioUSD = If(Not String.IsNullOrEmpty(_linea(11).Trim), Convert.ToDecimal(_linea(11).Trim), 0D)
                                                                .TotalUSD = If(Not String.IsNullOrEmpty(_linea(12).Trim), Convert.ToDecimal(_linea(12).Trim), 0D)

                                                                .Emisor = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Emisor
                                                                .Emisor.Curp = _linea(13).Trim

                                                                .Receptor = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Receptor
                                                                .Receptor.Curp = _linea(14).Trim
                                                                .Receptor.NumRegIdTrib = _linea(15).Trim
                                                                .Destinatario = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Destinatario
                                                                .Destinatario.NumRegIdTrib = _linea(16).Trim
                                                                .Destinatario.Rfc = _linea(17).Trim
                                                                .Destinatario.Curp = _linea(18).Trim
                                                                .Destinatario.Nombre = _linea(19).Trim
                                                                .Destinatario.Domicilio = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Domicilio
                                                                .Destinatario.Domicilio.Calle = _linea(20).Trim
                                                                .Destinatario.Domicilio.NumeroExterior = _linea(21).Trim
                                                                .Destinatario.Domicilio.NumeroInterior = _linea(22).Trim
                                                                .Destinatario.Domicilio.Colonia = _linea(23).Trim
                                                                .Destinatario.Domicilio.Localidad = _linea(24).Trim
                                                                .Destinatario.Domicilio.Referencia = _linea(25).Trim
                                                                .Destinatario.Domicilio.Municipio = _linea(26).Trim
                                                                .Destinatario.Domicilio.Estado = _linea(27).Trim
                                                                .Destinatario.Domicilio.Pais = _linea(28).Trim
                                                                .Destinatario.Domicilio.CodigoPostal = _linea(29).Trim

                                                                .Mercancias = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia)
                                                                ' Goods start at field 32 and repeat in blocks of
                                                                ' 12, and only offsets 0, 1, 5, 8 and 9 of each
                                                                ' block are read. With 56 fields, blocks start at 32
                                                                ' and 44, and the loop stops at 56 because 56 < 57.
                                                                Dim index As Integer = 32
                                                                ' The condition checks only that a block's first
                                                                ' field exists. Offsets up to +9 are then read
                                                                ' directly, so a trailing block with fewer than 10
                                                                ' fields throws and sends the set to the error
                                                                ' handler.
                                                                While _linea.Count >= index + 1

                                                                    Dim merc As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia
                                                                    merc.NoIdentificacion = _linea(index).Trim
                                                                    merc.FraccionArancelaria = _linea(index + 1).Trim
                                                                    ' Customs quantity, unit and unit value are set to
                                                                    ' empty defaults rather than read from the block.
                                                                    merc.CantidadAduana = 0
                                                                    merc.UnidadAduana = ""
                                                                    merc.ValorUnitarioAduana = 0
                                                                    ' An empty dollar value becomes 0; otherwise the
                                                                    ' trimmed text is assigned.
                                                                    merc.ValorDolares = IIf(Not String.IsNullOrEmpty(_linea(index + 5).Trim), _linea(index + 5).Trim, 0)

                                                                    merc.DescripcionesEspecificas = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DescripcionEspecifica)
                                                                    ' Each goods entry gets exactly one specific
                                                                    ' description, holding the submodel and serial
                                                                    ' number from offsets 8 and 9.
                                                                    Dim d As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DescripcionEspecifica
                                                                    d.SubModelo = _linea(index + 8).Trim
                                                                    d.NumeroSerie = _linea(index + 9).Trim
                                                                    merc.DescripcionesEspecificas.Add(d)
                                                                    .Mercancias.Add(merc)
                                                                    index += 12
                                                                End While
                                                            End With
                                                            ' The complement list holds this single entry and is
                                                            ' assigned to the item as its CCE.
                                                            _cce.Add(dCCE)
                                                            item.CCE = _cce
                                                        End If

                                                    End While
                                                End If
                                                '--Cerrar reader            
                                                mHeaderStream.Close()
                                                ' The readers are closed before the moves below
                                                ' because an open StreamReader keeps its file from
                                                ' being moved. The .com reader is Nothing when no
                                                ' .com file existed.
                                                mFileStream.Close()
                                                If mFileComStream IsNot Nothing Then mFileComStream.Close()
                                                mHeaderStream.Dispose()
                                                mFileStream.Dispose()
                                                If mFileComStream IsNot Nothing Then mFileComStream.Dispose()
                                                '--Mover archivo de textos a directorio de procesados 
                                                Dim monthDirectory As String = $"{PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory)}{Format(Now, "_yyyyMM")}"
                                                ' Each series gets its own subfolder under the month
                                                ' folder, named after trimmed header field 3 as it
                                                ' was before being combined with the document type.
                                                Dim targetDirectory As String = $"{monthDirectory}\{mHeader(3).Trim}" 'obtiene el directorio de destino del archivo
                                                ' A series that resolves outside the month folder,
                                                ' such as one containing ..\, is rejected before any
                                                ' folder is created or file moved. The throw reaches
                                                ' the per-file handler while destinationDirectory
                                                ' still points to the input folder.
                                                If Not IsWithinDirectory(monthDirectory, targetDirectory) Then Throw New Exception("La serie del documento no es un nombre de carpeta válido.")
                                                ' From this point on, the error handler is given the
                                                ' series folder instead of the input folder.
                                                destinationDirectory = targetDirectory
                                                If Not Directory.Exists(destinationDirectory) Then Directory.CreateDirectory(destinationDirectory)
                                                Dim fileNewNameDig As String = Path.Combine(destinationDirectory, fDig.Name)
                                                Dim fileNewNameCpo As String = Path.Combine(destinationDirectory, Replace(fDig.Name, fDig.Extension, ".CPO"))
                                                Dim fileNewNameCom As String = Path.Combine(destinationDirectory, Replace(fDig.Name, fDig.Extension, ".com"))
                                                ' Existing files with the same names are deleted
                                                ' first because File.Move throws when the
                                                ' destination already exists. Reprocessing a file
                                                ' therefore replaces the earlier archived copy.
                                                If File.Exists(fileNewNameDig) Then File.Delete(fileNewNameDig)
                                                If File.Exists(fileNewNameCpo) Then File.Delete(fileNewNameCpo)
                                                If File.Exists(fileNewNameCom) Then File.Delete(fileNewNameCom)
                                                ' The files are moved before Insert runs, so if
                                                ' Insert fails the set is already in the series
                                                ' folder, which is where destinationDirectory now
                                                ' points.
                                                File.Move(fileNameDig, fileNewNameDig)
                                                File.Move(fileNameCpo, fileNewNameCpo)
                                                If File.Exists(fileNameCom) Then File.Move(fileNameCom, fileNewNameCom)
                                                Me.Insert(item)
                                            End If
                                        End If
                                    Else
                                        ' Thrown when the .dig file has no matching .CPO. The
                                        ' Catch below moves, mails and logs it like any other
                                        ' failure.
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                ' Readers still open when the failure happened are closed here, so
                                ' the error handler can move the files.
                                If mHeaderStream IsNot Nothing Then
                                    mHeaderStream.Close()
                                    mHeaderStream.Dispose()
                                End If
                                If mFileStream IsNot Nothing Then
                                    mFileStream.Close()
                                    mFileStream.Dispose()
                                End If
                                If mFileComStream IsNot Nothing Then
                                    mFileComStream.Close()
                                    mFileComStream.Dispose()
                                End If
                                ' The message names the file, so the log and the mail show which
                                ' set failed, for example ErrorImportacion:A1.dig followed by the
                                ' error text. The files are moved to the error folder first, then
                                ' the mail is sent and the message is logged.
                                Dim msg As String = "ErrorImportacion:" & fDig.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, msg)
                                '--Manda a una carpeta de ERROR los documentos que presentaron problema.
                                CoreException.CoreException_MoverArchivosImportacion_AError(fDig.Name, destinationDirectory)
                                '--Manda un mail avisando que hubo error en los documentos que se intentaron importar
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fDig.Name, "")
                                '--agregado este codigo para bitacorizar los mensajes de error cuando realiza importaciones automaticas
                                SetNewMensaje(msg)
                            End Try
                        Next
                    End If
                Else
                    ' Reached only when the configuration exists but InputDirectory is empty. The
                    ' outer Catch adds its prefix and rethrows.
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If

        Catch ex As Exception
            ' Any exception that escapes the per-file handler, including the two configuration
            ' errors, is written to the console and rethrown as a plain Exception with a prefixed
            ' message.
            Dim msg As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Both paths are made absolute, which resolves . and .. segments, and trailing separators are
    ''' stripped so that C:\in\_m\ equals C:\in\_m. The candidate passes if it equals the base or
    ''' starts with the base plus a separator, ignoring case. With base C:\in\_m, C:\in\_m\A passes,
    ''' but C:\in\_mX\A and C:\in\A do not. An empty series yields the base itself and is accepted.
    ''' </summary>
    Private Function IsWithinDirectory(ByVal baseDirectory As String, ByVal candidate As String) As Boolean
        Dim basePath As String = Path.GetFullPath(baseDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim fullPath As String = Path.GetFullPath(candidate).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Return String.Equals(fullPath, basePath, StringComparison.OrdinalIgnoreCase) OrElse
            fullPath.StartsWith(basePath & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Reads everything left in the reader and splits it on pipes. Returns Nothing when the reader
    ''' itself is Nothing.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim lines As String, mStrings As String() = Nothing
        If mFile IsNot Nothing Then
            lines = mFile.ReadToEnd
            If lines IsNot Nothing Then
                mStrings = lines.Split("|")
            End If
        End If
        Return mStrings
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' A plain get/set over m_conv. Assigning a value replaces the table the constructor built.
    ''' </summary>
    Public Property conv() As DataTable
        Get
            Return m_conv
        End Get
        Set(ByVal Value As DataTable)
            m_conv = Value
        End Set
    End Property
#End Region
End Class
End Namespace
