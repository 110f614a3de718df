Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' A lot points back to its line through SalesOrderDetail. Quantity is a typed Decimal, while
	''' expiration, weight and length are read-only Objects set through Set methods.
	''' </summary>
	Public Interface ISalesOrderDetailLot
		ReadOnly Property SalesOrderDetail As ISalesOrderDetail
		ReadOnly Property DataRow As Object
		Property Quantity As Decimal
		ReadOnly Property ExpirationDate As Object
		Sub SetExpirationDate(Value As Object)
		ReadOnly Property Weight As Object
		Sub SetWeight(Value As Object)
		ReadOnly Property Length As Object
		Sub SetLength(Value As Object)
	End Interface
End Namespace
