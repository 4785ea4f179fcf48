Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports Xunit

''' <summary>The SQL Server stand-in, started in-process on a free port for all the tests.</summary>
Public Class SqlServerFixture
    Implements IDisposable
    ''' <summary>
    ''' The same login is used to start the server and to build every connection string, so the two
    ''' always match.
    ''' </summary>
    Public Const Login As String = "sa"
    Public Const Password As String = "Pruebas.2026"
    Public ReadOnly Server As SqlServerStandIn.TdsServer

    Public Sub New()
        ' The server's files go into a new folder under the temp path for each fixture.
        Server = New SqlServerStandIn.TdsServer(0, Path.Combine(Path.GetTempPath(), "de-tests-" & Guid.NewGuid().ToString("N")), Login, Password)
        Server.Start()
    End Sub

    Public ReadOnly Property Address As String
        Get
            ' The host and the port are joined with a comma, the form a SQL Server connection
            ' string uses for a server on a given port.
            Return "127.0.0.1," & Server.Port
        End Get
    End Property

    Public Function ConnectionString(database As String) As String
        Return SqlHelper.BuildSQLConnectionString(Address, Login, Password, database)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub
End Class

''' <summary>
''' Test classes marked Collection("Sql") share one SqlServerFixture and run one after another.
''' </summary>
<CollectionDefinition("Sql")>
Public Class SqlCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class

''' <summary>Sets up a fresh system database (and card database) as the program's start would point at.</summary>
Public Module TestSystem
    Public ReadOnly Root As String = FindRoot()

    ''' <summary>
    ''' This walks up through parent folders from the test binaries until it finds one that holds
    ''' stubs/SampleData.
    ''' </summary>
    Private Function FindRoot() As String
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(folder, "stubs", "SampleData"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Public Sub RunScript(sql As SqlServerFixture, database As String, relativePath As String)
        ' The whole script file is sent as a single command to the named database.
        SqlHelper.ExecuteNonQuery(File.ReadAllText(Path.Combine(Root, relativePath)), sql.ConnectionString(database))
    End Sub

    ''' <summary>A new system database pointed at by CONFIG; installed (CHK) and with the sample data when asked.</summary>
    Public Function NewSystem(sql As SqlServerFixture, Optional installed As Boolean = True) As String
        ' Eight characters of a new GUID make the name unique, so each call gets an empty
        ' database.
        Dim database = "MINETRA" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' CONFIG is global, so every later call in the process, including Scalar, uses this
        ' database until NewSystem runs again.
        CONFIG.SystemConnectionString = sql.ConnectionString(database)
        CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
        CONFIG.DbPass = "PCICLDE"
        gUsuario.Login = "PRUEBAS"
        If installed Then
            Dim check As New CLS_ChkDE_BAL()
            ' The CHK step builds the structure first, because the sample script inserts into its
            ' tables.
            check.ExecuteAssemblyBookStructure()
            RunScript(sql, database, "stubs/SampleData/MINETRA.sql")
        End If
        Return database
    End Function

    ''' <summary>A new card database with its schema and sample data.</summary>
    Public Function NewCardDatabase(sql As SqlServerFixture) As String
        Dim database = "DE" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The schema script must run before the sample data it fills.
        RunScript(sql, database, "003_LORVAVEXMINETRASatelitesDineroEl/src/Database/DineroElectronico.sql")
        RunScript(sql, database, "stubs/SampleData/DineroElectronico.sql")
        Return database
    End Function

    Public Function Scalar(sql As String) As Object
        ' Queries always go to the database that the latest NewSystem set in CONFIG.
        Return SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)
    End Function
End Module
