' Reads and writes client records of the "eClient" book, turning each table row into a
' CLS_eClientInfo entity and back. The constructor must run after the global configuration is
' loaded, because it copies the connection string and looks up the physical header table name.
' Every read and the delete build their SQL from those two values. Reads keep only rows with
' NUM_DOC > 0, and Delete hides a record by negating its NUM_DOC, so a deleted row drops out of
' both lookups but stays in the table. Inserts and updates send the same ordered column list to
' the shared book functions, while the read, write and procedure-check methods rewrap failures
' with the class and method name.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer


Namespace DataLayer
''' <summary>
''' Data access class for one book, identified by BookName. It holds no per-record state: after
''' construction, its only state is the connection string, the resolved table name and the copied
''' DBPASS value. One instance can therefore serve any number of reads and writes on different
''' records.
''' </summary>
Public Class CLS_eClientDAL

#Region "Declarations"

    ''' <summary>
    ''' Book key passed to GetHeaderTableName in the constructor and to InsertinBook and
    ''' UpdateinBook. Changing it points every operation of this class at a different book at once.
    ''' </summary>
    Public Const BookName As String = "eClient"

    ''' <summary>
    ''' Physical table name resolved from BookName in the constructor. It stays empty when the
    ''' configuration is missing. The hand-built SQL in GetEntityObject and Delete inserts this
    ''' value straight into the statement text, so it must hold a real table name before those
    ''' methods are called.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Copied from the global configuration during construction and handed out unchanged by
    ''' returnDBPASS. It stays empty if the configuration was not available when the instance was
    ''' built.
    ''' </summary>
    Public DBPASS As String = String.Empty

    ''' <summary>
    ''' Connection used by every query, insert, update and delete in this class. It is set by the
    ''' constructor but remains publicly settable, so a caller can point an instance at another
    ''' database after construction.
    ''' </summary>
    Property ConnectionString As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' En el constructor no acepté parámetros porque se estará invocando la clase desde la capa de UI, y
    ''' no se le puede pasar parámetros puesto que se invoca sola
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Both conditions must hold before anything is set up. If the configuration object is
        ' Nothing, or its system connection string is empty, the constructor leaves
        ' ConnectionString as Nothing and both public fields empty, and no error is raised here.
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then

            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

            ' The table lookup runs only after the connection string is known. The header table
            ' name depends on the book definition, so it is not fixed in this class.
            Dim bookDAL As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            Me.HeaderTableName = bookDAL.GetHeaderTableName(BookName)
            Me.DBPASS = PROCNASA.GLOBAL.CONFIG.DbPass

        End If

    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Returns every active record of the book as a raw DataTable for callers that bind or scan
    ''' rows themselves. When no row qualifies, it returns Nothing rather than an empty table, so
    ''' callers must check for Nothing before touching Rows.
    ''' </summary>
    Public Function GetEntityObject() As DataTable

        Try

            Dim sqlStatement As String
            ' The NUM_DOC > 0 filter is what hides records removed by Delete. For example, after
            ' Delete(15) the row carries NUM_DOC -15 and no longer appears here.
            sqlStatement = "SELECT * FROM {0} WHERE NUM_DOC > 0"
            sqlStatement = String.Format(sqlStatement, Me.HeaderTableName)

            Dim dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlStatement, Me.ConnectionString)

            ' An empty result and a Nothing result are treated the same, and both become Nothing
            ' for the caller.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' The original exception is replaced by a new one whose message is
            ' "CLS_eClientDAL.GetEntityObject: " followed by the original text. The message is
            ' also written to the console before rethrowing, so callers receive only the message
            ' and not the original exception object.
            Dim msg = String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "GetEntityObject", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Maps one DataRow of the header table onto a new CLS_eClientInfo. The other GetEntityObject
    ''' overload uses this for single-record lookups, and callers can also use it on rows from the
    ''' table-returning overload. Each column is copied only when it is not DBNull, so a null column
    ''' leaves the entity property at whatever value a fresh CLS_eClientInfo gives it.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_eClientInfo

        Try

            ' A missing row is an error here rather than an empty entity, unlike the Id overload,
            ' which returns an empty entity when nothing is found.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim obj As New CLS_eClientInfo

            If Not Row Is Nothing Then

                With obj

                    ' Every listed column must exist in the row. Indexing a DataRow by a name it
                    ' lacks raises an exception, which the Catch below rewraps, so a table missing
                    ' any of these columns makes the whole mapping fail instead of skipping that
                    ' field. NUM_DOC becomes the entity Id, which Update later uses to find the
                    ' row.
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    If Not IsDBNull(Row("RFC")) Then .RFC = Row.Item("RFC")
                    If Not IsDBNull(Row("NombreComercial")) Then .NombreComercial = Row.Item("NombreComercial")
                    If Not IsDBNull(Row("RazonSocial")) Then .RazonSocial = Row.Item("RazonSocial")
                    If Not IsDBNull(Row("Calle")) Then .Calle = Row.Item("Calle")
                    If Not IsDBNull(Row("NoExterior")) Then .NoExterior = Row.Item("NoExterior")
                    If Not IsDBNull(Row("NoInterior")) Then .NoInterior = Row.Item("NoInterior")
                    If Not IsDBNull(Row("Referencia")) Then .Referencia = Row.Item("Referencia")
                    If Not IsDBNull(Row("Colonia")) Then .Colonia = Row.Item("Colonia")
                    If Not IsDBNull(Row("Localidad")) Then .Localidad = Row.Item("Localidad")
                    If Not IsDBNull(Row("Municipio")) Then .Municipio = Row.Item("Municipio")
                    If Not IsDBNull(Row("Estado")) Then .Estado = Row.Item("Estado")
                    If Not IsDBNull(Row("Pais")) Then .Pais = Row.Item("Pais")
                    If Not IsDBNull(Row("CodigoPostal")) Then .CodigoPostal = Row.Item("CodigoPostal")
                    If Not IsDBNull(Row("Telefono")) Then .Telefono = Row.Item("Telefono")
                    If Not IsDBNull(Row("Fax")) Then .Fax = Row.Item("Fax")
                    If Not IsDBNull(Row("Email")) Then .Email = Row.Item("Email")
                    If Not IsDBNull(Row("Web")) Then .Web = Row.Item("Web")
                    If Not IsDBNull(Row("Observaciones")) Then .Observaciones = Row.Item("Observaciones")
                    If Not IsDBNull(Row("ClaveCliente")) Then .ClaveCliente = Row.Item("ClaveCliente")
                    If Not IsDBNull(Row("ClaveProveedor")) Then .ClaveProveedor = Row.Item("ClaveProveedor")
                    If Not IsDBNull(Row("Clave")) Then .Clave = Row.Item("Clave")
                    If Not IsDBNull(Row("Telefono2")) Then .Telefono2 = Row.Item("Telefono2")
                    If Not IsDBNull(Row("DescDepartamento")) Then .DescDepartamento = Row.Item("DescDepartamento")
                    If Not IsDBNull(Row("Departamento")) Then .Departamento = Row.Item("Departamento")
                    If Not IsDBNull(Row("DescCtaContable")) Then .DescCtaContable = Row.Item("DescCtaContable")
                    If Not IsDBNull(Row("CtaDestSAT")) Then .CtaDestSAT = Row.Item("CtaDestSAT")
                    If Not IsDBNull(Row("BancoDestNalSAT")) Then .BancoDestNalSAT = Row.Item("BancoDestNalSAT")
                    If Not IsDBNull(Row("BancoDestExtranjeroSAT")) Then .BancoDestExtranjeroSAT = Row.Item("BancoDestExtranjeroSAT")
                    If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = Row.Item("NumRegIdTrib")
                    ' ValidaCtaContable, Estatus and Cancelado are the columns that Insert and
                    ' Update send as bit values, so the entity properties they fill must accept
                    ' the stored bit content.
                    If Not IsDBNull(Row("ValidaCtaContable")) Then .ValidaCtaContable = Row.Item("ValidaCtaContable")
                    If Not IsDBNull(Row("Grupo")) Then .Grupo = Row.Item("Grupo")
                    If Not IsDBNull(Row("ValInterna")) Then .ValInterna = Row.Item("ValInterna")
                    If Not IsDBNull(Row("RegimenFiscalReceptor")) Then .RegimenFiscalReceptor = Row.Item("RegimenFiscalReceptor")
                    If Not IsDBNull(Row("Tarjeta")) Then .Tarjeta = Row.Item("Tarjeta")
                    If Not IsDBNull(Row("Estatus")) Then .Estatus = Row.Item("Estatus")
                    If Not IsDBNull(Row("MensajeAlta")) Then .MensajeAlta = Row.Item("MensajeAlta")
                    If Not IsDBNull(Row("UsrSocio")) Then .UsrSocio = Row.Item("UsrSocio")
                    If Not IsDBNull(Row("Cancelado")) Then .Cancelado = Row.Item("Cancelado")
                    If Not IsDBNull(Row("CveCtaContable")) Then .CveCtaContable = Row.Item("CveCtaContable")
                    If Not IsDBNull(Row("cxpFormaPago")) Then .cxpFormaPago = Row.Item("cxpFormaPago")
                    If Not IsDBNull(Row("CveCtaContableExtra")) Then .CveCtaContableExtra = Row.Item("CveCtaContableExtra")
                    If Not IsDBNull(Row("CveDeptoContableExtra")) Then .CveDeptoContableExtra = Row.Item("CveDeptoContableExtra")
                    If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = Row.Item("ResidenciaFiscal")
                    If Not IsDBNull(Row("UsoCFDI")) Then .UsoCFDI = Row.Item("UsoCFDI")
                    If Not IsDBNull(Row("RefCliente")) Then .RefCliente = Row.Item("RefCliente")
                    If Not IsDBNull(Row("NumCtaPago")) Then .NumCtaPago = Row.Item("NumCtaPago")
                    If Not IsDBNull(Row("CveCtaImpDerech")) Then .CveCtaImpDerech = Row.Item("CveCtaImpDerech")
                    If Not IsDBNull(Row("AgrupadorSAT")) Then .AgrupadorSAT = Row.Item("AgrupadorSAT")
                    If Not IsDBNull(Row("CtaMonedaExtran")) Then .CtaMonedaExtran = Row.Item("CtaMonedaExtran")
                    If Not IsDBNull(Row("CveFlujoPagosClientes")) Then .CveFlujoPagosClientes = Row.Item("CveFlujoPagosClientes")
                    If Not IsDBNull(Row("CveFlujoPagosProv")) Then .CveFlujoPagosProv = Row.Item("CveFlujoPagosProv")
                    If Not IsDBNull(Row("cveEjecutivo")) Then .cveEjecutivo = Row.Item("cveEjecutivo")
                    If Not IsDBNull(Row("ClaveHotel")) Then .ClaveHotel = Row.Item("ClaveHotel")
                    ' The column is named Giro but the entity property is GiroSocio. Insert and
                    ' Update apply the same renaming in the other direction, so all three places
                    ' must change together if either name changes.
                    If Not IsDBNull(Row("Giro")) Then .GiroSocio = Row.Item("Giro")
                    ' From ParentId down to IdUserBio, these are the columns that Insert and
                    ' Update send as numeric values.
                    If Not IsDBNull(Row("ParentId")) Then .ParentId = Row.Item("ParentId")
                    If Not IsDBNull(Row("IsActive")) Then .IsActive = Row.Item("IsActive")
                    If Not IsDBNull(Row("RFCType")) Then .RFCType = Row.Item("RFCType")
                    If Not IsDBNull(Row("CoreBusinessId")) Then .CoreBusinessId = Row.Item("CoreBusinessId")
                    If Not IsDBNull(Row("ExecutiveId")) Then .ExecutiveId = Row.Item("ExecutiveId")
                    If Not IsDBNull(Row("MarketSegmentId")) Then .MarketSegmentId = Row.Item("MarketSegmentId")
                    If Not IsDBNull(Row("IdPais")) Then .IdPais = Row.Item("IdPais")
                    If Not IsDBNull(Row("IdEstado")) Then .IdEstado = Row.Item("IdEstado")
                    If Not IsDBNull(Row("StatusId")) Then .StatusId = Row.Item("StatusId")
                    If Not IsDBNull(Row("DiasCredito")) Then .DiasCredito = Row.Item("DiasCredito")
                    If Not IsDBNull(Row("Origen")) Then .Origen = Row.Item("Origen")
                    If Not IsDBNull(Row("IdUserBio")) Then .IdUserBio = Row.Item("IdUserBio")
                    If Not IsDBNull(Row("ResultBio")) Then .ResultBio = Row.Item("ResultBio")
                    If Not IsDBNull(Row("PassBio")) Then .PassBio = Row.Item("PassBio")

                End With

            End If

            ' The entity is returned even when every column was DBNull, in which case it carries
            ' only default property values.
            Return obj

        Catch ex As Exception
            ' Same wrapping as the list overload. It also reports the method as "GetEntityObject",
            ' so the message does not tell which overload failed.
            Dim msg = String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "GetEntityObject", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Loads one record by its NUM_DOC. If nothing matches, it returns a new, empty
    ''' CLS_eClientInfo, not Nothing, so callers must tell "not found" apart from a real record by
    ''' checking the entity's contents, such as its Id.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_eClientInfo

        Try

            Dim sqlStatement As String
            ' The extra NUM_DOC > 0 condition means a negative Id never matches. For example, a
            ' row deleted as 15 now holds -15, and GetEntityObject(-15) still returns an empty
            ' entity because -15 fails the second condition.
            sqlStatement = "SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0"
            sqlStatement = String.Format(sqlStatement, Me.HeaderTableName, Id)

            Dim dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlStatement, Me.ConnectionString)

            Dim obj As New CLS_eClientInfo

            ' Only the first row is mapped. NUM_DOC is treated as identifying a single record.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                obj = Me.GetEntityObject(dt.Rows(0))
            End If

            ' If the query found no row, obj is still the empty entity created above.
            Return obj

        Catch ex As Exception
            Dim msg = String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "GetEntityObject", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Adds a new client record to the book and returns the integer that InsertinBook produces,
    ''' which the caller receives as the new record's id. The entity's Id is not part of the column
    ''' list, so any value already in it is ignored on insert.
    ''' </summary>
    Public Function Insert(ByVal eClientInfo As CLS_eClientInfo) As Integer

        Try

            ' A null entity is rejected before any list is built. The exception is then rewrapped
            ' as "CLS_eClientDAL.Insert: ..." by the Catch below.
            If eClientInfo Is Nothing Then Throw New Exception("No recibí el parámetro correcto.")

            Dim id As Integer

            ' Each entry pairs a column name with the entity value and a declared column type. The
            ' book function uses these entries to build the insert, so the name must match a table
            ' column and the type must suit the value.
            Dim FieldsValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            With eClientInfo
                ' The columns are listed in the same order, with the same names and types, as in
                ' Update. A column added to the table needs an entry in both lists and a matching
                ' line in the row-mapping GetEntityObject.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .NoExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .NoInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Telefono", .Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fax", .Fax, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Web", .Web, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", .ClaveProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Telefono2", .Telefono2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescDepartamento", .DescDepartamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescCtaContable", .DescCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaDestSAT", .CtaDestSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("BancoDestNalSAT", .BancoDestNalSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("BancoDestExtranjeroSAT", .BancoDestExtranjeroSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                ' ValidaCtaContable, Estatus and Cancelado are the only columns declared as bit.
                ' All others in the block above this one are declared as varchar.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValidaCtaContable", .ValidaCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Grupo", .Grupo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValInterna", .ValInterna, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", .RegimenFiscalReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tarjeta", .Tarjeta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", .Estatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MensajeAlta", .MensajeAlta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsrSocio", .UsrSocio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cancelado", .Cancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                ' From here to Giro the columns are declared nvarchar instead of varchar.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxpFormaPago", .cxpFormaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContableExtra", .CveCtaContableExtra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveDeptoContableExtra", .CveDeptoContableExtra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RefCliente", .RefCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaImpDerech", .CveCtaImpDerech, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AgrupadorSAT", .AgrupadorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaMonedaExtran", .CtaMonedaExtran, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveFlujoPagosClientes", .CveFlujoPagosClientes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveFlujoPagosProv", .CveFlujoPagosProv, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cveEjecutivo", .cveEjecutivo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveHotel", .ClaveHotel, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                ' The entity's GiroSocio value is written to the column named Giro, matching the
                ' read mapping in GetEntityObject.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Giro", .GiroSocio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                ' From ParentId through IdUserBio the values are declared numeric. ResultBio and
                ' PassBio after them go back to varchar.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ParentId", .ParentId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsActive", .IsActive, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCType", .RFCType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CoreBusinessId", .CoreBusinessId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExecutiveId", .ExecutiveId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MarketSegmentId", .MarketSegmentId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdPais", .IdPais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdEstado", .IdEstado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("StatusId", .StatusId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DiasCredito", .DiasCredito, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Origen", .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdUserBio", .IdUserBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResultBio", .ResultBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PassBio", .PassBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
            End With

            ' The third argument is passed as Nothing, here and in Update. The result of the book
            ' insert is returned unchanged.
            id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldsValues, Nothing, Me.ConnectionString)

            Return id

        Catch ex As Exception
            ' Failures from building the list or from InsertinBook reach the caller only as this
            ' rewrapped message, which is also written to the console.
            Dim msg = String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "Insert", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Writes every column of the entity back to the record whose NUM_DOC equals eClientInfo.Id and
    ''' returns the integer from UpdateinBook. The full column list is always sent, not just changed
    ''' fields, so an entity loaded through GetEntityObject should be updated in place rather than
    ''' rebuilt from a few properties.
    ''' </summary>
    Public Function Update(ByVal eClientInfo As CLS_eClientInfo) As Integer

        Try

            ' A null entity is rejected here, and the Catch below rewraps it as
            ' "CLS_eClientDAL.Update: ...".
            If eClientInfo Is Nothing Then Throw New Exception("No recibí el parámetro correcto.")

            Dim result As Integer

            Dim FieldsValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            With eClientInfo
                ' This list must stay identical to the one in Insert, entry for entry, so that a
                ' record round-trips through insert, read and update with the same column names
                ' and types.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .NoExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .NoInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Telefono", .Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fax", .Fax, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Web", .Web, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", .ClaveProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Telefono2", .Telefono2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescDepartamento", .DescDepartamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescCtaContable", .DescCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaDestSAT", .CtaDestSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("BancoDestNalSAT", .BancoDestNalSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("BancoDestExtranjeroSAT", .BancoDestExtranjeroSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValidaCtaContable", .ValidaCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Grupo", .Grupo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValInterna", .ValInterna, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", .RegimenFiscalReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Tarjeta", .Tarjeta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", .Estatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MensajeAlta", .MensajeAlta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsrSocio", .UsrSocio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cancelado", .Cancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_bit))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxpFormaPago", .cxpFormaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContableExtra", .CveCtaContableExtra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveDeptoContableExtra", .CveDeptoContableExtra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RefCliente", .RefCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaImpDerech", .CveCtaImpDerech, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AgrupadorSAT", .AgrupadorSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CtaMonedaExtran", .CtaMonedaExtran, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveFlujoPagosClientes", .CveFlujoPagosClientes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveFlujoPagosProv", .CveFlujoPagosProv, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cveEjecutivo", .cveEjecutivo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveHotel", .ClaveHotel, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                ' The Giro column is filled from GiroSocio, just as on insert.
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Giro", .GiroSocio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_nvarchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ParentId", .ParentId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsActive", .IsActive, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFCType", .RFCType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CoreBusinessId", .CoreBusinessId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExecutiveId", .ExecutiveId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MarketSegmentId", .MarketSegmentId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdPais", .IdPais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdEstado", .IdEstado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("StatusId", .StatusId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DiasCredito", .DiasCredito, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Origen", .Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdUserBio", .IdUserBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_numeric))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResultBio", .ResultBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
                FieldsValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PassBio", .PassBio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.type_varchar))
            End With

            ' eClientInfo.Id selects the record. An entity that came back empty from
            ' GetEntityObject(Id) carries whatever Id a fresh CLS_eClientInfo holds, and the
            ' update uses that value.
            result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldsValues, Nothing, eClientInfo.Id, Me.ConnectionString)

            Return result

        Catch ex As Exception
            ' The wrapped message names Update and is printed to the console before being thrown.
            Dim msg = String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "Update", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Soft-deletes a record by flipping the sign of its NUM_DOC and returns how many rows changed.
    ''' There is no Try block here, so database errors reach the caller as the original exception
    ''' instead of the "CLS_eClientDAL.Method: ..." form the other methods use.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer

        Dim sqlStatement As String
        ' Negating NUM_DOC hides the row from both reads, which require NUM_DOC > 0. @@RowCount
        ' returns the number of rows the UPDATE touched. For example, Delete(15) turns 15 into -15
        ' and returns 1, and a second Delete(15) matches nothing and returns 0. Delete(-15)
        ' matches the hidden row and flips it back to 15.
        sqlStatement = "UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount "
        sqlStatement = String.Format(sqlStatement, Me.HeaderTableName, Id)

        ' ExecuteScalar yields the single @@RowCount value, which is converted to Integer on
        ' return.
        Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sqlStatement, Me.ConnectionString)

    End Function

    ''' <summary>
    ''' Runs the given creation script only when no stored procedure named SPName is found, so
    ''' repeated calls do not recreate an existing procedure. SP_SQL must be a complete statement
    ''' that the connection can execute as-is.
    ''' </summary>
    Public Sub VerifyDefaultFuction(ByVal SPName As String, ByVal SP_SQL As String)

        Try

            ' The existence check is given only the procedure name and not this instance's
            ' ConnectionString. The creation script, however, runs against ConnectionString.
            If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(SPName) Then
                ' Failures come back only as the wrapped exception below, which, unlike the other
                ' methods, is not written to the console.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SP_SQL, Me.ConnectionString)
            End If

        Catch ex As Exception
            ' Builds the same "CLS_eClientDAL.Method: message" text as the other methods.
            Throw New Exception(String.Format("{0}.{1}: {2}", "CLS_eClientDAL", "VerifyDefaultFuction", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Returns the DBPASS value captured in the constructor. It is an empty string when the global
    ''' configuration was missing at construction.
    ''' </summary>
    Public Function returnDBPASS() As String

        Return DBPASS

    End Function

#End Region

End Class
End Namespace
