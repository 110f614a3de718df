' Represents one detail line of an inventory receipt. It adds an optional purchase-order line
' number to the inherited detail and copies that number into the result when the detail is cloned.
Namespace ACCTivateApp.ACCTivate.Documents
	Public Class InventoryReceiptDetail
		Inherits InventoryDetail


		Friend Sub New(ByVal InvTransaction As InventoryTransaction)
			MyBase.New(InvTransaction)
		End Sub

		Friend Sub New(ByVal InvTransaction As InventoryTransaction, ByVal Row As DataRow)
			MyBase.New(InvTransaction, Row)
		End Sub

		Public Property POLineNumber() As Integer?

		Public Overrides Function Clone() As InventoryDetail
			Dim dtl As InventoryReceiptDetail = CType(MyBase.Clone(), InventoryReceiptDetail)
			dtl.POLineNumber = POLineNumber
			Return dtl
		End Function
	End Class


End Namespace
