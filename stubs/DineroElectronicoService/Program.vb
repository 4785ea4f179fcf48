' Stand-in for the central electronic-money service: serves it with the settings of App.config
' until it is stopped.
Imports System.Configuration
Imports System.IO
Imports System.Threading

Public Module Program
  Public Sub Main()
    Dim folder = ConfigurationManager.AppSettings("DataFolder")
    If Not Path.IsPathRooted(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)
    Dim service As New Service(ConfigurationManager.AppSettings("Prefix"), folder)
    service.Start()
    Console.WriteLine("Electronic-money service stand-in at " & ConfigurationManager.AppSettings("Prefix") & ", data in " & folder)
    Thread.Sleep(Timeout.Infinite)
  End Sub
End Module
