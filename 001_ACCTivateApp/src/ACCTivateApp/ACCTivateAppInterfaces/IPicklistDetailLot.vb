Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it is the item type of IPicklistDetailLots.
	''' </summary>
	Public Interface IPicklistDetailLot
	End Interface
End Namespace
