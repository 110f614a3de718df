' Batch form of the single-customer download: several IDs share one output base name.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadCustomers
		Sub DownloadCustomers(ByVal CustomerIDs As List(Of String), ByVal OutBasename As String)
	End Interface
End Namespace
