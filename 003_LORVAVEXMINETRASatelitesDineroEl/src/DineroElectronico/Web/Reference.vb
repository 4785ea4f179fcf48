Namespace DineroElectronico.Web

    ''' <summary>
    ''' ConfigurationName must equal the contract attribute of the endpoint in the config file, or
    ''' the endpoint lookup fails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="DineroElectronico.Web.IDineroElectronicoService")>  _
    Public Interface IDineroElectronicoService

        ''' <summary>
        ''' Action and ReplyAction must match the server's SOAP actions exactly, or the service
        ''' cannot dispatch the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/Hello", ReplyAction:="http://tempuri.org/IDineroElectronicoService/HelloResponse")>  _
        Function Hello() As String

        ''' <summary>
        ''' Both string parts join into one Action; changing any character alters the action sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/SaveFacturaToDineroElectronico", ReplyAction:="http://tempuri.org/IDineroElectronicoService/SaveFacturaToDineroElectronicoRe" & _
            "sponse")>  _
        Function SaveFacturaToDineroElectronico(ByVal ComprobanteB64 As String) As Integer

        ''' <summary>
        ''' Amounts travel as Double, so a value such as 0.10 is carried as its nearest binary
        ''' value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoBalance", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoBalanceResponse")>  _
        Function MonederoBalance(ByVal EmpresaRfc As String, ByVal NoTarjeta As String) As Double

        ''' <summary>
        ''' A timeout does not show whether the server applied the charge, so a blind retry can
        ''' apply it twice.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoCargo", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoCargoResponse")>  _
        Function MonederoCargo(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteCargo As Double) As Integer

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoAbono", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoAbonoResponse")>  _
        Function MonederoAbono(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteAbono As Double) As Integer
    End Interface

    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DineroElectronicoServiceClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService)
        Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService

        ''' <summary>
        ''' Reads the endpoint from configuration and throws if the contract has no endpoint there
        ''' or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' This address replaces the configured one and must be a valid absolute URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function Hello() As String Implements IDineroElectronicoService.Hello
            Return MyBase.Channel.Hello
        End Function

        Public Function SaveFacturaToDineroElectronico(ByVal ComprobanteB64 As String) As Integer Implements IDineroElectronicoService.SaveFacturaToDineroElectronico
            Return MyBase.Channel.SaveFacturaToDineroElectronico(ComprobanteB64)
        End Function

        Public Function MonederoBalance(ByVal EmpresaRfc As String, ByVal NoTarjeta As String) As Double Implements IDineroElectronicoService.MonederoBalance
            Return MyBase.Channel.MonederoBalance(EmpresaRfc, NoTarjeta)
        End Function

        Public Function MonederoCargo(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteCargo As Double) As Integer Implements IDineroElectronicoService.MonederoCargo
            Return MyBase.Channel.MonederoCargo(EmpresaRfc, NoTarjeta, ImporteCargo)
        End Function

        Public Function MonederoAbono(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteAbono As Double) As Integer Implements IDineroElectronicoService.MonederoAbono
            Return MyBase.Channel.MonederoAbono(EmpresaRfc, NoTarjeta, ImporteAbono)
        End Function
    End Class
End Namespace
