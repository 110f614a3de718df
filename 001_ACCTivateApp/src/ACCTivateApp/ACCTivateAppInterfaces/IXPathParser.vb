Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members, so a reference of this type offers nothing beyond Object's members.
	''' </summary>
	Public Interface IXPathParser
	End Interface
End Namespace
