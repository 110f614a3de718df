Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members, so a reference of this type offers nothing beyond Object's members.
	''' </summary>
	Public Interface IRecordsetUtilities
	End Interface
End Namespace
