' Constructors for a WCF client of the ICatalog contract, each handing its arguments to
' ClientBase, which builds the channel from a named configuration endpoint or an explicit binding
' and address.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ICatalog)
        
        ''' <summary>
        ''' Leaves ClientBase to find the configured endpoint for ICatalog.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The given address replaces the configured one while keeping its binding.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration entry at all.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
    End Class
    
End Namespace
