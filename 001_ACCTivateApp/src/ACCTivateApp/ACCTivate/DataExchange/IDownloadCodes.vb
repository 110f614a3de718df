' Contract returning the downloaded codes as a List of Code objects.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadCodes
		Function DownloadCodes() As List(Of Code)
	End Interface
End Namespace
