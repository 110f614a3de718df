Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it is the item type of IPicklistDetails.
	''' </summary>
	Public Interface IPicklistDetail
	End Interface
End Namespace
