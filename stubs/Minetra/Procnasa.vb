' Stand-in for the maker's base library LORVAVEX.PROCNASA, which cannot be had: the global settings
' (CONFIG, gUsuario), SqlHelper over System.Data.SqlClient, and the helper functions the project
' calls. Only the members the project uses.
Imports System.Data.SqlClient
Imports System.Globalization

Namespace LORVAVEX.PROCNASA
  Public Module Funciones
    ''' <summary>Doubles the apostrophes of a value that goes inside a T-SQL string literal.</summary>
    Public Function sqlEscape(value As String) As String
      Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>The folder with a trailing backslash.</summary>
    Public Function mod_path_(path As String) As String
      If String.IsNullOrEmpty(path) OrElse path.EndsWith("\") OrElse path.EndsWith("/") Then Return path
      Return path & "\"
    End Function
  End Module
End Namespace

Namespace LORVAVEX.PROCNASA.[GLOBAL]
  ''' <summary>The settings the ERP hands to a module at start.</summary>
  Public Class CLS_Config
    Public Property SystemConnectionString As String = ""
    Public Property CONN_STRING_BOOK As String = ""
    ''' <summary>The name of the card-data database.</summary>
    Public Property DbPass As String = ""
  End Class

  Public Class CLS_Usuario
    Public Property Login As String = ""
  End Class

  Public Module GlobalData
    Public CONFIG As New CLS_Config
    Public gUsuario As New CLS_Usuario
  End Module
End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer
  Public Class CLS_DateTime
    ''' <summary>Parses a date written yyyy-MM-dd, optionally with a time (as in CFDI files).</summary>
    Public Shared Function ParseExact(value As String) As Date
      Return Date.ParseExact(value.Trim(), {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss", "dd/MM/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
    End Function
  End Class
End Namespace

Namespace LORVAVEX.PROCNASA.DataAccess
  Public Class SqlHelper
    Public Shared Function ExecuteDatatable(sql As String, connectionString As String) As DataTable
      Return Db.Table(connectionString, sql)
    End Function

    ''' <summary>Runs a batch and returns the rows it affected.</summary>
    Public Shared Function ExecuteNonQuery(sql As String, connectionString As String) As Integer
      Return Db.Execute(connectionString, sql)
    End Function

    ''' <summary>The first column of the first row; commandTimeout in seconds, 0 for the default.</summary>
    Public Shared Function ExecuteScalar(sql As String, connectionString As String, Optional commandTimeout As Integer = 0) As Object
      Using cn As New SqlConnection(connectionString)
        cn.Open()
        Using cmd As New SqlCommand(sql, cn)
          If commandTimeout > 0 Then cmd.CommandTimeout = commandTimeout
          Return cmd.ExecuteScalar()
        End Using
      End Using
    End Function

    Public Shared Function BuildSQLConnectionString(server As String, user As String, password As String, database As String) As String
      Dim builder As New SqlConnectionStringBuilder With {.DataSource = server, .InitialCatalog = database, .UserID = user, .Password = password, .ConnectTimeout = 5}
      Return builder.ConnectionString
    End Function

    Public Shared Function VerifyDatabaseConnection(server As String, user As String, password As String, database As String) As Boolean
      Try
        Using cn As New SqlConnection(BuildSQLConnectionString(server, user, password, database))
          cn.Open()
        End Using
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    ''' <summary>Whether a procedure, function, trigger or view of that name is in the system database.</summary>
    Public Shared Function StoreProcedureExists(name As String) As Boolean
      Return CInt(Db.Scalar([GLOBAL].CONFIG.SystemConnectionString, "SELECT COUNT(*) FROM sysobjects WHERE name = @p0", name)) > 0
    End Function
  End Class

  ''' <summary>Commands with parameters @p0, @p1 … for the framework's own SQL.</summary>
  Friend Module Db
    Private Function Command(cn As SqlConnection, sql As String, args As Object()) As SqlCommand
      Dim cmd As New SqlCommand(sql, cn)
      For i = 0 To args.Length - 1
        cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
      Next
      Return cmd
    End Function

    Public Function Table(connectionString As String, sql As String, ParamArray args As Object()) As DataTable
      Using cn As New SqlConnection(connectionString)
        cn.Open()
        Using cmd = Command(cn, sql, args), da As New SqlDataAdapter(cmd)
          Dim dt As New DataTable
          da.Fill(dt)
          Return dt
        End Using
      End Using
    End Function

    Public Function Execute(connectionString As String, sql As String, ParamArray args As Object()) As Integer
      Using cn As New SqlConnection(connectionString)
        cn.Open()
        Using cmd = Command(cn, sql, args)
          Return cmd.ExecuteNonQuery()
        End Using
      End Using
    End Function

    Public Function Scalar(connectionString As String, sql As String, ParamArray args As Object()) As Object
      Using cn As New SqlConnection(connectionString)
        cn.Open()
        Using cmd = Command(cn, sql, args)
          Return cmd.ExecuteScalar()
        End Using
      End Using
    End Function
  End Module
End Namespace
