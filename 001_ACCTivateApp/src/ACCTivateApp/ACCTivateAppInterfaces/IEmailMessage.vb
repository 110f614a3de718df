Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IEmailMessage
	End Interface
End Namespace
