Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IPicklistDetailLots
		ReadOnly Property Item(Index As Integer) As IPicklistDetailLot
		ReadOnly Property Count As Integer
		''' <summary>
		''' Lots are read by Integer index below Count or fetched by GUIDPicklistDetailLot.
		''' </summary>
		Function GetByGUIDPicklistDetailLot(GUIDPicklistDetailLot As String) As IPicklistDetailLot
	End Interface
End Namespace
