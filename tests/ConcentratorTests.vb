Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.ServiceModel.Configuration
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Utilities
Imports Xunit

''' <summary>Option AC: the imported invoices go to the electronic-money concentrator.</summary>
<Collection("Sql")>
Public Class ConcentratorTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test computes its own address.
    ''' </summary>
    Private ReadOnly Address As String
    Private ReadOnly Sql As SqlServerFixture

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        ' The concentrator on a free port of this machine, so that runs side by side do not share one: App.config's endpoint points at it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Address = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/DineroElectronicoService/"
        probe.Stop()
        ' Only the in-memory configuration section is changed, and only its first client endpoint.
        ' Clients created afterwards in this process use the new address.
        CType(ConfigurationManager.GetSection("system.serviceModel/client"), ClientSection).Endpoints(0).Address = New Uri(Address)
        Dim database = NewSystem(sql, installed:=False)
        ' Installs the invoice interfaces and then two sample invoices. The send test expects
        ' exactly those two.
        RunScript(sql, database, "002_LORVAVEXMINETRASatelitesFacturak/src/Database/Interfaces.sql")
        RunScript(sql, database, "stubs/SampleData/Facturas.sql")
    End Sub

    <Fact>
    Public Sub TheInvoicesAreSentAndTheServiceHoldsThem()
        ' Each run gets its own folder under the temp directory, so stored data never carries over
        ' between runs.
        Using service As New DineroElectronicoService.Service(Address, Path.Combine(Path.GetTempPath(), "de-service-" & Guid.NewGuid().ToString("N")))
            service.Start()
            Dim r = New Robot(Sub(f) Robot.Click(f, "SendSimpleButton")).Run("AC")
            Assert.Equal({"Facturas transmitidas: 2."}, r.Messages)
            Assert.Equal(2, service.Invoices.Rows.Count)
            ' Row 1 is the second invoice sent. Its serialized Comprobante is turned back into an
            ' object to check the values that came from the sample script.
            Dim second = DeserializeConprobante(CStr(service.Invoices.Rows(1)("Comprobante")))
            Assert.Equal(1002L, second.NumReferencia)
            Assert.Equal("Luis Gómez", second.NombreHuesp)
            Assert.Equal(535.5D, second.totImporte)
        End Using
    End Sub

    <Fact>
    Public Sub AStoppedServiceIsReported()
        ' No service is started at the address, so the send fails with a single connection
        ' message.
        Dim r = New Robot(Sub(f) Robot.Click(f, "SendSimpleButton")).Run("AC")
        Assert.Single(r.Messages)
        Assert.StartsWith("No se pudo conectar con el concentrador de Dinero Electrónico", r.Messages(0))
    End Sub
End Class
