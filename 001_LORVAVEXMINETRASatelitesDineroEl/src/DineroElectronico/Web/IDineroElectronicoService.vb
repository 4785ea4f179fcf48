' Service contract shared by the client proxy and its channel. It declares five request–reply
' operations, and the attributes set the action and reply action that each message carries.
Option Strict On
Option Explicit On


Namespace DineroElectronico.Web
    
    ''' <summary>
    ''' ConfigurationName is the value that endpoint elements in configuration must name as their
    ''' contract, so changing it means changing those entries too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="DineroElectronico.Web.IDineroElectronicoService")>  _
    Public Interface IDineroElectronicoService
        
        ''' <summary>
        ''' Action and ReplyAction must equal the values the service publishes, or the service will
        ''' not dispatch the message and the reply will not be matched.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/Hello", ReplyAction:="http://tempuri.org/IDineroElectronicoService/HelloResponse")>  _
        Function Hello() As String
        
        ''' <summary>
        ''' The reply action is split over two lines and joined with the &amp; operator; the joined
        ''' text must still end in SaveFacturaToDineroElectronicoResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/SaveFacturaToDineroElectronico", ReplyAction:="http://tempuri.org/IDineroElectronicoService/SaveFacturaToDineroElectronicoResp"& _
            "onse")>  _
        Function SaveFacturaToDineroElectronico(ByVal ComprobanteB64 As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoBalance", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoBalanceResponse")>  _
        Function MonederoBalance(ByVal EmpresaRfc As String, ByVal NoTarjeta As String) As Double
        
        ''' <summary>
        ''' Amounts travel as Double in both MonederoCargo and MonederoAbono, and only an Integer
        ''' comes back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoCargo", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoCargoResponse")>  _
        Function MonederoCargo(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteCargo As Double) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDineroElectronicoService/MonederoAbono", ReplyAction:="http://tempuri.org/IDineroElectronicoService/MonederoAbonoResponse")>  _
        Function MonederoAbono(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteAbono As Double) As Integer
    End Interface
End Namespace
