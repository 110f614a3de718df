Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IOverridable
		''' <summary>
		''' Single read-write flag marking a value as overridden.
		''' </summary>
		Property Overridden As Boolean
	End Interface
End Namespace
