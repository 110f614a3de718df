' Order download by order-date range; either nullable bound may be passed as Nothing.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
  Public Interface IDownloadOrdersByDateRange
		Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String)
	End Interface
End Namespace
