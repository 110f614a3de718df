Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it is the item type of IImportRecords.
	''' </summary>
	Public Interface IImportRecord
	End Interface
End Namespace
