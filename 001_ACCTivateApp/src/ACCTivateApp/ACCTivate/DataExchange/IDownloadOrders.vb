' Batch order download: a list of order numbers written under one output base name.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadOrders
		Sub DownloadOrders(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String)
	End Interface
End Namespace
