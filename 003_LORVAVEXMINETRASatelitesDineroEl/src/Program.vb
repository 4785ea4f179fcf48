Imports System.Configuration
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>
''' The start. The ERP runs DineroElectronico.exe with a menu option key and that option's
''' parameters; the program's settings go into the framework's globals and the option runs.
''' </summary>
Module Program
    <STAThread>
    Public Sub Main(ByVal Args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        CONFIG.SystemConnectionString = ConfigurationManager.ConnectionStrings("SystemConnectionString").ConnectionString
        CONFIG.CONN_STRING_BOOK = ConfigurationManager.ConnectionStrings("CONN_STRING_BOOK").ConnectionString
        CONFIG.DbPass = ConfigurationManager.AppSettings("DbPass")
        gUsuario.Login = ConfigurationManager.AppSettings("Usuario")

        Dim Options As New Classes.CLS_OptionMenu(If(Args.Length > 0, Args(0), ""))
        Options.ParameterList = Args.Skip(1).ToList()
        Options.PerformOption()
    End Sub
End Module
