Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Signal takes no arguments and returns nothing.
	''' </summary>
	Public Interface ISignalControl
		Sub Signal()
	End Interface
End Namespace
