' Wraps a SOAP shipping service as a WCF client built on ClientBase. Each operation comes in two
' forms. The request-object form hands its message straight to the channel. The flattened form
' packs loose arguments into a new request object, calls the request form through the contract
' interface, and returns only the single result field of the response. The constructors only
' decide where the endpoint and binding come from, whether from configuration or from code. The
' channel itself is created when Channel is first used by an operation. The contract's Ping member
' is implemented under a prefixed name, which leaves the short name Ping free for the flattened
' overload.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorShipping
    
    ''' <summary>
    ''' Client proxy for the ShippingServiceSoap contract; the interface methods take and return
    ''' whole message objects, while the public overloads take plain arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ShippingServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap)
        Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap
        
        ''' <summary>
        ''' Takes the endpoint for this contract from the application's configuration file instead
        ''' of naming one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName selects which configured endpoint element supplies the binding
        ''' and address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The string remoteAddress replaces the address from the named configuration entry, while
        ''' that entry's binding still applies.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Uses no configuration file: the caller builds both the binding and the address in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this request-object form from ordinary IntelliSense
        ''' listings; the flattened overload below is the one intended for everyday calls.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetShippingRateList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListResponse Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap.GetShippingRateList
            ' Any fault or communication error raised by the channel propagates unchanged to the
            ' caller; nothing here catches or retries.
            Return MyBase.Channel.GetShippingRateList(request)
        End Function
        
        ''' <summary>
        ''' Builds one GetShippingRateListRequest from the credentials, account, cart and address
        ''' arguments, then unwraps the rate result from the response.
        ''' </summary>
        Public Function GetShippingRateList(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APICredentials, ByVal accountID As String, ByVal cartID As Integer, ByVal street As String, ByVal city As String, ByVal state As String, ByVal postalCode As String, ByVal country As String) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APIResultOfShippingRateResult
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            inValue.cartID = cartID
            inValue.street = street
            inValue.city = city
            inValue.state = state
            inValue.postalCode = postalCode
            inValue.country = country
            ' Casting Me to the contract interface binds this call to the message-form member
            ' instead of this overload's own loose-argument signature.
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListResponse = CType(Me,ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap).GetShippingRateList(inValue)
            ' Only GetShippingRateListResult is returned; the response wrapper itself is
            ' discarded.
            Return retVal.GetShippingRateListResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetShippingCarrierList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListResponse Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap.GetShippingCarrierList
            Return MyBase.Channel.GetShippingCarrierList(request)
        End Function
        
        ''' <summary>
        ''' Carrier lookup needs only credentials and the account ID, so the request carries just
        ''' those two values.
        ''' </summary>
        Public Function GetShippingCarrierList(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APICredentials, ByVal accountID As String) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APIResultOfArrayOfShippingCarrier
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListResponse = CType(Me,ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap).GetShippingCarrierList(inValue)
            Return retVal.GetShippingCarrierListResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetOrderShipmentHistoryList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListResponse Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap.GetOrderShipmentHistoryList
            Return MyBase.Channel.GetOrderShipmentHistoryList(request)
        End Function
        
        ''' <summary>
        ''' Both ID lists go into the request as the same array references the caller passed;
        ''' nothing here checks them for Nothing or for being empty.
        ''' </summary>
        Public Function GetOrderShipmentHistoryList(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APICredentials, ByVal accountID As String, ByVal orderIDList() As Integer, ByVal clientOrderIdentifierList() As String) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APIResultOfArrayOfOrderShipmentHistoryResponse
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            inValue.orderIDList = orderIDList
            inValue.clientOrderIdentifierList = clientOrderIdentifierList
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListResponse = CType(Me,ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap).GetOrderShipmentHistoryList(inValue)
            Return retVal.GetOrderShipmentHistoryListResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SubmitOrderShipmentList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListResponse Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap.SubmitOrderShipmentList
            Return MyBase.Channel.SubmitOrderShipmentList(request)
        End Function
        
        ''' <summary>
        ''' Sends every OrderShipment in shipmentList in one request; the reply's per-shipment
        ''' outcomes arrive together in one APIResultOfArrayOfShipmentResponse.
        ''' </summary>
        Public Function SubmitOrderShipmentList(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APICredentials, ByVal accountID As String, ByVal shipmentList() As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.OrderShipment) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APIResultOfArrayOfShipmentResponse
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListRequest()
            inValue.APICredentials = APICredentials
            inValue.accountID = accountID
            inValue.shipmentList = shipmentList
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListResponse = CType(Me,ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap).SubmitOrderShipmentList(inValue)
            Return retVal.SubmitOrderShipmentListResult
        End Function
        
        ''' <summary>
        ''' Implements the contract's Ping under a longer name, because the class-level name Ping
        ''' belongs to the flattened overload.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ChannelAdvisorShipping_ShippingServiceSoap_Ping(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingResponse Implements ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap.Ping
            Return MyBase.Channel.Ping(request)
        End Function
        
        ''' <summary>
        ''' Sends only credentials, which makes this the lightest call for checking that the
        ''' endpoint and credentials are accepted.
        ''' </summary>
        Public Function Ping(ByVal APICredentials As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APICredentials) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.APIResultOfString
            Dim inValue As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingRequest = New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingRequest()
            inValue.APICredentials = APICredentials
            ' The interface cast is required here: under Option Strict, Me.Ping(inValue) would
            ' resolve to the overload taking APICredentials and would not compile.
            Dim retVal As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingResponse = CType(Me,ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoap).Ping(inValue)
            Return retVal.PingResult
        End Function
    End Class
End Namespace
