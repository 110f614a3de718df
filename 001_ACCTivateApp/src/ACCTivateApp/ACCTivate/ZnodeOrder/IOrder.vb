Namespace ACCTivateApp.ACCTivate.ZnodeOrder

	''' <summary>
	''' WCF client contract of the Znode service, as the generated client binds it. Action and
	''' ReplyAction follow the service's namespace, contract and operation names.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
	 System.ServiceModel.ServiceContractAttribute([Namespace]:="http://middleware.znode.com", ConfigurationName:="ZnodeOrder.IOrder")> _
	Friend Interface IOrder

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByAccountId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByAccountIdResponse")> _
		Function GetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersByAccountId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByAccountIdResponse")> _
		Function BeginGetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersByAccountId(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByPortalId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByPortalIdResponse")> _
		Function GetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersByPortalId", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByPortalIdResponse")> _
		Function BeginGetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersByPortalId(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByStoreName", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStoreNameResponse")> _
		Function GetOrdersByStoreName(ByVal storeName As String) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersByStoreName", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStoreNameResponse")> _
		Function BeginGetOrdersByStoreName(ByVal storeName As String, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersByStoreName(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByFlag", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByFlagResponse")> _
		Function GetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersByFlag", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByFlagResponse")> _
		Function BeginGetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersByFlag(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersByStatus", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStatusResponse")> _
		Function GetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersByStatus", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersByStatusResponse")> _
		Function BeginGetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersByStatus(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/GetOrdersBySearch", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersBySearchResponse")> _
		Function GetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/GetOrdersBySearch", ReplyAction:="http://middleware.znode.com/IOrder/GetOrdersBySearchResponse")> _
		Function BeginGetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndGetOrdersBySearch(ByVal result As Global.System.IAsyncResult) As OrderCollection

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/AddOrder", ReplyAction:="http://middleware.znode.com/IOrder/AddOrderResponse")> _
		Function AddOrder(ByVal order As Order) As Response

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/AddOrder", ReplyAction:="http://middleware.znode.com/IOrder/AddOrderResponse")> _
		Function BeginAddOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndAddOrder(ByVal result As Global.System.IAsyncResult) As Response

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrder", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderResponse")> _
		Function UpdateOrder(ByVal order As Order) As Response

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/UpdateOrder", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderResponse")> _
		Function BeginUpdateOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndUpdateOrder(ByVal result As Global.System.IAsyncResult) As Response

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderStatus", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderStatusResponse")> _
		Function UpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus) As Response

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/UpdateOrderStatus", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderStatusResponse")> _
		Function BeginUpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndUpdateOrderStatus(ByVal result As Global.System.IAsyncResult) As Response

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderShippingById", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingByIdResponse")> _
		Function UpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date) As Response

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/UpdateOrderShippingById", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingByIdResponse")> _
		Function BeginUpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndUpdateOrderShippingById(ByVal result As Global.System.IAsyncResult) As Response

		<System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IOrder/UpdateOrderShipping", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingResponse")> _
		Function UpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection) As Response

		<System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IOrder/UpdateOrderShipping", ReplyAction:="http://middleware.znode.com/IOrder/UpdateOrderShippingResponse")> _
		Function BeginUpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult

		Function EndUpdateOrderShipping(ByVal result As Global.System.IAsyncResult) As Response
	End Interface
End Namespace
