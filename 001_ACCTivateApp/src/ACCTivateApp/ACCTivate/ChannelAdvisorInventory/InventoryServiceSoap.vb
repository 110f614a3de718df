Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorInventory
    
    ''' <summary>
    ''' Contract for the inventory web service. ConfigurationName must match the client endpoint
    ''' entry in configuration. This file compiles with Option Strict On, unlike the order and
    ''' shipping contracts.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://api.channeladvisor.com/webservices/", ConfigurationName:="ChannelAdvisorInventory.InventoryServiceSoap")>  _
    Public Interface InventoryServiceSoap
        
        ''' <summary>
        ''' The return type name ends in 1 (DoesSkuExistResponse1), and so does
        ''' SynchInventoryItem's. Keep those exact names when calling.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/DoesSkuExist", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function DoesSkuExist(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DoesSkuExistRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DoesSkuExistResponse1
        
        ''' <summary>
        ''' Every operation here uses XmlSerializerFormat, so the message types rely on
        ''' XmlSerializer attributes for their wire shape.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/DoesSkuExistList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function DoesSkuExistList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DoesSkuExistListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DoesSkuExistListResponse
        
        ''' <summary>
        ''' The Action is one unbroken literal that spells the method name exactly. WCF sends this
        ''' string as the SOAP action header, and the service routes the call by it. A typo here
        ''' sends the request to a different operation or to one the service does not know, while
        ''' the method name still compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemListResponse
        
        ''' <summary>
        ''' The Action text is split across lines. The pieces must join with nothing in between:
        ''' "...WithFullDetai" &amp; "l" gives GetInventoryItemListWithFullDetail.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemListWithFullDetai" & _
            "l", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemListWithFullDetail(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemListWithFullDetailRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemListWithFullDetailResponse
        
        ''' <summary>
        ''' The request travels as a single GetFilteredInventoryItemListRequest object, and the
        ''' reply comes back as one response object. The interface declares only this synchronous
        ''' form and no async pair. A call through a channel therefore blocks until the response
        ''' arrives or the channel faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetFilteredInventoryItemList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetFilteredInventoryItemList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetFilteredInventoryItemListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetFilteredInventoryItemListResponse
        
        ''' <summary>
        ''' ReplyAction "*" tells WCF not to match the reply's action header. Whether the client
        ''' accepts the reply then depends only on whether the response body deserializes into
        ''' GetFilteredSkuListResponse through XmlSerializer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetFilteredSkuList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetFilteredSkuList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetFilteredSkuListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetFilteredSkuListResponse
        
        ''' <summary>
        ''' Because Action is set explicitly, renaming this method would not change what goes on the
        ''' wire. Changing the Action text would, and the service would then no longer recognise the
        ''' call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemShippingInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemShippingInfo(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemShippingInfoRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemShippingInfoResponse
        
        ''' <summary>
        ''' The name shares "Quantity" with GetInventoryQuantity and GetInventoryQuantityList below.
        ''' Each of the three has its own action and its own request and response types. A request
        ''' built for one cannot be passed to another, because each parameter type is fixed by its
        ''' signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemQuantityInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemQuantityInfo(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemQuantityInfoResponse
        
        ''' <summary>
        ''' Split mid-word, the two pieces join to GetClassificationConfigurationInformation. Edit
        ''' both pieces together.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetClassificationConfigurationInfor" & _
            "mation", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetClassificationConfigurationInformation(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetClassificationConfigurationInformationRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetClassificationConfigurationInformationResponse
        
        ''' <summary>
        ''' The action is one literal here, so editing it needs no care about joined fragments. The
        ''' URI prefix before the operation name must still stay identical to the one used by every
        ''' other operation in this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemAttributeList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemAttributeList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemAttributeListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemAttributeListResponse
        
        ''' <summary>
        ''' Each method carries an OperationContract and its own XmlSerializerFormat. An operation
        ''' added without XmlSerializerFormat would fall back to DataContractSerializer. Its message
        ''' types, shaped by XmlSerializer attributes, would then not produce the same XML.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemVariationInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemVariationInfo(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemVariationInfoRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemVariationInfoResponse
        
        ''' <summary>
        ''' No Name is set on the OperationContract, so WCF takes the operation name
        ''' GetInventoryItemStoreInfo from the method for the contract description. The Action
        ''' string still decides what is sent in the header.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemStoreInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemStoreInfo(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemStoreInfoRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemStoreInfoResponse
        
        ''' <summary>
        ''' IsOneWay is not set, so this operation, like every other one here, is request-reply.
        ''' Each call waits for a response message even when the caller only needs to know that the
        ''' request was accepted.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryItemImageList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryItemImageList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemImageListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryItemImageListResponse
        
        ''' <summary>
        ''' This action differs from the next one only by the trailing "List". A slip that drops
        ''' those four characters would send a list-shaped body under the single-item action, and
        ''' the service would read it against the wrong message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryQuantity", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryQuantity(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryQuantityRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryQuantityResponse
        
        ''' <summary>
        ''' XmlSerializer builds the request body from the public members of
        ''' GetInventoryQuantityListRequest. What is sent for members the caller leaves unset is
        ''' decided by that type's own serialization attributes, not by anything declared on this
        ''' method.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetInventoryQuantityList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetInventoryQuantityList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryQuantityListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetInventoryQuantityListResponse
        
        ''' <summary>
        ''' Every Action in this interface is the contract's service namespace followed by the
        ''' operation name, here GetDistributionCenterList. A new operation should follow the same
        ''' pattern unless the service's description says otherwise.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetDistributionCenterList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetDistributionCenterList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetDistributionCenterListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetDistributionCenterListResponse
        
        ''' <summary>
        ''' No FaultContract is declared on this or any other operation in the interface. A SOAP
        ''' fault returned by the service therefore reaches the caller as a FaultException without a
        ''' typed detail, and it must be caught as such.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/DeleteInventoryItem", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function DeleteInventoryItem(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DeleteInventoryItemRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DeleteInventoryItemResponse
        
        ''' <summary>
        ''' The return type is SynchInventoryItemResponse1, while SynchInventoryItemList returns
        ''' SynchInventoryItemListResponse without a suffix.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SynchInventoryItem", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function SynchInventoryItem(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.SynchInventoryItemRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.SynchInventoryItemResponse1
        
        ''' <summary>
        ''' Both synch operations use unbroken Action literals. This differs from the
        ''' UpdateInventoryItemQuantityAndPrice pair below, whose split literals need their joins
        ''' checked whenever either action is edited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/SynchInventoryItemList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function SynchInventoryItemList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.SynchInventoryItemListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.SynchInventoryItemListResponse
        
        ''' <summary>
        ''' The pieces join to UpdateInventoryItemQuantityAndPrice. That action differs from the
        ''' list operation below only by the trailing "List".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/UpdateInventoryItemQuantityAndPric" & _
            "e", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function UpdateInventoryItemQuantityAndPrice(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceResponse
        
        ''' <summary>
        ''' The joined text must end in "PriceList". If the last fragment is lost, the single-item
        ''' action is sent instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/UpdateInventoryItemQuantityAndPric" & _
            "eList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function UpdateInventoryItemQuantityAndPriceList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.UpdateInventoryItemQuantityAndPriceListResponse
        
        ''' <summary>
        ''' This pairs with RemoveLabelListFromInventoryItemList below. The two actions differ in
        ''' the verb and in "To" versus "From", and only the Remove action is split across lines.
        ''' Keep each pair of request and response types matched to its own operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/AssignLabelListToInventoryItemList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function AssignLabelListToInventoryItemList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.AssignLabelListToInventoryItemListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.AssignLabelListToInventoryItemListResponse
        
        ''' <summary>
        ''' The pieces join to RemoveLabelListFromInventoryItemList, split after "InventoryItemLi".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/RemoveLabelListFromInventoryItemLi" & _
            "st", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function RemoveLabelListFromInventoryItemList(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.RemoveLabelListFromInventoryItemListRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.RemoveLabelListFromInventoryItemListResponse
        
        ''' <summary>
        ''' AddUpsellRelationship, GetUpsellRelationship and DeleteUpsellRelationship form a set
        ''' whose actions differ only in the leading verb. Each has separate request and response
        ''' types, so one request object cannot be reused across them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/AddUpsellRelationship", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function AddUpsellRelationship(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.AddUpsellRelationshipRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.AddUpsellRelationshipResponse
        
        ''' <summary>
        ''' This uses the singular "Relationship", like Add and Delete. The contract declares no
        ''' list form of the upsell operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetUpsellRelationship", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetUpsellRelationship(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetUpsellRelationshipRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.GetUpsellRelationshipResponse
        
        ''' <summary>
        ''' The response object is returned directly. A caller that discards the return value also
        ''' discards whatever outcome the service reports in it. Only transport errors and SOAP
        ''' faults raise exceptions on the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/DeleteUpsellRelationship", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function DeleteUpsellRelationship(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DeleteUpsellRelationshipRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.DeleteUpsellRelationshipResponse
        
        ''' <summary>
        ''' The action text is the same as Ping on the order and shipping contracts. This contract's
        ''' endpoint decides where it goes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/Ping", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function Ping(ByVal request As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.PingRequest) As ACCTivateApp.ACCTivate.ChannelAdvisorInventory.PingResponse
        
    End Interface
    
    ''' <summary>
    ''' This is an independent copy of ResultStatus. Only the member names Success and Failure
    ''' appear in XML, never 0 or 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://api.channeladvisor.com/webservices/")>  _
    Public Enum ResultStatus
        
        ''' <summary>
        ''' The number 0 exists only inside .NET, where it is also the default of any ResultStatus
        ''' field that is never assigned. A status that was never read from XML or set by code
        ''' therefore reads as Success.
        ''' </summary>
        Success = 0
        
        ''' <summary>
        ''' On reading, XmlSerializer matches only the exact, case-sensitive names declared here.
        ''' Any other text in a ResultStatus element, such as a lowercase "failure" or a status name
        ''' not listed, makes deserialization throw instead of mapping to a value.
        ''' </summary>
        Failure = 1
    End Enum
    
End Namespace
