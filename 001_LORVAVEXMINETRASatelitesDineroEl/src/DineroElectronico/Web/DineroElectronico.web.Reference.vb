' Client proxy that forwards each call of the IDineroElectronicoService contract to a remote WCF
' service through the channel that ClientBase creates. A caller picks one of the constructors to
' choose the endpoint, either from configuration or from a binding and address given in code, and
' then calls the operations. Each operation is a single request–reply call whose return value
' comes straight from the service. The class holds no state of its own beyond what ClientBase
' keeps, so closing or aborting the client is up to the caller.
Option Strict On
Option Explicit On

Imports System.ServiceModel

Namespace DineroElectronico.Web
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class DineroElectronicoServiceClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService)
        Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService
        
        ''' <summary>
        ''' Uses the one endpoint in configuration for this contract; ClientBase throws if
        ''' configuration has none, or more than one, for it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks a named endpoint element from configuration, whose contract must match this
        ''' service contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding and behaviors from the named endpoint but replaces its address with the
        ''' given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, since both binding and address are supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function Hello() As String Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService.Hello
            Return MyBase.Channel.Hello
        End Function
        
        ''' <summary>
        ''' The comprobante string is sent unchanged, so any encoding of it is the caller's job;
        ''' nothing here catches faults or communication errors, so they reach the caller as
        ''' exceptions.
        ''' </summary>
        Public Function SaveFacturaToDineroElectronico(ByVal ComprobanteB64 As String) As Integer Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService.SaveFacturaToDineroElectronico
            Return MyBase.Channel.SaveFacturaToDineroElectronico(ComprobanteB64)
        End Function
        
        Public Function MonederoBalance(ByVal EmpresaRfc As String, ByVal NoTarjeta As String) As Double Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService.MonederoBalance
            Return MyBase.Channel.MonederoBalance(EmpresaRfc, NoTarjeta)
        End Function
        
        ''' <summary>
        ''' The amount is passed through as given and the Integer result is whatever the service
        ''' returns.
        ''' </summary>
        Public Function MonederoCargo(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteCargo As Double) As Integer Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService.MonederoCargo
            Return MyBase.Channel.MonederoCargo(EmpresaRfc, NoTarjeta, ImporteCargo)
        End Function
        
        Public Function MonederoAbono(ByVal EmpresaRfc As String, ByVal NoTarjeta As String, ByVal ImporteAbono As Double) As Integer Implements LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService.MonederoAbono
            Return MyBase.Channel.MonederoAbono(EmpresaRfc, NoTarjeta, ImporteAbono)
        End Function
    End Class
End Namespace
