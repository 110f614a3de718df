Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IPicklist
		''' <summary>
		''' Length and CreatedDate are Object; Orders and Details are read-only sub-collections.
		''' </summary>
		ReadOnly Property Length As Object
		ReadOnly Property Orders As IPicklistOrders
		ReadOnly Property Details As IPicklistDetails
		ReadOnly Property CreatedDate As Object
	End Interface
End Namespace
