Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' A picklist order exposes only one read-only member, an integer Sequence.
	''' </summary>
	Public Interface IPicklistOrder
		ReadOnly Property Sequence As Integer
	End Interface
End Namespace
