Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Flags of a saved list filter; 0 is a plain filter.
	''' </summary>
	<Flags>
	Public Enum FilterAttributes
		IsSystem = 1
	End Enum
End Namespace
