Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorOrder
    
    ''' <summary>
    ''' Typed client for the OrderServiceSoap contract; ClientBase builds the channel from whatever
    ''' binding and address the chosen constructor supplies.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class OrderServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderServiceSoap)
        
        ''' <summary>
        ''' Takes binding and address from the single client endpoint configured for this contract
        ''' in the application's configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint element from configuration, so the name must match an entry
        ''' there.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint's binding, but this address string replaces the configured
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration entry, because both binding and address come from the caller.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
    End Class
End Namespace
