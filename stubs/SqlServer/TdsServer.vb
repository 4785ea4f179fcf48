' Stand-in for Microsoft SQL Server, which cannot run on these machines and which no served package
' replaces. It speaks TDS 7.4 on 127.0.0.1 to the SqlClient of Mono: PRELOGIN (no encryption),
' LOGIN7 with the one login of its settings, SQL batches and RPC requests (sp_executesql and
' stored procedures by name). Each database is one SQLite file in its data folder; SqlEngine runs
' the T-SQL.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class TdsServer
  Implements IDisposable

  Private ReadOnly m_Listener As TcpListener
  Private m_Running As Boolean

  Public ReadOnly Property DataFolder As String
  Public ReadOnly Property Login As String
  Public ReadOnly Property Password As String

  ''' <summary>Port 0 takes a free port; Port tells which after Start.</summary>
  Public Sub New(port As Integer, dataFolder As String, login As String, password As String)
    m_Listener = New TcpListener(IPAddress.Loopback, port)
    Me.DataFolder = dataFolder
    Me.Login = login
    Me.Password = password
    Directory.CreateDirectory(dataFolder)
  End Sub

  Public ReadOnly Property Port As Integer
    Get
      Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
    End Get
  End Property

  Public Sub Start()
    m_Listener.Start()
    m_Running = True
    Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
    t.Start()
  End Sub

  Private Sub AcceptLoop()
    While m_Running
      Try
        Dim client = m_Listener.AcceptTcpClient()
        Dim session As New TdsSession(Me, client)
        Dim t As New Thread(AddressOf session.Run) With {.IsBackground = True}
        t.Start()
      Catch
        If Not m_Running Then Exit While
      End Try
    End While
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    m_Running = False
    m_Listener.Stop()
  End Sub
End Class

''' <summary>One client connection: reads its messages and answers with TDS token streams.</summary>
Friend Class TdsSession
  Private Const PRELOGIN As Byte = &H12, LOGIN7 As Byte = &H10, SQLBATCH As Byte = &H1, RPC As Byte = &H3
  Private Const ATTENTION As Byte = &H6, TABULAR As Byte = &H4
  Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

  Private ReadOnly m_Server As TdsServer
  Private ReadOnly m_Client As TcpClient
  Private ReadOnly m_Stream As NetworkStream
  Private m_PacketSize As Integer = 4096
  Private m_Engine As SqlEngine

  Public Sub New(server As TdsServer, client As TcpClient)
    m_Server = server
    m_Client = client
    m_Stream = client.GetStream()
  End Sub

  Public Sub Run()
    Try
      Do
        Dim type As Byte
        Dim msg = ReadMessage(type)
        If msg Is Nothing Then Exit Do
        Select Case type
          Case PRELOGIN : SendPreLogin()
          Case LOGIN7 : If Not DoLogin(msg) Then Exit Do
          Case SQLBATCH : DoBatch(msg)
          Case RPC : DoRpc(msg)
          Case ATTENTION
            Dim w As New TdsWriter
            w.Done(&H20, 0, 0)
            Send(w)
          Case Else
            Dim w As New TdsWriter
            w.ErrorToken(50000, 16, "Unsupported TDS request " & type)
            w.Done(&H2, 0, 0)
            Send(w)
        End Select
      Loop
    Catch ex As IOException
    Catch ex As SocketException
    Catch ex As ObjectDisposedException
    Finally
      If m_Engine IsNot Nothing Then m_Engine.Dispose()
      m_Client.Close()
    End Try
  End Sub

  Private Function ReadMessage(ByRef type As Byte) As Byte()
    Dim ms As New MemoryStream
    Do
      Dim header = ReadExactly(8)
      If header Is Nothing Then Return Nothing
      type = header(0)
      Dim length = (CInt(header(2)) << 8) Or header(3)
      Dim body = ReadExactly(length - 8)
      If body Is Nothing Then Return Nothing
      ms.Write(body, 0, body.Length)
      If (header(1) And 1) = 1 Then Exit Do
    Loop
    Return ms.ToArray()
  End Function

  Private Function ReadExactly(count As Integer) As Byte()
    Dim buffer(count - 1) As Byte
    Dim read = 0
    While read < count
      Dim n = m_Stream.Read(buffer, read, count - read)
      If n <= 0 Then Return Nothing
      read += n
    End While
    Return buffer
  End Function

  Private Sub Send(w As TdsWriter)
    Dim data = w.ToArray()
    Dim max = m_PacketSize - 8
    Dim offset = 0
    Dim id As Byte = 1
    Do
      Dim n = Math.Min(max, data.Length - offset)
      Dim last = offset + n >= data.Length
      Dim packet(n + 7) As Byte
      packet(0) = TABULAR
      packet(1) = If(last, CByte(1), CByte(0))
      packet(2) = CByte((n + 8) >> 8)
      packet(3) = CByte((n + 8) And &HFF)
      packet(6) = id
      Buffer.BlockCopy(data, offset, packet, 8, n)
      m_Stream.Write(packet, 0, packet.Length)
      id = CByte((id + 1) And &HFF)
      offset += n
      If last Then Exit Do
    Loop
  End Sub

  Private Sub SendPreLogin()
    ' Options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, then the terminator.
    Dim w As New TdsWriter
    Dim optionCount = 5
    Dim dataOffset = optionCount * 5 + 1
    Dim lengths = {6, 1, 1, 4, 1}
    For i = 0 To optionCount - 1
      w.WriteByte(CByte(i))
      w.WriteUShortBE(dataOffset)
      w.WriteUShortBE(lengths(i))
      dataOffset += lengths(i)
    Next
    w.WriteByte(&HFF)
    w.WriteBytes({11, 0, &HB, &HB8, 0, 0})
    ' ENCRYPTION is answered with 2 (not supported), so the client never starts a TLS handshake
    ' and the login travels in the clear, unlike SQL Server, which can negotiate TLS.
    w.WriteByte(2)
    w.WriteByte(0)
    w.WriteBytes({0, 0, 0, 0})
    w.WriteByte(0)
    Send(w)
  End Sub

  Private Function DoLogin(msg As Byte()) As Boolean
    m_PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
    Dim field = Function(offsetPos As Integer) As String
                  Dim ib = BitConverter.ToUInt16(msg, offsetPos)
                  Dim cch = BitConverter.ToUInt16(msg, offsetPos + 2)
                  Return Encoding.Unicode.GetString(msg, ib, cch * 2)
                End Function
    Dim user = field(40)
    Dim pwdIb = BitConverter.ToUInt16(msg, 44), pwdCch = BitConverter.ToUInt16(msg, 46)
    Dim pwdBytes(pwdCch * 2 - 1) As Byte
    For i = 0 To pwdBytes.Length - 1
      Dim b = msg(pwdIb + i) Xor &HA5
      pwdBytes(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
    Next
    Dim password = Encoding.Unicode.GetString(pwdBytes)
    Dim database = field(68)
    If database = "" Then database = "master"

    Dim w As New TdsWriter
    If Not String.Equals(user, m_Server.Login, StringComparison.OrdinalIgnoreCase) OrElse password <> m_Server.Password Then
      w.ErrorToken(18456, 14, "Login failed for user '" & user & "'.")
      w.Done(&H2, 0, 0)
      Send(w)
      Return False
    End If
    Try
      m_Engine = New SqlEngine(Path.Combine(m_Server.DataFolder, database.ToLowerInvariant() & ".db"))
    Catch ex As Exception
      w.ErrorToken(4060, 11, "Cannot open database """ & database & """ requested by the login. " & ex.Message)
      w.Done(&H2, 0, 0)
      Send(w)
      Return False
    End Try
    w.EnvChange(1, database, "master")
    w.WriteByte(&HE3)
    w.WriteUShort(1 + 1 + Collation.Length + 1)
    w.WriteByte(7)
    w.WriteByte(CByte(Collation.Length))
    w.WriteBytes(Collation)
    w.WriteByte(0)
    ' LOGINACK: interface SQL, TDS 7.4, program name, version 11.0.3000.
    Dim prog = "Microsoft SQL Server"
    w.WriteByte(&HAD)
    w.WriteUShort(1 + 4 + 1 + prog.Length * 2 + 4)
    w.WriteByte(1)
    w.WriteBytes({&H74, 0, 0, 4})
    w.BVarChar(prog)
    w.WriteBytes({11, 0, &HB, &HB8})
    w.EnvChange(4, m_PacketSize.ToString(), "4096")
    w.Done(0, 0, 0)
    Send(w)
    Return True
  End Function

  Private Sub DoBatch(msg As Byte())
    Dim headers = BitConverter.ToInt32(msg, 0)
    Dim sql = Encoding.Unicode.GetString(msg, headers, msg.Length - headers)
    Dim w As New TdsWriter
    WriteResults(w, m_Engine.ExecuteBatch(sql, Nothing), False)
    Send(w)
  End Sub

  Private Sub DoRpc(msg As Byte())
    Dim r As New TdsReader(msg)
    r.Position = BitConverter.ToInt32(msg, 0)
    Dim nameLength = r.ReadUShort()
    Dim procName As String
    If nameLength = &HFFFF Then
      Dim procId = r.ReadUShort()
      ' Only ProcID 10 is given a name here; SQL Server also serves other well-known ids such as
      ' sp_prepare and sp_execute, which in this stub reach ExecuteProcedure as "#" plus the id
      ' and are not run as those procedures.
      procName = If(procId = 10, "sp_executesql", "#" & procId)
    Else
      procName = r.Unicode(nameLength)
    End If
    r.ReadUShort()
    Dim names As New List(Of String), values As New List(Of Object)
    While r.Position < msg.Length
      Dim name = r.Unicode(r.ReadByte())
      ' The status flags of each parameter are read and dropped, so output parameters are never
      ' sent back, whereas SQL Server returns them in RETURNVALUE tokens.
      r.ReadByte()
      names.Add(name)
      values.Add(r.TypedValue())
    End While

    Dim w As New TdsWriter
    Dim results As List(Of SqlEngine.Outcome)
    If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
      Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
      For i = 2 To names.Count - 1
        parameters(names(i)) = values(i)
      Next
      results = m_Engine.ExecuteBatch(CStr(values(0)), parameters)
    Else
      Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
      For i = 0 To names.Count - 1
        parameters(names(i)) = values(i)
      Next
      results = m_Engine.ExecuteProcedure(procName, parameters)
    End If
    WriteResults(w, results, True)
    Send(w)
  End Sub

  Private Shared Sub WriteResults(w As TdsWriter, results As List(Of SqlEngine.Outcome), inProc As Boolean)
    Dim failed = False
    For Each outcome In results
      If outcome.ErrorMessage IsNot Nothing Then
        ' Every engine error goes out with severity 16, while SQL Server sends the severity that
        ' belongs to each error number.
        w.ErrorToken(outcome.ErrorNumber, 16, outcome.ErrorMessage)
        failed = True
        Continue For
      End If
      If outcome.Columns IsNot Nothing Then w.ResultSet(outcome)
      Dim token As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
      w.Done(&H1 Or &H10, If(outcome.Columns IsNot Nothing, &HC1, &HC3), outcome.RowCount, token)
    Next
    If inProc Then
      w.WriteByte(&H79)
      ' The return status is always 0 here; SQL Server sends the value the procedure actually
      ' returned.
      w.WriteInt(0)
      w.Done(If(failed, &H2, 0), 0, 0, &HFE)
    Else
      w.Done(If(failed, &H2, 0), 0, 0)
    End If
  End Sub
End Class

''' <summary>Reads the values of an RPC request.</summary>
Friend Class TdsReader
  Private ReadOnly m_Data As Byte()
  Public Position As Integer

  Public Sub New(data As Byte())
    m_Data = data
  End Sub

  Public Function ReadByte() As Byte
    Position += 1
    Return m_Data(Position - 1)
  End Function

  Public Function ReadUShort() As Integer
    Position += 2
    Return BitConverter.ToUInt16(m_Data, Position - 2)
  End Function

  Public Function Bytes(count As Integer) As Byte()
    Dim result(count - 1) As Byte
    Buffer.BlockCopy(m_Data, Position, result, 0, count)
    Position += count
    Return result
  End Function

  Public Function Unicode(chars As Integer) As String
    Return Encoding.Unicode.GetString(Bytes(chars * 2))
  End Function

  ''' <summary>TYPE_INFO followed by the value; DBNull for a null.</summary>
  Public Function TypedValue() As Object
    Dim type = ReadByte()
    Select Case type
      Case &H30 : Return CInt(ReadByte())
      Case &H32 : Return ReadByte() <> 0
      Case &H34 : Return CInt(BitConverter.ToInt16(Bytes(2), 0))
      Case &H38 : Return BitConverter.ToInt32(Bytes(4), 0)
      Case &H7F : Return BitConverter.ToInt64(Bytes(8), 0)
      Case &H3E : Return BitConverter.ToDouble(Bytes(8), 0)
      Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
      Case &H3D : Return DateTimeValue(Bytes(8))
      Case &H26, &H68, &H6D, &H6E, &H6F, &H24
        ReadByte()
        Dim length = ReadByte()
        If length = 0 Then Return DBNull.Value
        Dim b = Bytes(length)
        Select Case type
          Case &H26
            Select Case length
              Case 1 : Return CInt(b(0))
              Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
              Case 4 : Return BitConverter.ToInt32(b, 0)
              Case Else : Return BitConverter.ToInt64(b, 0)
            End Select
          Case &H68 : Return b(0) <> 0
          Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
          Case &H6E
            If length = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
            Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
          Case &H6F
            If length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
            Return DateTimeValue(b)
          Case Else : Return New Guid(b)
        End Select
      Case &H6A, &H6C
        ReadByte()
        ReadByte()
        Dim scale = ReadByte()
        Dim length = ReadByte()
        If length = 0 Then Return DBNull.Value
        Dim sign = ReadByte()
        Dim b = Bytes(length - 1)
        Dim ints(3) As Integer
        For i = 0 To Math.Min(3, b.Length \ 4) - 1
          ints(i) = BitConverter.ToInt32(b, i * 4)
        Next
        Return New Decimal(ints(0), ints(1), ints(2), sign = 0, scale)
      Case &H28
        Dim length = ReadByte()
        If length = 0 Then Return DBNull.Value
        Dim b = Bytes(3)
        Return New DateTime(1, 1, 1).AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
      Case &H29, &H2A, &H2B
        Dim scale = ReadByte()
        Dim length = ReadByte()
        If length = 0 Then Return DBNull.Value
        Dim b = Bytes(length)
        Dim timeLength = If(scale <= 2, 3, If(scale <= 4, 4, 5))
        Dim ticks As Long = 0
        For i = timeLength - 1 To 0 Step -1
          ticks = (ticks << 8) Or b(i)
        Next
        For i = scale To 6
          ticks *= 10
        Next
        If type = &H29 Then Return New DateTime(1, 1, 1).AddTicks(ticks)
        Dim days = b(timeLength) Or (CInt(b(timeLength + 1)) << 8) Or (CInt(b(timeLength + 2)) << 16)
        Return New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
      Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
        Dim maxLength = ReadUShort()
        Dim isText = type <> &HA5 AndAlso type <> &HAD
        If isText Then Bytes(5)
        Dim raw As Byte()
        If maxLength = &HFFFF Then
          raw = Plp()
        Else
          Dim length = ReadUShort()
          raw = If(length = &HFFFF, Nothing, Bytes(length))
        End If
        If raw Is Nothing Then Return DBNull.Value
        If Not isText Then Return raw
        Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(raw), Encoding.GetEncoding(1252).GetString(raw))
      Case Else
        ' Parameter types outside the cases above, such as sql_variant, xml or table-valued
        ' parameters, end the request with an exception, while SQL Server accepts them.
        Throw New NotSupportedException("RPC parameter type " & type)
    End Select
  End Function

  Private Function Plp() As Byte()
    Dim total = BitConverter.ToUInt64(Bytes(8), 0)
    If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
    Dim ms As New MemoryStream
    Do
      Dim chunk = BitConverter.ToInt32(Bytes(4), 0)
      If chunk = 0 Then Exit Do
      ms.Write(Bytes(chunk), 0, chunk)
    Loop
    Return ms.ToArray()
  End Function

  Private Shared Function DateTimeValue(b As Byte()) As DateTime
    Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10.0 / 3.0)
  End Function
End Class

''' <summary>Builds a TDS token stream.</summary>
Friend Class TdsWriter
  Private ReadOnly m_Stream As New MemoryStream
  Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

  Public Function ToArray() As Byte()
    Return m_Stream.ToArray()
  End Function

  Public Sub WriteByte(b As Byte)
    m_Stream.WriteByte(b)
  End Sub

  Public Sub WriteBytes(b As Byte())
    m_Stream.Write(b, 0, b.Length)
  End Sub

  Public Sub WriteUShort(v As Integer)
    WriteBytes(BitConverter.GetBytes(CUShort(v)))
  End Sub

  Public Sub WriteUShortBE(v As Integer)
    WriteByte(CByte(v >> 8))
    WriteByte(CByte(v And &HFF))
  End Sub

  Public Sub WriteInt(v As Integer)
    WriteBytes(BitConverter.GetBytes(v))
  End Sub

  Public Sub BVarChar(s As String)
    WriteByte(CByte(s.Length))
    WriteBytes(Encoding.Unicode.GetBytes(s))
  End Sub

  Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
    WriteByte(&HE3)
    WriteUShort(1 + 1 + newValue.Length * 2 + 1 + oldValue.Length * 2)
    WriteByte(type)
    BVarChar(newValue)
    BVarChar(oldValue)
  End Sub

  Public Sub Done(status As Integer, curCmd As Integer, rowCount As Long, Optional token As Byte = &HFD)
    WriteByte(token)
    WriteUShort(status)
    WriteUShort(curCmd)
    WriteBytes(BitConverter.GetBytes(rowCount))
  End Sub

  Public Sub ErrorToken(number As Integer, severity As Byte, message As String)
    If message.Length > 4000 Then message = message.Substring(0, 4000)
    ' The server name is always "localhost" and the line number is always 1, unlike SQL Server,
    ' which reports its own instance name and the batch line where the error was raised.
    Dim server = "localhost"
    WriteByte(&HAA)
    WriteUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
    WriteInt(number)
    WriteByte(1)
    WriteByte(severity)
    WriteUShort(message.Length)
    WriteBytes(Encoding.Unicode.GetBytes(message))
    BVarChar(server)
    BVarChar("")
    WriteInt(1)
  End Sub

  Public Sub ResultSet(outcome As SqlEngine.Outcome)
    WriteByte(&H81)
    WriteUShort(outcome.Columns.Count)
    For Each col In outcome.Columns
      WriteInt(0)
      ' Every column is flagged nullable with user type 0, whereas SQL Server reports the real
      ' nullability of each column.
      WriteUShort(1)
      Select Case col.Type
        Case SqlEngine.ColumnType.Int : WriteBytes({&H26, 4})
        Case SqlEngine.ColumnType.BigInt : WriteBytes({&H26, 8})
        Case SqlEngine.ColumnType.Float : WriteBytes({&H6D, 8})
        Case SqlEngine.ColumnType.Decimal : WriteBytes({&H6C, 17, 38, CByte(col.Scale)})
        Case SqlEngine.ColumnType.Bit : WriteBytes({&H68, 1})
        Case SqlEngine.ColumnType.DateTime : WriteBytes({&H6F, 8})
        Case SqlEngine.ColumnType.Binary : WriteBytes({&HA5, &HFF, &HFF})
        ' Any column type not listed above, text included, is described as nvarchar(max) with this
        ' fixed collation and sent as PLP, while SQL Server reports the declared type and length.
        Case Else
          WriteBytes({&HE7, &HFF, &HFF})
          WriteBytes(Collation)
      End Select
      BVarChar(If(col.Name, ""))
    Next
    For Each row In outcome.Rows
      WriteByte(&HD1)
      For i = 0 To outcome.Columns.Count - 1
        WriteValue(outcome.Columns(i), row(i))
      Next
    Next
  End Sub

  Private Sub WriteValue(col As SqlEngine.Column, value As Object)
    Dim isNull = value Is Nothing OrElse TypeOf value Is DBNull
    Select Case col.Type
      Case SqlEngine.ColumnType.Int
        If isNull Then WriteByte(0) Else WriteByte(4) : WriteInt(Convert.ToInt32(value))
      Case SqlEngine.ColumnType.BigInt
        If isNull Then WriteByte(0) Else WriteByte(8) : WriteBytes(BitConverter.GetBytes(Convert.ToInt64(value)))
      Case SqlEngine.ColumnType.Float
        If isNull Then WriteByte(0) Else WriteByte(8) : WriteBytes(BitConverter.GetBytes(Convert.ToDouble(value)))
      Case SqlEngine.ColumnType.Bit
        If isNull Then WriteByte(0) Else WriteByte(1) : WriteByte(If(Convert.ToBoolean(value), CByte(1), CByte(0)))
      Case SqlEngine.ColumnType.Decimal
        If isNull Then
          WriteByte(0)
        Else
          Dim d = Convert.ToDecimal(value)
          Dim scaled = Decimal.Truncate(Math.Round(Math.Abs(d), col.Scale, MidpointRounding.AwayFromZero) * CDec(Math.Pow(10, col.Scale)))
          Dim bits = Decimal.GetBits(scaled)
          WriteByte(17)
          WriteByte(If(d < 0, CByte(0), CByte(1)))
          WriteInt(bits(0)) : WriteInt(bits(1)) : WriteInt(bits(2)) : WriteInt(0)
        End If
      Case SqlEngine.ColumnType.DateTime
        If isNull Then
          WriteByte(0)
        Else
          Dim d = CType(value, DateTime)
          Dim since = d - New DateTime(1900, 1, 1)
          WriteByte(8)
          WriteInt(since.Days)
          WriteInt(CInt(Math.Round((since - TimeSpan.FromDays(since.Days)).TotalMilliseconds * 0.3)))
        End If
      Case Else
        If isNull Then
          WriteBytes(BitConverter.GetBytes(&HFFFFFFFFFFFFFFFFUL))
        Else
          Dim raw = If(col.Type = SqlEngine.ColumnType.Binary, CType(value, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
          WriteBytes(BitConverter.GetBytes(CULng(raw.Length)))
          If raw.Length > 0 Then
            WriteInt(raw.Length)
            WriteBytes(raw)
          End If
          WriteInt(0)
        End If
    End Select
  End Sub
End Class
