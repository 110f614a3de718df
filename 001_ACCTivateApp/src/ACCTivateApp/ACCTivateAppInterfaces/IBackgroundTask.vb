Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Cancel is the only command; the three Boolean properties report state.
	''' </summary>
	Public Interface IBackgroundTask
		ReadOnly Property Running As Boolean
		ReadOnly Property Completed As Boolean
		ReadOnly Property Cancelled As Boolean
		Sub Cancel()
	End Interface
End Namespace
