Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Adds only Description and inherits from none of the address field interfaces.
	''' </summary>
	Public Interface IAddressDescription
		Property Description As String
	End Interface
End Namespace
