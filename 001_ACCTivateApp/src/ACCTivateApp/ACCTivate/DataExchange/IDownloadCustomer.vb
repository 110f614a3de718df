' Contract for downloading one customer, chosen by ID, to the output named by OutBasename.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadCustomer
		Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String)
	End Interface
End Namespace
