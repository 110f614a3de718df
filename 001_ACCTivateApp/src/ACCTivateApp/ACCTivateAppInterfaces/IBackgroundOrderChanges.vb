Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IBackgroundOrderChanges
		Sub RequestStop()
		ReadOnly Property StopRequested As Boolean
		''' <summary>
		''' Both arrays are ByRef, and PropertyChanges is two-dimensional. The returned
		''' IBackgroundTask exposes the running state and Cancel.
		''' </summary>
		Function QueueOrderChanges(ByRef GUIDOrders As String(), ByRef PropertyChanges As String(,), CreatePicklists As Boolean, GroupPicklists As Boolean) As IBackgroundTask
	End Interface
End Namespace
