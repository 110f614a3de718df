Namespace ACCTivateApp.ACCTivate.ZnodeOrder
    
    ''' <summary>
    ''' Declares the order operations of the remote service: queries that return an OrderCollection
    ''' and updates that return a Response. As with the inventory contract, every operation has a
    ''' blocking method and a Begin/End pair bound to the same Action, and ConfigurationName must
    ''' match the contract named in the client endpoint configuration. Parameter names are used as
    ''' message element names, so renaming a parameter changes what is sent even though callers
    ''' still compile.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://middleware.znode.com", ConfigurationName:="ZnodeOrder.IOrder")>  _
    Friend Interface IOrder
        
        ''' <summary>
        ''' Nullable filters left as Nothing go out as nil elements, while accountId and
        ''' downloadFlag are always sent; since OrderOrderDownloadFlag has only NotDownloaded, that
        ''' is the only flag value this client can send.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByAccountId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByAccountIdResponse")>  _
        Function GetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection
        
        ''' <summary>
        ''' The six filter arguments keep the blocking call's order, followed by callback, which
        ''' runs when the reply arrives, and asyncState, which is returned as the AsyncState of the
        ''' IAsyncResult.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersByAccountId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByAccountIdResponse")>  _
        Function BeginGetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        ''' <summary>
        ''' Takes the IAsyncResult returned by the matching Begin call; it waits if the reply has
        ''' not arrived yet and returns the same collection the blocking call would.
        ''' </summary>
        Function EndGetOrdersByAccountId(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' A Nothing portalId is sent as nil rather than as 0, so the two are distinct requests.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByPortalId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByPortalIdResponse")>  _
        Function GetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection
        
        ''' <summary>
        ''' Async start of the portal query; the single filter comes first, then callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersByPortalId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByPortalIdResponse")>  _
        Function BeginGetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndGetOrdersByPortalId(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' Selects by a store name string rather than the numeric portal id used by the
        ''' neighbouring queries.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByStoreName", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStoreNameResponse")>  _
        Function GetOrdersByStoreName(ByVal storeName As String) As OrderCollection
        
        ''' <summary>
        ''' The string argument comes first and the two async arguments last, as in every Begin
        ''' method of this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersByStoreName", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStoreNameResponse")>  _
        Function BeginGetOrdersByStoreName(ByVal storeName As String, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndGetOrdersByStoreName(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' Same date and portal filters as the account query but without accountId or status;
        ''' beginDate and endDate are separate Nullables, so either may be passed as Nothing on its
        ''' own.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByFlag", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByFlagResponse")>  _
        Function GetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection
        
        ''' <summary>
        ''' Two adjacent Nullable(Of Date) arguments mean that swapping beginDate and endDate still
        ''' compiles and sends the bounds under the wrong elements.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersByFlag", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByFlagResponse")>  _
        Function BeginGetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndGetOrdersByFlag(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' status is Nullable, so besides Shipped the only other value a caller can send is
        ''' Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByStatus", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStatusResponse")>  _
        Function GetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection
        
        ''' <summary>
        ''' Status precedes downloadFlag, mirroring GetOrdersByStatus, so a blocking call converts
        ''' to this form by appending the two async arguments.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersByStatus", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStatusResponse")>  _
        Function BeginGetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndGetOrdersByStatus(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' The five search strings are capitalised unlike the other parameters; because parameter
        ''' names become element names, they must keep exactly this spelling. Each may be Nothing
        ''' independently.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersBySearch", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersBySearchResponse")>  _
        Function GetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection
        
        ''' <summary>
        ''' Argument order is the blocking call's ten parameters then callback and asyncState;
        ''' swapping two same-typed strings such as FirstName and LastName compiles but sends each
        ''' value under the other's element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/GetOrdersBySearch", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersBySearchResponse")>  _
        Function BeginGetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndGetOrdersBySearch(ByVal result As Global.System.IAsyncResult) As OrderCollection
        
        ''' <summary>
        ''' The whole Order graph goes in one message, including its OrderLineItems list and
        ''' OrderShipping object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/AddOrder", ReplyAction:="http://middleware.znode.com/IOrder/AddOrderResponse")>  _
        Function AddOrder(ByVal order As Order) As Response
        
        ''' <summary>
        ''' Starts AddOrder without blocking; the Response becomes available only through
        ''' EndAddOrder with the IAsyncResult this returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/AddOrder", ReplyAction:="http://middleware.znode.com/IOrder/AddOrderResponse")>  _
        Function BeginAddOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndAddOrder(ByVal result As Global.System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Sends a full Order, not just changed fields: every data member is written, so members
        ''' left at their defaults (0, Nothing, the minimum Date) are sent as such.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrder", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderResponse")>  _
        Function UpdateOrder(ByVal order As Order) As Response
        
        ''' <summary>
        ''' Same pairing for UpdateOrder: each IAsyncResult from BeginUpdateOrder goes to
        ''' EndUpdateOrder.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/UpdateOrder", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderResponse")>  _
        Function BeginUpdateOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndUpdateOrder(ByVal result As Global.System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Changes only the status of the order with orderId; status is not Nullable here, so it
        ''' must be a defined member, which means Shipped, the only one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderStatus", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderStatusResponse")>  _
        Function UpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus) As Response
        
        ''' <summary>
        ''' orderId and status precede the async arguments; status carries the same single-member
        ''' limit as in the blocking call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/UpdateOrderStatus", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderStatusResponse")>  _
        Function BeginUpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndUpdateOrderStatus(ByVal result As Global.System.IAsyncResult) As Response
        
        ''' <summary>
        ''' shipDate is a plain Date, so a value is always sent; an unset Date goes out as its
        ''' minimum value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderShippingById", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingByIdResponse")>  _
        Function UpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date) As Response
        
        ''' <summary>
        ''' shipDate must again be a concrete Date; this contract offers no form that sends the
        ''' tracking number alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/UpdateOrderShippingById", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingByIdResponse")>  _
        Function BeginUpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndUpdateOrderShippingById(ByVal result As Global.System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Batch form: many tracking entries in one ShippingTrackingCollection, whose elements are
        ''' typed only as Object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderShipping", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingResponse")>  _
        Function UpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection) As Response
        
        ''' <summary>
        ''' Begin form of the batch shipping update; the collection is its only data argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IOrder/UpdateOrderShipping", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingResponse")>  _
        Function BeginUpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
        
        Function EndUpdateOrderShipping(ByVal result As Global.System.IAsyncResult) As Response
    End Interface
    
    ''' <summary>
    ''' The data contract name differs from the .NET name; on the wire only Shipped exists, so a
    ''' reply carrying any other status name fails to deserialize and any other integer cast to this
    ''' type fails to serialize. Because Shipped is 0, a non-nullable variable of this type that was
    ''' never assigned already equals Shipped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Order.OrderStatus", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")>  _
    Friend Enum OrderOrderStatus As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Shipped = 0
    End Enum
    
    ''' <summary>
    ''' Like the status enum, this has a single member at 0, so the default value of the type is
    ''' NotDownloaded and no other flag can be expressed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Order.OrderDownloadFlag", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")>  _
    Friend Enum OrderOrderDownloadFlag As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        NotDownloaded = 0
    End Enum
    
    ''' <summary>
    ''' A separate type from the license enum of the inventory namespace although both share one
    ''' contract name and namespace, so a value of one becomes a value of the other only through a
    ''' conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")>  _
    Friend Enum ZNodeLicenseType As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Invalid = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Development = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Middleware = 2
    End Enum
    
    ''' <summary>
    ''' Order record carrying billing and shipping addresses, money amounts and line items to and
    ''' from the service. DataContract governs how the service client serializes it: every
    ''' DataMember property is written, and with no Order set they appear in alphabetical order of
    ''' name. Serializable with OptionalField on the private fields serves formatters that work on
    ''' fields. Every setter follows one pattern: compare the new value with the field, store it
    ''' only if different, then call RaisePropertyChanged from the base class with the property's
    ''' name.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Order", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Order
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets field-based deserialization succeed when the incoming data lacks this
        ''' field, leaving it at its default; every field of the class carries the same marking.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountIdField As Integer
        
        ''' <summary>
        ''' The data member name comes from the property name exactly as written, so renaming the
        ''' property changes the element sent to the service.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AdditonalInstructionsField As String
        
        ''' <summary>
        ''' The Billing and Ship fields are plain Strings with no validation in this class; Nothing
        ''' and an empty string are stored and sent as different values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingCityField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingCompanyNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingCountryCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingEmailIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingFirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingLastNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingPhoneNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingPostalCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingStateCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingStreetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillingStreet1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CouponCodeField As String
        
        ''' <summary>
        ''' Custom1 to Custom3 carry free text; nothing in this class interprets them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom2Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom3Field As String
        
        ''' <summary>
        ''' Money amounts are Nullable(Of Decimal), so Nothing stays distinct from 0; an unset
        ''' amount is sent as nil, not as zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountAmountField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GSTField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HSTField As Global.System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' OrderDate is not Nullable: if never set it holds the minimum Date, and that value is
        ''' serialized.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderDateField As Date
        
        ''' <summary>
        ''' OrderId defaults to 0 until set; UpdateOrderStatus and UpdateOrderShippingById address
        ''' orders by an Integer id passed separately from any Order instance.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderIdField As Integer
        
        ''' <summary>
        ''' Line items are held as an untyped list that starts as Nothing, so a collection must be
        ''' assigned before items can be added.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderLineItemsField As OrderLineItemCollection
        
        ''' <summary>
        ''' A single ShippingTracking per order, also Nothing until assigned.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderShippingField As ShippingTracking
        
        ''' <summary>
        ''' OrderStateId, PaymentSettingId, PaymentStatusId, PaymentTypeId and ShippingId are
        ''' Nullable Integers, so Nothing is sent as nil rather than 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderStateIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PSTField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentSettingIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentStatusIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentTypeIdField As Global.System.Nullable(Of Integer)
        
        ''' <summary>
        ''' PortalId here is a plain Integer defaulting to 0, whereas the query operations take a
        ''' Nullable portalId.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PortalIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PromoDescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PurchaseOrderNumberField As String
        
        ''' <summary>
        ''' ReturnDate, unlike OrderDate, can be Nothing, and is then sent as nil.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReturnDateField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalesTaxField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipCityField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipCompanyNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipEmailIdField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipFirstNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipLastNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipPhoneNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipPostalCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipStateCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipStreetField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipStreet1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShippingCostField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShippingIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StoreNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubTotalField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxCostField As Global.System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' Total is stored as assigned; nothing in the class derives it from SubTotal, TaxCost,
        ''' ShippingCost or DiscountAmount, so whoever fills the Order keeps them consistent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionIdField As String
        
        ''' <summary>
        ''' VAT, GST, HST and PST sit beside SalesTax and TaxCost as independent amounts; none is
        ''' summed into another here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VATField As Global.System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' Because DataMember sits on the property, the serializer reads and writes through Get and
        ''' Set, so deserializing an Order runs every setter and calls RaisePropertyChanged for each
        ''' member whose incoming value differs from the field's default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AccountId() As Integer
            Get
                Return Me.AccountIdField
            End Get
            Set
                ' Integer values compare by value: assigning 42 twice calls RaisePropertyChanged
                ' once, and a first assignment after construction notifies unless the value is 0.
                If (Me.AccountIdField.Equals(value) <> true) Then
                    Me.AccountIdField = value
                    Me.RaisePropertyChanged("AccountId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AdditonalInstructions() As String
            Get
                Return Me.AdditonalInstructionsField
            End Get
            Set
                ' String setters compare references, not text: a second string with the same text
                ' but a different instance counts as a change, replaces the field and notifies,
                ' while assigning Nothing to a field already Nothing does nothing.
                If (Object.ReferenceEquals(Me.AdditonalInstructionsField, value) <> true) Then
                    Me.AdditonalInstructionsField = value
                    Me.RaisePropertyChanged("AdditonalInstructions")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingCity() As String
            Get
                Return Me.BillingCityField
            End Get
            Set
                ' RaisePropertyChanged runs only after the field holds the new value, so a
                ' listener that reads BillingCity during the notification sees the update.
                If (Object.ReferenceEquals(Me.BillingCityField, value) <> true) Then
                    Me.BillingCityField = value
                    Me.RaisePropertyChanged("BillingCity")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingCompanyName() As String
            Get
                Return Me.BillingCompanyNameField
            End Get
            Set
                ' Company names are compared by reference like every other String member, so equal
                ' text from a fresh instance still notifies.
                If (Object.ReferenceEquals(Me.BillingCompanyNameField, value) <> true) Then
                    Me.BillingCompanyNameField = value
                    Me.RaisePropertyChanged("BillingCompanyName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingCountryCode() As String
            Get
                Return Me.BillingCountryCodeField
            End Get
            Set
                ' Country and state codes are stored exactly as given, with no case folding or
                ' length check, so "us" and "US" are different values here.
                If (Object.ReferenceEquals(Me.BillingCountryCodeField, value) <> true) Then
                    Me.BillingCountryCodeField = value
                    Me.RaisePropertyChanged("BillingCountryCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingEmailId() As String
            Get
                Return Me.BillingEmailIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingEmailIdField, value) <> true) Then
                    Me.BillingEmailIdField = value
                    Me.RaisePropertyChanged("BillingEmailId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingFirstName() As String
            Get
                Return Me.BillingFirstNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingFirstNameField, value) <> true) Then
                    Me.BillingFirstNameField = value
                    Me.RaisePropertyChanged("BillingFirstName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingLastName() As String
            Get
                Return Me.BillingLastNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingLastNameField, value) <> true) Then
                    Me.BillingLastNameField = value
                    Me.RaisePropertyChanged("BillingLastName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingPhoneNumber() As String
            Get
                Return Me.BillingPhoneNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingPhoneNumberField, value) <> true) Then
                    Me.BillingPhoneNumberField = value
                    Me.RaisePropertyChanged("BillingPhoneNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingPostalCode() As String
            Get
                Return Me.BillingPostalCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingPostalCodeField, value) <> true) Then
                    Me.BillingPostalCodeField = value
                    Me.RaisePropertyChanged("BillingPostalCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingStateCode() As String
            Get
                Return Me.BillingStateCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingStateCodeField, value) <> true) Then
                    Me.BillingStateCodeField = value
                    Me.RaisePropertyChanged("BillingStateCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingStreet() As String
            Get
                Return Me.BillingStreetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingStreetField, value) <> true) Then
                    Me.BillingStreetField = value
                    Me.RaisePropertyChanged("BillingStreet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BillingStreet1() As String
            Get
                Return Me.BillingStreet1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillingStreet1Field, value) <> true) Then
                    Me.BillingStreet1Field = value
                    Me.RaisePropertyChanged("BillingStreet1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CouponCode() As String
            Get
                Return Me.CouponCodeField
            End Get
            Set
                ' CouponCode and PromoDescription are independent; setting one never touches the
                ' other or DiscountAmount.
                If (Object.ReferenceEquals(Me.CouponCodeField, value) <> true) Then
                    Me.CouponCodeField = value
                    Me.RaisePropertyChanged("CouponCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom1() As String
            Get
                Return Me.Custom1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom1Field, value) <> true) Then
                    Me.Custom1Field = value
                    Me.RaisePropertyChanged("Custom1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom2() As String
            Get
                Return Me.Custom2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom2Field, value) <> true) Then
                    Me.Custom2Field = value
                    Me.RaisePropertyChanged("Custom2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom3() As String
            Get
                Return Me.Custom3Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom3Field, value) <> true) Then
                    Me.Custom3Field = value
                    Me.RaisePropertyChanged("Custom3")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountAmount() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.DiscountAmountField
            End Get
            Set
                ' Nullable(Of Decimal).Equals compares the numeric value, so changing 1.0 to 1.00
                ' is not a change: no notice is raised and the field keeps 1.0 with its scale.
                ' Nothing to Nothing is also equal, while Nothing to 0 counts as a change.
                If (Me.DiscountAmountField.Equals(value) <> true) Then
                    Me.DiscountAmountField = value
                    Me.RaisePropertyChanged("DiscountAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property GST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.GSTField
            End Get
            Set
                ' GST, HST and PST share the Decimal rule of DiscountAmount: numeric equality
                ' suppresses the notice, Nothing versus a number does not.
                If (Me.GSTField.Equals(value) <> true) Then
                    Me.GSTField = value
                    Me.RaisePropertyChanged("GST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.HSTField
            End Get
            Set
                If (Me.HSTField.Equals(value) <> true) Then
                    Me.HSTField = value
                    Me.RaisePropertyChanged("HST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderDate() As Date
            Get
                Return Me.OrderDateField
            End Get
            Set
                ' Date.Equals compares ticks only, so assigning the same instant with a different
                ' DateTimeKind is no change and the stored Kind stays as before.
                If (Me.OrderDateField.Equals(value) <> true) Then
                    Me.OrderDateField = value
                    Me.RaisePropertyChanged("OrderDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderId() As Integer
            Get
                Return Me.OrderIdField
            End Get
            Set
                If (Me.OrderIdField.Equals(value) <> true) Then
                    Me.OrderIdField = value
                    Me.RaisePropertyChanged("OrderId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderLineItems() As OrderLineItemCollection
            Get
                Return Me.OrderLineItemsField
            End Get
            Set
                ' The list is compared by reference: adding or removing items inside the existing
                ' OrderLineItemCollection raises nothing; only assigning a different list instance
                ' does.
                If (Object.ReferenceEquals(Me.OrderLineItemsField, value) <> true) Then
                    Me.OrderLineItemsField = value
                    Me.RaisePropertyChanged("OrderLineItems")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderShipping() As ShippingTracking
            Get
                Return Me.OrderShippingField
            End Get
            Set
                ' Same reference rule for the shipping object: edits inside the existing
                ' ShippingTracking do not notify through Order.
                If (Object.ReferenceEquals(Me.OrderShippingField, value) <> true) Then
                    Me.OrderShippingField = value
                    Me.RaisePropertyChanged("OrderShipping")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderStateId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.OrderStateIdField
            End Get
            Set
                ' Nullable Integer comparison: 3 to 3 is no change, while Nothing to 0 and 0 to
                ' Nothing both are.
                If (Me.OrderStateIdField.Equals(value) <> true) Then
                    Me.OrderStateIdField = value
                    Me.RaisePropertyChanged("OrderStateId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.PSTField
            End Get
            Set
                If (Me.PSTField.Equals(value) <> true) Then
                    Me.PSTField = value
                    Me.RaisePropertyChanged("PST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PaymentSettingId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.PaymentSettingIdField
            End Get
            Set
                ' Setting PaymentSettingId to Nothing on a new Order is no change, since the field
                ' already starts as Nothing.
                If (Me.PaymentSettingIdField.Equals(value) <> true) Then
                    Me.PaymentSettingIdField = value
                    Me.RaisePropertyChanged("PaymentSettingId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PaymentStatusId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.PaymentStatusIdField
            End Get
            Set
                If (Me.PaymentStatusIdField.Equals(value) <> true) Then
                    Me.PaymentStatusIdField = value
                    Me.RaisePropertyChanged("PaymentStatusId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PaymentTypeId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.PaymentTypeIdField
            End Get
            Set
                If (Me.PaymentTypeIdField.Equals(value) <> true) Then
                    Me.PaymentTypeIdField = value
                    Me.RaisePropertyChanged("PaymentTypeId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PortalId() As Integer
            Get
                Return Me.PortalIdField
            End Get
            Set
                ' PortalId compares by value like the other Integers; on a new Order, setting 0
                ' matches the default and raises nothing.
                If (Me.PortalIdField.Equals(value) <> true) Then
                    Me.PortalIdField = value
                    Me.RaisePropertyChanged("PortalId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PromoDescription() As String
            Get
                Return Me.PromoDescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PromoDescriptionField, value) <> true) Then
                    Me.PromoDescriptionField = value
                    Me.RaisePropertyChanged("PromoDescription")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PurchaseOrderNumber() As String
            Get
                Return Me.PurchaseOrderNumberField
            End Get
            Set
                ' PurchaseOrderNumber is kept as text, so leading zeros survive, unlike the
                ' Integer ids.
                If (Object.ReferenceEquals(Me.PurchaseOrderNumberField, value) <> true) Then
                    Me.PurchaseOrderNumberField = value
                    Me.RaisePropertyChanged("PurchaseOrderNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReturnDate() As Global.System.Nullable(Of Date)
            Get
                Return Me.ReturnDateField
            End Get
            Set
                ' Nothing to Nothing is equal and silent; any set Date compared with Nothing
                ' counts as a change, and two set dates compare by ticks as with OrderDate.
                If (Me.ReturnDateField.Equals(value) <> true) Then
                    Me.ReturnDateField = value
                    Me.RaisePropertyChanged("ReturnDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SalesTax() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.SalesTaxField
            End Get
            Set
                ' SalesTax is a separate amount from TaxCost and the regional taxes; the
                ' comparison is numeric, so 0 and 0.00 are equal.
                If (Me.SalesTaxField.Equals(value) <> true) Then
                    Me.SalesTaxField = value
                    Me.RaisePropertyChanged("SalesTax")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipCity() As String
            Get
                Return Me.ShipCityField
            End Get
            Set
                ' Shipping address setters mirror the billing ones; nothing copies one address to
                ' the other.
                If (Object.ReferenceEquals(Me.ShipCityField, value) <> true) Then
                    Me.ShipCityField = value
                    Me.RaisePropertyChanged("ShipCity")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipCompanyName() As String
            Get
                Return Me.ShipCompanyNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipCompanyNameField, value) <> true) Then
                    Me.ShipCompanyNameField = value
                    Me.RaisePropertyChanged("ShipCompanyName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipEmailId() As String
            Get
                Return Me.ShipEmailIdField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipEmailIdField, value) <> true) Then
                    Me.ShipEmailIdField = value
                    Me.RaisePropertyChanged("ShipEmailId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipFirstName() As String
            Get
                Return Me.ShipFirstNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipFirstNameField, value) <> true) Then
                    Me.ShipFirstNameField = value
                    Me.RaisePropertyChanged("ShipFirstName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipLastName() As String
            Get
                Return Me.ShipLastNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipLastNameField, value) <> true) Then
                    Me.ShipLastNameField = value
                    Me.RaisePropertyChanged("ShipLastName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipPhoneNumber() As String
            Get
                Return Me.ShipPhoneNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipPhoneNumberField, value) <> true) Then
                    Me.ShipPhoneNumberField = value
                    Me.RaisePropertyChanged("ShipPhoneNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipPostalCode() As String
            Get
                Return Me.ShipPostalCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipPostalCodeField, value) <> true) Then
                    Me.ShipPostalCodeField = value
                    Me.RaisePropertyChanged("ShipPostalCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipStateCode() As String
            Get
                Return Me.ShipStateCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipStateCodeField, value) <> true) Then
                    Me.ShipStateCodeField = value
                    Me.RaisePropertyChanged("ShipStateCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipStreet() As String
            Get
                Return Me.ShipStreetField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipStreetField, value) <> true) Then
                    Me.ShipStreetField = value
                    Me.RaisePropertyChanged("ShipStreet")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipStreet1() As String
            Get
                Return Me.ShipStreet1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.ShipStreet1Field, value) <> true) Then
                    Me.ShipStreet1Field = value
                    Me.RaisePropertyChanged("ShipStreet1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShippingCost() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.ShippingCostField
            End Get
            Set
                ' Same numeric comparison as the other amounts: 5 and 5.00 match, so the field
                ' keeps the earlier scale.
                If (Me.ShippingCostField.Equals(value) <> true) Then
                    Me.ShippingCostField = value
                    Me.RaisePropertyChanged("ShippingCost")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShippingId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.ShippingIdField
            End Get
            Set
                ' ShippingId and ShippingCost are set independently; changing one raises only its
                ' own property name.
                If (Me.ShippingIdField.Equals(value) <> true) Then
                    Me.ShippingIdField = value
                    Me.RaisePropertyChanged("ShippingId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property StoreName() As String
            Get
                Return Me.StoreNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StoreNameField, value) <> true) Then
                    Me.StoreNameField = value
                    Me.RaisePropertyChanged("StoreName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SubTotal() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.SubTotalField
            End Get
            Set
                ' SubTotal is not recalculated from OrderLineItems; it holds whatever was last
                ' assigned or received.
                If (Me.SubTotalField.Equals(value) <> true) Then
                    Me.SubTotalField = value
                    Me.RaisePropertyChanged("SubTotal")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TaxCost() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.TaxCostField
            End Get
            Set
                ' The store happens before the notice, so a listener reading TaxCost within the
                ' notification already gets the new amount.
                If (Me.TaxCostField.Equals(value) <> true) Then
                    Me.TaxCostField = value
                    Me.RaisePropertyChanged("TaxCost")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Total() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.TotalField
            End Get
            Set
                ' Assigning a Total that differs only in trailing zeros, such as 10.5 then 10.50,
                ' leaves 10.5 stored and raises nothing.
                If (Me.TotalField.Equals(value) <> true) Then
                    Me.TotalField = value
                    Me.RaisePropertyChanged("Total")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionId() As String
            Get
                Return Me.TransactionIdField
            End Get
            Set
                ' TransactionId uses the reference test, so the same text in a new string instance
                ' still notifies.
                If (Object.ReferenceEquals(Me.TransactionIdField, value) <> true) Then
                    Me.TransactionIdField = value
                    Me.RaisePropertyChanged("TransactionId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property VAT() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.VATField
            End Get
            Set
                ' VAT is last in alphabetical order, so it is written last among this class's
                ' members in the serialized Order.
                If (Me.VATField.Equals(value) <> true) Then
                    Me.VATField = value
                    Me.RaisePropertyChanged("VAT")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Line items as a List(Of Object): the contract names each element anyType, so every item is
    ''' written with its runtime type recorded and must be a type the serializer can resolve;
    ''' nothing restricts what is added.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="OrderLineItemCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class OrderLineItemCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Same untyped list shape for tracking entries; it is the parameter type of
    ''' UpdateOrderShipping, while Order.OrderShipping holds a single ShippingTracking.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ShippingTrackingCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ShippingTrackingCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Event arguments for a finished GetOrdersByAccountId call made through the event-based
    ''' pattern: it keeps the raw results array of the call and exposes its first entry typed as
    ''' OrderCollection, while Error, Cancelled and UserState come from the base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersByAccountIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the operation's return values as Objects; only index 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception and cancelled describe how the call ended; userState is whatever the caller
        ''' passed when starting it, returned unchanged.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as given, not copied, so later changes to it by its
            ' owner are visible through Result.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result after a failure or cancellation throws instead of returning a value, so
        ''' handlers check Error and Cancelled first.
        ''' </summary>
        Public ReadOnly Property Result() As OrderCollection
            Get
                ' Throws a TargetInvocationException wrapping Error when Error is set, otherwise
                ' an InvalidOperationException when Cancelled is True; only a successful
                ' completion reaches the cast.
                Me.RaiseExceptionIfNecessary
                ' CType converts the first element: Nothing stays Nothing, an element of another
                ' type throws InvalidCastException, and an empty or Nothing array fails before any
                ' cast.
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the account-id arguments, for GetOrdersByPortalId; Result again reads index 0
    ''' as an OrderCollection.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersByPortalIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing exception and cancelled to the base constructor is what lets Result throw
            ' later; the results array plays no part in that check.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result reaches the cast only when the call neither failed nor was cancelled.
        ''' </summary>
        Public ReadOnly Property Result() As OrderCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' A reply with no orders comes back as whatever the service sent, an empty
                ' collection or Nothing, and either passes through CType unchanged.
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetOrdersByStoreName, built with the results array, error, cancel
    ''' flag and the caller's state in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersByStoreNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The base constructor receives exception, cancelled and userState; the results array is
        ''' kept here because the base class has no slot for a return value.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OrderCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetOrdersByFlag; like its siblings it expects the results array to
    ''' hold the collection at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersByFlagCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Results are not inspected here; a missing or mistyped entry only shows when Result
            ' is read.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OrderCollection
            Get
                ' If a handler ignores Error, this line surfaces it as an exception at the point
                ' Result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetOrdersByStatus; identical logic, differing only in which
    ''' operation it reports.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersByStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Nothing is validated at construction, so a Nothing results array is accepted and fails
        ''' only on reading Result.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OrderCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' With results holding one collection and no error, that collection is returned;
                ' with results holding only Nothing, Nothing is returned and must be tested before
                ' iterating.
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetOrdersBySearch, the ten-filter query; the result shape is the
    ''' same OrderCollection at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetOrdersBySearchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Same constructor as the other completion classes; arguments arrive as results,
            ' exception, cancelled, userState.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As OrderCollection
            Get
                ' Error is checked before Cancelled, so a cancelled call that also recorded an
                ' error reports the error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OrderCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for AddOrder; Result is typed Response instead of OrderCollection,
    ''' matching what AddOrder returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AddOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' userState goes to the base class so a handler can match this completion to the call
            ' that started it.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' A first element that is not a Response, such as an OrderCollection, throws
                ' InvalidCastException here.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for UpdateOrder, with the same Response-at-index-0 rule as AddOrder.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                ' Reading Result is the point where a failed update becomes an exception for the
                ' handler.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for UpdateOrderStatus; Result yields the Response for the single status
    ''' change requested.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateOrderStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' The check and cast run on each read of Result, so reading it twice repeats both
                ' but returns the same Response.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for UpdateOrderShippingById, carrying the Response for one order's
    ''' tracking update.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateOrderShippingByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the reference for later; nothing is read from results until Result is
            ' accessed.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                ' Throws before the cast when the shipping update failed, so a handler reading
                ' Result directly needs a Try block or an earlier Error check.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the batch UpdateOrderShipping call; its Result is one Response for
    ''' the whole collection sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateOrderShippingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' As in every completion class here, the array is kept by reference while error,
            ' cancel flag and state live in the base class.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty results array raises IndexOutOfRangeException here even on success,
                ' since index 0 is read without a length check.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
End Namespace
