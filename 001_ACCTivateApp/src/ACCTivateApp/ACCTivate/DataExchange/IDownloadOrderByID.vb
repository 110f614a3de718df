' Same method name as IDownloadOrder, but here the string is an order ID, not a number.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadOrderByID
		Sub DownloadOrder(ByVal OrderID As String, ByVal OutBasename As String)
	End Interface
End Namespace
