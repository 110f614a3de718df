Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IPicklistDetails
		ReadOnly Property Item(ByVal Index As Integer) As IPicklistDetail
		ReadOnly Property Count As Integer
		Function GetByGUIDPicklistDetail(ByVal GUIDPicklistDetail As String) As IPicklistDetail
		''' <summary>
		''' Returns an array, so one order detail can match several picklist details, while
		''' GetByGUIDPicklistDetail returns a single item.
		''' </summary>
		Function GetByGUIDOrderDetail(ByVal GUIDOrderDetail As String) As IPicklistDetail()
	End Interface
End Namespace
