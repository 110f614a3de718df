Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IDBVerifyEvents
	End Interface
End Namespace
