Imports System.Drawing
Imports System.Windows.Forms

Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' Drags the view: the design point grabbed at MouseDown stays under the cursor.
	''' </summary>
	Public Class PanOp
		Inherits Op

		''' <summary>
		''' Mouse tools for a warehouse layout canvas, each getting MouseDown, MouseMove and MouseUp
		''' as design points. In-progress state sits in a nullable or Nothing field, so a move or
		''' release without a matching press does nothing. Pan and zoom change only the view through
		''' the parent's WorkPanel. Line drawing and location placing edit the layout between
		''' BeginChange and EndChange. ArrowOp and BoundaryOp only choose which line item LineOp
		''' builds.
		''' </summary>
		Private m_Grab As PointF?

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
			Parent.WorkPanel.Cursor = Cursors.Hand
		End Sub

		Public Overrides Sub MouseDown(Point As PointF)
			m_Grab = Point
		End Sub

		Public Overrides Sub MouseMove(Point As PointF)
			' The pan offset is the cursor minus the grab point: a grab at (10,10) with the cursor
			' at (12,15) pans by (2,5).
			If m_Grab.HasValue Then Parent.WorkPanel.Pan(New PointF(Point.X - m_Grab.Value.X, Point.Y - m_Grab.Value.Y))
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			' Applying the release position first keeps the final stretch of the drag from being
			' lost.
			MouseMove(Point)
			m_Grab = Nothing
		End Sub
	End Class

	''' <summary>
	''' Zooms to the rectangle dragged out, or in by two about a plain click.
	''' </summary>
	Public Class ZoomRectangleOp
		Inherits Op

		Private m_Point1 As PointF?
		Private m_Point2 As PointF

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
			Parent.WorkPanel.Cursor = Cursors.Cross
		End Sub

		''' <summary>
		''' This reads m_Point1.Value, so it is valid only during a drag, and every caller checks
		''' HasValue first.
		''' </summary>
		Private ReadOnly Property Rectangle As RectangleF
			Get
				Return CreateRectangleF(m_Point1.Value, m_Point2)
			End Get
		End Property

		Public Overrides Sub MouseDown(Point As PointF)
			m_Point1 = Point
			m_Point2 = Point
		End Sub

		Public Overrides Sub MouseMove(Point As PointF)
			If Not m_Point1.HasValue Then Return
			' Invalidating the rectangle both before and after the update erases the old outline
			' and repaints the new one.
			Parent.WHLayout.Invalidate(Rectangle)
			m_Point2 = Point
			Parent.WHLayout.Invalidate(Rectangle)
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			If Not m_Point1.HasValue Then Return
			MouseMove(Point)
			' A plain click leaves zero width or height, so there is no area to zoom to. It falls
			' back to zooming in about the clicked point, mapped through Parent.Transform as Paint
			' does.
			If Rectangle.Width > 0 AndAlso Rectangle.Height > 0 Then
				Parent.Zoom(0, 0, m_Point1.Value, m_Point2)
			Else
				Parent.WorkPanel.ZoomIn(Parent.Transform.TransformPoint(Point))
			End If
			m_Point1 = Nothing
		End Sub

		Public Overrides Sub Paint(Context As GraphicsContext)
			If Not m_Point1.HasValue Then Return
			Dim R As RectangleF = Parent.Transform.TransformRectangle(Rectangle)
			Context.Graphics.DrawRectangle(Pens.DimGray, R.X, R.Y, R.Width, R.Height)
		End Sub
	End Class

	''' <summary>
	''' Draws a line item from MouseDown to MouseUp, its ends snapped like a dragged point and
	''' held at a right angle while Shift is down. A line shorter than the layout's shortest
	''' allowable length is dropped.
	''' </summary>
	Public MustInherit Class LineOp
		Inherits Op

		Private m_Line As LineCanvasItem

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
			Parent.WorkPanel.Cursor = Cursors.Cross
		End Sub

		Protected MustOverride Function NewLine() As LineCanvasItem

		Private Function Snap(Point As PointF) As PointF
			Dim Result As PointF = Point
			' Result is seeded with the raw point, so the point comes back unchanged when SnapTo
			' writes nothing.
			Parent.SnapTo(Point, Parent.SnapRadiusInDesignUnits, Nothing, -100, Result, TypeOf m_Line Is ArrowCanvasItem, TypeOf m_Line Is BoundaryCanvasItem, False, True, True)
			Return Result
		End Function

		Public Overrides Sub MouseDown(Point As PointF)
			' Returning before BeginChange leaves m_Line Nothing, so later moves and releases do
			' nothing.
			If Parent.ReadOnly Then Return
			BeginChange()
			m_Line = NewLine()
			m_Line.BeginPoint = Snap(Point)
			' Both ends start at the same point, giving a zero-length line until the first move.
			m_Line.EndPoint = m_Line.BeginPoint
		End Sub

		Public Overrides Sub MouseMove(Point As PointF)
			If m_Line Is Nothing Then Return
			Parent.WHLayout.Invalidate(m_Line)
			Point = Snap(Point)
			' Shift comes from the live keyboard state at each move, not from the mouse event.
			If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then RightAngle(m_Line.BeginPoint, Point, Point)
			m_Line.EndPoint = Point
			' The length label appears only once the line spans at least 75 screen pixels.
			m_Line.ShowLength = Parent.WHLayout.ToPixels(m_Line.Length) >= 75
			Parent.WHLayout.Invalidate(m_Line)
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			If m_Line Is Nothing Then Return
			MouseMove(Point)
			Dim Line As LineCanvasItem = m_Line
			' Clearing the field before adding means a second release or a Cancel no longer
			' touches this line.
			m_Line = Nothing
			Line.ShowLength = False
			' Math.Max stops a negative setting from letting zero-length lines through. With a
			' setting of -5 the limit is 0, so a click with no drag is still dropped.
			If Parent.WHLayout.ToPixels(Line.Length) > Math.Max(Parent.WHLayout.ShortestAllowableLengthInPixels, 0) Then
				Parent.WHLayout.Add(Line)
				EndChange(False)
			Else
				Parent.WHLayout.Invalidate(Line)
				EndChange(True)
			End If
		End Sub

		Public Overrides Sub Cancel()
			If m_Line IsNot Nothing Then Parent.WHLayout.Invalidate(m_Line)
			m_Line = Nothing
			MyBase.Cancel()
		End Sub

		Public Overrides Sub Paint(Context As GraphicsContext)
			If m_Line IsNot Nothing Then m_Line.Draw(Context)
		End Sub
	End Class

	Public Class ArrowOp
		Inherits LineOp

		Private ReadOnly m_TwoWay As Boolean

		Public Sub New(Parent As WarehouseLayoutControl, TwoWay As Boolean)
			MyBase.New(Parent)
			m_TwoWay = TwoWay
		End Sub

		Protected Overrides Function NewLine() As LineCanvasItem
			Dim Arrow As New ArrowCanvasItem(Parent.WHLayout)
			Arrow.TwoWay = m_TwoWay
			Return Arrow
		End Function
	End Class

	Public Class BoundaryOp
		Inherits LineOp

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
		End Sub

		Protected Overrides Function NewLine() As LineCanvasItem
			Return New BoundaryCanvasItem(Parent.WHLayout)
		End Function
	End Class

	''' <summary>
	''' A click places the locations selected in the location list, one under the other from the
	''' clicked point, each snapped to the grid; the layout's Added event takes them off the list.
	''' </summary>
	Public Class PlaceLocationsOp
		Inherits Op

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
			Parent.WorkPanel.Cursor = Cursors.Cross
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			If Parent.ReadOnly Then Return
			Dim Locations As List(Of WHLocationCanvasItem) = Parent.GetSelectedLocations()
			' An empty selection returns before BeginChange, so no change is opened.
			If Locations.Count = 0 Then Return
			BeginChange()
			Dim Items As New List(Of CanvasItem)
			Dim Spacing As Single = Parent.WHLayout.ToDesignUnits(Parent.WHLayout.Font.Height * 2)
			For Each Location In Locations
				Dim Place As PointF = Point
				Parent.SnapTo(Point, Parent.SnapRadiusInDesignUnits, Nothing, -100, Place, False, False, False, True, False)
				Location.Location = Place
				Items.Add(Location)
				' The next spot moves down from the unsnapped point. With spacing 20 and a click
				' at (100,50), the second location snaps from (100,70).
				Point = New PointF(Point.X, Point.Y + Spacing)
			Next
			' A single Add for all items keeps them within the one change opened above.
			Parent.WHLayout.Add(Items)
			EndChange(False)
		End Sub
	End Class
End Namespace
