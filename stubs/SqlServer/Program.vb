' Stand-in for Microsoft SQL Server: starts the TDS server with the settings of App.config and
' runs until it is stopped. "SqlServerStandIn.exe script <database> <file.sql>" instead runs a
' T-SQL script on a database of the data folder (as sqlcmd would) and exits.
Imports System.Configuration
Imports System.IO
Imports System.Threading

Public Module Program
  Public Function Main(args As String()) As Integer
    Dim settings = ConfigurationManager.AppSettings
    Dim folder = settings("DataFolder")
    If Not Path.IsPathRooted(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)
    If args.Length = 3 AndAlso args(0) = "script" Then
      Directory.CreateDirectory(folder)
      Using engine As New SqlEngine(Path.Combine(folder, args(1).ToLowerInvariant() & ".db"))
        Dim failed = engine.ExecuteBatch(File.ReadAllText(args(2)), Nothing).Where(Function(o) o.ErrorMessage IsNot Nothing).ToList()
        failed.ForEach(Sub(o) Console.Error.WriteLine("Msg " & o.ErrorNumber & ": " & o.ErrorMessage))
        Return If(failed.Count = 0, 0, 1)
      End Using
    End If
    Dim server As New TdsServer(CInt(settings("Port")), folder, settings("Login"), settings("Password"))
    server.Start()
    Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & server.Port & ", data in " & folder)
    Thread.Sleep(Timeout.Infinite)
    Return 0
  End Function
End Module
