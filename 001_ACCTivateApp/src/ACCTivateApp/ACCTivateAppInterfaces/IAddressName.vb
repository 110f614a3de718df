Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Adds only Name and stands apart from the other address interfaces.
	''' </summary>
	Public Interface IAddressName
		Property Name As String
	End Interface
End Namespace
