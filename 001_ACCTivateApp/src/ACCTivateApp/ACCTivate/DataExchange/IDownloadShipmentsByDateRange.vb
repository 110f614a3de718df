' Shipment download for a date range; both bounds are nullable Dates.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDownloadShipmentsByDateRange
		Sub DownloadShipmentsByDateRange(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal OutBasename As String)
	End Interface
End Namespace
