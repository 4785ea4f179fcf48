' Business-layer front for the eClient book. It passes load, save and delete calls to a
' CLS_eClientDAL instance created in the constructor, and most of these calls wrap failures in
' exceptions whose message starts with the failing method's name. It also builds the eBOOK
' definition of the book from a field template parsed out of comma-separated definition strings.
' Finally, it installs SQL objects (a trigger, stored procedures and a function) from resource
' scripts, after replacing placeholders with header table names looked up through CLS_Book.
' ConnectionString only forwards to the data layer, and the install methods execute against it, so
' set it before calling them.
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA

Namespace BussinesLayer
    Public Class CLS_eClientBAL

        ''' <summary>
        ''' Created once in the constructor and shared by every method, including the
        ''' ConnectionString property, which has no storage of its own.
        ''' </summary>
        Private eClientDAL As CLS_eClientDAL
        ''' <summary>
        ''' Serves as the book name, the header table name and the template name in
        ''' GetBookStructure, so changing it renames all three.
        ''' </summary>
        Public Const BookName As String = "eClient"
        ''' <summary>
        ''' Stamped on the template built in GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.1"

        ''' <summary>
        ''' Reads and writes the data layer's value directly, so the BAL and DAL always see the same
        ''' connection string.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return eClientDAL.ConnectionString
            End Get
            Set(value As String)
                eClientDAL.ConnectionString = value
            End Set
        End Property

        Public Sub New()
            eClientDAL = New CLS_eClientDAL
        End Sub

        ''' <summary>
        ''' Any exception from the data layer is written to the console and replaced by a new
        ''' exception whose message is prefixed with this method's name. The original exception is
        ''' not attached as an inner exception.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_eClientInfo
            Try
                Return eClientDAL.GetEntityObject(Id)

            Catch ex As Exception
                Dim ErrMsg As String
                ErrMsg = String.Format("CLS_eClientBAL.GetEntityObject : {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the id of the saved record, or 0 when an update touches no rows. For example, Id
        ''' 0 means a new record and the value returned by Insert is passed back; Id 7 with Update
        ''' reporting 1 row returns 7; Id 7 with Update reporting 0 rows returns 0.
        ''' </summary>
        Public Function Save(ByVal eClientInfo As CLS_eClientInfo) As Integer
            Dim CurrentId As Integer = 0
            Try
                If Not eClientInfo Is Nothing Then
                    If eClientInfo.Id = 0 Then
                        CurrentId = eClientDAL.Insert(eClientInfo)
                    Else
                        ' The update count only selects between the caller's own Id and 0; the
                        ' count itself is never returned.
                        CurrentId = If(eClientDAL.Update(eClientInfo) > 0, eClientInfo.Id, 0)
                    End If
                    Return CurrentId
                Else
                    ' Thrown inside the Try, so the caller receives it prefixed as
                    ' "CLS_eClientBAL.Save: No recibí el parámetro correcto...".
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                Dim ErrMsg As String
                ErrMsg = String.Format("CLS_eClientBAL.Save: {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other data calls, exceptions here are not caught or prefixed; they reach the
        ''' caller as the data layer raised them.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return eClientDAL.Delete(Id)
        End Function

        Public Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            ' Each string describes one field. After String.Format and the split below, its
            ' comma-separated positions are read in this order: 0 X, 1 Y, 2 field name, 3
            ' description, 4 type, 5 letter, 6 width, 7 length, 8 mandatory, 9 base field, 10
            ' hide, 11 multiline, 12 read-only, 13 email, 14 default, 15 documentation, 16
            ' section. The header comment lists stored table columns in a different order; the
            ' loop follows the order given here.
            Dim FieldsDefinition As List(Of String) = New List(Of String)
            'Aquí la Estructura original del Book proveniente de la tabla BOO_BOOKFIELD
            'Id¦BookId¦Fieldname¦FieldCaption¦FieldType¦Catalog¦Width¦Length¦Mandatory¦BaseField¦Hide¦MultiLine¦ReadOnly¦prefix¦sufix¦DefaultValue¦SectionType¦ActualizaCheka
            'Aquí asegúrate de Definir ¡TODOS! los campos que corresponden al Template
            FieldsDefinition.Add(String.Format("{0},{1},{2},RFC,Texto,,{3},{4},Si,1,No,No,No,No,,Rfc de la compania,E", 0, 26, "RFC", 200, 20))
            FieldsDefinition.Add(String.Format("{0},{1},{2},NombreComercial,Texto,,{3},{4},Si,0,No,No,No,No,,Nombre Comercial de la compania,E", 0, 63, "NombreComercial", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},RazonSocial,Texto,,{3},{4},Si,2,No,No,No,No,,Razon Social de la compania,E", 0, 42, "RazonSocial", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Calle,Texto,,{3},{4},No,0,No,No,No,No,,Calle,E", 0, 231, "Calle", 200, 500))
            FieldsDefinition.Add(String.Format("{0},{1},{2},NoExterior,Texto,,{3},{4},No,0,No,No,No,No,,Numero Exterior,E", 0, 256, "NoExterior", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},NoInterior,Texto,,{3},{4},No,0,No,No,No,No,,Numero Interior,E", 0, 274, "NoInterior", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Referencia,Texto,,{3},{4},No,0,Si,No,No,No,,Referencia,E", 0, 120, "Referencia", 400, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Colonia,Texto,,{3},{4},No,0,No,No,No,No,,Colonia,E", 0, 210, "Colonia", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Localidad,Texto,,{3},{4},No,0,Si,No,No,No,,Localidad,E", 0, 160, "Localidad", 400, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Municipio,Texto,,{3},{4},No,0,No,No,No,No,,Municipio,E", 0, 147, "Municipio", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Estado,Texto,,{3},{4},No,0,No,No,No,No,,Estado,E", 0, 168, "Estado", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Pais,Texto,,{3},{4},No,0,No,No,No,No,,Pais,E", 0, 189, "Pais", 200, 300))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CodigoPostal,Texto,,{3},{4},No,0,No,No,No,No,,Codigo Postal,E", 0, 126, "CodigoPostal", 200, 100))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Telefono,Texto,,{3},{4},No,0,No,No,No,No,,Telefono,E", 0, 105, "Telefono", 200, 100))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Fax,Texto,,{3},{4},No,0,Si,No,No,No,,Fax,E", 0, 280, "Fax", 400, 100))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Email,Texto,,{3},{4},Si,0,No,No,No,Si,,Email,E", 0, 84, "Email", 200, 500))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Web,Texto,,{3},{4},No,0,Si,No,No,No,,Web,E", 0, 320, "Web", 400, 255))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Observaciones,Texto,,{3},{4},No,0,Si,No,No,No,,Observaciones,E", 0, 340, "Observaciones", 400, 250))
            FieldsDefinition.Add(String.Format("{0},{1},{2},ClaveCliente,Texto,,{3},{4},No,0,Si,No,No,No,,Nombre Comercial de la compania,E", 0, 360, "ClaveCliente", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},ClaveProveedor,Texto,,{3},{4},No,0,Si,No,No,No,,Nombre Comercial de la compania,E", 0, 380, "ClaveProveedor", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Clave,Texto,,{3},{4},No,0,Si,No,No,No,,clave de la empresa.,E", 0, 400, "Clave", 400, 4))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Telefono2,Texto,,{3},{4},No,0,Si,No,No,No,,Segundo Telefono de la empresa.,E", 0, 420, "Telefono2", 400, 100))
            FieldsDefinition.Add(String.Format("{0},{1},{2},DescDepartamento,Texto,,{3},{4},No,0,Si,No,No,No,,,E", 0, 440, "DescDepartamento", 400, 255))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Departamento,Texto,,{3},{4},No,0,Si,No,No,No,,,E", 0, 460, "Departamento", 400, 255))

            ' Entries from here on use X 440 with Y stepping by 20, while the earlier block uses X
            ' 0 with assorted Y values.
            FieldsDefinition.Add(String.Format("{0},{1},{2},DescCtaContable,Texto,,{3},{4},No,0,Si,No,No,No,,,E", 440, 0, "DescCtaContable", 400, 255))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CuentaBancariaDestino,Texto,,{3},{4},No,0,Si,No,No,No,,Cuenta Bancaria Destino SAT2015,E", 440, 20, "CtaDestSAT", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},BancoSATDestino,Texto,,{3},{4},No,0,Si,No,No,No,,Banco SAT Destino,E", 440, 40, "BancoDestNalSAT", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},BancoDestinoExtranjero,Texto,,{3},{4},No,0,Si,No,No,No,,Banco Destino Extranjero SAT2015,E", 440, 60, "BancoDestExtranjeroSAT", 400, 150))
            FieldsDefinition.Add(String.Format("{0},{1},{2},NumRegIdTrib,Texto,,{3},{4},Si,0,Si,No,No,No,,NumRegIdTrib,E", 440, 80, "NumRegIdTrib", 400, 100))
            ' A SINO field with default value "1". A comma inside any description or documentation
            ' text would shift every later position in the split, so these texts must stay
            ' comma-free.
            FieldsDefinition.Add(String.Format("{0},{1},{2},Valida Cuenta Contable,SINO,,{3},{4},No,0,Si,No,No,No,1,Campo para indicar si se valida cuenta contable,E", 440, 100, "ValidaCtaContable", 150, 10))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Grupo,Texto,,{3},{4},No,0,Si,No,No,No,,,E", 440, 120, "Grupo", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},ValInterna,Texto,,{3},{4},No,0,Si,No,No,No,,,E", 440, 140, "ValInterna", 400, 100))

            FieldsDefinition.Add(String.Format("{0},{1},{2},Regimen Fiscal,Texto,,{3},{4},No,0,No,No,No,No,,Regimen Fiscal,E", 0, 357, "RegimenFiscalReceptor", 200, 100))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Tarjeta,Texto,,{3},{4},Si,0,No,No,No,No,,,E", 0, 5, "Tarjeta", 200, 50))
            ' Position 12 is empty here, which the loop turns into Read_Only 0 because only "Si"
            ' yields 1. The default value is the text "False".
            FieldsDefinition.Add(String.Format("{0},{1},{2},Estatus,SINO,,{3},{4},No,0,No,No,,No,False,,E", 0, 404, "Estatus", 20, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Mensaje Alta,Texto,,{3},{4},No,0,No,No,Si,No,,,E", 0, 441, "MensajeAlta", 200, 200))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Usuario,Texto,,{3},{4},No,0,No,No,Si,No,,,E", 0, 467, "UsrSocio", 200, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Cancelado,SINO,,{3},{4},No,0,No,No,,No,False,,E", 0, 420, "Cancelado", 20, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CuentaContable,Clave,,{3},{4},No,0,No,No,Si,No,,CveCtaContable del producto para Catalogo de Cuentas SINF cxc,E", 0, 383, "CveCtaContable", 200, 50))

            FieldsDefinition.Add(String.Format("{0},{1},{2},cxpFormaDePago,Clave,,{3},{4},No,0,Si,No,No,No,,Forma de Pago hacia el Proveedor SINF cxp,E", 440, 300, "cxpFormaPago", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CuentaContableExtra,Clave,,{3},{4},No,0,Si,No,No,No,,CveCtaContableExtra del cliente/proveedor para Catalogo de Cuentas SINF CxC/CxP,E", 440, 320, "CveCtaContableExtra", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},DeptoContableExtra,Clave,,{3},{4},No,0,Si,No,No,No,,CveDeptoContableExtra del cliente/proveedor para Catalogo de Cuentas SINF CxC/CxP,E", 440, 340, "CveDeptoContableExtra", 400, 50))
            'ResidenciaFiscal
            FieldsDefinition.Add(String.Format("{0},{1},{2},ResidenciaFiscal,Clave,,{3},{4},Si,0,Si,No,No,No,,ResidenciaFiscal,E", 440, 360, "ResidenciaFiscal", 400, 50))

            FieldsDefinition.Add(String.Format("{0},{1},{2},UsoCFDI,Clave,,{3},{4},No,0,No,No,No,No,,UsoCFDI,E", 0, 336, "UsoCFDI", 200, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CampoRefCliente,Clave,,{3},{4},No,0,Si,No,No,No,,Campo RefCliente,E", 440, 400, "RefCliente", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},NumeroCtaPago,Clave,,{3},{4},No,0,Si,No,No,No,,Numero de cuenta default que usa el cliente para pagar,E", 440, 420, "NumCtaPago", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CveCtaImpDerecho,Clave,,{3},{4},No,0,Si,No,No,No,,,E", 440, 440, "CveCtaImpDerech", 400, 50))
            ' A third block at X 880 begins here, again stepping Y by 20.
            FieldsDefinition.Add(String.Format("{0},{1},{2},AgrupadorSAT,Clave,,{3},{4},No,0,Si,No,No,No,,Código agrupador del SAT,E", 880, 0, "AgrupadorSAT", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CuentaMonedaExtranjera,Clave,,{3},{4},No,0,Si,No,No,No,,CuentaMonedaExtranjera,E", 880, 20, "CtaMonedaExtran", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CveFlujoPagosClientes,Clave,,{3},{4},No,0,Si,No,No,No,,Cve Flujo Pagos Clientes,E", 880, 40, "CveFlujoPagosClientes", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},CveFlujoPagosProveedores,Clave,,{3},{4},No,0,Si,No,No,No,,Cve Flujo Pagos Proveedores,E", 880, 60, "CveFlujoPagosProv", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},EjecutivodeVentas,Clave,,{3},{4},No,0,Si,No,No,No,,,E", 880, 80, "cveEjecutivo", 400, 50))

            FieldsDefinition.Add(String.Format("{0},{1},{2},Clave Hotel,Clave,,{3},{4},Si,0,Si,No,No,No,,,E", 0, 294, "ClaveHotel", 200, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Giro,Clave,,{3},{4},No,0,No,No,No,No,,,E", 0, 320, "Giro", 200, 50))


            'Campos nuevos para busisness partner
            FieldsDefinition.Add(String.Format("{0},{1},{2},EmpresaPadre,Numero,C,{3},{4},No,0,Si,No,No,No,0,Id de la empresa padre de esta empresa,E", 880, 140, "ParentId", 400, 50))
            ' For Numero fields, position 5 carries a letter that the loop copies into Letter.
            ' Letters repeat across fields: C is used by EmpresaPadre and Estado, and K by Origen
            ' and Id usuario BIONE.
            FieldsDefinition.Add(String.Format("{0},{1},{2},Activo,Numero,D,{3},{4},No,0,Si,No,No,No,1,Indica si la empresa está activa o no,E", 880, 160, "IsActive", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Tipo,Numero,E,{3},{4},No,0,Si,No,No,No,0,En este campo se guarda si la empresa es nacional o extranjera 0-Nacional 1-Extranjera,E", 880, 180, "RFCType", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Giro,Numero,F,{3},{4},No,0,Si,No,No,No,0,En este campo se guarda el id del giro correspondiente a esta empresa,E", 880, 200, "CoreBusinessId", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Ejecutivo,Numero,G,{3},{4},No,0,Si,No,No,No,0,En este campo se guarda el id del ejecutivo que atiende a este cliente,E", 880, 220, "ExecutiveId", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},SegmentoMercado,Numero,H,{3},{4},No,0,Si,No,No,No,0,En este campo se guarda el id del segmento de mercado a utilizar,E", 880, 240, "MarketSegmentId", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Pais,Numero,B,{3},{4},No,0,Si,No,No,No,,Pais en donde esta el domicilio Fiscal,E", 880, 260, "IdPais", 400, 50))
            'Origen del cliente
            FieldsDefinition.Add(String.Format("{0},{1},{2},Origen,Numero,K,{3},{4},No,0,No,No,Si,No,0,,E", 0, 483, "Origen", 200, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Estado,Numero,C,{3},{4},No,0,Si,No,No,No,,Estado del domicilio fiscal de la empresa,E", 880, 300, "IdEstado", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Estatus,Numero,I,{3},{4},No,0,Si,No,No,No,,Campo que sirve para indicar el estatus del cliente,E", 880, 320, "StatusId", 400, 50))

            FieldsDefinition.Add(String.Format("{0},{1},{2},DiasCredito,Numero,J,{3},{4},No,0,Si,No,No,No,,Dias de credito para el cliente,E", 880, 340, "DiasCredito", 400, 50))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Id usuario BIONE,Numero,K,{3},{4},No,0,No,No,No,No,0,Id usuario BIONE,E", 880, 360, "IdUserBio", 400, 30))


            ' This Texto field carries letter L in position 5, but the loop reads the letter only
            ' for the Numero type, so it is ignored here.
            FieldsDefinition.Add(String.Format("{0},{1},{2},Respuesta BIONE,Texto,L,{3},{4},No,0,No,No,No,No,,Respuesta BIONE,E", 880, 380, "ResultBio", 400, 250))
            FieldsDefinition.Add(String.Format("{0},{1},{2},Password BIONE,Texto,L,{3},{4},No,0,No,No,No,No,,Password BIONE,E", 880, 400, "PassBio", 400, 250))

            Dim TempFields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim TabIndex As Double = 0
            For Each Field As String In FieldsDefinition
                Dim FieldInfo As New eBook.BusinessLayer.CLS_Template_Fields

                ' Worked example with the RFC entry: formatting gives
                ' "0,26,RFC,RFC,Texto,,200,20,Si,1,No,No,No,No,,Rfc de la compania,E". The loop
                ' reads X 0, Y 26, name and description RFC, type TEXTO, width 200, length 20,
                ' mandatory 1, base field "1", hide/multiline/read-only/email 0, empty default and
                ' section E.
                Dim FieldValues() As String = Field.Split(","c)

                FieldInfo.Coord_X = FieldValues(0)
                FieldInfo.Coord_Y = FieldValues(1)
                FieldInfo.FieldName = FieldValues(2)
                FieldInfo.Description = FieldValues(3)
                FieldInfo.TabIndex = TabIndex

                'Content Type
                Select Case FieldValues(4)
                    ' Each type word maps to its upper-case form. A word not listed leaves
                    ' FieldType unset; every definition above uses Texto, Clave, Numero or SINO.
                    Case "Texto"
                        FieldInfo.FieldType = "TEXTO"
                    Case "Clave"
                        FieldInfo.FieldType = "CLAVE"
                    Case "Numero"
                        FieldInfo.FieldType = "NUMERO"
                        FieldInfo.Letter = FieldValues(5)
                    Case "Fecha"
                        FieldInfo.FieldType = "FECHA"
                    Case "Archivo"
                        FieldInfo.FieldType = "ARCHIVO"
                    Case "SINO"
                        FieldInfo.FieldType = "SINO"
                End Select

                FieldInfo.Width = FieldValues(6)
                ' A length of "0" leaves Length at whatever CLS_Template_Fields starts with,
                ' instead of assigning it.
                If FieldValues(7) <> "0" Then
                    FieldInfo.Length = FieldValues(7)
                End If
                ' Only the exact text "Si" counts as true; "No", an empty position or any other
                ' text gives 0. The same rule applies to the hide, multiline, read-only and email
                ' flags below.
                FieldInfo.isMandatory = If(FieldValues(8) = "Si", 1, 0)
                ' "0" means the field is not a base field. In the definitions above, RFC carries
                ' "1" and RazonSocial carries "2".
                If FieldValues(9) <> "0" Then
                    FieldInfo.BaseField = FieldValues(9)
                End If
                FieldInfo.Hide = If(FieldValues(10) = "Si", 1, 0)
                FieldInfo.MultiLine = If(FieldValues(11) = "Si", 1, 0)
                FieldInfo.Read_Only = If(FieldValues(12) = "Si", 1, 0)

                FieldInfo.IsEmail = If(FieldValues(13) = "Si", 1, 0)

                FieldInfo.DefaultValue = FieldValues(14)
                ' Sections E and D both also set ActualizaChecka. Any other value leaves both
                ' SectionType and ActualizaChecka unset. Every definition above uses E.
                If FieldValues(16) = "E" Then
                    FieldInfo.SectionType = "E"c
                    FieldInfo.ActualizaChecka = True
                ElseIf FieldValues(16) = "D" Then
                    FieldInfo.SectionType = "D"c
                    FieldInfo.ActualizaChecka = True
                End If
                FieldInfo.Documentation = FieldValues(15)
                TempFields.Add(FieldInfo)
            Next
            Return TempFields
        End Function
        ''' <summary>
        ''' Builds the book, its template and the surrounding structure, all tied to the given
        ''' assembly name. On success the returned structure is never Nothing, because any failure
        ''' leaves through the Catch.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Dim [Structure] As eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try

                'Definición de las propiedades del libro
                Dim TheBook As New eBook.EntityObjects.CLS_BookInfo
                TheBook.Description = "Clientes"
                TheBook.Name = BookName
                ' The header table name is just the book name, so with the current constant it is
                ' "eClient".
                TheBook.HeaderTableName = String.Format("{0}", BookName)
                TheBook.IsForModule = True
                TheBook.ModuleName = AssemblyName


                'Definición del template para el libro 
                Dim TheTemplate As New eBook.BusinessLayer.CLS_Template(BookName)
                TheTemplate.Description = "Clientes"
                ' The field collection is rebuilt from the definition strings on every call.
                TheTemplate.Fields = GetTemplateFieldCollection()
                TheTemplate.Version = TemplateVersion

                'Definición de la estructura
                [Structure] = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, TheBook, "Book para el registro de la clase eClient", TheTemplate)
            Catch ex As Exception
                ' Unlike the other handlers, this one keeps the original exception as the inner
                ' exception.
                Throw New Exception(String.Format("CLS_eClientBAL.GetBookStructure : {0}", ex.Message), ex)
            End Try
            Return [Structure]

        End Function

        ''' <summary>
        ''' Creates or updates the tr_altaSocio trigger from the TR_SOCIO resource. The script's
        ''' "dbenc113" placeholder is replaced with the header table of the TarjetasDineroElectr
        ''' book, and "[dbPCICLDE]" with the bracketed value from eClientDAL.returnDBPASS.
        ''' </summary>
        Public Sub VerifyTrigger()
            Try
                Dim bwork As New eBOOK.BusinessLayer.CLS_Book()
                Dim TableName As String = "TarjetasDineroElectr"
                Dim Table As String = bwork.GetBook(TableName).HeaderTableName

                Dim PCICLDE As String = eClientDAL.returnDBPASS()

                ' Existence is checked here through SqlHelper.StoreProcedureExists, while
                ' VerifyDefaultStored uses VerifyIfStoredExists. The script itself runs against
                ' ConnectionString.
                If Not DataAccess.SqlHelper.StoreProcedureExists("tr_altaSocio") Then
                    DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.TR_SOCIO.Replace("dbenc113", String.Format("{0}", Table)).Replace("[dbPCICLDE]", String.Format("[{0}]", PCICLDE)), ConnectionString)
                Else
                    ' Rewriting CREATE TRIGGER to ALTER TRIGGER lets the same script update a
                    ' trigger that already exists instead of creating it a second time. The two
                    ' Replace calls run in a different order than in the other branch, but they
                    ' target different placeholders.
                    DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.TR_SOCIO.Replace("CREATE TRIGGER", "ALTER TRIGGER").Replace("[dbPCICLDE]", String.Format("[{0}]", PCICLDE)).Replace("dbenc113", String.Format("{0}", Table)), ConnectionString)
                End If

            Catch ex As Exception
                ' The wrapping keeps only the message text, prefixed with the method name.
                Throw New Exception(String.Format("CLS_eClientBAL.VerifyTrigger: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Creates or updates four stored procedures from resource scripts, using CREATE for absent
        ''' ones and ALTER for present ones. There is no Try here, so any exception from GetBook,
        ''' the existence checks or the scripts reaches the caller unchanged.
        ''' </summary>
        Public Sub VerifyDefaultStored()
            Dim bwork As New eBOOK.BusinessLayer.CLS_Book()

            Dim TableName As String = "TarjetasDineroElectr"
            Dim Table As String = bwork.GetBook(TableName).HeaderTableName
            Dim TableName2 As String = "dbConf_Capturas"
            ' Table2 through Table5 are used only to fill placeholders in sp_CargoCreditoSocio.
            ' Even so, all five books are looked up before any script runs.
            Dim Table2 As String = bwork.GetBook(TableName2).HeaderTableName
            Dim TableName3 As String = "iMatriculaConfig"
            Dim Table3 As String = bwork.GetBook(TableName3).HeaderTableName
            Dim TableName4 As String = "Ticket"
            Dim Table4 As String = bwork.GetBook(TableName4).HeaderTableName
            Dim TableName5 As String = "PuntosDeVenta"
            Dim Table5 As String = bwork.GetBook(TableName5).HeaderTableName
            ' Only SP_AltaSocio receives this value; the other scripts have no "[dbPCICLDE]"
            ' replacement.
            Dim PCICLDE As String = eClientDAL.returnDBPASS()

            ' The first script fills the "dbenc113" and "[dbPCICLDE]" placeholders.
            If VerifyIfStoredExists("SP_AltaSocio") = False Then
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.SP_AltaSocio.Replace("dbenc113", String.Format("{0}", Table)).Replace("[dbPCICLDE]", String.Format("[{0}]", PCICLDE)), ConnectionString)
            Else
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.SP_AltaSocio.Replace("CREATE PROCEDURE", "ALTER PROCEDURE").Replace("dbenc113", String.Format("{0}", Table)).Replace("[dbPCICLDE]", String.Format("[{0}]", PCICLDE)), ConnectionString)
            End If

            If VerifyIfStoredExists("sp_CargoCreditoSocio") = False Then
                ' Five placeholders are replaced, each with the header table of a different book.
                ' The CREATE and ALTER branches apply the same replacements.
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.sp_CargoCreditoSocio.Replace("dbenc113", String.Format("{0}", Table)).Replace("dbenc30", String.Format("{0}", Table2)).Replace("dbenc25", String.Format("{0}", Table3)).Replace("dbenc20448", String.Format("{0}", Table4)).Replace("dbenc273", String.Format("{0}", Table5)), ConnectionString)
            Else
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.sp_CargoCreditoSocio.Replace("CREATE PROCEDURE", "ALTER PROCEDURE").Replace("dbenc113", String.Format("{0}", Table)).Replace("dbenc30", String.Format("{0}", Table2)).Replace("dbenc25", String.Format("{0}", Table3)).Replace("dbenc20448", String.Format("{0}", Table4)).Replace("dbenc273", String.Format("{0}", Table5)), ConnectionString)
            End If

            If VerifyIfStoredExists("usp_CARGOSOCIO") = False Then
                ' This script and usp_CREDITOSOCIO below run as stored in resources, with no
                ' placeholder replaced; only the CREATE-to-ALTER rewrite differs between their
                ' branches.
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_CARGOSOCIO, ConnectionString)
            Else
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_CARGOSOCIO.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString)
            End If

            If VerifyIfStoredExists("usp_CREDITOSOCIO") = False Then
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_CREDITOSOCIO, ConnectionString)
            Else
                DataAccess.SqlHelper.ExecuteNonQuery(My.Resources.usp_CREDITOSOCIO.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString)
            End If

        End Sub

        ''' <summary>
        ''' Delegates entirely to the data layer, passing the function name and its resource script.
        ''' </summary>
        Public Sub VerifyDefaultFuction()
            eClientDAL.VerifyDefaultFuction("fnt_SALDO_DineroElectronico", My.Resources.fnt_SALDO_DineroElectronico)
        End Sub

        ''' <summary>
        ''' Runs a batch that selects 1 when any sysobjects row has the given name and 0 otherwise.
        ''' Because it matches on name only, a table, trigger or function with that name also counts
        ''' as existing.
        ''' </summary>
        Private Function VerifyIfStoredExists(ByVal StoredName As String) As Boolean
            Try
                Dim txtquery As New System.Text.StringBuilder
                ' Single quotes are doubled before the name is embedded, so a name like a'b
                ' becomes 'a''b' in the query text.
                txtquery.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + Replace(StoredName, "'", "''") + "') BEGIN")
                txtquery.AppendLine("SELECT 1")
                txtquery.AppendLine("END")
                txtquery.AppendLine("ELSE BEGIN")
                txtquery.AppendLine("SELECT 0")
                txtquery.AppendLine("END")
                ' The scalar 1 converts to True and 0 to False.
                Return Convert.ToBoolean(DataAccess.SqlHelper.ExecuteScalar(txtquery.ToString, ConnectionString))
            Catch ex As Exception
                ' Only the message survives; the exception type and stack trace of the original
                ' are not kept.
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class
End Namespace
