Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.CORE

Imports LORVAVEX.MINETRA.CoreFoundation.ErrorLogs.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
''' <summary>
''' Business logic for the electronic-money settings, which are kept as one record in a storage book
''' named by BookName. GetEntityObject reads that record through CLS_ConfigDineroElectronicoDAL.
''' Save reads it first, then inserts it if none exists or updates it if one does.
''' CreateDineroElectronicoBook passes the template from GetBookStructure to CLS_Book, and
''' ExistDineroElectronico asks CLS_Book whether that book exists. cargaDatosConexionIniales
''' supplies default connection values, and ValidaConexionDineroElectronico tests them through
''' SqlHelper.
''' </summary>
Public Class CLS_ConfigDineroElectronicoBAL

    ''' <summary>
    ''' Must equal the book name used by CLS_ConfigDineroElectronicoDAL, or the existence check
    ''' and the create step target another book.
    ''' </summary>
    Public Const BookName As String = "DineroElectronicoConfig"

    Public Shared Function GetEntityObject() As CLS_ConfigDineroElectronicoInfo
        ' Shared, so Save calls it without an instance. A Nothing result is the signal Save uses
        ' to choose insert over update.
        Return CLS_ConfigDineroElectronicoDAL.GetEntityObject()
    End Function
    ''' <summary>
    ''' Adds the record the first time and overwrites folio 1 afterwards. A Nothing argument and
    ''' any storage error both surface as an exception prefixed with
    ''' "CLS_DineroElectronicoBAL.Save: ".
    ''' </summary>
    Public Function Save(DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Integer
        Try
            If DineroElectronicoInfo IsNot Nothing Then
                ' Each save reads the stored record first. With no record yet the DAL insert runs;
                ' otherwise the update runs.
                If GetEntityObject() Is Nothing Then
                    Return CLS_ConfigDineroElectronicoDAL.Insert(DineroElectronicoInfo)
                Else
                    Return CLS_ConfigDineroElectronicoDAL.Update(DineroElectronicoInfo)
                End If
            Else
                ' This throw lands in the Catch below, so the caller sees it with the prefix.
                Throw New Exception("No recibí los parámetros completos para poder realizar la operación.")
            End If
        Catch ex As Exception
            ' The new exception carries only the message text. The original exception's type and
            ' stack trace are not attached as InnerException.
            Dim msg As String = String.Format("CLS_DineroElectronicoBAL.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Tells only whether the book exists. Whether settings were stored is known from
    ''' GetEntityObject returning something other than Nothing.
    ''' </summary>
    Public Function ExistDineroElectronico() As Boolean
        Dim eb As New CLS_Book()
        ' The check goes by the book name alone and looks at no stored values.
        Return eb.ChkifBookExists(BookName)
    End Function

    Public Function LoadDineroElectronicoConfig() As CLS_ConfigDineroElectronicoInfo
        ' Same result as GetEntityObject, including Nothing when no record is stored.
        Return GetEntityObject()
    End Function

    Public Function cargaDatosConexionIniales() As CLS_ConfigDineroElectronicoInfo
        ' A fresh object is built on each call, and nothing is read from or written to the book.
        ' These values persist only if the caller passes them to Save.
        Dim DineroElectronicoInfo As New CLS_ConfigDineroElectronicoInfo

        ' AppSettings returns Nothing for a missing key, which leaves serverName Nothing. The
        ' other three values are fixed literals.
        DineroElectronicoInfo.serverName = System.Configuration.ConfigurationManager.AppSettings("DineroElectronicoServer")
        DineroElectronicoInfo.BddName = "dbDineroElectronicOeMinetra"
        DineroElectronicoInfo.UserName = "<db-user>"
        DineroElectronicoInfo.Password = "<password>"

        Return DineroElectronicoInfo
    End Function
    ''' <summary>
    ''' Never throws. A Nothing argument or any error during the check returns False, the same
    ''' as a failed connection.
    ''' </summary>
    Public Function ValidaConexionDineroElectronico(DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Boolean
        Try
            If DineroElectronicoInfo IsNot Nothing Then
                ' Only the Boolean from SqlHelper is used, so the reason a connection failed is
                ' not passed on.
                If Not SqlHelper.VerifyDatabaseConnection(DineroElectronicoInfo.serverName, DineroElectronicoInfo.UserName, DineroElectronicoInfo.Password, DineroElectronicoInfo.BddName) Then
                    Return False
                End If

                Return True
            Else
                ' Caught a few lines down and turned into False, so callers cannot tell a missing
                ' argument from an unreachable server.
                Throw New Exception("No recibi objeto DineroElectronicoInfo")
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Function dtBancoDeposito(DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As DataTable

        ' The settings object goes straight to the DAL; no check for Nothing happens at this
        ' layer.
        Return CLS_ConfigDineroElectronicoDAL.dtBancoDeposito(DineroElectronicoInfo)
    End Function
    Public Function dtTipoDeMoviento()
        ' The declaration has no As clause, so its return type is Object and callers must cast the
        ' result to use it as a table.
        Return CLS_ConfigDineroElectronicoDAL.dtTipoDeMoviento()
    End Function
    Public Sub CreateDineroElectronicoBook()
        Dim eb As New CLS_Book()
        ' The assembly name under which the book structure is registered.
        Dim AssemblyName = "DINERONET"

        ' The structure is built first, so if GetBookStructure throws, CreateBook is never
        ' reached. Nothing here checks ExistDineroElectronico before creating.
        eb.CreateBook(GetBookStructure(AssemblyName))
    End Sub


    ''' <summary>
    ''' Builds the storage template: the book header plus one field per setting.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Assigned only at the end of the Try. Any earlier failure throws, so the Return below
        ' runs only with a complete structure.
        Dim bookStructure As CLS_BookStructure

        Try
            Dim TemplateDescription As String
            TemplateDescription = "Book para almacenar la configuración Dinero Electrónico."

            'Define book info
            Dim bookInfo As New CLS_BookInfo()
            ' The folio starts at 1, the only folio the read and update calls use.
            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            ' The current login is recorded as the last user. A failure while reading it is
            ' wrapped by the Catch below, like any other error.
            bookInfo.LastUser = gUsuario.Login
            bookInfo.Name = BookName
            bookInfo.Description = "Book configuración Dinero Electrónico"
            bookInfo.Status = CLS_BookInfo.eStatus.Open

            Dim TemplateFields As New CLS_Template_Field_Collection

            Dim Temp As New CLS_Template_Fields
            Temp = New CLS_Template_Fields()
            With Temp
                ' BaseField is set to 0, 1 and 2 on the first three fields only. The last three
                ' keep whatever default CLS_Template_Fields gives.
                .BaseField = 0
                .Coord_X = 5
                ' Fields are stacked 20 units apart, from Y 25 to Y 125.
                .Coord_Y = 25
                .Description = "ServerName"
                .Documentation = "Campo en el cual se almacena...."
                ' Each FieldName must match a key in GetHashtable and All_Fields. Renaming one
                ' here without the others leaves that setting unsaved or unread.
                .FieldName = "serverName"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' serverName is limited to 50 characters, while every other text field in this
                ' template allows 500.
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                ' TabIndex runs 5, 10, 15 over the first three fields. The last four also use 15,
                ' so TabIndex does not order those among themselves.
                .TabIndex = 5
            End With
            TemplateFields.Add(Temp)

            Temp = New CLS_Template_Fields()
            With Temp
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "BddName"
                .Documentation = "Campo en el cual se almacena ...."
                .FieldName = "BddName"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 300
            End With
            TemplateFields.Add(Temp)


            Temp = New CLS_Template_Fields()
            With Temp
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "UserName"
                .Documentation = "Campo en el cual se almacena el nombre ...."
                .FieldName = "UserName"
                .FieldType = "TEXTO"
                ' UserName and Password are optional, while serverName and BddName are mandatory.
                .isMandatory = False
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
            End With
            TemplateFields.Add(Temp)

            Temp = New CLS_Template_Fields()
            With Temp
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Password"
                .Documentation = "Campo en el cual se almacena...."
                .FieldName = "Password"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
                .DefaultValue = New Integer
            End With
            TemplateFields.Add(Temp)

            Temp = New CLS_Template_Fields()
            With Temp
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "TipoMovimiento"
                .Documentation = "Campo en el cual se almacena...."
                .FieldName = "TipoMovimiento"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 500
                .Letter = ""
                ' TipoMovimiento and BancoCajaDeposito are read-only in the template, unlike the
                ' four connection fields above them.
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
            End With
            TemplateFields.Add(Temp)

            Temp = New CLS_Template_Fields()
            With Temp
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "BancoCajaDeposito"
                .Documentation = "Campo en el cual se almacena...."
                .FieldName = "BancoCajaDeposito"
                ' The only field typed NUMERO; the other five are TEXTO.
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 500
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 15
                .Width = 300
            End With
            TemplateFields.Add(Temp)

            Dim template As New CLS_Template
            With template
                ' The template takes the book name as its description.
                .Description = bookInfo.Name
                .Fields = TemplateFields
            End With

            ' Bundles the assembly name passed in by CreateDineroElectronicoBook, the header, the
            ' template description and the six fields into one structure.
            bookStructure = New CLS_BookStructure(AssemblyName, bookInfo, TemplateDescription, template)
        Catch ex As Exception
            ' Same wrapping as Save: the message gets a prefix, and the original exception is not
            ' attached.
            Dim msg As String = String.Format("CLS_BAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return bookStructure
    End Function
End Class
