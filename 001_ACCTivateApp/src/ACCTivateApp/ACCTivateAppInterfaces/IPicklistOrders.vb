Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Read-only collection: callers read Count and fetch single orders by integer Index through
	''' Item.
	''' </summary>
	Public Interface IPicklistOrders
		ReadOnly Property Item(ByVal Index As Integer) As IPicklistOrder
		ReadOnly Property Count As Integer
	End Interface
End Namespace
