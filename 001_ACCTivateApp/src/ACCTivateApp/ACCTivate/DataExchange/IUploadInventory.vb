' Contract for pushing product availability rows, supplied as a DataTable, upstream.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IUploadInventory
		Sub UploadInventory(ByVal ProductAvailability As DataTable)
	End Interface
End Namespace
