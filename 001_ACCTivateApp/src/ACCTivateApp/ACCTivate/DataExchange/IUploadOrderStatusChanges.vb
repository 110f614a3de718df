' Contract for sending a batch of order status changes upstream.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IUploadOrderStatusChanges
		Sub UploadOrderStatusChanges(ByVal StatusChanges As OrderStatusChanges)
	End Interface
End Namespace
