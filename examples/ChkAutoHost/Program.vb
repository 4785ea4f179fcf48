' Example in the ERP's place for the unattended check: it creates the pipe ConnectionServer,
' starts DineroElectronico.exe CHKAUTO and prints each progress figure it reads until the
' program exits. Usage: ChkAutoHost <path of DineroElectronico.exe>
Imports System.IO.Pipes
Imports System.Text

Module Program
  Function Main(args As String()) As Integer
    Using server As New NamedPipeServerStream("ConnectionServer", PipeDirection.InOut)
      Dim exe = args(0)
      Dim start As New ProcessStartInfo(exe, "CHKAUTO") With {.UseShellExecute = False}
      If Type.GetType("Mono.Runtime") IsNot Nothing Then start = New ProcessStartInfo("mono", """" & exe & """ CHKAUTO") With {.UseShellExecute = False}
      Using check = Process.Start(start)
        server.WaitForConnection()
        Dim buffer(255) As Byte
        Dim pending = ""
        Do
          Dim read = server.Read(buffer, 0, buffer.Length)
          If read <= 0 Then Exit Do
          pending &= Encoding.ASCII.GetString(buffer, 0, read)
          Dim parts = pending.Split(New String() {"[PROGRESS]"}, StringSplitOptions.RemoveEmptyEntries)
          ' The last figure may still be arriving; it is printed with the next read or at the end.
          For i = 0 To parts.Length - 2
            Console.WriteLine("Progreso: " & parts(i) & "%")
          Next
          pending = If(parts.Length > 0, "[PROGRESS]" & parts(parts.Length - 1), "")
        Loop
        If pending.StartsWith("[PROGRESS]") Then Console.WriteLine("Progreso: " & pending.Substring(10) & "%")
        check.WaitForExit()
        Console.WriteLine("DineroElectronico.exe terminó con código " & check.ExitCode)
        Return check.ExitCode
      End Using
    End Using
  End Function
End Module
