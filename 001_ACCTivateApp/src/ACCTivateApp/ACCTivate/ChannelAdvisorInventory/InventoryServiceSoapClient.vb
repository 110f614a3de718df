Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorInventory
    
    ''' <summary>
    ''' Client for the inventory contract. The three operations shown each have a message-form
    ''' method, and two of them also have a parameter-form overload that builds the request wrapper.
    ''' The credentials passed in go into each request's SOAP header.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class InventoryServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ChannelAdvisorInventory.InventoryServiceSoap)
        
        ''' <summary>
        ''' Uses the endpoint configured for this contract, with no name needed.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element when the configuration holds more than one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client in code from an explicit binding and address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetDistributionCenterList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetDistributionCenterListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetDistributionCenterListResponse
            ' This operation has only the message form, so callers fill
            ' GetDistributionCenterListRequest themselves and read GetDistributionCenterListResult
            ' from the reply.
            Return MyBase.Channel.GetDistributionCenterList(request)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetInventoryItemQuantityInfo(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoResponse
            Return MyBase.Channel.GetInventoryItemQuantityInfo(request)
        End Function
        
        ''' <summary>
        ''' Copies the credentials, account and SKU into a new request, sends it through the message
        ''' overload and returns only the inner envelope.
        ''' </summary>
        Public Function GetInventoryItemQuantityInfo(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.APICredentials, ByVal accountID As String, ByVal sku As String) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.APIResultOfQuantityInfoResponse
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            ' accountID and sku are nullable elements, so Nothing is sent as a nil element rather
            ' than left out.
            inValue.sku = sku
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoResponse = Me.GetInventoryItemQuantityInfo(inValue)
            Return retVal.GetInventoryItemQuantityInfoResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateInventoryItemQuantityAndPriceList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListResponse
            Return MyBase.Channel.UpdateInventoryItemQuantityAndPriceList(request)
        End Function
        
        ''' <summary>
        ''' Places the array in the request as given; each element becomes one
        ''' InventoryItemQuantityAndPrice entry in the body.
        ''' </summary>
        Public Function UpdateInventoryItemQuantityAndPriceList(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.APICredentials, ByVal accountID As String, ByVal itemQuantityAndPriceList() As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.InventoryItemQuantityAndPrice) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.APIResultOfArrayOfUpdateInventoryItemResponse
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            inValue.itemQuantityAndPriceList = itemQuantityAndPriceList
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListResponse = Me.UpdateInventoryItemQuantityAndPriceList(inValue)
            ' Returns the envelope, which carries Status, MessageCode, Message and Data but
            ' declares no per-item payload.
            Return retVal.UpdateInventoryItemQuantityAndPriceListResult
        End Function
        
    End Class
End Namespace
