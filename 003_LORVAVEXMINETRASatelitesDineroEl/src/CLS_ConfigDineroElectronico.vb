' Reads and writes the single configuration record that says how to reach a second SQL Server
' database, and lists data from that database. GetEntityObject with no arguments finds the header
' table from the book name, reads one row and passes it to the DataRow overload. That overload
' maps columns to a CLS_ConfigDineroElectronicoInfo using the constants in the nested FieldName
' class. Insert and Update build field lists from the same constants for the book functions, and
' dtBancoDeposito uses the saved server, database, user and password to query the other database.
' Each method catches any error, writes it to the console with a method label in front and throws
' a new exception with that text.
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA

''' <summary>
''' Data access for the configuration book; every member is Shared and keeps no state between calls.
''' </summary>
Public Class CLS_ConfigDineroElectronicoDAL
#Region "Campos inherentes a la tabla"
    'Tabla de encabzado del book
    Public Const BookName As String = "DineroElectronicoConfig"

    ''' <summary>
    ''' Returns the configuration row as an object, or Nothing when the header table has no row with
    ''' num_doc above 0; only a missing header table is treated as an error.
    ''' </summary>
    Public Shared Function GetEntityObject() As CLS_ConfigDineroElectronicoInfo
        Try
            'Declaramos la variable Response como el objeto de configuración
            Dim Response As CLS_ConfigDineroElectronicoInfo = Nothing
            'Buscamos if la tabla de encabezado del register existe
            Dim HeaderTable As String = CoreFoundation.eBook.DataLayer.Functions.GetHeaderTableName(BookName)
            'Validamos if encontramos la tabla de encabezado del book
            If String.IsNullOrEmpty(HeaderTable) = False Then
                'Realizamos una consulta SQL para obtener el único registro de la configuración
                Dim dtResultset As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 * FROM {0} WHERE num_doc > 0", HeaderTable), [GLOBAL].CONFIG.SystemConnectionString)
                'Validamos la generación del resultset
                If dtResultset IsNot Nothing AndAlso dtResultset.Rows.Count > 0 Then
                    ' If the mapping overload fails, its message is wrapped again by this method's
                    ' Catch, so the text starts with the label twice.
                    Response = GetEntityObject(dtResultset.Rows(0))
                End If
            Else
                ' Thrown inside the Try, so the caller receives it with the label in front, e.g.
                ' "CLS_DineroElectronicoDAL.GetEntityObject: No encontré la tabla de encabezado
                ' del book DineroElectronicoConfig".
                Throw New Exception(String.Format("No encontré la tabla de encabezado del book {0}", BookName))
            End If
            Return Response
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps one row to a new info object by column name; a Nothing row is an error, and a row
    ''' lacking one of the seven columns makes Row.Item throw, which is rewrapped the same way.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_ConfigDineroElectronicoInfo
        Try
            'Validamos el objeto del registro para obtener la información
            If Row IsNot Nothing Then
                Dim Response As New CLS_ConfigDineroElectronicoInfo
                'Albergamos la información en el objeto
                With Response
                    ' Integer columns are converted only when not DBNull; otherwise the property
                    ' keeps its default 0, so a NULL num_doc reads back as Id 0.
                    If IsDBNull(Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.Id)) = False Then .Id = CInt(Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.Id))
                    ' Text columns need no null check: DBNull.ToString gives an empty string, and
                    ' Trim strips padding such as that of fixed-length char columns.
                    .serverName = Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.serverName).ToString.Trim
                    .BddName = Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.BddName).ToString.Trim
                    .UserName = Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.UserName).ToString.Trim
                    .Password = Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.Password).ToString.Trim
                    .TipoMovimiento = Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.TipoMovimiento).ToString.Trim
                    If IsDBNull(Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.BancoCajaDeposito)) = False Then .BancoCajaDeposito = CInt(Row.Item(CLS_ConfigDineroElectronicoInfo.FieldName.BancoCajaDeposito))
                End With
                Return Response
            Else
                Throw New Exception("No recibí el parámetro correctamente.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

#Region "Funciones para búsqueda de información"
    ''' <summary>
    ''' Adds a configuration record through the book layer and returns whatever InsertinBook
    ''' returns; Id is not part of the field list.
    ''' </summary>
    Public Shared Function Insert(ByVal Additional As CLS_ConfigDineroElectronicoInfo) As Integer
        Try
            'Validamos los parámetros de inserción
            If Additional IsNot Nothing Then
                'Creamos un alias del objeto recibido as parámetro
                With Additional
                    'Definimos la variable que nos ayudara a definir las reglas de la información del objeto
                    Dim Fields As New List(Of CLS_FieldValues)
                    'Configuramos la información de los campos
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.serverName, .serverName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.BddName, .BddName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.UserName, .UserName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.Password, .Password))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.TipoMovimiento, .TipoMovimiento))
                    ' CStr turns e.g. 12 into "12", and an unset value into "0"; the
                    ' Integer_Number tag marks the field's type for the book layer.
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.BancoCajaDeposito, CStr(.BancoCajaDeposito), ModEnums.FieldType.Integer_Number))

                    'Insertamos el registro en el bloque
                    Return Functions.InsertinBook(BookName, Fields)
                End With
            Else
                Throw New Exception("No recibí los parámetros para realizar esta operación.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.Insert: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the record identified by .Id with the six values plus num_doc; an object read
    ''' through GetEntityObject carries that Id, while a newly built one has Id 0.
    ''' </summary>
    Public Shared Function Update(ByVal Additional As CLS_ConfigDineroElectronicoInfo) As Integer
        Try
            'Validamos los parámetros de inserción
            If Additional IsNot Nothing Then
                'Creamos un alias del objeto recibido as parámetro
                With Additional
                    'Definimos la variable que nos ayudara a definir las reglas de la información del objeto
                    Dim Fields As New List(Of CLS_FieldValues)
                    'Configuramos la información de los campos
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.Id, CStr(.Id), ModEnums.FieldType.Integer_Number))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.serverName, .serverName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.BddName, .BddName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.UserName, .UserName))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.Password, .Password))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.TipoMovimiento, .TipoMovimiento))
                    Fields.Add(New CLS_FieldValues(CLS_ConfigDineroElectronicoInfo.FieldName.BancoCajaDeposito, CStr(.BancoCajaDeposito), ModEnums.FieldType.Integer_Number))

                    'Actualizamos el registro en el bloque
                    Return Functions.UpdateinBook(BookName, Fields, Nothing, .Id)
                End With
            Else
                Throw New Exception("No recibí los parámetros para realizar esta operación.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.Update: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    Public Shared Function dtBancoDeposito(ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As DataTable
        Try
            ' Reads from the database described by the argument, not from the system connection;
            ' only rows with a positive num_doc whose depositosReferenciados is NULL or 0 are
            ' listed. A Nothing argument ends in the rewrapped exception.
            Return SqlHelper.ExecuteDatatable("SELECT * FROM eBancoDeposito WHERE num_doc > 0 AND (depositosReferenciados IS null OR depositosReferenciados = 0)", SqlHelper.BuildSQLConnectionString(DineroElectronicoInfo.serverName, DineroElectronicoInfo.UserName, DineroElectronicoInfo.Password, DineroElectronicoInfo.BddName))
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.dtBancoDeposito: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds an in-memory list of two movement types, D for DEPÓSITO and R for RETIRO, with
    ''' CveMovimiento as key and DescripMovimiento as display text; nothing is read from a database.
    ''' </summary>
    Public Shared Function dtTipoDeMoviento() As DataTable
        Dim dtDatos As DataTable = Nothing
        Try
            dtDatos = New DataTable
            dtDatos.Columns.Add("CveMovimiento", Type.GetType("System.String"))
            dtDatos.Columns.Add("DescripMovimiento", Type.GetType("System.String"))
            Dim dr As DataRow
            dr = dtDatos.NewRow
            dr("CveMovimiento") = "D"
            dr("DescripMovimiento") = "DEPÓSITO"
            dtDatos.Rows.Add(dr)

            dr = dtDatos.NewRow
            dr("CveMovimiento") = "R"
            dr("DescripMovimiento") = "RETIRO"
            dtDatos.Rows.Add(dr)

        Catch ex As Exception
            Dim Message As String = String.Format("CLS_DineroElectronicoDAL.dtBancoTipoMovto: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        ' Reached only when the Try completes, since every failure inside it is rethrown.
        Return dtDatos
    End Function
End Class

''' <summary>
''' Data holder for one configuration record; strings start empty and integers at 0, so fields never
''' set are written as empty text or 0 by Insert and Update.
''' </summary>
Public Class CLS_ConfigDineroElectronicoInfo
    Public Property Id As Integer
    Public Property serverName As String = ""
    Public Property BddName As String = ""
    Public Property UserName As String = ""
    Public Property Password As String = ""
    Public Property TipoMovimiento As String = ""
    Public Property BancoCajaDeposito As Integer = 0

    ''' <summary>
    ''' Column names used both when reading rows and when building field lists, which keeps the two
    ''' directions aligned.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Id maps to num_doc, the same column the read query requires to be positive.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const serverName As String = "serverName"
        Public Const BddName As String = "BddName"
        Public Const UserName As String = "UserName"
        Public Const Password As String = "Password"
        Public Const TipoMovimiento As String = "TipoMovimiento"
        Public Const BancoCajaDeposito As String = "BancoCajaDeposito"
    End Class
End Class
