Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

''' <summary>The interfaces' settings, which the host gives before importing.</summary>
Public Class CLS_SystemConfigInfo
    ''' <summary>The folder the interface files arrive in.</summary>
    Public Property InputDirectory As String = ""
    ''' <summary>"HOTEL" when the branches are hotels (the ISH tax comes in the extra numbers).</summary>
    Public Property SucursalPrefix As String = ""
End Class

''' <summary>What every interface shares: its settings and its log of messages.</summary>
Public Module MOD_Interfases
    Public gSystemConfig As CLS_SystemConfigInfo

    ''' <summary>Logs a message of an import in the book BitacoraInterfaseAlpha and on the console.</summary>
    Public Sub SetNewMensaje(ByVal Mensaje As String)
        Console.WriteLine(Mensaje)
        Call New CLS_BitacoraInterfaseAlphaDAL().Insert(New CLS_BitacoraInterfaseAlphaInfo With {.FechaDeEvento = Now, .Origen = "Interfase", .Evento = "Mensaje",
            .Descripcion = Left(Mensaje, 255), .UsuarioEvento = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, .Message = Mensaje})
    End Sub
End Module

''' <summary>An error of an import, with what happens to its files and who is told.</summary>
Public Class CoreException
    Inherits Exception
    Public ReadOnly Property Detalle As String

    Public Sub New(ByVal Message As String, ByVal Detalle As String)
        MyBase.New(Message)
        Me.Detalle = Detalle
    End Sub

    ''' <summary>Moves a file that failed to import from its folder to the ERROR folder of the interface's input folder.</summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AError(ByVal FileName As String, ByVal Directory As String)
        Dim Source As String = Path.Combine(If(Directory, ""), FileName)
        If Not File.Exists(Source) Then Source = Path.Combine(gSystemConfig.InputDirectory, FileName)
        If Not File.Exists(Source) Then Return
        Dim ErrorFolder As String = Path.Combine(gSystemConfig.InputDirectory, "ERROR")
        IO.Directory.CreateDirectory(ErrorFolder)
        If File.Exists(Path.Combine(ErrorFolder, FileName)) Then File.Delete(Path.Combine(ErrorFolder, FileName))
        File.Move(Source, Path.Combine(ErrorFolder, FileName))
    End Sub

    ''' <summary>The error notice: there is no mail server here, so it goes to the interfaces' log.</summary>
    Public Shared Sub CoreException_EnviarCorreoError(ByVal Asunto As String, ByVal Cuerpo As String)
        SetNewMensaje("Aviso de error: " & Asunto & If(String.IsNullOrEmpty(Cuerpo), "", " " & Cuerpo))
    End Sub
End Class
