' Holds the selected item points in two parallel forms: a flat ItemPoints list used for moving and
' painting, and an Items dictionary from each item to its selected point indexes. Add and Remove
' keep both forms in step. MoveDelta places each point at its OriginalPoint plus an offset.
' MoveDone validates each touched item and then makes the current positions the new originals, so
' the next drag starts from there. The Layout_ handlers act only while MoveDone is validating, so
' items the layout adds or removes then join or leave the selection.
Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
	Public Class SelectedCanvasItemPoints
		Private Parent As WarehouseLayoutControl

		Public ItemPoints As New List(Of ItemPoint)
		''' <summary>
		''' Per-item view of ItemPoints. HasSelection and the pointer's drag hit check read this
		''' dictionary.
		''' </summary>
		Public Items As New Dictionary(Of CanvasItem, List(Of Integer))
		''' <summary>
		''' True only inside MoveDone's validation loop; it gates the Layout_ handlers.
		''' </summary>
		Private m_UpdateSelection As Boolean

		Public Sub New(Parent As WarehouseLayoutControl)
			Me.Parent = Parent
		End Sub

		Public Sub Add(Item As CanvasItem)
			' Selects every point of the item, indexes 0 through PointCount - 1.
			For i = 0 To Item.PointCount - 1
				Add(New ItemPoint(Item, i))
			Next
		End Sub

		Public Sub Add(Item As CanvasItem, PointIndex As Integer)
			Add(New ItemPoint(Item, PointIndex))
		End Sub

		Public Sub Add(ItemPoint As ItemPoint)
			ItemPoints.Add(ItemPoint)
			' Creates the item's index list the first time one of its points is added.
			If Not Items.ContainsKey(ItemPoint.Item) Then
				Items.Add(ItemPoint.Item, New List(Of Integer))
			End If
			Items(ItemPoint.Item).Add(ItemPoint.PointIndex)
		End Sub

		Public Sub Add(Points As List(Of ItemPoint))
			For Each Point In Points
				Add(Point)
			Next
		End Sub

		Public Sub Remove(Item As CanvasItem, PointIndex As Integer)
			If Items.ContainsKey(Item) Then
				Dim i = Items(Item).IndexOf(PointIndex)
				If i >= 0 Then Items(Item).RemoveAt(i)
				For Each ItemPoint In ItemPoints
					If ItemPoint.Item Is Item AndAlso ItemPoint.PointIndex = PointIndex Then
						ItemPoints.Remove(ItemPoint)
						' Exit For is required because ItemPoints was just changed inside its own
						' For Each, and continuing would throw.
						Exit For
					End If
				Next
			End If
		End Sub

		Public Sub Remove(Item As CanvasItem)
			If Items.ContainsKey(Item) Then
				Items.Remove(Item)
				' Matches are collected first and removed in a second loop, because removing from
				' the list while enumerating it would throw.
				Dim ItemPointsList As New List(Of ItemPoint)
				For Each ItemPoint In ItemPoints
					If ItemPoint.Item Is Item Then
						ItemPointsList.Add(ItemPoint)
					End If
				Next
				For Each ItemPoint In ItemPointsList
					ItemPoints.Remove(ItemPoint)
				Next
			End If
		End Sub

		Public Sub Clear()
			For Each ItemPoint In ItemPoints
				' Each point's position is invalidated before the lists are emptied, because Paint
				' drew a circle there.
				Parent.WHLayout.Invalidate(ItemPoint.Point)
			Next
			Items.Clear()
			ItemPoints.Clear()
		End Sub

		Public Sub SelectPointsInRectangle(Rect As RectangleF)
			Clear()

			' Rebuilds the selection from scratch and works per point, so a line with one end
			' inside the rectangle is only partly selected.
			Dim ProcessItem As Action(Of CanvasItem) = Sub(Item)
				For PointIndex = 0 To Item.PointCount - 1
					If Rect.Contains(Item.Point(PointIndex)) Then
						Add(Item, PointIndex)
					End If
				Next
			End Sub

			For Each Arrow In Parent.WHLayout.Arrows
				ProcessItem(Arrow)
			Next

			For Each Boundary In Parent.WHLayout.Boundaries
				ProcessItem(Boundary)
			Next

			For Each Location In Parent.WHLayout.Locations
				ProcessItem(Location)
			Next
		End Sub

		Public Sub Paint(Context As GraphicsContext)
			For Each ItemPoint In ItemPoints
				Dim Pt As PointF = Parent.Transform.TransformPoint(ItemPoint.Point)
				' An 8-pixel circle centered on the point's screen position.
				Context.Graphics.DrawEllipse(Pens.DimGray, New RectangleF(CSng(Pt.X - 4), CSng(Pt.Y - 4), 8, 8))
			Next
		End Sub

		Private Sub InvalidateItems()
			For Each Item As CanvasItem In Items.Keys
				Parent.WHLayout.Invalidate(Item)
			Next
		End Sub

		Public Sub MoveDelta(Delta As PointF)
			' Items are invalidated before and after the move, so both the old and the new areas
			' repaint.
			InvalidateItems()
			For Each ItemPoint In ItemPoints
				' Starts from OriginalPoint, not the current position: an original of (5,5) with
				' delta (3,-2) gives (8,3) however many times it is called during a drag.
				ItemPoint.Point = New PointF(ItemPoint.OriginalPoint.X + Delta.X, ItemPoint.OriginalPoint.Y + Delta.Y)
			Next
			Parent.WHLayout.Dirty = True
			InvalidateItems()
		End Sub

		Public Sub MoveDone()
			' Keys are copied first because, with m_UpdateSelection set, Layout_Add and
			' Layout_Remove may change Items during validation.
			Dim ItemsList As New List(Of CanvasItem)
			For Each Item As CanvasItem In Items.Keys
				ItemsList.Add(Item)
			Next
			m_UpdateSelection = True
			Try
				For Each Item As CanvasItem In ItemsList
					Parent.WHLayout.ValidateItem(Item)
				Next
			Finally
				m_UpdateSelection = False
			End Try
			For Each ItemPoint In ItemPoints
				ItemPoint.OriginalPoint = ItemPoint.Point
			Next
		End Sub

		''' <summary>
		''' Only FromItem keeps its moved points. Every other selected item's points return to their
		''' originals and those items leave the selection. A null FromItem does nothing.
		''' </summary>
		Public Sub BreakConnection(FromItem As CanvasItem)
			If FromItem IsNot Nothing Then
				Dim ItemsList As New List(Of CanvasItem)
				For Each Item As CanvasItem In Items.Keys
					Parent.WHLayout.Invalidate(Item)
					If Item IsNot FromItem Then
						ItemsList.Add(Item)
					End If
				Next
				For Each ItemPoint In ItemPoints
					If ItemPoint.Item IsNot FromItem Then ItemPoint.Point = ItemPoint.OriginalPoint
					Parent.WHLayout.Invalidate(ItemPoint.Item)
				Next
				For Each Item As CanvasItem In ItemsList
					Remove(Item)
				Next
			End If
		End Sub

		Public Overridable Sub Layout_Add(Items As List(Of CanvasItem))
			' Layout changes outside MoveDone's validation leave the selection untouched.
			If Not m_UpdateSelection Then Exit Sub
			For Each Item As CanvasItem In Items
				Add(Item)
			Next
		End Sub

		Public Overridable Sub Layout_Clear()
			If Not m_UpdateSelection Then Exit Sub
			Clear()
		End Sub

		Public Overridable Sub Layout_Remove(Items As List(Of CanvasItem))
			If Not m_UpdateSelection Then Exit Sub
			For Each Item As CanvasItem In Items
				Remove(Item)
			Next
		End Sub

		Public ReadOnly Property HasSelection As Boolean
			Get
				Return Items.Count > 0
			End Get
		End Property

	End Class
End Namespace
