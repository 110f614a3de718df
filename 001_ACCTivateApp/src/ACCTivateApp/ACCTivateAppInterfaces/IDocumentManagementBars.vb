Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it serves only as a type name.
	''' </summary>
	Public Interface IDocumentManagementBars
	End Interface
End Namespace
