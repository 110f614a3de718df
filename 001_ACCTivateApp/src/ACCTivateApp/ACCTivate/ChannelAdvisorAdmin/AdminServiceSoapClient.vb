Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
    
    ''' <summary>
    ''' Client for the admin contract. Each call goes through the channel that ClientBase builds
    ''' from the endpoint configuration or binding given to the constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class AdminServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.AdminServiceSoap)
        
        ''' <summary>
        ''' Takes the endpoint for this contract from the application's configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The address given here replaces the one in the named endpoint configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Configures the client entirely in code, with no configuration entry needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function RequestAccess(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.RequestAccessRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.RequestAccessResponse
            ' Sends the caller's wrapper unchanged; its credentials travel as a SOAP header.
            Return MyBase.Channel.RequestAccess(request)
        End Function
        
        ''' <summary>
        ''' Builds the request wrapper from the two arguments, sends it through the message overload
        ''' and returns only the inner result. Faults and communication errors from the channel
        ''' reach the caller.
        ''' </summary>
        Public Function RequestAccess(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.APICredentials, ByVal localID As Integer) As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.APIResultOfBoolean
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.RequestAccessRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.RequestAccessRequest()
            inValue.APICredentials = APICredentials
            inValue.localID = localID
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.RequestAccessResponse = Me.RequestAccess(inValue)
            Return retVal.RequestAccessResult
        End Function
        
    End Class
End Namespace
