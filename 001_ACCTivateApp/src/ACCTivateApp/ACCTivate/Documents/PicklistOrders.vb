' Collections and row wrappers for a picklist's orders and detail lines. PicklistOrders and
' PicklistDetails are observable binding lists that keep GUID dictionaries in step as items are
' added or deleted. Deleted items already in the database go into m_MarkedForDeletion, so
' GenerateUpdateStatements emits statements for both live and removed items. PicklistOrder wraps
' one order row and reaches shared state (session, log, order rows, details) through its parent
' Picklist. Deleting an order closes the gap in order sequences, deletes that order's details,
' then has ComputeRoute renumber the remaining details by walking order through warehouse
' locations.
Option Strict On
Option Explicit On

Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
	Public Class PicklistOrders
		Inherits OurObservableBindingList(Of PicklistOrder)
		Implements IPicklistOrders

		''' <summary>
		''' Index from order GUID to its PicklistOrder, filled on add and cleared on delete; adding
		''' a second order with the same GUIDOrder makes Dictionary.Add throw, so each order appears
		''' at most once.
		''' </summary>
		Private m_OrdersByGUIDOrder As Generic.Dictionary(Of Guid, PicklistOrder)

		Public Sub New()
			m_OrdersByGUIDOrder = New Generic.Dictionary(Of Guid, PicklistOrder)()
		End Sub

		Protected Overrides Sub OnCollectionItemAdd(ByVal Item As PicklistOrder)
			MyBase.OnCollectionItemAdd(Item)
			m_OrdersByGUIDOrder.Add(Common.ToGuid(Item.GUIDOrder), Item)
		End Sub

		''' <summary>
		''' Live items are written first, then removed items that were already saved, so the
		''' caller's list holds both updates and deletes; m_MarkedForDeletion belongs to the base
		''' list.
		''' </summary>
		Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
			For Each Item As PicklistOrder In Me
				Item.GenerateUpdateStatements(Statements)
			Next
			For Each Item As PicklistOrder In m_MarkedForDeletion
				Item.GenerateUpdateStatements(Statements)
			Next
		End Sub

		''' <summary>
		''' Only live items are reached here; items held in m_MarkedForDeletion are not accepted.
		''' </summary>
		Public Sub AcceptChanges()
			For Each Item As PicklistOrder In Me
				Item.AcceptChanges()
			Next
		End Sub

		Public Function GetByGUIDOrder(ByVal GUIDOrder As String) As PicklistOrder
			' An empty string returns Nothing before ToGuid is ever called, and an unknown GUID
			' also returns Nothing rather than throwing.
			If GUIDOrder = "" OrElse m_OrdersByGUIDOrder.ContainsKey(Common.ToGuid(GUIDOrder)) = False Then
				Return Nothing
			Else
				Return m_OrdersByGUIDOrder.Item(Common.ToGuid(GUIDOrder))
			End If
		End Function

		Private ReadOnly Property IPicklistOrders_Item(ByVal Index As Integer) As ACCTivateApp.ACCTivateAppInterfaces.IPicklistOrder Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistOrders.Item
			Get
				Return Me(Index)
			End Get
		End Property
		Private ReadOnly Property IPicklistOrders_Count() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistOrders.Count
			Get
				Return Count
			End Get
		End Property
		''' <summary>
		''' Orders that were never saved are simply dropped, while saved ones are kept so a delete
		''' statement can be generated. The index entry is removed and the row marked only when it
		''' is not already marked deleted.
		''' </summary>
		Protected Overrides Sub OnCollectionItemDelete(ByVal Item As PicklistOrder)
			MyBase.OnCollectionItemDelete(Item)
			If Item.InDatabase Then
				m_MarkedForDeletion.Add(Item)
			End If
			If Item.MarkedAsDeleted = False Then
				m_OrdersByGUIDOrder.Remove(Common.ToGuid(Item.GUIDOrder))
				Item.DataRow.MarkAsDeleted()
			End If
		End Sub
	End Class
	''' <summary>
	''' Wraps a single picklist order row: identity and invoice fields come straight from the row,
	''' while order number, session and log are resolved through the parent picklist.
	''' </summary>
	Public Class PicklistOrder
		Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistOrder
		Implements IBusinessLogicObject

		Protected Friend m_Parent As Picklist
		Protected Friend m_DataRow As tbPicklistOrderDataRow

		Friend Sub New(ByVal Picklist As Documents.Picklist, ByVal Row As Data.DataRow)
			m_Parent = Picklist
			m_DataRow = New tbPicklistOrderDataRow(Row)
		End Sub
		Public ReadOnly Property DataRow() As tbPicklistOrderDataRow
			Get
				Return m_DataRow
			End Get
		End Property

		Public ReadOnly Property GUIDPicklist() As String
			Get
				Return m_DataRow.GUIDPicklist
			End Get
		End Property
		Public ReadOnly Property GUIDPicklistOrder() As String
			Get
				Return m_DataRow.GUIDPicklistOrder
			End Get
		End Property
		Public ReadOnly Property GUIDOrder() As String
			Get
				Return m_DataRow.GUIDOrder
			End Get
		End Property
		Public ReadOnly Property GUIDInvoice() As String
			Get
				Return m_DataRow.GUIDInvoice
			End Get
		End Property
		Public ReadOnly Property Invoiced() As Boolean
			Get
				' An order counts as invoiced as soon as GUIDInvoice is any non-empty value.
				Return GUIDInvoice <> ""
			End Get
		End Property
		Public Property Sequence() As Integer
			Get
				' A null Sequence in the row reads as 0.
				Return CInt(If(m_DataRow.Sequence, 0))
			End Get
			Set(ByVal Value As Integer)
				m_DataRow.Sequence = Value
			End Set
		End Property
		Private ReadOnly Property IPicklistOrder_Sequence() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistOrder.Sequence
			Get
				Return Me.Sequence
			End Get
		End Property
		Public ReadOnly Property OrderID() As String
			Get
				' Derived from Sequence, so the displayed ID changes whenever orders are
				' renumbered, for example after another order is deleted.
				Return ToBase26(Sequence)
			End Get
		End Property
		Public ReadOnly Property OrderNumber() As String
			Get
				' Looks up this order's row in the parent picklist by GUID and reads its
				' OrderNumber column as a string.
				Return CStr2(m_Parent.GetOrderRow(ToGuid(m_DataRow.GUIDOrder)).Value(Of String)("OrderNumber"))
			End Get
		End Property

		Public ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
			Get
				Return m_Parent.Session
			End Get
		End Property
		Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal DateTimeConverter As IConvert) Implements IBusinessLogicObject.SetProperty
			' The column is looked up by PropertyName so Common.SetProperty gets its metadata; the
			' name must match a column of this row's table.
			Common.SetProperty(Me, PropertyName, Value, m_DataRow.DataRow.Table.Columns(PropertyName), DateTimeConverter)
		End Sub
		Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
			Get
				Return m_DataRow.DataRow
			End Get
		End Property
		''' <summary>
		''' Saves only this order's own row; its details are not included in the statement list.
		''' </summary>
		Public Sub Update() Implements IBusinessLogicObject.Update
			Dim Statements As New ArrayList
			GenerateUpdateStatements(Statements)
			Session.Connections.ExecuteADODotNetCommands(Statements, True)
		End Sub
		Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
			Get
				Return m_DataRow.InDatabase
			End Get
		End Property
		Public ReadOnly Property Log() As Log Implements IBusinessLogicObject.Log
			Get
				Return m_Parent.Log
			End Get
		End Property
		Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
			Get
				Return m_DataRow.MarkedAsDeleted
			End Get
		End Property
		Public Sub Delete() Implements IBusinessLogicObject.Delete
			Dim Sequence As Integer
			Dim GUIDOrder As String
			Dim Details As Generic.List(Of PicklistDetail)

			' Sequence and GUIDOrder are captured before Remove, because removal marks the row
			' deleted and later steps need both values.
			Sequence = Me.Sequence
			GUIDOrder = Me.GUIDOrder
			m_Parent.Orders.Remove(Me)
			' Closes the gap left by the removed order: with sequences 1, 2, 3, 4 and order 2
			' deleted, orders 3 and 4 become 2 and 3.
			For Each Order As PicklistOrder In m_Parent.Orders
				If Order.Sequence > Sequence Then
					Order.Sequence -= 1
				End If
			Next
			' Matching details are collected into a separate list first, so the deletion loop does
			' not walk the Details collection that the deletes change.
			Details = New Generic.List(Of PicklistDetail)()
			For Each Detail As PicklistDetail In m_Parent.Details
				If Detail.GUIDOrder = GUIDOrder Then
					Details.Add(Detail)
				End If
			Next
			For Each Detail As PicklistDetail In Details
				Detail.DeleteInternal()
			Next
			' After the details are gone, the remaining lines are re-sequenced along the route and
			' the picklist length is recomputed.
			m_Parent.Details.ComputeRoute()
		End Sub
		Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
			Statements.Add(m_DataRow.GenerateUpdateStatement(False))
		End Sub
		Public Sub AcceptChanges()
			m_DataRow.AcceptChanges()
		End Sub

		''' <summary>
		''' True when no detail of this order has a nonzero QtyPicked, which includes an order with
		''' no details at all.
		''' </summary>
		Public ReadOnly Property NothingPicked() As Boolean
			Get
				For Each Detail As PicklistDetail In m_Parent.Details
					If Detail.GUIDOrder = GUIDOrder AndAlso Detail.QtyPicked <> 0 Then
						Return False
					End If
				Next
				Return True
			End Get
		End Property
	End Class
	Public Class PicklistDetails
		Inherits OurObservableBindingList(Of PicklistDetail)
		Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetails

		Private m_Parent As Picklist
		''' <summary>
		''' Index from a detail's own GUID to that detail.
		''' </summary>
		Private m_DetailsByGUIDPicklistDetail As Generic.Dictionary(Of Guid, PicklistDetail)
		''' <summary>
		''' One order detail can be split over several picklist details, so each order-detail GUID
		''' maps to a list.
		''' </summary>
		Private m_DetailsByGUIDOrderDetail As Generic.Dictionary(Of Guid, Generic.List(Of PicklistDetail))

		Public Sub New(ByVal Parent As Picklist)
			m_DetailsByGUIDPicklistDetail = New Generic.Dictionary(Of Guid, PicklistDetail)()
			m_DetailsByGUIDOrderDetail = New Generic.Dictionary(Of Guid, Generic.List(Of PicklistDetail))()
			m_Parent = Parent
		End Sub
		Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
			For Each Item As PicklistDetail In Me
				Item.GenerateUpdateStatements(Statements)
			Next
			For Each Item As PicklistDetail In m_MarkedForDeletion
				Item.GenerateUpdateStatements(Statements)
			Next
		End Sub
		Public Sub AcceptChanges()
			For Each Item As PicklistDetail In Me
				Item.AcceptChanges()
			Next
		End Sub
		''' <summary>
		''' Both indexes are filled before the base hook runs, so a duplicate GUIDPicklistDetail
		''' throws before the base add logic sees the item.
		''' </summary>
		Protected Overrides Sub OnCollectionItemAdd(ByVal Item As PicklistDetail)
			m_DetailsByGUIDPicklistDetail.Add(Common.ToGuid(Item.GUIDPicklistDetail), Item)
			If m_DetailsByGUIDOrderDetail.ContainsKey(Common.ToGuid(Item.GUIDOrderDetail)) = False Then
				m_DetailsByGUIDOrderDetail.Add(Common.ToGuid(Item.GUIDOrderDetail), New Generic.List(Of PicklistDetail))
			End If
			m_DetailsByGUIDOrderDetail(Common.ToGuid(Item.GUIDOrderDetail)).Add(Item)
			MyBase.OnCollectionItemAdd(Item)
		End Sub
		''' <summary>
		''' Index entries are dropped and the detail's lots deleted, working from a copy of
		''' Item.Lots. Saved details are then queued for a delete statement, and the row is marked
		''' deleted last so the MarkedAsDeleted checks above still see it unmarked.
		''' </summary>
		Protected Overrides Sub OnCollectionItemDelete(ByVal Item As PicklistDetail)
			MyBase.OnCollectionItemDelete(Item)
			If Item.MarkedAsDeleted = False Then
				If m_DetailsByGUIDOrderDetail.ContainsKey(Common.ToGuid(Item.GUIDOrderDetail)) Then
					m_DetailsByGUIDOrderDetail(Common.ToGuid(Item.GUIDOrderDetail)).Remove(Item)
				End If
				If m_DetailsByGUIDPicklistDetail.ContainsKey(Common.ToGuid(Item.GUIDPicklistDetail)) Then
					m_DetailsByGUIDPicklistDetail.Remove(Common.ToGuid(Item.GUIDPicklistDetail))
				End If
				Dim Lots As New Generic.List(Of PicklistDetailLot)()
				For Each Lot As PicklistDetailLot In Item.Lots
					Lots.Add(Lot)
				Next
				For Each Lot As PicklistDetailLot In Lots
					Lot.Delete()
				Next
			End If
			If Item.InDatabase Then
				m_MarkedForDeletion.Add(Item)
			End If
			If Item.MarkedAsDeleted = False Then
				Item.DataRow.MarkAsDeleted()
			End If
		End Sub
		Private ReadOnly Property IPicklistDetails_Item(ByVal Index As Integer) As ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetail Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetails.Item
			Get
				Return Me(Index)
			End Get
		End Property
		Private ReadOnly Property IPicklistDetails_Count() As Integer Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetails.Count
			Get
				Return Count
			End Get
		End Property

		Public Function GetByGUIDPicklistDetail(ByVal GUIDPicklistDetail As String) As PicklistDetail
			If GUIDPicklistDetail = "" OrElse m_DetailsByGUIDPicklistDetail.ContainsKey(Common.ToGuid(GUIDPicklistDetail)) = False Then
				Return Nothing
			Else
				Return m_DetailsByGUIDPicklistDetail.Item(Common.ToGuid(GUIDPicklistDetail))
			End If
		End Function
		Private Function IPicklistDetails_GetByGUIDPicklistDetail(ByVal GUIDPicklistDetail As String) As IPicklistDetail Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetails.GetByGUIDPicklistDetail
			Return GetByGUIDPicklistDetail(GUIDPicklistDetail)
		End Function
		''' <summary>
		''' A missing or unknown GUID yields a new empty list, never Nothing. A found GUID returns
		''' the index's own list, so changing that list also changes the index.
		''' </summary>
		Public Function GetByGUIDOrderDetail(ByVal GUIDOrderDetail As System.Nullable(Of Guid)) As Generic.List(Of PicklistDetail)
			If GUIDOrderDetail.HasValue = False OrElse Not m_DetailsByGUIDOrderDetail.ContainsKey(GUIDOrderDetail.Value) Then
				Return New Generic.List(Of PicklistDetail)()
			Else
				Return m_DetailsByGUIDOrderDetail(GUIDOrderDetail.Value)
			End If
		End Function
		Public Function GetByGUIDOrderDetail(ByVal GUIDOrderDetail As String) As Generic.List(Of PicklistDetail)
			Return GetByGUIDOrderDetail(ToNullableGuid(GUIDOrderDetail))
		End Function
		''' <summary>
		''' Copies the matches into an array typed as the interface.
		''' </summary>
		Private Function IPicklistDetails_GetByGUIDOrderDetail(ByVal GUIDOrderDetail As String) As ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetail() Implements ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetails.GetByGUIDOrderDetail
			Dim ReturnValue As New Generic.List(Of ACCTivateApp.ACCTivateAppInterfaces.IPicklistDetail)()

			For Each Item As PicklistDetail In GetByGUIDOrderDetail(GUIDOrderDetail)
				ReturnValue.Add(Item)
			Next
			Return ReturnValue.ToArray()
		End Function

		''' <summary>
		''' Sorts a copy by Sequence, with null treated as 0, then assigns 1 to n in that order. For
		''' example, sequences 5, null, 2 become 3, 1, 2.
		''' </summary>
		Public Sub Renumber()
			Dim Items As New Generic.List(Of PicklistDetail)()

			For Each Item As PicklistDetail In Me
				Items.Add(Item)
			Next
			Items.Sort(Function(X, Y) X.Sequence.GetValueOrDefault().CompareTo(Y.Sequence.GetValueOrDefault()))
			For Index As Integer = 0 To Items.Count - 1
				Items(Index).SetSequence(Index + 1)
			Next
		End Sub
		''' <summary>
		''' The packing location is always first in the list passed to SortLocations. Each distinct
		''' detail location is added once; the Distances dictionary records each one's index and is
		''' used here to skip repeats. The total length and unit that SortLocations returns are
		''' stored on the parent picklist.
		''' </summary>
		Public Sub ComputeRoute()
			Dim Locations As New Generic.List(Of Guid)()
			Dim Distances As New Generic.Dictionary(Of Guid, Integer)()
			Dim TotalDistance As Decimal
			Dim LengthUnit As String
			Dim ItemLocations As Generic.List(Of Guid)
			Dim ItemsByLocation As Generic.Dictionary(Of Guid, Generic.List(Of PicklistDetail))
			Dim Sequence As Integer

			Locations.Add(WarehouseLayout.Packing_GUIDWHLocation)
			Distances.Add(WarehouseLayout.Packing_GUIDWHLocation, 0)
			For Each Item As PicklistDetail In Me
				Dim GuidLocation As Nullable(Of Guid)
				GuidLocation = ToNullableGuid(Item.GUIDWHLocation)
				If GuidLocation.HasValue AndAlso Not Distances.ContainsKey(GuidLocation.Value) Then
					Distances.Add(GuidLocation.Value, Locations.Count())
					Locations.Add(GuidLocation.Value)
				End If
			Next
			TotalDistance = 0
			LengthUnit = ""
			ItemLocations = m_Parent.Session.Company.SortLocations(ToGuid(m_Parent.GUIDWarehouse), Locations, 1, TotalDistance, LengthUnit)
			m_Parent.SetLength(TotalDistance)
			m_Parent.SetLengthUnit(LengthUnit)

			' Groups the details by location GUID and numbers them in the order the locations come
			' back. Guid.Empty is appended last, so details mapped to Guid.Empty are numbered
			' after every routed location. For example, details at A, B and A with the sorted
			' order A, B get 1 and 2 at A and 3 at B.
			ItemsByLocation = ObjectExtensions.ToDictionaryOfLists(Of PicklistDetail, Guid)(Me, Function(X) ToGuid(X.GUIDWHLocation))
			Sequence = 1
			ItemLocations.Add(Guid.Empty)
			For Each ItemLocation As Guid In ItemLocations
				If ItemsByLocation.ContainsKey(ItemLocation) Then
					For Each Item As PicklistDetail In ItemsByLocation(ItemLocation)
						Item.SetSequence(Sequence)
						Sequence += 1
					Next
				End If
			Next

		End Sub
	End Class
End Namespace
