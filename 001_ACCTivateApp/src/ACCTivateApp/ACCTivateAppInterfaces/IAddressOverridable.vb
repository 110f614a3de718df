Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Adds only the Overridden flag and inherits no other address interface.
	''' </summary>
	Public Interface IAddressOverridable
		Property Overridden As Boolean
	End Interface
End Namespace
