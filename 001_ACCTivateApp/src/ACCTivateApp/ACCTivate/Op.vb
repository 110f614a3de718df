' Provides the base for interactive editing operations on a warehouse layout control, plus the
' operation that opens the item context menu. Subclasses override the mouse, key and paint hooks.
' The base class handles plus and minus zoom around the cursor, then replays a mouse move so the
' active operation sees the cursor's new design position. BeginChange and EndChange bracket an
' edit so the parent's change is opened at most once per operation and is closed on commit, or
' cancelled through Cancel and Dispose. ContextMenuOp sets each menu entry's visibility and
' enabled state from the hit item, the selection and the read-only flag, then shows the menu.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ACCTivateApp.ACCTivate
	Public MustInherit Class Op
		Implements IDisposable

		Protected Parent As WarehouseLayoutControl
		''' <summary>
		''' True while this operation has an open change on the parent. It stops a second
		''' BeginChange from opening another change and lets EndChange close only a change that was
		''' opened.
		''' </summary>
		Protected m_InChange As Boolean

		Public Sub New(Parent As WarehouseLayoutControl)
			Me.Parent = Parent
		End Sub

		Public Overridable Sub Init()
		End Sub

		Public Overridable Sub MouseDown(Point As PointF)
		End Sub

		Public Overridable Sub MouseMove(Point As PointF)
		End Sub

		Public Overridable Sub MouseUp(Point As PointF)
		End Sub

		Private ReadOnly Property WorkPanelCenter As PointF
			Get
				' Center of the work panel in client pixels, used as the zoom anchor when the
				' cursor is off the panel; an 800 by 600 panel gives (400, 300).
				Return New PointF(CSng(Parent.WorkPanel.Width / 2), CSng(Parent.WorkPanel.Height / 2))
			End Get
		End Property

		Private Function IsInsideWorkPanel(Pt As PointF) As Boolean
			' The right and bottom edges are excluded, so a point at X equal to Width counts as
			' outside.
			Return Pt.X >= 0 AndAlso Pt.Y >= 0 AndAlso Pt.X < Parent.WorkPanel.Width AndAlso Pt.Y < Parent.WorkPanel.Height
		End Function

		Public Overridable Sub KeyDown(e As KeyEventArgs)
			' Both the main keyboard plus key and the numeric keypad add key zoom in.
			If e.KeyCode = Windows.Forms.Keys.Oemplus OrElse e.KeyCode = Windows.Forms.Keys.Add Then
				' Zoom in
				Dim Pt As Point = Parent.WorkPanel.PointToClient(Cursor.Position)
				Dim ZoomPointF = New PointF(Pt.X, Pt.Y)
				' If the cursor lies outside the panel, zooming centers on the panel instead of an
				' off-panel point.
				If Not IsInsideWorkPanel(ZoomPointF) Then
					ZoomPointF = WorkPanelCenter
				End If
				Parent.WorkPanel.ZoomIn(ZoomPointF)
				' Marking the key handled tells subclass KeyDown overrides to skip their own
				' handling.
				e.Handled = True

				' Update point
				RaiseMouseMove(ZoomPointF)

			ElseIf e.KeyCode = Windows.Forms.Keys.OemMinus OrElse e.KeyCode = Windows.Forms.Keys.Subtract Then
				Dim Pt As Point = Parent.WorkPanel.PointToClient(Cursor.Position)
				Dim ZoomPointF = New PointF(Pt.X, Pt.Y)
				If Not IsInsideWorkPanel(ZoomPointF) Then
					ZoomPointF = WorkPanelCenter
				End If
				Parent.WorkPanel.ZoomOut(ZoomPointF)
				e.Handled = True

				' Update point
				RaiseMouseMove(ZoomPointF)

			End If
		End Sub

		Protected Sub RaiseMouseMove(Pt As PointF)
			' Zooming changes which design point lies under the same client pixel, so the pixel is
			' mapped back through the parent's inverse transform before MouseMove gets it.
			MouseMove(Parent.InverseTransform.TransformPoint(Pt))
		End Sub

		Public Overridable Sub Cancel()
			' Closes any open change with the cancel flag; overrides reset their own state first
			' and then call this.
			EndChange(True)
		End Sub

		Public Overridable Sub Paint(Context As GraphicsContext)
		End Sub

		Protected Sub BeginChange()
			If Not m_InChange Then
				Parent.BeginChange()
				m_InChange = True
			End If
		End Sub

		Protected Sub EndChange(Optional Cancel As Boolean = False)
			If m_InChange Then
				' The flag is cleared before the parent call, so a re-entrant EndChange during it
				' does nothing.
				m_InChange = False
				Parent.EndChange(Cancel)
			End If
		End Sub

		''' <summary>
		''' Snaps InPoint onto the horizontal or vertical line through StartPoint, following the
		''' larger displacement. From start (0,0), input (3,5) gives (0,5); a tie such as (5,5) goes
		''' horizontal and gives (5,0).
		''' </summary>
		Public Shared Sub RightAngle(StartPoint As PointF, InPoint As PointF, ByRef OutPoint As PointF)
			If Math.Abs(InPoint.Y - StartPoint.Y) > Math.Abs(InPoint.X - StartPoint.X) Then
				OutPoint = New PointF(StartPoint.X, InPoint.Y)
			Else
				OutPoint = New PointF(InPoint.X, StartPoint.Y)
			End If
		End Sub

