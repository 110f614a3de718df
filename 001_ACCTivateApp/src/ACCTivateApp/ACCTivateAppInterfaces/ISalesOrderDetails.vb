Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Index and Item both take an integer and return ISalesOrderDetail. FindByGUIDOrderDetail
	''' looks one up by its GUID string instead.
	''' </summary>
	Public Interface ISalesOrderDetails
		ReadOnly Property Index(DetailIndex As Integer) As ISalesOrderDetail
		ReadOnly Property Count As Integer
		ReadOnly Property Item(ByVal DetailIndex As Integer) As ISalesOrderDetail
		Function FindByGUIDOrderDetail(ByVal GUIDOrderDetail As String) As ISalesOrderDetail
	End Interface
End Namespace
