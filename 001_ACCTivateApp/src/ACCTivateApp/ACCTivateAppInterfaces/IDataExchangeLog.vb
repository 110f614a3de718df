Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Data-exchange log exposing only a settable ISignalControl.
	''' </summary>
	Public Interface IDataExchangeLog
		Property SignalControl As ISignalControl
	End Interface
End Namespace
