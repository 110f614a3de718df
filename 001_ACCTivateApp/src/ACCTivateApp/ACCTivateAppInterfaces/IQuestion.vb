Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Each question exposes its ID, Description, Type, DefaultValue, Value and Tag, all as
	''' read-only strings, so holders cannot change them.
	''' </summary>
	Public Interface IQuestion
		ReadOnly Property ID As String
		ReadOnly Property Description As String
		ReadOnly Property Type As String
		ReadOnly Property DefaultValue As String
		ReadOnly Property Value As String
		ReadOnly Property Tag As String
	End Interface
End Namespace
