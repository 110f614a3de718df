' Order download by number range; the bounds are strings, so ordering is left to the implementer.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadOrdersByNumberRange
		Sub DownloadOrders(ByVal StartOrderNumber As String, ByVal EndOrderNumber As String, ByVal OutBasename As String)
	End Interface
End Namespace
