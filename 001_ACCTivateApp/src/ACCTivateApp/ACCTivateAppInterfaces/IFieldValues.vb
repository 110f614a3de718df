Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it is the return type of IFieldValueList.Item.
	''' </summary>
	Public Interface IFieldValues
	End Interface
End Namespace
