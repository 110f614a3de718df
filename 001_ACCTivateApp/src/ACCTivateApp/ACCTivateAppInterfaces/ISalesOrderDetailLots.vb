Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Lots can be looked up by GUIDOrderDetailLot or by LotSerial string, or walked by integer
	''' index using Item and Count.
	''' </summary>
	Public Interface ISalesOrderDetailLots
		Function FindByGUIDOrderDetailLot(ByVal GUIDOrderDetailLot As String) As ISalesOrderDetailLot
		ReadOnly Property Count As Integer
		ReadOnly Property Item(ByVal LotIndex As Integer) As ISalesOrderDetailLot
		Function FindLotSerial(ByVal LotSerial As String) As ISalesOrderDetailLot
	End Interface
End Namespace
