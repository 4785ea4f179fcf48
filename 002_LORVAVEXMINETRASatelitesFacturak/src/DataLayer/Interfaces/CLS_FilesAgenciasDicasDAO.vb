' Loads invoices exported as pipe-delimited text files into the FacturaEncabezado and
' FacturaDetalle tables, plus an optional used-vehicle record. ImportDocuments scans the
' configured input folder for .dig header files and pairs each one with the .CPO detail file and
' the optional .USD file of the same base name. For each invoice it sends one T-SQL batch that
' inserts the header and its items in a transaction, guarded by a Serie and NoDeControl duplicate
' check. The header id returned by that batch feeds ImportComplementoAutosUsados, and then the
' files are moved into a per-month, per-series folder. A failure in one invoice is reported, and
' the loop goes on with the next file.
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' ImportDocuments takes its folder from gSystemConfig and runs its batches on
    ''' CONFIG.SystemConnectionString. No per-run state is kept in fields, so the same instance can
    ''' run the import repeatedly.
    ''' </summary>
    Public Class CLS_FilesAgenciasDicasDAO

#Region "CTORS"

        ''' <summary>
        ''' Leaves the connection string as Nothing until SQLConnectionString is assigned.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the given string as it is; no check is made that it is non-empty or well formed.
        ''' </summary>
        Public Sub New(SQLConnString As String)
            m_SQLConnectionString = SQLConnString
        End Sub

#End Region

#Region "PROPS"

        ''' <summary>
        ''' Backing store for SQLConnectionString, written by the second constructor and by the
        ''' property setter.
        ''' </summary>
        Private m_SQLConnectionString As String

        Public Property SQLConnectionString As String
            Get
                Return m_SQLConnectionString
            End Get
            Set(value As String)
                m_SQLConnectionString = value
            End Set
        End Property

#End Region

