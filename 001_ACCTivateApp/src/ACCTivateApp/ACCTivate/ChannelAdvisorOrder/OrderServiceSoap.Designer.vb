Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorOrder
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://api.channeladvisor.com/webservices/", ConfigurationName:="ChannelAdvisorOrder.OrderServiceSoap")>  _
    Public Interface OrderServiceSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SetOrdersExportStatus", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function SetOrdersExportStatus(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetOrdersExportStatusRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetOrdersExportStatusResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SubmitOrderRefund", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function SubmitOrderRefund(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SubmitOrderRefundRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SubmitOrderRefundResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SetSellerOrderID", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function SetSellerOrderID(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetSellerOrderIDRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetSellerOrderIDResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SetSellerOrderItemIDList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function SetSellerOrderItemIDList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetSellerOrderItemIDListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SetSellerOrderItemIDListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetOrderRefundHistory", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function GetOrderRefundHistory(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.GetOrderRefundHistoryRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.GetOrderRefundHistoryResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/UpdateOrderList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function UpdateOrderList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.UpdateOrderListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.UpdateOrderListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/OrderMerge", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function OrderMerge(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderMergeRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderMergeResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/OrderSplit", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function OrderSplit(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderSplitRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderSplitResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SubmitOrder", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function SubmitOrder(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SubmitOrderRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.SubmitOrderResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetOrderList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function GetOrderList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.GetOrderListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.GetOrderListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/Ping", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderLineItemBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.Order)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ChannelAdvisorOrder.AddressInfo))>  _
        Function Ping(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.PingRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorOrder.PingResponse
        
    End Interface
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://api.channeladvisor.com/webservices/")>  _
    Public Enum ResultStatus
        
        Success = 0
        
        Failure = 1
    End Enum
    
End Namespace