#Region "IDisposable Support"
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(disposing As Boolean)
			' Runs once: it cancels any pending change and restores the default cursor on the
			' first Dispose.
			If Not Me.disposedValue Then
				If disposing Then
					Cancel()
					Parent.WorkPanel.Cursor = Cursors.Default
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
		End Sub
#End Region
	End Class

	Public Class ContextMenuOp
		Inherits Op

		Public HitTestResult As HitTestResult

		Public Sub New(Parent As WarehouseLayoutControl)
			MyBase.New(Parent)
		End Sub

		Public Overrides Sub MouseDown(Point As PointF)
			MyBase.MouseDown(Point)
		End Sub

		Public Overrides Sub MouseMove(Point As PointF)
			MyBase.MouseMove(Point)
		End Sub

		Public Overrides Sub MouseUp(Point As PointF)
			MyBase.MouseUp(Point)
			Dim HitTestResult As HitTestResult = Nothing

			Dim r As Single = -100
			Dim ShowMenu As Boolean = False
			' A hit shows the menu for that item. With no hit but a selection present, a result
			' with no item is used, so every item-specific entry below is hidden.
			If Parent.HitTest(Point, r, HitTestResult) Then
				ShowMenu = True
			ElseIf Parent.Selection.HasSelection Then
				HitTestResult = New HitTestResult(Nothing, PointF.Empty, 0, -1)
				ShowMenu = True
			End If
			If ShowMenu Then
				Me.HitTestResult = HitTestResult
				' One-way and two-way entries appear only for arrows and are disabled in read-only
				' mode.
				Parent.OneWayMenuItem.Visible = TypeOf HitTestResult.Item Is ArrowCanvasItem
				Parent.OneWayMenuItem.Enabled = Not Parent.ReadOnly
				Parent.TwoWayMenuItem.Visible = TypeOf HitTestResult.Item Is ArrowCanvasItem
				Parent.TwoWayMenuItem.Enabled = Not Parent.ReadOnly

				' Split is offered only when the hit lies strictly inside the line. A hit with T =
				' 0.5 shows it; a hit at T = 0, on the begin point, hides it.
				Parent.SplitMenuItem.Visible = TypeOf HitTestResult.Item Is LineCanvasItem AndAlso HitTestResult.T > 0 AndAlso HitTestResult.T < 1
				Parent.SplitMenuItem.Enabled = Not Parent.ReadOnly
				If TypeOf HitTestResult.Item Is LineCanvasItem Then
					Dim ConnectedPoints As New List(Of ItemPoint)
					' Uses the endpoint nearer the hit: T = 0.3 picks point 0 and T = 0.7 picks
					' point 1. Disconnect is shown only when more than one item point is found at
					' that endpoint.
					Parent.FindConnectedItemPoints(ConnectedPoints, HitTestResult.Item.GetType, HitTestResult.Item.Point(If(HitTestResult.T <= 2 / 4, 0, 1)))
					Parent.DisconnectMenuItem.Visible = ConnectedPoints.Count > 1
					Parent.DisconnectMenuItem.Enabled = Not Parent.ReadOnly
				Else
					Parent.DisconnectMenuItem.Visible = False
				End If
				Parent.DeleteMenuItem.Enabled = Not Parent.ReadOnly

				' Line up and rotate appear only when every selected item is a location.
				Parent.LineUpMenuItem.Visible = OnlyLocationsSelected
				Parent.LineUpMenuItem.Enabled = Not Parent.ReadOnly

				Parent.RotateCounterclockwiseMenuItem.Visible = OnlyLocationsSelected
				Parent.RotateCounterclockwiseMenuItem.Enabled = Not Parent.ReadOnly

				' Lines show their length; arrows also show coordinates. Other items hide both
				' rows and the separator above them.
				If TypeOf HitTestResult.Item Is LineCanvasItem Then
					Dim LineCanvasItem = CType(HitTestResult.Item, LineCanvasItem)
					Parent.LengthMenuItem.Text = "Length: " & LineCanvasItem.LengthString
					Parent.LengthMenuItem.Visible = True
					If TypeOf HitTestResult.Item Is ArrowCanvasItem Then
						Parent.CoordinatesMenuItem.Text = "Coordinates: " + CType(LineCanvasItem, ArrowCanvasItem).ToString
						Parent.CoordinatesMenuItem.Visible = True
					Else
						Parent.CoordinatesMenuItem.Visible = False
					End If
					Parent.AboveLengthSeparator.Visible = True
				Else
					Parent.LengthMenuItem.Text = ""
					Parent.CoordinatesMenuItem.Text = ""
					Parent.LengthMenuItem.Visible = False
					Parent.CoordinatesMenuItem.Visible = False
					Parent.AboveLengthSeparator.Visible = False
				End If

				' The menu opens at the screen cursor position, not at the design point.
				Parent.CanvasItemContext.Show(Cursor.Position)
			End If
		End Sub

		''' <summary>
		''' False for an empty selection, and false as soon as any selected item is not a location.
		''' </summary>
		Private ReadOnly Property OnlyLocationsSelected As Boolean
			Get
				If Parent.Selection.Items.Count > 0 Then
					For Each CanvasItem In Parent.Selection.Items.Keys
						If Not TypeOf CanvasItem Is WHLocationCanvasItem Then
							Return False
						End If
					Next
					Return True
				End If
				Return False
			End Get
		End Property

	End Class
End Namespace
