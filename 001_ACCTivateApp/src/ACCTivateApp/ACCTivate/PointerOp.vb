' Implements the default pointer tool: a click selects an item's points, a drag moves the
' selection, and a drag from empty space draws a rectangle that selects the points inside it.
' MouseDown picks the mode. MouseMove either updates the rectangle or extends, snaps and applies
' the move through the parent's shared selection. MouseUp applies the last position, commits it
' with MoveDone and ends the change. A line grabbed on its body rather than at a point becomes an
' anchor, and its grabbed end is placed so the cursor stays at the same distance from that end.
Imports System.Drawing

Namespace ACCTivateApp.ACCTivate
	Public Class PointerOp
		Inherits Op

		Private OriginalPoint As PointF

		Private SelectType As System.Type = Nothing

		''' <summary>
		''' Set only when a line is hit on its body. AnchorT is the hit parameter along the line and
		''' AnchorItemLength is the line's length at that moment.
		''' </summary>
		Private AnchorItem As LineCanvasItem
		Private AnchorPoint As PointF
		Private AnchorItemLength As Single
		Private AnchorT As Single

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
		End Sub

		Public ReadOnly Property HasSelection As Boolean
			Get
				' Counts an anchored line as a selection even when the shared selection is empty.
				Return AnchorItem IsNot Nothing OrElse Parent.Selection.ItemPoints.Count > 0 OrElse Parent.Selection.Items.Count > 0
			End Get
		End Property

		Private Sub ConsiderPoint(ReferencePoint As PointF, Point As PointF, Item As CanvasItem, Radius As Single, ByRef BestDistance As Single, ByRef BestItem As CanvasItem, ByRef BestPoint As PointF)
			Dim Distance = Point.DistanceTo(ReferencePoint)
			If Distance <= Radius AndAlso (BestDistance < 0 OrElse Distance < BestDistance) Then
				BestDistance = Distance
				BestItem = Item
				BestPoint = Point
			End If
		End Sub

		Private Sub ConsiderPoints(ReferencePoint As PointF, Item As CanvasItem, Radius As Single, ByRef BestDistance As Single, ByRef BestItem As CanvasItem, ByRef BestPoint As PointF)
			For i = 0 To Item.PointCount - 1
				ConsiderPoint(ReferencePoint, Item.Point(i), Item, Radius, BestDistance, BestItem, BestPoint)
			Next
		End Sub

		Private Sub ConsiderLine(ReferencePoint As PointF, Item As LineCanvasItem, Radius As Single,
				ByRef BestDistance As Single, ByRef BestItem As CanvasItem, ByRef BestPoint As PointF,
				ByRef BestPointOnLine As PointF, ByRef BestAnchorItemLength As Single, ByRef BestAnchorT As Single)

			Dim t As Single = 0
			Dim PointOnLine As PointF = Item.PointClosestTo(ReferencePoint, t, True, False, False)
			Dim Distance = ReferencePoint.DistanceTo(PointOnLine)
			If Distance <= Radius And (BestDistance < 0 OrElse Distance < BestDistance) Then
				BestDistance = Distance
				BestItem = Item
				BestPoint = If(t <= 1 / 2, Item.BeginPoint, Item.EndPoint)
				BestPointOnLine = PointOnLine
				BestAnchorItemLength = Item.BeginPoint.DistanceTo(Item.EndPoint)
				BestAnchorT = t
			End If

		End Sub

		Private Sub Clear()
			' Resets every drag and rectangle field and empties the shared selection, so the next
			' gesture starts from nothing.
			m_KeepSelection = False
			ShowRectangle = False
			Point1 = PointF.Empty
			Point2 = PointF.Empty
			OriginalPoint = PointF.Empty
			Parent.Selection.Clear()
			SelectType = Nothing

			AnchorItem = Nothing
			AnchorPoint = PointF.Empty
		End Sub

		Public Overrides Sub MouseDown(Point As PointF)
			Dim Radius = Parent.SnapRadiusInDesignUnits
			Dim BestItem As CanvasItem = Nothing
			Dim BestDistance As Single = -100

			Dim BestPoint As PointF

			' A press within hit radius of an already selected point drags the whole existing
			' selection without clearing it. This is how a rectangle selection gets moved.
			If Parent.Selection.HasSelection Then
				' Find closest point of selected CanvasItems within the hit test radius
				For Each Items In Parent.Selection.Items
					For Each i In Items.Value
						Dim CurrPoint As PointF = Items.Key.Point(i)
						If CurrPoint.DistanceTo(Point) <= Parent.HitTestRadiusInDesignUnits Then
							OriginalPoint = CurrPoint
							SelectType = Items.Key.GetType
							m_MouseDown = True
							Parent.WorkPanel.Cursor = Cursors.Arrow
							Exit Sub
						End If
					Next
				Next
			End If

			' Click anywhere to unselect
			Clear()

			' Hit test for one CanvasItem
			Dim HitTestResult As HitTestResult = Nothing
			If Parent.HitTest(Point, BestDistance, HitTestResult) Then
				BestItem = HitTestResult.Item
				BestPoint = HitTestResult.Point

				SelectType = BestItem.GetType

				' PointIndex below zero means the line body was hit. The selected point becomes
				' the nearer endpoint (T <= 0.5 uses point 0) and the hit spot becomes the anchor.
				If TypeOf BestItem Is LineCanvasItem AndAlso HitTestResult.PointIndex < 0 Then
					'Use AnchorItem when the LineCanvasItem is selected via its line, not one of its points.
					AnchorItem = CType(BestItem, LineCanvasItem)
					AnchorPoint = HitTestResult.Point
					BestPoint = AnchorItem(If(HitTestResult.T <= 1 / 2, 0, 1))
					AnchorItemLength = AnchorItem.Length
					AnchorT = HitTestResult.T
				End If

				OriginalPoint = BestPoint

				' Select the best item
				If SelectType Is GetType(WHLocationCanvasItem) Then
					Parent.Selection.Add(BestItem, 0)
				Else
					Dim ConnectedPoints As New List(Of ItemPoint)
					Parent.FindConnectedItemPoints(ConnectedPoints, SelectType, BestPoint)
					Parent.Selection.Add(ConnectedPoints)
				End If
				Parent.WorkPanel.Cursor = Cursors.Arrow
			Else
				' Nothing was hit: start a zero-size selection rectangle at the press point.
				ShowRectangle = True
				Point1 = Point
				Point2 = Point
				Parent.WorkPanel.Cursor = Cursors.Cross
			End If

			m_MouseDown = True
		End Sub

		Private Function ExtendPoint(Point As PointF) As PointF
			If AnchorItem IsNot Nothing Then
				' Stretch the line between AnchorItem.EndPoint and Pt beyond 90 degree angles if appropriate
				If AnchorT <= 1 / 2 Then
					Dim d1 = AnchorItem.EndPoint.DistanceTo(Point)
					Dim d2 = Math.Sqrt(SqrF(Point.X - AnchorItem.EndPoint.X) + SqrF(Point.Y - AnchorItem.EndPoint.Y))
					' Guards against division by zero when the cursor sits on the far end; the
					' result is then that end point itself.
					If d2 = 0 Then d2 = 1
					d1 = d1 + AnchorT * AnchorItemLength
					d1 = d1 / d2
					Point = New PointF(CSng(AnchorItem.EndPoint.X + d1 * (Point.X - AnchorItem.EndPoint.X)), CSng(AnchorItem.EndPoint.Y + d1 * (Point.Y - AnchorItem.EndPoint.Y)))
				Else
					Dim d1 = AnchorItem.BeginPoint.DistanceTo(Point)
					Dim d2 = Math.Sqrt(SqrF(Point.X - AnchorItem.BeginPoint.X) + SqrF(Point.Y - AnchorItem.BeginPoint.Y))
					If d2 = 0 Then d2 = 1
					d1 = d1 + (1 - AnchorT) * AnchorItemLength
					d1 = d1 / d2
					Point = New PointF(CSng(AnchorItem.BeginPoint.X + d1 * (Point.X - AnchorItem.BeginPoint.X)), CSng(AnchorItem.BeginPoint.Y + d1 * (Point.Y - AnchorItem.BeginPoint.Y)))
				End If
			End If

			Return Point
		End Function

		Private Sub MovePoint(Point As PointF)
			If Parent.ReadOnly Then Exit Sub

			If m_MouseDown Then
				BeginChange()

				' Every selected point moves by the cursor's offset from OriginalPoint, measured
				' from its own original. From (10,10) to (13,8) gives a delta of (3,-2) for all
				' points, and repeated calls do not add up.
				Parent.Selection.MoveDelta(New PointF(Point.X - OriginalPoint.X, Point.Y - OriginalPoint.Y))
			End If
		End Sub

		Private m_IgnoreDeleteEvents As Boolean

		Public Sub NotifyDeleted(Item As CanvasItem)
			' Ignored during this operation's own Delete, and ignored while the layout still holds
			' the item.
			If m_IgnoreDeleteEvents Then Exit Sub
			If Parent.WHLayout.ContainsItem(Item) Then Exit Sub

			'Just in case there was one selected
			Parent.Selection.Remove(Item)
		End Sub

		Public Overrides Sub MouseMove(Point As PointF)

			If Not m_MouseDown Then
				Dim HitTestResult As HitTestResult = Nothing
				Dim r As Single = -100
				If Parent.HitTest(Point, r, HitTestResult) Then
					' Give some indication that a single item can be selected by a mouse click
					Parent.WorkPanel.Cursor = Cursors.Arrow
				Else
					Parent.WorkPanel.Cursor = Cursors.Cross
				End If
			Else
				If ShowRectangle Then
					' Select ItemPoints inside rectangle
					Parent.WHLayout.Invalidate(SelectionRectangleF)
					Point2 = Point
					Parent.WHLayout.Invalidate(SelectionRectangleF)

					Parent.Selection.SelectPointsInRectangle(SelectionRectangleF)
				Else
					' Move ItemPoint(s)
					Point = ExtendPoint(Point)

					Dim NewPoint As PointF = Point
					' Snapping uses flags that depend on the dragged item type. The snapped point,
					' not the raw one, is what moves the selection.
					Parent.SnapTo(Point, Parent.SnapRadiusInDesignUnits, Parent.Selection.Items, -100, NewPoint, SelectType Is GetType(ArrowCanvasItem), SelectType Is GetType(BoundaryCanvasItem), SelectType Is GetType(WHLocationCanvasItem), True, True)
					MovePoint(NewPoint)

					For Each Item As CanvasItem In Parent.Selection.Items.Keys
						If TypeOf Item Is LineCanvasItem Then
							Dim lci = CType(Item, LineCanvasItem)
							' A length label is shown only while a line is at least 75 pixels long
							' on screen.
							lci.ShowLength = Parent.WHLayout.ToPixels(lci.Length) >= 75
						End If
					Next
				End If
			End If
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			If Not m_MouseDown Then Exit Sub

			' Applies the release position before MoveDone makes the current positions the new
			' originals.
			MouseMove(Point)
			Parent.Selection.MoveDone()

			For Each Item As CanvasItem In Parent.Selection.Items.Keys
				If TypeOf Item Is LineCanvasItem Then
					Dim LineCanvasItem = CType(Item, LineCanvasItem)
					LineCanvasItem.ShowLength = False
				End If
			Next

			If ShowRectangle Then
				Parent.WHLayout.Invalidate(SelectionRectangleF)
				ShowRectangle = False
				' A rectangle that caught points keeps them selected, so the next press on one of
				' them drags the group.
				m_KeepSelection = Parent.Selection.HasSelection
			Else
				If Not m_KeepSelection Then
					' A click-and-drag selection lasts only for that gesture unless it came from a
					' rectangle.
					Clear()
				End If
			End If
			m_MouseDown = False

			' Called again after m_MouseDown is cleared, so it only refreshes the hover cursor.
			MouseMove(Point)

			EndChange(False)
		End Sub

		Public Overrides Sub KeyDown(e As KeyEventArgs)
			MyBase.KeyDown(e)
			If e.Handled Then Exit Sub

			If e.KeyCode = Windows.Forms.Keys.Delete Then
				' Delete is ignored while a drag or rectangle is in progress.
				If Not m_MouseDown Then
					Parent.Delete()
				End If
			End If
		End Sub

		Public Overrides Sub Cancel()
			Parent.WorkPanel.Cursor = Cursors.Arrow
			If ShowRectangle Then
				Parent.WHLayout.Invalidate(SelectionRectangleF)
			End If
			' When a drag is under way, moving to OriginalPoint gives a zero delta and returns
			' every selected point to its original position before the selection is cleared.
			MovePoint(OriginalPoint)
			Clear()

			MyBase.Cancel()
		End Sub

		Public Sub Delete()
			Dim ItemList As New List(Of CanvasItem)
			For Each Item As CanvasItem In Parent.Selection.Items.Keys
				ItemList.Add(Item)
			Next
			' Keeps NotifyDeleted from changing the selection while these items are removed.
			' Finally resets the flag even if Remove throws.
			m_IgnoreDeleteEvents = True
			Try
				For Each Item As CanvasItem In ItemList
					If TypeOf Item Is WHLocationCanvasItem Then
						Dim Loc = CType(Item, WHLocationCanvasItem)
						' Each location's point on a path is cleared before the location is
						' removed from the layout.
						Loc.ClearPointOnPath()
					End If
				Next
				Parent.WHLayout.Remove(ItemList)
			Finally
				m_IgnoreDeleteEvents = False
			End Try

			Clear()
		End Sub

		Private ShowRectangle As Boolean
		Private Point1 As PointF
		Private Point2 As PointF

		Public ReadOnly Property SelectionRectangleF As RectangleF
			Get
				Return CreateRectangleF(Point2, Point1)
			End Get
		End Property

		Public Overrides Sub Paint(Context As GraphicsContext)
			If ShowRectangle Then
				' The rectangle is kept in design units and converted to screen space only for
				' drawing.
				Dim r As RectangleF = Parent.Transform.TransformRectangle(SelectionRectangleF)
				Context.Graphics.DrawRectangle(Pens.DimGray, r.X, r.Y, r.Width, r.Height)
			End If
		End Sub

		Private m_MouseDown As Boolean
		Private m_KeepSelection As Boolean

	End Class
End Namespace