#Region "METHODS"

        ''' <summary>
        ''' Processes the .dig files found in the input folder, once per call, in the order
        ''' Directory.GetFiles returns them. Missing configuration or an empty InputDirectory throws
        ''' before any file is touched. Errors for a single invoice are caught inside the loop, so
        ''' one bad file does not stop the others. A file set that fails stays in the input folder
        ''' and is picked up again on the next call. A processed set is moved out when the move
        ''' succeeds.
        ''' </summary>
        Public Sub ImportDocuments()

            Try
                ' Both configuration checks throw plain exceptions, which the outer handler at the
                ' end of the method prefixes with the class and method name before throwing again
                ' to the caller.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        'Leo que archivos existen.
                        Dim mFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                        ' GetFiles returns an empty array when nothing matches, so the Length test
                        ' is what skips an empty folder. Only the top folder is searched, so
                        ' archived files are not picked up again even if their folder lies under
                        ' the input folder.
                        If mFiles IsNot Nothing AndAlso mFiles.Length > 0 Then
                            Dim mFile As String

                            For Each mFile In mFiles

                                ' This Try isolates each file. Any exception below, including an
                                ' index out of range from a short record, ends in SetNewMensaje.
                                ' The loop then moves to the next file and leaves this one where
                                ' it is.
                                Try
                                    ' FileInfo supplies the exact extension text and the plain
                                    ' file name, which are used to build the sibling paths and the
                                    ' destination paths.
                                    Dim fInfo As FileInfo = New FileInfo(mFile)

                                    ' With a three-letter extension, the pattern *.dig also
                                    ' matches longer extensions that start with .dig, such as
                                    ' .digx. This case-insensitive comparison keeps only files
                                    ' whose extension is exactly .dig, in any letter case.
                                    If String.Compare(fInfo.Extension, ".dig", True) = 0 Then
                                        Dim EncabezadoFile As String = fInfo.FullName
                                        ' The sibling names are built by replacing the extension
                                        ' text in the full path and keeping the base name.
                                        ' Example: C:\in\A100.dig gives C:\in\A100.CPO and
                                        ' C:\in\A100.USD. Replace is case-sensitive and replaces
                                        ' every occurrence of that text in the path, not only the
                                        ' final one.
                                        Dim DetalleFile As String = Replace(fInfo.FullName, fInfo.Extension, ".CPO")
                                        Dim ComplementoFile As String = Replace(fInfo.FullName, fInfo.Extension, ".USD")

                                        ' The header and detail files are both required, and a
                                        ' missing .CPO raises the error in the Else branch. The
                                        ' .USD file is optional and is checked only after the
                                        ' invoice has been inserted.
                                        If File.Exists(EncabezadoFile) AndAlso File.Exists(DetalleFile) Then
                                            ' All three files are read as UTF-7, so the export
                                            ' must use the same encoding or non-ASCII characters
                                            ' will read differently.
                                            ' Using closes both readers also when a short header
                                            ' or detail line throws before the Close calls.
                                            Using mFileEncabezado As StreamReader = New StreamReader(EncabezadoFile, System.Text.Encoding.UTF7),
                                                  mFileDetalle As StreamReader = New StreamReader(DetalleFile, System.Text.Encoding.UTF7)

                                            If mFileEncabezado IsNot Nothing Then
                                                Dim mStrings As String()
                                                ' The whole header file is read as one string and
                                                ' split on every '|', so the header is a single
                                                ' record even if it spans several lines. Trim
                                                ' removes line breaks at the ends of a field. Field
                                                ' 0 is never read, and fields 1 to 111 are
                                                ' mandatory. A record with fewer than 112 pieces
                                                ' throws when the first missing index is reached,
                                                ' and nothing is sent to the database.
                                                Dim mData As String = mFileEncabezado.ReadToEnd()

                                                If mData IsNot Nothing Then
                                                    mStrings = mData.Split("|"c)
                                                    Dim sqlEncabezado As StringBuilder = New StringBuilder()

                                                    ' The whole insert is wrapped in 'if not exists' on
                                                    ' Serie (field 3) and NoDeControl (field 12), so
                                                    ' reimporting the same invoice skips the header and
                                                    ' all its items. Both values are trimmed and escaped
                                                    ' exactly as they are when inserted, so the
                                                    ' comparison matches what an earlier run stored.
                                                    sqlEncabezado.AppendLine(String.Format("if not exists(select id from FacturaEncabezado where {0} = '{1}' ", "Serie", PROCNASA.Funciones.sqlEscape(mStrings(3).Trim())))
                                                    sqlEncabezado.Append(String.Format("and {0} = '{1}')", "NoDeControl", PROCNASA.Funciones.sqlEscape(mStrings(12).Trim())))
                                                    sqlEncabezado.AppendLine("begin")
                                                    ' The column list must match the VALUES list built
                                                    ' further down, one for one and in the same order. A
                                                    ' new column needs its value appended at the same
                                                    ' position, or the two lists go out of step.
                                                    sqlEncabezado.AppendLine("INSERT INTO [FacturaEncabezado]")
                                                    sqlEncabezado.Append(String.Format("([{0}]", "TipoDocumento"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoFacturaFolio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Serie"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ClaveSucursal"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Fecha"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FormaDePago"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "CondicionesDePago"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "MetodoDePago"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "MotivoDeDescuento"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Moneda"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "TipoDeCambio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDeControl"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDeOrden"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDeRemision"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorClave"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorRFC"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNombreComercial"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorRazonSocial"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorCalle"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNoExterior"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNoInterior"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorReferencia"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorColonia"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorLocalidad"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorMunicipio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEstado"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorPais"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorCodigoPostal"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEmail"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarANombre"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarARazonSocial"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarADireccion"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarAEstado"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubTotal"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "DescuentoImporte"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IvaRetenido"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IsrRetenido"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IvaImporte"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IshPorcentaje"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "IshImporte"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "TotalFactura"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Estatus"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Observaciones1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Observaciones2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Observaciones3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Observaciones4"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Observaciones5"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico4"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico5"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FacturakProcesado"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FacturakFolio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FacturakSerie"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FacturakXml"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ERPProcesado"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FechaDeCierre"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "AsesorServicio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NombreDeCliente"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Telefonos"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "OrdenDeServicio"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FechaDeOrden"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ConcecionarioVe"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoConcesionario"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoInventarioInt"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Procedencia"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "CalcomaniaLeg"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "MarcaVehiculo"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FechaVentaAuto"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Modelo"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Linea"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "TipoDeVehiculo"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Clase"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Placas"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ClaveVehicular"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDePuertas"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDeCilindros"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Capacidad"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Combustible"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Motor"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "RegFedVehiculos"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "NoDeSerie"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Kms"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Color"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "TipoDeOrden"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FolAutorizacion"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FhaRecepcionOrd"))
                                                    ' C1 through Correccion3 form three groups of five
                                                    ' columns, filled from fields 84 to 98 in the same
                                                    ' order as listed here.
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "C1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "F1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Problema1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Causa1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Correccion1"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "C2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "F2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Problema2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Causa2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Correccion2"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "C3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "F3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Problema3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Causa3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Correccion3"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "FechaPagare"))
                                                    ' The _MO and _REF groups hold five columns each and
                                                    ' are filled from fields 100 to 104 and 105 to 109.
                                                    ' Subtotal_TOT takes field 110.
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubTotal_MO"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubDesc1_MO"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc1_MO"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubDesc2_MO"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc2_MO"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubTotal_REF"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubDesc1_REF"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc1_REF"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "SubDesc2_REF"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc2_REF"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "Subtotal_TOT"))
                                                    sqlEncabezado.Append(String.Format(",[{0}]", "ImporteLetras"))

                                                    ' The last five columns are optional and depend on
                                                    ' the record length: each is added only when the
                                                    ' record reaches its index. Example: a record of 115
                                                    ' pieces (indices 0 to 114) adds esEditable,
                                                    ' NumCtaPago and SerieFolioFiscalOriginal, but not
                                                    ' FolioFiscalOriginal or MontoFolioFiscalOriginal.
                                                    ' The VALUES part repeats the same tests, which
                                                    ' keeps both lists the same length.
                                                    If mStrings.Length > 112 Then
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "esEditable"))
                                                    End If

                                                    If mStrings.Length > 113 Then
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "NumCtaPago"))
                                                    End If

                                                    If mStrings.Length > 114 Then
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "SerieFolioFiscalOriginal"))
                                                    End If

                                                    If mStrings.Length > 115 Then
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "FolioFiscalOriginal"))
                                                    End If

                                                    If mStrings.Length > 116 Then
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "MontoFolioFiscalOriginal"))
                                                    End If

                                                    sqlEncabezado.Append(")")
                                                    sqlEncabezado.Append("VALUES(")
                                                    ' Text fields are trimmed and passed through
                                                    ' sqlEscape before being placed between single
                                                    ' quotes. Numeric fields skip sqlEscape because Val
                                                    ' always yields a number.
                                                    sqlEncabezado.Append(String.Format("'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(1).Trim()))) 'TipoDocumento,
                                                    ' Folio goes through Val and back to text, which
                                                    ' drops leading zeros and any trailing non-numeric
                                                    ' part. For example, '00123' becomes '123', '12A'
                                                    ' becomes '12', and an empty field becomes '0'.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(CStr(Val(mStrings(2).Trim()))))) 'Folio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(3).Trim()))) 'Serie,
                                                    ' ClaveSucursal is normalised through Val the same
                                                    ' way as Folio, so '007' is stored as '7'.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(CStr(Val(mStrings(4).Trim()))))) 'ClaveSucursal,
                                                    ' Fecha is always the time of the import, not a
                                                    ' value from the file. Field 5 is skipped, and the
                                                    ' next value read is field 6.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Format(Now, "MM/dd/yyyy HH:mm:ss"))) 'Fecha,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(6).Trim()))) 'FormaDePago,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(7).Trim()))) 'CondicionesDePago,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(8).Trim()))) 'MetodoDePago,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(9).Trim()))) 'MotivoDescuento,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(10).Trim()))) 'Moneda,
                                                    ' TipoDeCambio is normalised through Val like Folio:
                                                    ' '17.25' stays '17.25', and an empty field becomes
                                                    ' '0'.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(CStr(Val(mStrings(11).Trim()))))) 'TipoCambio,
                                                    ' NoDeControl comes from the same field 12 that the
                                                    ' duplicate check tests, with the same trimming and
                                                    ' escaping.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(12).Trim()))) 'NoControl,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(13).Trim()))) 'NoDeOrden,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(14).Trim()))) 'NoDeRemison,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(15).Trim()))) 'ClaveCliente,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(16).Trim()))) 'RFC,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(17).Trim()))) 'NombreComercial,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(18).Trim()))) 'RazonSocial,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(19).Trim()))) 'Calle,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(20).Trim()))) 'NoExterior,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(21).Trim()))) 'NoInterior,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(22).Trim()))) 'Referencia,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(23).Trim()))) 'Colonia,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(24).Trim()))) 'Localidad,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(25).Trim()))) 'Municipio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(26).Trim()))) 'Estado,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(27).Trim()))) 'Pais,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(28).Trim()))) 'CodigoPostal,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(29).Trim()))) 'Email,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(30).Trim()))) 'EntregarANombre,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(31).Trim()))) 'EntregarARazonSocial,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(32).Trim()))) 'EntregarADireccion,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(33).Trim()))) 'EntregarAEstado,
                                                    ' Amounts use Val, which reads only the leading
                                                    ' numeric part, with '.' as the decimal point, and
                                                    ' stops at the first other character. Example:
                                                    ' '1234.50' gives 1234.5, but '1,234.50' stops at
                                                    ' the comma and gives 1. The result is written
                                                    ' inside quotes like the text fields.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(34).Trim()))) 'SubTotal,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(35).Trim()))) 'DescuentoPorcentaje,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(36).Trim()))) 'DescuentoImporte,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(37).Trim()))) 'IvaRetenido,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(38).Trim()))) 'IsrRetenido,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(39).Trim()))) 'IvaPorcentaje,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(40).Trim()))) 'IvaImporte,
                                                    ' The two ISH columns are always 0. The file carries
                                                    ' no ISH fields, which is why TotalFactura takes
                                                    ' field 41 right after IvaImporte at field 40.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", 0)) 'IshPorcentaje,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", 0)) 'IshImporte,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(41).Trim()))) 'TotalFactura,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(42).Trim()))) 'Estatus,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(43).Trim()))) 'Observaciones1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(44).Trim()))) 'Observaciones2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(45).Trim()))) 'Observaciones3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(46).Trim()))) 'Observaciones4,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(47).Trim()))) 'Observaciones5,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(48).Trim()))) 'ExtraNumerico1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(49).Trim()))) 'ExtraNumerico2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(50).Trim()))) 'ExtraNumerico3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(51).Trim()))) 'ExtraNumerico4,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(52).Trim()))) 'ExtraNumerico5,
                                                    ' These six values come from no field: the Facturak
                                                    ' and ERP columns start at 0 or empty text for every
                                                    ' imported header. File reading resumes at field 53
                                                    ' for FechaDeCierre.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", 0)) 'Facturak.Procesado,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", 0)) 'Facturak.Folio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", "")) 'Facturak.Serie,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", "")) 'Facturak.SerieFolio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", "")) 'Facturak.Xml,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", 0)) 'ERP.Procesado,
                                                    ' FechaDeCierre and the other date-like fields are
                                                    ' passed to SQL Server as quoted text without
                                                    ' parsing, so any conversion to the column type
                                                    ' happens on the server.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(53).Trim()))) 'FechaDeCierre,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(54).Trim()))) 'AsesorServicio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(55).Trim()))) 'NombreDeCliente,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(56).Trim()))) 'Telefonos,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(57).Trim()))) 'OrdenDeServicio,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(58).Trim()))) 'FechaDeOrden,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(59).Trim()))) 'ConcecionarioVe,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(60).Trim()))) 'NoConcesionario,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(61).Trim()))) 'NoInventarioInt,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(62).Trim()))) 'Procedencia,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(63).Trim()))) 'CalcomaniaLeg,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(64).Trim()))) 'MarcaVehiculo,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(65).Trim()))) 'FechaVentaAuto,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(66).Trim()))) 'Modelo,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(67).Trim()))) 'Linea,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(68).Trim()))) 'TipoDeVehiculo,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(69).Trim()))) 'Clase,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(70).Trim()))) 'Placas,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(71).Trim()))) 'ClaveVehicular,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(72).Trim()))) 'NoDePuertas,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(73).Trim()))) 'NoDeCilindros,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(74).Trim()))) 'Capacidad,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(75).Trim()))) 'Combustible,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(76).Trim()))) 'Motor,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(77).Trim()))) 'RegFedVehiculos,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(78).Trim()))) 'NoDeSerie,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(79).Trim()))) 'Kms,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(80).Trim()))) 'Color,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(81).Trim()))) 'TipoDeOrden,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(82).Trim()))) 'FolAutorizacion,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(83).Trim()))) 'FhaRecepcionOrd,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(84).Trim()))) 'C1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(85).Trim()))) 'F1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(86).Trim()))) 'Problema1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(87).Trim()))) 'Causa1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(88).Trim()))) 'Correccion1,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(89).Trim()))) 'C2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(90).Trim()))) 'F2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(91).Trim()))) 'Problema2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(92).Trim()))) 'Causa2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(93).Trim()))) 'Correccion2,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(94).Trim()))) 'C3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(95).Trim()))) 'F3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(96).Trim()))) 'Problema3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(97).Trim()))) 'Causa3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(98).Trim()))) 'Correccion3,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(99).Trim()))) 'FechaPagare,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(100).Trim()))) 'SubTotal_MO,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(101).Trim()))) 'SubDesc1_MO,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(102).Trim()))) 'PorcDesc1_MO,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(103).Trim()))) 'SubDesc2_MO,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(104).Trim()))) 'PorcDesc2_MO,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(105).Trim()))) 'SubTotal_REF,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(106).Trim()))) 'SubDesc1_REF,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(107).Trim()))) 'PorcDesc1_REF,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(108).Trim()))) 'SubDesc2_REF,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(109).Trim()))) 'PorcDesc2_REF,
                                                    sqlEncabezado.Append(String.Format(",'{0}'", Val(mStrings(110).Trim()))) 'Subtotal_TOT,
                                                    ' ImporteLetras at field 111 is the last mandatory
                                                    ' value, which matches the minimum record length of
                                                    ' 112 pieces.
                                                    sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(111).Trim()))) 'ImporteLetras

                                                    If mStrings.Length > 112 Then
                                                        ' esEditable and MontoFolioFiscalOriginal are
                                                        ' written unquoted, as bare numbers from Val. The
                                                        ' optional text fields between them stay quoted and
                                                        ' escaped.
                                                        sqlEncabezado.Append(String.Format(",{0}", Val(mStrings(112).Trim()))) 'esEditable
                                                    End If

                                                    If mStrings.Length > 113 Then
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(113).Trim()))) 'NumCtaPago
                                                    End If

                                                    If mStrings.Length > 114 Then
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(114).Trim()))) 'SerieFolioFiscalOriginal
                                                    End If

                                                    If mStrings.Length > 115 Then
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStrings(115).Trim()))) 'FolioFiscalOriginal
                                                    End If

                                                    If mStrings.Length > 116 Then
                                                        sqlEncabezado.Append(String.Format(",{0}", Val(mStrings(116).Trim()))) 'MontoFolioFiscalOriginal
                                                    End If

                                                    ' The semicolon ends the header insert, so the
                                                    ' variable declaration appended next starts a new
                                                    ' statement inside the same begin block.
                                                    sqlEncabezado.Append(");")

                                                    ' ''''''''''''''''''''Encabezado''''''''''''''''''''''''''''''''''''''''
                                                    Dim SqlStringEncabezado As String
                                                    SqlStringEncabezado = sqlEncabezado.ToString()

                                                    ' These statements are appended inside the begin
                                                    ' block, after the header insert. @IdEncabezado
                                                    ' therefore holds the identity value of that insert,
                                                    ' and every item row below points to it.
                                                    sqlEncabezado.AppendLine("declare @IdEncabezado int;")
                                                    sqlEncabezado.AppendLine("set @IdEncabezado = @@identity;")

                                                    ' '''''''''''''''''Detalle''''''''''''''''''''''''''''''''''''''''''
                                                    Dim mStringsDetalle As String()

                                                    ' The detail file is read one line per item until
                                                    ' the end of the stream. An empty .CPO adds no item
                                                    ' inserts, so the batch inserts only the header and
                                                    ' contains no select of the id.
                                                    While Not mFileDetalle.EndOfStream
                                                        mData = mFileDetalle.ReadLine()

                                                        ' Each line is split on '|', with field 0 ignored
                                                        ' and fields 1 to 19 required. A line with fewer
                                                        ' than 20 pieces throws, and so does a blank line,
                                                        ' because Split of empty text gives a single empty
                                                        ' piece. The whole invoice is then skipped before
                                                        ' anything is sent.
                                                        mStringsDetalle = Split(mData, "|")
                                                        ' Each item's INSERT goes into the same builder as
                                                        ' the header, so the items belong to the same batch,
                                                        ' the same transaction and the same duplicate check.
                                                        sqlEncabezado.AppendLine("INSERT INTO [FacturaDetalle]")
                                                        sqlEncabezado.Append(String.Format("([{0}]", "IdEncabezado"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "NoPartida"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Cantidad"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Unidad"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "NoIdentificacion"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Codigo"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Descripcion"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "ValorUnitario"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "DescuentoImporte"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "IvaImporte"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Importe"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Observacion"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Pedimento"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "FhaPedimento"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Aduana"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Grupo"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Factura"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "NoDeProblema"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "CodigoOperacion"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]", "Tiempo"))
                                                        sqlEncabezado.Append(String.Format(",[{0}]) ", "Mecanico"))
                                                        sqlEncabezado.Append(" VALUES(")
                                                        ' The value is the variable set after the header
                                                        ' insert, not a literal, so the items get the id
                                                        ' generated on the server within this same batch.
                                                        sqlEncabezado.Append("@IdEncabezado") 'IdEncabezado,
                                                        ' NoPartida and Cantidad use Val like the header
                                                        ' amounts: '3' gives 3, and text that does not start
                                                        ' with a number gives 0.
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(1).Trim()))) 'NoPartida,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(2).Trim()))) 'Cantidad,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(3).Trim()))) 'Unidad,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(4).Trim()))) 'NoIdentificacion,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(5).Trim()))) 'Codigo,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(6).Trim()))) 'Descripcion,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(7).Trim()))) 'ValorUnitario,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(8).Trim()))) 'DescuentoPorcentaje,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(9).Trim()))) 'DescuentoImporte,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(10).Trim()))) 'IvaPorcentaje,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(11).Trim()))) 'IvaImporte,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", Val(mStringsDetalle(12).Trim()))) 'Importe,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(13).Trim()))) 'Observacion,
                                                        ' Pedimento, FhaPedimento and Aduana are always
                                                        ' empty, and field 14 of the line goes to Grupo.
                                                        sqlEncabezado.Append(String.Format(",'{0}'", "")) 'Pedimento,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", "")) 'FhaPedimento,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", "")) 'Aduana,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(14).Trim()))) 'Grupo,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(15).Trim()))) 'Factura,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(16).Trim()))) 'NoDeProblema,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(17).Trim()))) 'CodigoOperacion,
                                                        sqlEncabezado.Append(String.Format(",'{0}'", PROCNASA.Funciones.sqlEscape(mStringsDetalle(18).Trim()))) 'Tiempo,
                                                        ' Mecanico takes field 19, the highest index a
                                                        ' detail line must have.
                                                        sqlEncabezado.Append(String.Format(",'{0}'); ", PROCNASA.Funciones.sqlEscape(mStringsDetalle(19).Trim()))) 'Mecanico
                                                        sqlEncabezado.AppendLine()
                                                        ' Each item is followed by select @IdEncabezado, so
                                                        ' the batch returns the header id once per item, and
                                                        ' the caller reads it as a scalar. When the
                                                        ' duplicate check skips the block, or when there are
                                                        ' no items, these selects never run and no id comes
                                                        ' back from the batch.
                                                        sqlEncabezado.Append("select @IdEncabezado")
                                                        sqlEncabezado.AppendLine()
                                                    End While

                                                    ' Closes the block opened by 'if not exists', so the
                                                    ' duplicate check covers the header insert, the id
                                                    ' capture and all item inserts.
                                                    sqlEncabezado.AppendLine("end")

                                                    ' Both readers are closed here, before the files are
                                                    ' moved further down, because a file still held open
                                                    ' by a reader would make File.Move fail. The Using
                                                    ' block ends only after the move, and its Dispose
                                                    ' then finds the readers already closed.
                                                    mFileEncabezado.Close()
                                                    mFileDetalle.Close()

                                                    Dim SqlTranString As StringBuilder = New StringBuilder()

                                                    ' The header and all its items are sent as one batch
                                                    ' inside one transaction.
                                                    ' XACT_ABORT rolls back the whole invoice when any
                                                    ' statement fails, not only the last one.
                                                    SqlTranString.AppendLine("set xact_abort on;")
                                                    SqlTranString.AppendLine("begin tran;")
                                                    SqlTranString.Append(sqlEncabezado.ToString())
                                                    SqlTranString.AppendLine("if @@error = 0")
                                                    SqlTranString.AppendLine("commit tran;")
                                                    SqlTranString.AppendLine("else")
                                                    SqlTranString.AppendLine("rollback tran;")

                                                    Dim idEncabezado As Integer
                                                    ' The batch runs on CONFIG.SystemConnectionString.
                                                    ' The value read back is taken as the header id
                                                    ' returned by the item selects and decides whether
                                                    ' the complement step runs.
                                                    idEncabezado = CInt(SqlHelper.ExecuteScalar(SqlTranString.ToString(), CONFIG.SystemConnectionString))

                                                    ' Una vez cargada la operación, verifico si existe Complementos, que tendra el mismo nombre que el encabezado de la factura.
                                                    If idEncabezado > 0 AndAlso File.Exists(ComplementoFile) Then
                                                        ' The series is passed already trimmed and escaped,
                                                        ' the same form stored in the header's Serie column.
                                                        ' An exception from the complement import reaches
                                                        ' the per-file handler before the move. The files
                                                        ' then stay in the input folder although the header
                                                        ' and items are already committed, and on the next
                                                        ' run the duplicate check skips the insert.
                                                        Me.ImportComplementoAutosUsados(ComplementoFile, PROCNASA.Funciones.sqlEscape(mStrings(3).Trim()), idEncabezado)
                                                    End If

                                                    ' Muevo los archivos procesados a una carpeta por mes y serie.
                                                    Dim DestinationPath As String = String.Format("{0}{1}\{2}", PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), mStrings(3).Trim())

                                                    ' The destination is the result of mod_path_ on the
                                                    ' input folder, followed by '_' with the four-digit
                                                    ' year and two-digit month of the import time. Below
                                                    ' that is a subfolder named after the raw trimmed
                                                    ' Serie field. CreateDirectory also creates the
                                                    ' month folder when it is missing.
                                                    If Not Directory.Exists(DestinationPath) Then
                                                        Directory.CreateDirectory(DestinationPath)
                                                    End If

                                                    ' Failures while deleting or moving are ignored,
                                                    ' because the invoice is already committed. Files
                                                    ' left in the input folder are found again on the
                                                    ' next call, where the Serie and NoDeControl check
                                                    ' keeps the header from being inserted twice.
                                                    Try
                                                        Dim EncFileDest As String = Path.Combine(DestinationPath, fInfo.Name)
                                                        Dim DetFileDest As String = Path.Combine(DestinationPath, Replace(fInfo.Name, fInfo.Extension, ".CPO"))
                                                        Dim CompFileDest As String = Path.Combine(DestinationPath, Replace(fInfo.Name, fInfo.Extension, ".USD"))

                                                        ' File.Move throws when the target already exists.
                                                        ' Copies left by an earlier import of the same base
                                                        ' name into the same month and series are therefore
                                                        ' deleted first. The .USD copy is removed even when
                                                        ' the current invoice has no complement.
                                                        If File.Exists(EncFileDest) Then
                                                            File.Delete(EncFileDest)
                                                        End If

                                                        If File.Exists(DetFileDest) Then
                                                            File.Delete(DetFileDest)
                                                        End If

                                                        If File.Exists(CompFileDest) Then
                                                            File.Delete(CompFileDest)
                                                        End If

                                                        ' Header and detail are moved together. The targets
                                                        ' keep the base name, with the .dig file's own
                                                        ' extension text and .CPO and .USD for the siblings.
                                                        File.Move(EncabezadoFile, String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(DestinationPath), fInfo.Name))
                                                        File.Move(DetalleFile, String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(DestinationPath), Replace(fInfo.Name, fInfo.Extension, ".CPO")))

                                                        ' The complement is optional, so it is moved only
                                                        ' when it exists.
                                                        If File.Exists(ComplementoFile) Then
                                                            File.Move(ComplementoFile, String.Format("{0}{1}", PROCNASA.Funciones.mod_path_(DestinationPath), Replace(fInfo.Name, fInfo.Extension, ".USD")))
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            End If
                                            End Using
                                        Else
                                            ' Raised when the .CPO file is missing. The per-file
                                            ' handler reports it, and the .dig file stays in the
                                            ' input folder until a call finds its detail file.
                                            Throw New Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' The message is built from the exception text alone, and
                                    ' processing continues with the next file in the list.
                                    SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                                End Try

                            Next

                        End If
                    Else
                        Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Reached only by errors outside the per-file handler, such as missing
                ' configuration or a folder GetFiles cannot read. The message is printed to the
                ' console and thrown again as a new exception, with the class and method name as
                ' prefix.
                Dim msgError As String = String.Format("CLS_FilesAgenciasDicasDAO.ImportDocuments: {0}", ex.Message)

                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Sub

        ''' <summary>
        ''' Divido la información del Attachedstream
        ''' </summary>
        ''' <param name="mFile"></param>
        ''' <returns></returns>
        Private Function SplitDataIntoStrings(mFile As StreamReader) As String()
            ' Returns Nothing when no reader is given, so a caller must check for Nothing before
            ' indexing the result.
            Dim mStrings As String() = Nothing

            If mFile IsNot Nothing Then
                ' ReadToEnd consumes the rest of the stream. The reader is left open, and closing
                ' it stays with the caller.
                Dim mData As String = mFile.ReadToEnd()

                If mData IsNot Nothing Then
                    ' Split keeps empty pieces, so 'a||b' gives three pieces with an empty middle
                    ' one, and text with no '|' gives a single piece.
                    mStrings = mData.Split("|"c)
                End If
            End If

            Return mStrings
        End Function

        ''' <summary>
        ''' Reads the single used-vehicle record of a .USD file and inserts it linked to the header
        ''' id and to the book of the given series. The record needs at least 13 fields, with index
        ''' 0 not read. Any error inside the Try inserts nothing and goes on to the per-file handler
        ''' in ImportDocuments, which reports it and leaves the files in place. The function returns
        ''' 0, and the caller does not use the result.
        ''' </summary>
        Private Function ImportComplementoAutosUsados(ComplementoFile As String, Serie As String, EncabezadoId As Integer) As Integer
            Dim daoSerie As CLS_SerieDAO
            Dim SerieInfo As CLS_SerieInfo
            Dim daoVehiculosUsados As CLS_VehiculosUsadosDAO

            ' The series row is looked up before the file is read. Its BookId links the vehicle
            ' record to the book of that series.
            daoSerie = New CLS_SerieDAO

            SerieInfo = daoSerie.GetSerieBySerie(Serie)

            daoVehiculosUsados = New CLS_VehiculosUsadosDAO

            'Debo de cargar el XML a la tabla, y asignarle la serie, del Complemento
            Try
                Dim autosInfo As CLS_VehiculoUsadoInfo
                Dim mFile As StreamReader = New StreamReader(ComplementoFile, System.Text.Encoding.UTF7)

                If mFile IsNot Nothing Then
                    Dim mStrings As String()
                    Dim mData As String = mFile.ReadToEnd()
                    ' The reader is closed right after reading, so the .USD file is free when the
                    ' caller moves it after this function returns.
                    mFile.Close()

                    If mData IsNot Nothing Then
                        ' Like the header, the whole file is one record split on '|', with field 0
                        ' ignored. Fields 1 to 12 map in order to the properties below, and NIV
                        ' takes no field.
                        mStrings = mData.Split("|"c)
                        autosInfo = New CLS_VehiculoUsadoInfo With {
                                    .NumeroSerie = PROCNASA.Funciones.sqlEscape(mStrings(1).Trim()),
                                    .Marca = PROCNASA.Funciones.sqlEscape(mStrings(2).Trim()),
                                    .Tipo = PROCNASA.Funciones.sqlEscape(mStrings(3).Trim()),
                                    .NumeroMotor = If(PROCNASA.Funciones.sqlEscape(mStrings(4).Trim()).Length <= 17, PROCNASA.Funciones.sqlEscape(mStrings(4).Trim()), PROCNASA.Funciones.sqlEscape(mStrings(4).Trim()).Substring(0, 17)),
                                    .ClaveVehicular = PROCNASA.Funciones.sqlEscape(mStrings(5).Trim()),
                                    .Modelo = PROCNASA.Funciones.sqlEscape(mStrings(6).Trim()),
                                    .NIV = String.Empty, 'No se importa este campo.
                                    .AduanaNumero = PROCNASA.Funciones.sqlEscape(mStrings(7).Trim()),
                                    .AduanaFecha = CDate(mStrings(8).Trim()),
                                    .Aduana = PROCNASA.Funciones.sqlEscape(mStrings(9).Trim()),
                                    .MontoAdquisicion = CDec(Val(mStrings(10).Trim())),
                                    .Valor = CDec(Val(mStrings(11).Trim())),
                                    .MontoEnajenacion = CDec(Val(mStrings(12).Trim())),
                                    .OperacionGenericId = EncabezadoId,
                                    .OperacionId = 0,
                                    .OperacionBookId = SerieInfo.BookId
                        }
                        ' Insert is reached only after every field has converted. The record is
                        ' linked to the invoice header through OperacionGenericId, and OperacionId
                        ' is fixed at 0.
                        daoVehiculosUsados.Insert(autosInfo)
                    End If
                End If
            Catch ex As Exception
                ' Throw without an argument passes the same exception on with its original stack
                ' trace.
                Throw
            End Try

            Return 0
        End Function

#End Region

    End Class

End Namespace
