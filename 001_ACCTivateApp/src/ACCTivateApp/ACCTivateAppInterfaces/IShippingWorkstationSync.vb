Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Each Queue method returns an IBackgroundTask, while ExportOrdersToShip returns nothing.
	''' RequestStop, StopRequested and Busy sit beside these, and IsShipStationEnabled is a
	''' read-only flag.
	''' </summary>
	Public Interface IShippingWorkstationSync
		ReadOnly Property Busy As Boolean
		Sub RequestStop()
		ReadOnly Property StopRequested As Boolean
		ReadOnly Property IsShipStationEnabled As Boolean
		''' <summary>
		''' With every argument omitted, OrderPK is an empty string and ByGUID and Expedite are both
		''' False.
		''' </summary>
		Function QueueImportPackages(Optional ByVal OrderPK As String = "", Optional ByVal ByGUID As Boolean = False, Optional ByVal Expedite As Boolean = False) As IBackgroundTask
		Function QueueSyncAndImportPackages(Optional ByVal Expedite As Boolean = False) As IBackgroundTask
		''' <summary>
		''' OrderPKs is passed ByRef. IsGUID defaults to True here, whereas ByGUID in
		''' QueueImportPackages defaults to False.
		''' </summary>
		Sub ExportOrdersToShip(ByRef OrderPKs() As String, Optional ByVal IsGUID As Boolean = True)
		Function QueueExportOrdersToShip(ByRef OrderPKs() As String, Optional ByVal IsGUID As Boolean = True, Optional ByVal Expedite As Boolean = False) As IBackgroundTask
	End Interface
End Namespace
