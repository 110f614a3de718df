' Contract for downloading one order, chosen by order number, to the given output base name.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadOrder
		Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String)
	End Interface
End Namespace
