' Order download that selects orders with a FilterOperator expression instead of fixed keys.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadOrdersByFilter
		Sub DownloadOrders(ByVal Filter As FilterOperator, ByVal OutBasename As String)
	End Interface
End Namespace
