Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface ICompany
	End Interface
End Namespace
