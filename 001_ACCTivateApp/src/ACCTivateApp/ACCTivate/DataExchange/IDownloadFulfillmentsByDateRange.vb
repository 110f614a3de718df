' Downloads fulfillments for a date range; both bounds are nullable Dates, so callers may pass
' Nothing.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadFulfillmentsByDateRange
		Sub DownloadFulfillmentsByDateRange(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal OutBasename As String)
	End Interface
End Namespace
