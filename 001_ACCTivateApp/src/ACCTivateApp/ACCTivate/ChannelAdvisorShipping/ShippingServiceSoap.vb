' Declares the SOAP contract that a WCF client proxy uses to call the ChannelAdvisor shipping web
' service, and that service's own result status enum. Each operation takes one request wrapper
' object and returns one response wrapper. Each operation is marked to use XmlSerializer rather
' than the default data-contract serializer, so the wrapper classes' XML attributes govern the
' wire format. The SOAP action of each call is the service namespace followed by the operation
' name. The interface holds no state and needs no call order.
Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorShipping
    
    ''' <summary>
    ''' ConfigurationName must match the contract name used by the client endpoint in the
    ''' application's service-model configuration, or channel creation cannot find the endpoint.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://api.channeladvisor.com/webservices/", ConfigurationName:="ChannelAdvisorShipping.ShippingServiceSoap")>  _
    Public Interface ShippingServiceSoap
        
        ''' <summary>
        ''' Renaming an operation here does not change what is sent, because the Action string fixes
        ''' the SOAP action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetShippingRateList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetShippingRateList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingRateListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetShippingCarrierList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetShippingCarrierList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetShippingCarrierListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetOrderShipmentHistoryList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetOrderShipmentHistoryList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.GetOrderShipmentHistoryListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SubmitOrderShipmentList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function SubmitOrderShipmentList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.SubmitOrderShipmentListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/Ping", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function Ping(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorShipping.PingResponse
        
    End Interface
    
    ''' <summary>
    ''' Has the same members and values as ResultStatus in the admin namespace, but it is a separate
    ''' type, so converting between them goes through the shared integers 0 and 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://api.channeladvisor.com/webservices/")>  _
    Public Enum ResultStatus
        
        Success = 0
        
        Failure = 1
    End Enum
    
End Namespace
