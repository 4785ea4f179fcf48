' Stand-in for the central electronic-money service (the concentrator), which cannot be had: a
' small SOAP 1.1 service on this machine that answers the contract of the program's proxy
' (namespace http://tempuri.org/, actions IDineroElectronicoService/<operation>). It keeps the
' wallets (a balance per company RFC and card) and the invoices it receives in its own store,
' an XML file in its data folder.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Public Class Service
  Implements IDisposable
  Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
  Private Shared ReadOnly Tempuri As XNamespace = "http://tempuri.org/"
  Private ReadOnly m_Listener As New HttpListener
  Private ReadOnly m_StoreFile As String
  Private ReadOnly m_Store As New DataSet("Concentrador")

  Public Sub New(prefix As String, dataFolder As String)
    m_Listener.Prefixes.Add(prefix)
    Directory.CreateDirectory(dataFolder)
    m_StoreFile = Path.Combine(dataFolder, "concentrador.xml")
    Dim wallets = m_Store.Tables.Add("Monedero")
    wallets.Columns.Add("EmpresaRfc", GetType(String))
    wallets.Columns.Add("NoTarjeta", GetType(String))
    wallets.Columns.Add("Saldo", GetType(Double))
    Dim invoices = m_Store.Tables.Add("Factura")
    invoices.Columns.Add("Id", GetType(Integer))
    invoices.Columns.Add("Recibida", GetType(Date))
    invoices.Columns.Add("Comprobante", GetType(String))
    If File.Exists(m_StoreFile) Then m_Store.ReadXml(m_StoreFile)
  End Sub

  Public ReadOnly Property Invoices As DataTable
    Get
      Return m_Store.Tables("Factura")
    End Get
  End Property

  Public Sub Start()
    m_Listener.Start()
    Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
    t.Start()
  End Sub

  Private Sub Serve()
    While m_Listener.IsListening
      Dim context As HttpListenerContext
      Try
        context = m_Listener.GetContext()
      Catch ex As Exception
        Exit While
      End Try
      Try
        Dim request = XDocument.Load(context.Request.InputStream)
        Dim call_ = request.Root.Element(Soap + "Body").Elements().First()
        Dim result As String
        SyncLock m_Store
          result = Perform(call_.Name.LocalName, Function(name) CStr(call_.Element(Tempuri + name)))
          m_Store.WriteXml(m_StoreFile, XmlWriteMode.WriteSchema)
        End SyncLock
        Reply(context, 200, New XElement(Tempuri + (call_.Name.LocalName & "Response"), New XElement(Tempuri + (call_.Name.LocalName & "Result"), result)))
      Catch ex As Exception
        Reply(context, 500, New XElement(Soap + "Fault", New XElement("faultcode", "s:Client"), New XElement("faultstring", ex.Message)))
      End Try
    End While
  End Sub

  ''' <summary>Runs an operation of the contract; arg gives its parameters by name.</summary>
  Private Function Perform(operation As String, arg As Func(Of String, String)) As String
    Select Case operation
      Case "Hello"
        Return "Hello"
      Case "SaveFacturaToDineroElectronico"
        XDocument.Parse(arg("ComprobanteB64"))
        Dim id = Invoices.Rows.Count + 1
        Invoices.Rows.Add(id, Now, arg("ComprobanteB64"))
        Return id.ToString()
      Case "MonederoBalance"
        Return Wallet(arg("EmpresaRfc"), arg("NoTarjeta"))("Saldo").ToString()
      Case "MonederoCargo", "MonederoAbono"
        Dim amount = Double.Parse(arg(If(operation = "MonederoCargo", "ImporteCargo", "ImporteAbono")), CultureInfo.InvariantCulture)
        Dim row = Wallet(arg("EmpresaRfc"), arg("NoTarjeta"))
        If amount <= 0 OrElse (operation = "MonederoCargo" AndAlso CDbl(row("Saldo")) < amount) Then Return "0"
        row("Saldo") = CDbl(row("Saldo")) + If(operation = "MonederoCargo", -amount, amount)
        Return "1"
      Case Else
        Throw New InvalidOperationException("Operación desconocida: " & operation)
    End Select
  End Function

  Private Function Wallet(rfc As String, card As String) As DataRow
    Dim wallets = m_Store.Tables("Monedero")
    Dim found = wallets.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) CStr(r("EmpresaRfc")) = rfc AndAlso CStr(r("NoTarjeta")) = card)
    Return If(found, wallets.Rows.Add(rfc, card, 0.0))
  End Function

  Private Shared Sub Reply(context As HttpListenerContext, status As Integer, body As XElement)
    Dim envelope As New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "s", Soap), New XElement(Soap + "Body", body)))
    Dim bytes = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
    context.Response.StatusCode = status
    context.Response.KeepAlive = False
    context.Response.ContentType = "text/xml; charset=utf-8"
    context.Response.OutputStream.Write(bytes, 0, bytes.Length)
    context.Response.Close()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    m_Listener.Close()
  End Sub
End Class
