' Hosts the interactive editor for a warehouse floor layout: a WorkPanel canvas draws the
' WarehouseLayout it owns, a list beside it holds the locations not yet placed, and toolbar
' buttons pick the Op object that receives canvas mouse and key input. Canvas events arrive in
' panel pixels, are converted to design units through InverseTransform, and are forwarded to the
' current op. The ops call back into the public snapping and hit-testing methods. Edits are
' bracketed by BeginChange and EndChange, which keep XML snapshots for one level of undo and redo.
' Handlers for the layout's Added, Removed and Cleared events keep the location list and Selection
' in step with the canvas.
Imports System.Text

Imports ACCTivateApp.ACCTivate
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

Namespace ACCTivateApp.ACCTivate
Public Class WarehouseLayoutControl
    Inherits UserControl

    ''' <summary>
    ''' The order of these steps matters. WHLayout must be taken from the panel before anything
    ''' raises layout events. Selection must exist before ClearLayout, because ClearLayout clears
    ''' it. ClearLayout runs last so the list and undo state start from an empty canvas.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()

        Me.WorkPanel.ShowGrid = True
        ' WHLayout is declared WithEvents, so assigning the panel's layout here connects the
        ' Added, Removed, Cleared, Invalidated and InvalidateAll handlers further down to the
        ' object the panel actually draws.
        Me.WHLayout = Me.WorkPanel.WHLayout
        Me.WHScale.LayoutControl = Me

        ' DoubleBuffered is a protected member of Panel, so it is set through reflection on the
        ' WorkPanel instance; the canvas then paints off-screen before showing, which avoids
        ' flicker while dragging.
        Call GetType(Panel).InvokeMember("DoubleBuffered", Reflection.BindingFlags.SetProperty Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, Me.WorkPanel, New Object() {True})

        ' Selection is created before ClearLayout runs below, because ClearLayout calls
        ' Selection.Clear.
        Me.Selection = New SelectedCanvasItemPoints(Me)

        ' The value is given in pixels, the same 4-pixel figure that SnapRadiusInDesignUnits and
        ' HitTestRadiusInDesignUnits convert to design units.
        Me.WHLayout.ShortestAllowableLengthInPixels = 4

        ' Calling the click handler directly checks the pointer button and installs a PointerOp,
        ' so a current op exists before the first mouse event.
        Me.PointerButton_Click(Nothing, Nothing)

        Me.LocationList.SetDoubleBuffered()

        ' Besides emptying the canvas, ClearLayout blanks both undo strings, so Undo and Redo
        ' start out disabled.
        Call Me.ClearLayout()

    End Sub

    ''' <summary>
    ''' Shared by every instance and used only by PaintScale, for the scale bar's outline and its
    ''' text.
    ''' </summary>
    Private Shared ScalePen As New Pen(Brushes.DarkSlateGray, 2)
    Private Shared ScaleBrush As Brush = Brushes.DarkSlateGray

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        Me.ActiveControl = Me.WorkPanel    'Required so that WorkPanel gets keypress events and doesn't have to be clicked to get these events
    End Sub

    ''' <summary>
    ''' Delegates storage to WHLayout. Setting it rebuilds the location list, because that list is
    ''' computed from the layout's records and groups.
    ''' </summary>
    Public Property Company() As Company
        Get
            Return Me.WHLayout.Company
        End Get
        Set(ByVal Value As Company)
            Me.WHLayout.Company = Value

            Me.ResetLocationList()
        End Set
    End Property

    Private m_ReadOnly As Boolean
    ''' <summary>
    ''' Assigning the current value does nothing. Entering read-only forces the pointer tool and a
    ''' fresh PointerOp, so no drawing op stays active. Leaving read-only turns the heat map off,
    ''' because its button is enabled only in read-only mode.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal newValue As Boolean)
            If newValue = m_ReadOnly Then Return

            m_ReadOnly = newValue

            If newValue Then
                Me.ToggleButton(Me.PointerButton)
                Me.SetCurrentOp(New PointerOp(Me))
            Else
                Me.WorkPanel.ShowHeat = False
            End If

            Call Me.UpdateUI()
        End Set
    End Property

    ''' <summary>
    ''' Enables the editing tools only when not read-only, while pointer, zoom rectangle, sort path
    ''' and create-locations stay enabled either way. Undo and Redo also need a stored snapshot, and
    ''' the heat map is usable only in read-only mode. Call it after any change to m_ReadOnly,
    ''' m_PriorLayout, m_NextLayout or ShowHeat.
    ''' </summary>
    Private Sub UpdateUI()
        Me.PointerButton.Enabled = True
        Me.ArrowButton.Enabled = Not m_ReadOnly
        Me.TwoWayArrowButton.Enabled = Not m_ReadOnly
        Me.BoundaryButton.Enabled = Not m_ReadOnly
        Me.PlaceLocationsButton.Enabled = Not m_ReadOnly
        Me.ZoomRectangleButton.Enabled = True
        Me.PasteLayoutButton.Enabled = Not m_ReadOnly
        Me.ShowPointsOnPathButton.Enabled = Not m_ReadOnly
        Me.SortPathButton.Enabled = True
        Me.CreateLocationsButton.Enabled = True

        Me.UndoButton.Enabled = (Not m_ReadOnly AndAlso m_PriorLayout <> "")
        Me.RedoButton.Enabled = (Not m_ReadOnly AndAlso m_NextLayout <> "")

        Me.HeatMapButton.Enabled = m_ReadOnly
        Me.HeatMapButton.Checked = Me.WorkPanel.ShowHeat
    End Sub
#Region " Location List Manipulation "

    ''' <summary>
    ''' Builds the list of locations that are not yet on the canvas. The first pass notes which
    ''' groups and single locations are already placed. The second pass adds each ungrouped record
    ''' not yet placed. The third pass adds each group not yet placed. For example, with records A1
    ''' (no group) and A2 (group "rack"), where only A1 is placed, the list gets just the group
    ''' item.
    ''' </summary>
    Public Sub ResetLocationList()
        Dim Locations As New List(Of WHLocationCanvasItem)
        Dim LocationGroups As New Dictionary(Of String, Boolean)
        Dim LocationWHLocations As New Dictionary(Of Guid, Boolean)


        For Each CanvasItem As WHLocationCanvasItem In Me.WHLayout.Locations
            If CanvasItem.IsGroup Then
                ' Group captions are lowercased before being stored, and the Groups dictionary
                ' keys are checked against this set as they stand.
                Dim Group As String = LCase(CanvasItem.Caption)
                If Not LocationGroups.ContainsKey(Group) Then
                    LocationGroups.Add(Group, True)
                End If
            Else
                ' A non-group canvas item is identified by the GUID of its first record only.
                Dim WHLocationGUID As Guid = CanvasItem.Records(0).GUIDWHLocation
                If Not LocationWHLocations.ContainsKey(WHLocationGUID) Then
                    LocationWHLocations.Add(WHLocationGUID, True)
                End If
            End If
        Next

        For Each Record As WarehouseLayout.WHLocationRecord In Me.WHLayout.WHLocationRecords
            ' Grouped records are skipped here, because they reach the list through their group
            ' item in the next loop.
            If Record.Group = "" Then
                If Not LocationWHLocations.ContainsKey(Record.GUIDWHLocation) Then
                    ' New items start at PointF.Empty. WorkPanel_DragDrop gives them a real
                    ' position when they are dropped on the canvas.
                    Locations.Add(New WHLocationCanvasItem(Me.WHLayout, PointF.Empty, Font, Record))
                End If
            End If
        Next

        For Each KVP As KeyValuePair(Of String, WarehouseLayout.WHLocationGroup) In Me.WHLayout.Groups
            If Not LocationGroups.ContainsKey(KVP.Key) Then
                Locations.Add(New WHLocationCanvasItem(Me.WHLayout, KVP.Value.Name, PointF.Empty, Font, KVP.Value.Locations))
            End If
        Next

        ' UpdateLocationList sorts the items and replaces the whole ListView contents.
        Me.UpdateLocationList(Locations)
    End Sub

    ''' <summary>
    ''' Resets the canvas, the selection, the list and the undo history together. Anything loaded
    ''' afterwards therefore cannot be undone back to the earlier layout.
    ''' </summary>
    Public Sub ClearLayout()
        Me.WorkPanel.ClearLayout()
        Me.Selection.Clear()
        Me.ResetLocationList()
        m_PriorLayout = ""
        m_NextLayout = ""
    End Sub

    ''' <summary>
    ''' The canvas item is kept in Tag. GetSelectedLocations, both drag-drop handlers and
    ''' LocationList_RemoveItemByCanvasItem read it back from there.
    ''' </summary>
    Private Sub AddLocationToList(ByVal CanvasItem As WHLocationCanvasItem)
        Dim Item As New ListViewItem(CanvasItem.Caption)

        Item.Tag = CanvasItem
        Item.Font = CType(Item.Tag, WHLocationCanvasItem).Font

        Me.LocationList.Items.Add(Item)
    End Sub

    ''' <summary>
    ''' Items are returned in the order of SelectedIndices, that is, by their position in the list.
    ''' </summary>
    Public Function GetSelectedLocations() As List(Of WHLocationCanvasItem)
        Dim ReturnValue As New List(Of WHLocationCanvasItem)

        For Each Index As Integer In Me.LocationList.SelectedIndices
            ReturnValue.Add(CType(Me.LocationList.Items(Index).Tag, WHLocationCanvasItem))
        Next

        Return ReturnValue
    End Function


    ''' <summary>
    ''' Reorders items inside the list. The drop point arrives in screen coordinates and is
    ''' converted to list client coordinates before finding the target item. A drop on empty space,
    ''' in read-only mode or with nothing selected does nothing.
    ''' </summary>
    Private Sub LocationList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LocationList.DragDrop
        If m_ReadOnly Then Return
        If Me.LocationList.SelectedItems.Count = 0 Then Return

        Dim P As Point = Me.LocationList.PointToClient(New Point(e.X, e.Y))
        Dim DropItem As ListViewItem = Me.LocationList.GetItemAt(P.X, P.Y)
        If DropItem Is Nothing Then Return

        Dim DropIndex As Integer = DropItem.Index   'End up here with index of ListViewItem after which selected items will be dropped
        Dim Index As Integer

        ' The selected items are copied out first, because inserting clones and removing originals
        ' changes SelectedItems while the loop runs.
        Dim Items(Me.LocationList.SelectedItems.Count) As ListViewItem
        For Index = 0 To Me.LocationList.SelectedItems.Count - 1
            Items(Index) = Me.LocationList.SelectedItems(Index)
        Next

        Me.LocationList.BeginUpdate()
        Try
            For Index = 0 To Me.LocationList.SelectedItems.Count - 1
                Dim Item As ListViewItem = Items(Index)
                Dim InsertIndex As Integer = DropIndex

                ' Dropping onto an item that is itself being moved ends the whole drop, and any
                ' later selected items are left where they were.
                If InsertIndex = Item.Index Then Return
                ' An item above the target is inserted one past it, so it lands just after the
                ' target once the original is removed. For example, moving item 1 onto item 3
                ' inserts at 4, then removing index 1 leaves the clone at 3, right after the old
                ' item 3. Items below the target use DropIndex plus their loop position to keep
                ' their relative order.
                If Item.Index < InsertIndex Then
                    InsertIndex += 1
                Else
                    InsertIndex = DropIndex + Index
                End If
                ' Each move inserts a clone and then removes the original, rather than relocating
                ' the item in place.
                Dim Dup As ListViewItem = CType(Item.Clone(), ListViewItem)
                Me.LocationList.Items.Insert(InsertIndex, Dup)
                Me.LocationList.Items.Remove(Item)
            Next
        Finally
            Me.LocationList.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Accepts only data offered in the ListViewItem format, as LocationList_ItemDrag provides, and
    ''' only as a Move. Any other drag leaves Effect unchanged, so it is refused.
    ''' </summary>
    Private Sub LocationList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LocationList.DragEnter
        If m_ReadOnly Then Return
        For Index As Integer = 0 To e.Data.GetFormats().Length - 1
            If e.Data.GetFormats()(Index).Equals("System.Windows.Forms.ListViewItem") Then
                e.Effect = System.Windows.Forms.DragDropEffects.Move
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' OwnerDraw is set, so selection colours are applied by hand before drawing. A colour is set
    ''' only when it changes: Mono's ListView repaints an item whenever its colour is set.
    ''' </summary>
    Private Sub LocationList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles LocationList.DrawItem
        If e.Item.Selected Then
            If e.Item.ForeColor <> SystemColors.HighlightText Then e.Item.ForeColor = SystemColors.HighlightText
            If e.Item.BackColor <> SystemColors.Highlight Then e.Item.BackColor = SystemColors.Highlight
        Else
            If e.Item.ForeColor <> Me.LocationList.ForeColor Then e.Item.ForeColor = Me.LocationList.ForeColor
            If e.Item.BackColor <> Me.LocationList.BackColor Then e.Item.BackColor = Me.LocationList.BackColor
        End If

        ' Only the background and the text are drawn; no focus rectangle is painted.
        e.DrawBackground()
        e.DrawText()
    End Sub

    ''' <summary>
    ''' Owner-draw header painting. Left alignment needs no case, because a new StringFormat is
    ''' already near-aligned. The text is centred vertically and kept to one line, with an ellipsis
    ''' when too long.
    ''' </summary>
    Private Sub LocationList_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles LocationList.DrawColumnHeader
        Using Format As New StringFormat
            Select Case e.Header.TextAlign
                Case HorizontalAlignment.Center
                    Format.Alignment = StringAlignment.Center
                Case HorizontalAlignment.Right
                    Format.Alignment = StringAlignment.Far
            End Select
            Format.LineAlignment = StringAlignment.Center
            Format.Trimming = StringTrimming.EllipsisCharacter
            Format.FormatFlags = StringFormatFlags.NoWrap

            e.DrawBackground()
            Using Brush As New SolidBrush(Me.LocationList.ForeColor)
                e.Graphics.DrawString(e.Header.Text, Me.LocationList.Font, Brush, e.Bounds, Format)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sizes the single column to the list width minus a vertical scroll bar, so it fills the list
    ''' without a horizontal scroll bar. It returns early when the width is unchanged, so layout is
    ''' not redone needlessly.
    ''' </summary>
    Private Sub LocationList_Resized(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocationList.Resized
        Dim Width As Integer = Me.LocationList.Size.Width - SystemInformation.VerticalScrollBarWidth
        If Me.LocationHeader.Width = Width Then
            Return
        End If
        Me.LocationHeader.Width = Width
        Me.LocationList.PerformLayout()
    End Sub

    ''' <summary>
    ''' Only the first selected item is put in the drag data. Both drop handlers read
    ''' LocationList.SelectedItems themselves, however, so every selected item moves.
    ''' </summary>
    Private Sub LocationList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles LocationList.ItemDrag
        If Me.LocationList.SelectedItems.Count > 0 Then
            Me.LocationList.DoDragDrop(Me.LocationList.SelectedItems(0), System.Windows.Forms.DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' The index advances only when the current item is kept, because Remove shifts the later items
    ''' down one slot. An empty argument returns before BeginUpdate is called.
    ''' </summary>
    Private Sub LocationList_RemoveItemByCanvasItem(ByVal CanvasItems As List(Of WHLocationCanvasItem))
        If CanvasItems.Count = 0 Then Return
        Me.LocationList.BeginUpdate()
        Try
            Dim I As Integer = 0
            While I < Me.LocationList.Items.Count
                Dim Item As ListViewItem = Me.LocationList.Items(I)
                If CanvasItems.Contains(CType(Item.Tag, WHLocationCanvasItem)) Then
                    Item.Remove()
                Else
                    I += 1
                End If
            End While
        Finally
            Me.LocationList.EndUpdate()
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Called after each geometry edit (drop, direction change, delete, disconnect, split), so data
    ''' the panel derives from the layout is rebuilt from the new shape.
    ''' </summary>
    Private Sub ClearComputedData()
        Me.WorkPanel.ClearComputedData()
    End Sub

    ''' <summary>
    ''' Maps design units to panel pixels; HitTestScale uses it to get back to pixels.
    ''' </summary>
    Friend ReadOnly Property Transform As System.Drawing.Drawing2D.Matrix
        Get
            Return Me.WHLayout.Transform
        End Get
    End Property

    ''' <summary>
    ''' Maps panel pixels to design units; every mouse handler applies it to e.X and e.Y before
    ''' using the point.
    ''' </summary>
    Friend ReadOnly Property InverseTransform As System.Drawing.Drawing2D.Matrix
        Get
            Return Me.WHLayout.InverseTransform
        End Get
    End Property

    ''' <summary>
    ''' Places the selected list items on the canvas inside an undoable change. Each item sits 12
    ''' screen pixels below the previous one before conversion to design units, so three items
    ''' dropped at client y 150 land at 150, 162 and 174. WHLayout.Add raises Added, which removes
    ''' them from the list.
    ''' </summary>
    Private Sub WorkPanel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles WorkPanel.DragDrop
        If m_ReadOnly Then Return
        Me.BeginChange()
        Try
            Dim WHLocation As List(Of WHLocationCanvasItem) = New List(Of WHLocationCanvasItem)
            For Each Item As System.Windows.Forms.ListViewItem In Me.LocationList.SelectedItems
                WHLocation.Add(CType(Item.Tag, WHLocationCanvasItem))
            Next Item

            Dim Ofs As Integer = 0
            Dim Items As New List(Of CanvasItem)
            For Each Item As WHLocationCanvasItem In WHLocation
                ' e.X and e.Y are screen coordinates. PointToClient brings them into panel pixels,
                ' and InverseTransform then converts them to design units.
                Item.Location = Me.InverseTransform.TransformPoint(Me.WorkPanel.PointToClient(New Point(e.X, e.Y + Ofs)))
                Items.Add(Item)
                Ofs += 12
            Next Item

            Me.WHLayout.Add(Items)

            Me.ClearComputedData()
            WorkPanel.Refresh()
        Finally
            Me.EndChange()
        End Try
    End Sub

    ''' <summary>
    ''' Any drag over the canvas is accepted as a Move unless the control is read-only;
    ''' WorkPanel_DragDrop then reads the list selection, whatever the drag data is.
    ''' </summary>
    Private Sub WorkPanel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles WorkPanel.DragEnter
        If m_ReadOnly Then Return
        e.Effect = DragDropEffects.Move
    End Sub

    Public Property ShowPointsOnPath() As Boolean
        Get
            Return Me.WorkPanel.ShowPointsOnPath
        End Get
        Set(ByVal Value As Boolean)
            Me.WorkPanel.ShowPointsOnPath = Value
        End Set
    End Property
    ''' <summary>
    ''' The GUIDs of a location order handed to WorkPanel for display; SortPathButton_MouseUp
    ''' assigns the sorted route here.
    ''' </summary>
    Public Property Path() As List(Of Guid)
        Get
            Return Me.WorkPanel.Path
        End Get
        Set(ByVal Value As List(Of Guid))
            Me.WorkPanel.Path = Value
        End Set
    End Property


#Region " Current Operation "

    ''' <summary>
    ''' The tool currently receiving canvas input; Nothing is allowed, and every forwarding call
    ''' checks for it.
    ''' </summary>
    Private m_CurrentOp As Op
    Public ReadOnly Property CurrentOp() As Op
        Get
            Return m_CurrentOp
        End Get
    End Property
    ''' <summary>
    ''' The old op is disposed before the new one replaces it, and Init runs only after the
    ''' assignment, so the new op is already CurrentOp when it initialises. Passing Nothing just
    ''' disposes the old op.
    ''' </summary>
    Private Sub SetCurrentOp(ByVal Op As Op)
        If Not m_CurrentOp Is Nothing Then m_CurrentOp.Dispose()
        m_CurrentOp = Op
        If Not m_CurrentOp Is Nothing Then m_CurrentOp.Init()
    End Sub

#End Region

    ''' <summary>
    ''' A fixed 4 pixels expressed in design units, so the snap distance stays the same on screen at
    ''' any zoom.
    ''' </summary>
    Public ReadOnly Property SnapRadiusInDesignUnits() As Single
        Get
            Return Me.WHLayout.ToDesignUnits(4)
        End Get
    End Property

    ''' <summary>
    ''' The same 4-pixel radius, used by HitTest for arrows, boundaries and locations.
    ''' </summary>
    Public ReadOnly Property HitTestRadiusInDesignUnits() As Single
        Get
            Return Me.WHLayout.ToDesignUnits(4)
        End Get
    End Property


    ''' <summary>
    ''' Set on a mouse-down over the scale bar; WorkPanel_MouseUp then opens the scale dialog
    ''' instead of forwarding the release to the op.
    ''' </summary>
    Private m_EditScale As Boolean

    ''' <summary>
    ''' Converts the press to design units. A negative Distance means no hit has been recorded yet,
    ''' the same convention SnapToLine checks.
    ''' </summary>
    Private Sub WorkPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WorkPanel.MouseDown
        Dim Pt As PointF = Me.InverseTransform.TransformPoint(New PointF(e.X, e.Y))
        Dim Result As HitTestResult = Nothing
        Dim Distance As Single = -100
        m_EditScale = False

        ' With the pointer tool, canvas items under the cursor take priority over the scale bar.
        ' Only when none is hit is the scale tested, and a scale hit returns before the op sees
        ' the press.
        If TypeOf Me.m_CurrentOp Is PointerOp AndAlso Me.HitTest(Pt, Distance, Result) Then
            Me.WorkPanel.Cursor = System.Windows.Forms.Cursors.Arrow
        ElseIf Me.HitTestScale(Pt) Then
            m_EditScale = True
            Me.WorkPanel.Cursor = System.Windows.Forms.Cursors.Arrow
            Return
        End If

        ' Computed data is kept for zoom-rectangle presses and for pointer presses with nothing
        ' selected. Every other press clears it, since the op may be about to change geometry.
        If Not TypeOf Me.m_CurrentOp Is ZoomRectangleOp Then
            If Not TypeOf Me.m_CurrentOp Is PointerOp OrElse DirectCast(Me.m_CurrentOp, PointerOp).HasSelection Then Me.ClearComputedData()
        End If

        ' The buttons are stored here because WorkPanel_MouseUp needs them to decide between the
        ' context menu op and the current op.
        Me.MouseDownButtons = e.Button

        ' Only a left-button press reaches the op; a right press is handled later on release.
        If (e.Button And Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
            If Not Me.m_CurrentOp Is Nothing Then Me.m_CurrentOp.MouseDown(Pt)
        End If
    End Sub

    ''' <summary>
    ''' Moves are converted to design units. With no button held, the cursor is set and a hover over
    ''' the scale bar returns before the op or the tooltip is touched.
    ''' </summary>
    Private Sub WorkPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WorkPanel.MouseMove
        Dim Pt As PointF = Me.InverseTransform.TransformPoint(New PointF(e.X, e.Y))

        If e.Button = Windows.Forms.MouseButtons.None Then
            Dim Result As HitTestResult = Nothing
            Dim Distance As Single = -100

            If TypeOf Me.m_CurrentOp Is PointerOp AndAlso Me.HitTest(Pt, Distance, Result) Then
                Me.WorkPanel.Cursor = System.Windows.Forms.Cursors.Arrow
            ElseIf Me.HitTestScale(Pt) Then
                Me.WorkPanel.Cursor = System.Windows.Forms.Cursors.Arrow
                Return
            End If
        End If

        ' The op sees hover moves and left-drag moves; right-button and middle-button drags are
        ' not forwarded.
        If e.Button = Windows.Forms.MouseButtons.None OrElse (e.Button And Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
            If Not Me.m_CurrentOp Is Nothing Then
                Me.m_CurrentOp.MouseMove(Pt)
            End If
        End If

        ' Once path points exist, each location whose point 0 lies within the snap radius can set
        ' the tooltip text. Text stays empty, which clears the tooltip, unless one such location
        ' clashes with another along the path or has no nearest path point.
        If e.Button = Windows.Forms.MouseButtons.None AndAlso Me.WHLayout.HasPointsOnPath Then
            Dim Text As String = ""
            Dim Distance As Single = System.Single.MaxValue

            For Each CanvasItem As WHLocationCanvasItem In Me.WHLayout.Locations
                Dim Dist As Single = CanvasItem(0).DistanceTo(Pt)
                If Dist <= Me.SnapRadiusInDesignUnits Then     'Snap radius
                    If Distance < 0 OrElse Dist < Distance Then
                        If CanvasItem.PointOnPathClash Then
                            Text = "Location " & CanvasItem.Caption & " clashes with another location along the path"
                        ElseIf CanvasItem.NearestPointOnPath Is Nothing Then
                            Text = "Location " & CanvasItem.Caption & " is not along a path"
                        End If
                    End If
                End If
            Next

            Me.WorkPanelToolTip.SetToolTip(Me.WorkPanel, Text)
        End If
    End Sub

    ''' <summary>
    ''' Tests panel pixel coordinates against ScaleRectangleF.
    ''' </summary>
    Public Function HitTestScale(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Return Me.ScaleRectangleF.Contains(X, Y)
    End Function

    ''' <summary>
    ''' Overload for design-unit points: the point is mapped back to pixels with Transform and
    ''' truncated by CInt before the pixel test.
    ''' </summary>
    Public Function HitTestScale(ByVal Pt As PointF) As Boolean
        Pt = Me.Transform.TransformPoint(Pt)
        Return Me.HitTestScale(CInt(Pt.X), CInt(Pt.Y))
    End Function

    ''' <summary>
    ''' If the press armed a scale edit, the flag is cleared and the scale dialog opens, and the op
    ''' never receives this release.
    ''' </summary>
    Private Sub WorkPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WorkPanel.MouseUp
        Dim Pt As PointF = Me.InverseTransform.TransformPoint(New PointF(e.X, e.Y))

        If m_EditScale Then
            m_EditScale = False
            Me.ShowEditScaleWindow()
        Else
            ' The pointer op's selection may have moved items, so computed data is dropped before
            ' the release is handled.
            If TypeOf Me.m_CurrentOp Is PointerOp AndAlso DirectCast(Me.m_CurrentOp, PointerOp).HasSelection Then Me.ClearComputedData()
            ' The choice uses the buttons recorded at mouse-down, not e.Button, so a press that
            ' began with the right button goes to the context menu op.
            If (Me.MouseDownButtons And Windows.Forms.MouseButtons.Right) = System.Windows.Forms.MouseButtons.Right Then
                Me.ContextMenuOpObj.MouseUp(Pt)
            Else
                If Not Me.m_CurrentOp Is Nothing Then Me.m_CurrentOp.MouseUp(Pt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog shows ToDesignUnits(ScaleValue × 100), and on OK ScaleValue is set to
    ''' ToPixels(distance) / 100. An unchanged entry therefore gives back the same ScaleValue,
    ''' provided ToPixels reverses ToDesignUnits. At 96 DPI the figure matches the label PaintScale
    ''' draws at the end of its 100-pixel bar.
    ''' </summary>
    Public Sub ShowEditScaleWindow()
        If m_ReadOnly Then Return

        Dim Window As New ScaleEditWindow
        Window.Distance = Me.WHLayout.ToDesignUnits(CSng(Me.WHLayout.ScaleValue * 100))
        Window.Unit = Me.WHLayout.ScaleUnit
        Window.SnapSize = CSng(Me.WHLayout.SnapSize)
        Window.ShowDialog(Me)
        If Window.Result Then
            Me.WHLayout.ScaleValue = CDec(Me.WHLayout.ToPixels(Window.Distance) / 100)	'Have to convert to 1/100 of the scale value
            Me.WHLayout.ScaleUnit = Window.Unit
            Me.WHLayout.SnapSize = CDec(Window.SnapSize)

            'This invalidates all items
            Me.WorkPanel.Invalidate()
            ' The scale bar is redrawn too, since its length label and grid/snap text depend on
            ' ScaleValue, ScaleUnit and SnapSize.
            Me.WHScale.Invalidate()
        End If
        Window.Dispose()
    End Sub

    ''' <summary>
    ''' Each 120 units of wheel delta (one notch) zooms by 2 or 0.5 about the cursor. A delta of 240
    ''' zooms in four times, and a delta of 60 rounds to zero notches and does nothing.
    ''' </summary>
    Private Sub WorkPanel_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WorkPanel.MouseWheel
        If Not Me.AllowZoom Then Return

        'The control only responds to the MouseWheel event (and related ones) when the mouse is over the control, no need to check for position of cursor here

        If Me.WorkPanel.ClientRectangle.Contains(e.X, e.Y) Then
            For Count As Integer = 1 To CInt(Math.Abs(e.Delta / 120))
                Me.Zoom(If(e.Delta < 0, 0.5, 2), New PointF(e.X, e.Y))
            Next Count
        End If
    End Sub

    ''' <summary>
    ''' The snap step in the layout's real-world units, as shown in the scale bar text.
    ''' </summary>
    Protected ReadOnly Property SnapSize() As Decimal
        Get
            Return Me.WHLayout.SnapSize
        End Get
    End Property

    ''' <summary>
    ''' The snap step divided by ScaleValue. For example, SnapSize 1 and ScaleValue 0.05 give 20
    ''' design units. A zero ScaleValue makes this Decimal division throw.
    ''' </summary>
    Protected ReadOnly Property SnapSizeInDesignUnits() As Decimal
        Get
            Return Me.WHLayout.SnapSize / Me.WHLayout.ScaleValue
        End Get
    End Property
    ''' <summary>
    ''' Scales a 96-DPI pixel count by DPIPanel.Width / 96 with integer division. With a width of
    ''' 120, ScaleX(8) = 960 \ 96 = 10.
    ''' </summary>
    Protected Function ScaleX(ByVal X As Integer) As Integer
        Return (X * Me.DPIPanel.Width) \ 96
    End Function

    ''' <summary>
    ''' Same as ScaleX, using DPIPanel.Height.
    ''' </summary>
    Protected Function ScaleY(ByVal Y As Integer) As Integer
        Return (Y * Me.DPIPanel.Height) \ 96
    End Function
    ''' <summary>
    ''' The op's overlay is painted first and the selection on top of it. Any exception is
    ''' swallowed, so a drawing error in either does not leave the paint handler.
    ''' </summary>
    Private Sub WorkPanel_PaintOverlay(ByVal Sender As Object, ByVal Context As GraphicsContext) Handles WorkPanel.PaintOverlay
        Try
            If Not Me.CurrentOp Is Nothing Then Me.CurrentOp.Paint(Context)
            Me.Selection.Paint(Context)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a U-shaped bar 100 scaled pixels long and 9 high near the bottom-left of Panel. A "0"
    ''' is centred over the left end, the real-world length is centred over the right end, and the
    ''' grid/snap line sits below it in a 3/4-size font. The returned rectangle is the union of the
    ''' bar and its labels.
    ''' </summary>
    Protected Friend Shared Function PaintScale(ByVal Graphics As Graphics, ByVal Control As WarehouseLayoutControl, ByVal Panel As Control) As RectangleF
        Dim Pts(3) As PointF
        Pts(0) = New PointF(Control.ScaleX(8), Panel.Height - Control.ScaleY(27))
        Pts(1) = New PointF(Control.ScaleX(8), Panel.Height - Control.ScaleY(18))
        Pts(2) = New PointF(Control.ScaleX(108), Panel.Height - Control.ScaleY(18))
        Pts(3) = New PointF(Control.ScaleX(108), Panel.Height - Control.ScaleY(27))
        ' The +1 keeps the right and bottom edges inside the rectangle: ends at x 8 and 108 give a
        ' width of 101.
        Dim Rectangle As RectangleF = New RectangleF(Pts(0), New SizeF(Pts(2).X - Pts(0).X + 1, Pts(2).Y - Pts(0).Y + 1))

        Graphics.DrawLines(ScalePen, Pts)

        Dim SF As SizeF = Graphics.MeasureString("0", Panel.Font)
        Graphics.DrawString("0", Panel.Font, ScaleBrush, New PointF(Control.ScaleX(8) - SF.Width / 2, Panel.Height - Control.ScaleY(27) - SF.Height))

        ' The label is the design-unit equivalent of ScaleValue × 100 scaled pixels, formatted to
        ' one decimal place and followed by the unit when one is set.
        Dim Distance As Single = Control.WHLayout.ToDesignUnits(CSng(Control.WHLayout.ScaleValue * Control.ScaleX(100)))
        Dim UnitStr As String = If(Control.WHLayout.ScaleUnit <> "", " " & Control.WHLayout.ScaleUnit, "")
        Dim S As String = Distance.ToString("0.0") & UnitStr
        SF = Graphics.MeasureString(S, Panel.Font)
        Dim Pt As PointF = New PointF(Control.ScaleX(108) - SF.Width / 2, Panel.Height - Control.ScaleY(27) - SF.Height)
        Rectangle = RectangleF.Union(Rectangle, New RectangleF(Pt, SF))
        Graphics.DrawString(S, Panel.Font, ScaleBrush, Pt)

        ' The grid size is shown with no decimals. The snap format drops trailing zeros, so 0.25
        ' prints as "0.25" and 2 as "2".
        S = "Grid = " & Control.WorkPanel.GridSizeInRealWorldUnits.ToString("0") & UnitStr & ", Snap = " & Control.SnapSize.ToString("0.#############################") & UnitStr
        Dim F As New Font(Panel.Font.FontFamily, Panel.Font.Size * 3 / 4, FontStyle.Regular)
        SF = Graphics.MeasureString(S, F)
        Pt = New PointF(Control.ScaleX(8), Panel.Height - Control.ScaleY(16))
        Rectangle = RectangleF.Union(Rectangle, New RectangleF(Pt, SF))
        Graphics.DrawString(S, F, ScaleBrush, Pt)
        F.Dispose()

        Return Rectangle
    End Function

    ''' <summary>
    ''' Lets + and - zoom, and Escape cancel the current op, while keyboard focus is in the list
    ''' rather than on the canvas.
    ''' </summary>
    Private Sub LocationList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LocationList.KeyDown
        If e.KeyCode = Keys.Add OrElse e.KeyCode = Keys.Oemplus Then
            Me.ZoomIn()
            e.Handled = True
        ElseIf e.KeyCode = Keys.OemMinus OrElse e.KeyCode = Keys.Subtract Then
            Me.ZoomOut()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape Then
            Me.CancelCurrentOp()
            e.Handled = True
        End If
    End Sub

    Private Sub CancelCurrentOp()
        If Not Me.m_CurrentOp Is Nothing Then Me.m_CurrentOp.Cancel()
    End Sub

    Private Sub Splitter_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.FontChanged
        Me.LocationList.Focus()
    End Sub

    ''' <summary>
    ''' Tries every point of Item except the indices listed in Ignore for that item, such as points
    ''' being dragged. Or rather than OrElse means every point is still tried after a hit, with
    ''' Distance and OutPoint passed along to each PointF.SnapTo call.
    ''' </summary>
    Private Function SnapTo(ByVal InPoint As PointF, ByVal Item As CanvasItem, ByVal Radius As Single, ByVal Ignore As Dictionary(Of CanvasItem, List(Of Integer)), ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        Dim Snapped As Boolean = False
        Dim Points As List(Of Integer) = Nothing
        If Not Ignore Is Nothing AndAlso Ignore.ContainsKey(Item) Then
            Points = Ignore(Item)
        End If

        For Index As Integer = 0 To Item.PointCount - 1
            If Points Is Nothing OrElse Not Points.Contains(Index) Then
                Dim Pt As PointF = Item.Point(Index)
                Snapped = Snapped Or InPoint.SnapTo(Pt, Radius, Distance, OutPoint)
            End If
        Next Index

        Return Snapped
    End Function


    ''' <summary>
    ''' Rounds both coordinates to the nearest multiple of the snap step. With a step of 20, (33,
    ''' 47) becomes (40, 40), 9.9 away, and it snaps only if Radius is above 9.9. Math.Round rounds
    ''' halves to even, so 10 becomes 0 and 30 becomes 40. Distance is overwritten without comparing
    ''' it to any earlier value.
    ''' </summary>
    Private Function SnapToGrid(ByVal InPoint As PointF, ByVal Radius As Single, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        Dim GridSize As Decimal = Me.SnapSizeInDesignUnits
        Dim GridPoint As New PointF(CSng((Math.Round(InPoint.X / CSng(GridSize)) * GridSize)), CSng((Math.Round(InPoint.Y / CSng(GridSize)) * GridSize)))
        Dim Dist As Single = InPoint.DistanceTo(GridPoint)
        If Dist < Radius Then
            Distance = Dist
            OutPoint = GridPoint
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Like SnapToGrid, but only X is rounded and Y is kept.
    ''' </summary>
    Private Function SnapToGridX(ByVal InPoint As PointF, ByVal Radius As Single, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        Dim GridSize As Decimal = Me.SnapSizeInDesignUnits
        Dim GridPoint As New PointF(CSng((Math.Round(InPoint.X / CSng(GridSize)) * GridSize)), InPoint.Y)
        Dim Dist As Single = InPoint.DistanceTo(GridPoint)
        If Dist < Radius Then
            Distance = Dist
            OutPoint = GridPoint
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Like SnapToGrid, but only Y is rounded and X is kept.
    ''' </summary>
    Private Function SnapToGridY(ByVal InPoint As PointF, ByVal Radius As Single, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        Dim GridSize As Decimal = Me.SnapSizeInDesignUnits
        Dim GridPoint As New PointF(InPoint.X, CSng((Math.Round(InPoint.Y / CSng(GridSize)) * GridSize)))
        Dim Dist As Single = InPoint.DistanceTo(GridPoint)
        If Dist < Radius Then
            Distance = Dist
            OutPoint = GridPoint
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For each point not in Ignore, tries horizontal and/or vertical alignment with it through the
    ''' PointF extensions. Each test starts from a fresh Radius + 1. With grid snapping on, an
    ''' aligned result is also rounded to the grid on the other axis and kept only if it stays
    ''' within Radius of InPoint, in which case Distance becomes that point's distance.
    ''' </summary>
    Private Function SnapToRightAngles(ByVal InPoint As PointF, ByVal Item As CanvasItem, ByVal Radius As Single, ByVal Ignore As Dictionary(Of CanvasItem, List(Of Integer)), ByRef Distance As Single, ByRef OutPoint As PointF, ByVal Horizontal As Boolean, ByVal Vertical As Boolean, ByVal SnapToGrid As Boolean) As Boolean
        Dim Snapped As Boolean = False
        Dim Points As List(Of Integer) = Nothing
        If Not Ignore Is Nothing AndAlso Ignore.ContainsKey(Item) Then
            Points = Ignore(Item)
        End If


        For Index As Integer = 0 To Item.PointCount - 1
            If Points Is Nothing OrElse Not Points.Contains(Index) Then
                Dim Pt As PointF = Item.Point(Index)

                If Horizontal Then
                    Dim Radius1 As Single = Radius + 1
                    Dim Snapped1 As Boolean = InPoint.SnapToHorizontal(Radius, Pt, Radius1, OutPoint)
                    If Snapped1 AndAlso SnapToGrid Then
                        Dim PtGrid As PointF
                        If Me.SnapToGridY(OutPoint, Radius, Distance, PtGrid) Then
                            Distance = PtGrid.DistanceTo(InPoint)
                            If Distance <= Radius Then
                                OutPoint = PtGrid
                            End If
                        End If
                    End If
                    Snapped = Snapped Or Snapped1
                End If
                If Vertical Then
                    Dim Radius2 As Single = Radius + 1
                    Dim Snapped2 As Boolean = InPoint.SnapToVertical(Radius, Pt, Radius2, OutPoint)
                    If Snapped2 AndAlso SnapToGrid Then
                        Dim PtGrid As PointF
                        If Me.SnapToGridX(OutPoint, Radius, Distance, PtGrid) Then
                            Distance = PtGrid.DistanceTo(InPoint)
                            If Distance <= Radius Then
                                OutPoint = PtGrid
                            End If
                        End If
                    End If
                    Snapped = Snapped Or Snapped2
                End If
            End If
        Next Index

        Return Snapped
    End Function

    ''' <summary>
    ''' Pairs a point's position in the caller's list with its parameter T along a fitted line.
    ''' CompareTo orders by T alone, so sorting puts points in line order while Index still tells
    ''' LineUp where to write each result.
    ''' </summary>
    Private Class LineT
        Implements IComparable(Of LineT)

        Public Index As Integer
        Public T As Single

        Public Sub New(ByVal Index As Integer, ByVal T As Single)
            Me.Index = Index
            Me.T = T
        End Sub

        Public Function CompareTo(ByVal Other As LineT) As Integer Implements IComparable(Of LineT).CompareTo
            If Me.T < Other.T Then Return -1
            If Me.T > Other.T Then Return 1

            Return 0
        End Function
    End Class

    ''' <summary>
    ''' A line item named in Ignore is skipped entirely, whichever of its points are listed.
    ''' Otherwise the closest point on it, constrained by the alignment flags, wins when within
    ''' Radius and either no distance is recorded yet (negative) or it is strictly closer.
    ''' </summary>
    Private Function SnapToLine(ByVal InPoint As PointF, ByVal LineItem As LineCanvasItem, ByVal Radius As Single, ByVal Ignore As Dictionary(Of CanvasItem, List(Of Integer)), ByRef Distance As Single, ByRef OutPoint As PointF, ByVal SnapToHoriz As Boolean, ByVal SnapToVert As Boolean) As Boolean
        If Ignore Is Nothing OrElse Not Ignore.ContainsKey(LineItem) Then
            Dim PointT As Single = 0
            Dim Point As PointF = LineItem.PointClosestTo(InPoint, PointT, SnapToHoriz, SnapToVert, False)
            Dim DistanceFound As Single = InPoint.DistanceTo(Point)
            If DistanceFound <= Radius Then
                If Distance < 0 OrElse DistanceFound < Distance Then
                    OutPoint = Point
                    Distance = DistanceFound
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Snaps in priority order. Vertices of arrows and boundaries come first. If one is hit,
    ''' alignment, location and on-line snapping are skipped. Grid snapping is tried only when
    ''' nothing else snapped. Distance and OutPoint are the caller's running best and are updated in
    ''' place.
    ''' </summary>
    Public Function SnapTo(ByVal InPoint As PointF, ByVal Radius As Single, ByVal Ignore As Dictionary(Of CanvasItem, List(Of Integer)), ByRef Distance As Single, ByRef OutPoint As PointF, ByVal SnapToArrows As Boolean, ByVal SnapToBoundaries As Boolean, ByVal SnapToLocations As Boolean, ByVal SnapToGrid As Boolean, ByVal OnLine As Boolean) As Boolean
        Dim Snapped As Boolean = False

        If SnapToArrows Then
            For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
                Snapped = Snapped Or SnapTo(InPoint, CanvasItem, Radius, Ignore, Distance, OutPoint)
            Next
        End If

        If SnapToBoundaries Then
            For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
                Snapped = Snapped Or SnapTo(InPoint, CanvasItem, Radius, Ignore, Distance, OutPoint)
            Next
        End If

        'Don't look for right angles if a new point has been created
        If Not Snapped Then
            Dim RightAngleFoundHoriz As Boolean = False
            ' Horizontal and vertical alignments are searched separately, each starting from the
            ' caller's Distance, so that a hit in one direction does not block the other.
            Dim RightAngleDistanceHoriz As Single = Distance
            Dim RightAngleOutPointHoriz As PointF
            If SnapToArrows Then
                For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
                    RightAngleFoundHoriz = RightAngleFoundHoriz Or SnapToRightAngles(InPoint, CanvasItem, Radius, Ignore, RightAngleDistanceHoriz, RightAngleOutPointHoriz, True, False, SnapToGrid)
                Next
            End If

            If SnapToBoundaries Then
                For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
                    RightAngleFoundHoriz = RightAngleFoundHoriz Or SnapToRightAngles(InPoint, CanvasItem, Radius, Ignore, RightAngleDistanceHoriz, RightAngleOutPointHoriz, True, False, SnapToGrid)
                Next
            End If
            Snapped = Snapped Or RightAngleFoundHoriz

            Dim RightAngleFoundVert As Boolean = False
            Dim RightAngleDistanceVert As Single = Distance
            Dim RightAngleOutPointVert As PointF
            If SnapToArrows Then
                For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
                    RightAngleFoundVert = RightAngleFoundVert Or SnapToRightAngles(InPoint, CanvasItem, Radius, Ignore, RightAngleDistanceVert, RightAngleOutPointVert, False, True, SnapToGrid)
                Next
            End If

            If SnapToBoundaries Then
                For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
                    RightAngleFoundVert = RightAngleFoundVert Or SnapToRightAngles(InPoint, CanvasItem, Radius, Ignore, RightAngleDistanceVert, RightAngleOutPointVert, False, True, SnapToGrid)
                Next
            End If
            Snapped = Snapped Or RightAngleFoundVert

            ' When both directions align, the result takes X from the horizontal match and Y from
            ' the vertical one. Horizontal (50, 10) and vertical (30, 42) give (50, 42).
            If RightAngleFoundHoriz And Not RightAngleFoundVert Then
                OutPoint = RightAngleOutPointHoriz
            ElseIf Not RightAngleFoundHoriz And RightAngleFoundVert Then
                OutPoint = RightAngleOutPointVert
            ElseIf RightAngleFoundHoriz And RightAngleFoundVert Then
                OutPoint = New PointF(RightAngleOutPointHoriz.X, RightAngleOutPointVert.Y)
            End If
            Distance = Math.Min(RightAngleDistanceHoriz, RightAngleDistanceVert)    'SnapToRightAngle returns new distance only if new distance less than current (Radius originally)

            ' Locations are tested for both alignments at once, writing straight into Distance and
            ' OutPoint after the arrow and boundary result.
            If SnapToLocations Then
                For Each CanvasItem As WHLocationCanvasItem In Me.WHLayout.Locations
                    Snapped = Snapped Or SnapToRightAngles(InPoint, CanvasItem, Radius, Ignore, Distance, OutPoint, True, True, SnapToGrid)
                Next
            End If

            ' On-line snapping passes the alignment flags found above, so the closest point on a
            ' line can be held to the aligned direction.
            If OnLine Then
                If SnapToArrows Then
                    For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
                        Snapped = Snapped Or SnapToLine(InPoint, CanvasItem, Radius, Ignore, Distance, OutPoint, RightAngleFoundHoriz, RightAngleFoundVert)
                    Next
                End If

                If SnapToBoundaries Then
                    For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
                        Snapped = Snapped Or SnapToLine(InPoint, CanvasItem, Radius, Ignore, Distance, OutPoint, RightAngleFoundHoriz, RightAngleFoundVert)
                    Next
                End If
            End If
        End If

        'Finally, snap to grid
        If SnapToGrid AndAlso Not Snapped Then
            Snapped = Snapped Or Me.SnapToGrid(InPoint, Radius, Distance, OutPoint)
        End If


        Return Snapped
    End Function

    'For moving an Arrow or Boundary
    Public Function SnapToArrow(ByVal InPoint As PointF, ByVal Radius As Single, ByVal Ignore As ArrowCanvasItem, ByRef Distance As Single, ByRef OutPoint As PointF) As Boolean
        Dim Snapped As Boolean = False

        For Each ArrowItem As ArrowCanvasItem In Me.WHLayout.Arrows
            If Not ArrowItem Is Ignore Then
                Snapped = Snapped Or ArrowItem.SnapTo(InPoint, Radius, Distance, OutPoint)
            End If
        Next

        Return Snapped
    End Function
#Region " Button Controls "
    ''' <summary>
    ''' Re-selecting the current button returns here, but the click handlers still go on to install
    ''' a fresh op, so clicking the active tool restarts it. Otherwise the old button is unchecked
    ''' and the new one checked.
    ''' </summary>
    Private Sub ToggleButton(ByVal NewButton As ToolStripButton)
        If CurrentButton Is NewButton Then Return
        If Not CurrentButton Is Nothing Then CurrentButton.Checked = False

        CurrentButton = NewButton
        CurrentButton.Checked = True
    End Sub

    Private Sub PointerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PointerButton.Click
        ToggleButton(Me.PointerButton)
        SetCurrentOp(New PointerOp(Me))
    End Sub

    Private Sub PanButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanButton.Click
        ToggleButton(Me.PanButton)
        SetCurrentOp(New PanOp(Me))
    End Sub

    ''' <summary>
    ''' The Boolean given to ArrowOp is True here and False for the plain arrow button.
    ''' </summary>
    Private Sub TwoWayArrowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TwoWayArrowButton.Click
        ToggleButton(Me.TwoWayArrowButton)
        Me.SetCurrentOp(New ArrowOp(Me, True))
    End Sub

    Private Sub ArrowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ArrowButton.Click
        ToggleButton(Me.ArrowButton)
        Me.SetCurrentOp(New ArrowOp(Me, False))
    End Sub


    Private Sub BoundaryButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoundaryButton.Click
        ToggleButton(Me.BoundaryButton)
        Me.SetCurrentOp(New BoundaryOp(Me))
    End Sub

#End Region

#Region " Zoom "

    Public Sub Zoom(ByVal Scale As Single, ByVal OnPoint As PointF)
        Me.WorkPanel.Zoom(Scale, OnPoint)
    End Sub
    ''' <summary>
    ''' Passes two design points and padding to WorkPanel.Zoom, for fitting a region such as a zoom
    ''' rectangle.
    ''' </summary>
    Public Sub Zoom(ByVal TopBottomPadding As Single, ByVal LeftRightPadding As Single, ByVal Point1 As PointF, ByVal Point2 As PointF)
        Me.WorkPanel.Zoom(TopBottomPadding, LeftRightPadding, Point1, Point2)
    End Sub

    Public Sub ZoomIn()
        Me.WorkPanel.ZoomIn()
    End Sub
    Public Sub ZoomOut()
        Me.WorkPanel.ZoomOut()
    End Sub

    Private Sub ZoomRectangleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomRectangleButton.Click
        ToggleButton(Me.ZoomRectangleButton)
        Me.SetCurrentOp(New ZoomRectangleOp(Me))
    End Sub

    ''' <summary>
    ''' Also gates the mouse wheel and DisplayZoom.
    ''' </summary>
    Public Function AllowZoom() As Boolean
        Return Me.WorkPanel.AllowZoom
    End Function

    Public Sub ZoomAll()
        Me.WorkPanel.ZoomAll()
    End Sub

#End Region

#Region " Testing "
    ''' <summary>
    ''' Setting False before True makes the property go through a change even when it was already
    ''' True.
    ''' </summary>
    Private Sub ShowPointsOnPathButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowPointsOnPathButton.Click
        Me.ShowPointsOnPath = False
        Me.ShowPointsOnPath = True
    End Sub
#End Region

    ''' <summary>
    ''' Every arrow, then every boundary, then every location is tested, and Or keeps testing after
    ''' a hit. Distance and Result are passed to each item in turn, so each item's HitTest decides
    ''' whether to replace an earlier hit.
    ''' </summary>
    Public Function HitTest(ByVal ReferencePoint As PointF, ByRef Distance As Single, ByRef Result As HitTestResult) As Boolean
        Dim Found As Boolean = False

        For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
            Found = Found Or CanvasItem.HitTest(ReferencePoint, Me.HitTestRadiusInDesignUnits, Distance, Result)
        Next CanvasItem

        For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
            Found = Found Or CanvasItem.HitTest(ReferencePoint, Me.HitTestRadiusInDesignUnits, Distance, Result)
        Next CanvasItem

        For Each CanvasItem As WHLocationCanvasItem In Me.WHLayout.Locations
            Found = Found Or CanvasItem.HitTest(ReferencePoint, Me.HitTestRadiusInDesignUnits, Distance, Result)
        Next CanvasItem

        Return Found
    End Function

    ''' <summary>
    ''' Acts on the arrow under the context menu's hit. When T is at or below 0.5 the begin and end
    ''' points are swapped before TwoWay is cleared, so which way the one-way arrow runs depends on
    ''' which half was clicked.
    ''' </summary>
    Private Sub OneWayMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneWayMenuItem.Click
        Dim HitTestResult As HitTestResult = Me.ContextMenuOpObj.HitTestResult
        If TypeOf HitTestResult.Item Is ArrowCanvasItem Then
            Me.BeginChange()
            Try
                Dim CanvasItem As ArrowCanvasItem = CType(HitTestResult.Item, ArrowCanvasItem)
                If HitTestResult.T <= 0.5 Then  'We don't want the startpoint to move, so swap the points
                    Dim Temp As PointF = CanvasItem.BeginPoint
                    CanvasItem.BeginPoint = CanvasItem.EndPoint
                    CanvasItem.EndPoint = Temp
                End If
                CanvasItem.TwoWay = False
                Me.WHLayout.Invalidate(CanvasItem)
                Me.ClearComputedData()
            Finally
                Me.EndChange()
            End Try
        End If
    End Sub

    Private Sub TwoWayMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwoWayMenuItem.Click
        Dim HitTestResult As HitTestResult = Me.ContextMenuOpObj.HitTestResult
        If TypeOf HitTestResult.Item Is ArrowCanvasItem Then
            Me.BeginChange()
            Try
                Dim CanvasItem As ArrowCanvasItem = CType(HitTestResult.Item, ArrowCanvasItem)
                CanvasItem.TwoWay = True
                Me.WHLayout.Invalidate(CanvasItem)
                Me.ClearComputedData()
            Finally
                Me.EndChange()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A stack of XML snapshots, one pushed per BeginChange, so changes can nest.
    ''' </summary>
    Protected m_LayoutStack As New List(Of String)
    Public Sub BeginChange()
        Call m_LayoutStack.Add(Me.WHLayout.ToXml(False, False))
    End Sub

    Protected m_PriorLayout As String
    Protected m_NextLayout As String
    ''' <summary>
    ''' Only the outermost EndChange, the one that empties the stack, records its snapshot as the
    ''' undo point and discards redo. With two nested BeginChange calls, the first EndChange just
    ''' pops and the second sets m_PriorLayout. Cancel pops without recording. With an empty stack
    ''' nothing happens, not even UpdateUI.
    ''' </summary>
    Public Sub EndChange(Optional ByVal Cancel As Boolean = False)
        If m_LayoutStack.Count > 0 Then
            Dim OldLayout As String = m_LayoutStack(m_LayoutStack.Count - 1)
            m_LayoutStack.RemoveAt(m_LayoutStack.Count - 1)
            If m_LayoutStack.Count = 0 AndAlso Not Cancel Then
                m_PriorLayout = OldLayout
                m_NextLayout = ""
            End If
            Me.UpdateUI()
        End If
    End Sub

    ''' <summary>
    ''' The current layout is captured before loading the prior one. m_NextLayout is assigned after
    ''' LoadLayoutFromXml because that call blanks both strings through ClearLayout, so after an
    ''' undo only redo remains available.
    ''' </summary>
    Public Sub UndoChange()
        If m_PriorLayout = "" Then Return
        Dim NewLayout As String = Me.WHLayout.ToXml(False, False)
        Me.LoadLayoutFromXml(m_PriorLayout)
        m_NextLayout = NewLayout
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Mirrors UndoChange: m_PriorLayout is set after the load has cleared it, so undo and redo can
    ''' alternate between two snapshots.
    ''' </summary>
    Public Sub RedoChange()
        If m_NextLayout = "" Then Return
        Dim NewLayout As String = Me.WHLayout.ToXml(False, False)
        Me.LoadLayoutFromXml(m_NextLayout)
        m_PriorLayout = NewLayout
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Created by a field initializer, which runs before the constructor body. It keeps the last
    ''' right-click hit test that the menu items below act on.
    ''' </summary>
    Private ContextMenuOpObj As New ContextMenuOp(Me)
    ''' <summary>
    ''' A selection takes priority over the item under the context menu. Read-only mode does
    ''' nothing.
    ''' </summary>
    Public Sub Delete()
        If Me.ReadOnly Then Return
        If Me.Selection.HasSelection Then
            Me.DeleteSelection()
            Me.ClearComputedData()
        ElseIf Me.ContextMenuOpObj.HitTestResult.Item IsNot Nothing Then
            Me.BeginChange()
            Try
                Me.WHLayout.Remove(Me.ContextMenuOpObj.HitTestResult.Item)
            Finally
                Me.EndChange()
            End Try
            Me.ClearComputedData()
        End If
    End Sub

    Private Sub DeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        Me.Delete()
    End Sub

    ''' <summary>
    ''' Casts the current op to PointerOp, which assumes the pointer tool is active whenever
    ''' Selection has items; any other op makes the CType throw.
    ''' </summary>
    Private Sub DeleteSelection()
        If Me.Selection.HasSelection Then
            Me.BeginChange()
            Try
                CType(Me.m_CurrentOp, PointerOp).Delete()
            Finally
                Me.EndChange()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Pulls the clicked end 5% of the way toward the other end, so it no longer shares its point
    ''' with neighbouring items. With begin (0, 0), end (100, 0) and T 0.3, the begin point becomes
    ''' 100 + 0.95 × (0 − 100) = 5, giving (5, 0). The item is invalidated before moving so its old
    ''' area is repainted.
    ''' </summary>
    Private Sub DisconnectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectMenuItem.Click
        Dim HitTestResult As HitTestResult = Me.ContextMenuOpObj.HitTestResult
        If TypeOf Me.ContextMenuOpObj.HitTestResult.Item Is LineCanvasItem Then
            Me.BeginChange()
            Try
                Dim CanvasItem As LineCanvasItem = CType(HitTestResult.Item, LineCanvasItem)
                Me.WHLayout.Invalidate(CanvasItem)
                If HitTestResult.T <= 0.5 Then
                    CanvasItem.BeginPoint = New PointF(CSng(CanvasItem.EndPoint.X + 0.95 * (CanvasItem.BeginPoint.X - CanvasItem.EndPoint.X)), CSng(CanvasItem.EndPoint.Y + 0.95 * (CanvasItem.BeginPoint.Y - CanvasItem.EndPoint.Y)))
                Else
                    CanvasItem.EndPoint = New PointF(CSng(CanvasItem.BeginPoint.X + 0.95 * (CanvasItem.EndPoint.X - CanvasItem.BeginPoint.X)), CSng(CanvasItem.BeginPoint.Y + 0.95 * (CanvasItem.EndPoint.Y - CanvasItem.BeginPoint.Y)))
                End If
                Me.ClearComputedData()
            Finally
                Me.EndChange()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' WHLayout.SplitLineItem cuts the line at the clicked point, and the returned items are added
    ''' inside the same undoable change.
    ''' </summary>
    Private Sub SplitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitMenuItem.Click
        Dim HitTestResult As HitTestResult = Me.ContextMenuOpObj.HitTestResult
        If TypeOf Me.ContextMenuOpObj.HitTestResult.Item Is LineCanvasItem Then
            Me.BeginChange()
            Try
                Me.WHLayout.Add(Me.WHLayout.SplitLineItem(CType(HitTestResult.Item, LineCanvasItem), HitTestResult.Point))
                Me.ClearComputedData()
            Finally
                Me.EndChange()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends every point of Item that equals ReferencePoint exactly, with no tolerance.
    ''' </summary>
    Private Sub FindEqualPoints(ByVal ItemPoints As List(Of ItemPoint), ByVal ReferencePoint As PointF, ByVal Item As CanvasItem)
        'Find points that are equal to the ReferencePoint
        For Index As Integer = 0 To Item.PointCount - 1
            Dim Pt As PointF = Item.Point(Index)
            If Pt.X = ReferencePoint.X AndAlso Pt.Y = ReferencePoint.Y Then
                ItemPoints.Add(New ItemPoint(Item, Index))
            End If
        Next Index
    End Sub

    'Any ItemPoint with same CanvasItem type as ReferencePoint and Item coordinates = ReferencePoint coordinates should be at same index
    Public Sub FindConnectedItemPoints(ByVal Result As List(Of ItemPoint), ByVal ItemType As System.Type, ByVal Point As PointF)
        'Find connected arrows first
        If ItemType Is GetType(ArrowCanvasItem) Then
            For Each CanvasItem As ArrowCanvasItem In Me.WHLayout.Arrows
                Me.FindEqualPoints(Result, Point, CanvasItem)
            Next CanvasItem
        End If


        'Now check boundaries
        If ItemType Is GetType(BoundaryCanvasItem) Then
            For Each CanvasItem As BoundaryCanvasItem In Me.WHLayout.Boundaries
                Me.FindEqualPoints(Result, Point, CanvasItem)
            Next CanvasItem
        End If
    End Sub

    ''' <summary>
    ''' Copies the layout XML with both flags True, unlike the undo snapshots, which use False,
    ''' False.
    ''' </summary>
    Private Sub CopyXmlButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyXmlButton.Click
        Clipboard.SetText(Me.WHLayout.ToXml(True, True))
    End Sub

    ''' <summary>
    ''' Placed locations leave the list and the selection is told about the new items; the zoom
    ''' limits are then recomputed for the new extent.
    ''' </summary>
    Private Sub WHLayout_Added(ByVal Items As System.Collections.Generic.List(Of CanvasItem)) Handles WHLayout.Added
        Me.LocationList.BeginUpdate()
        Try
            Dim LocationItems As List(Of WHLocationCanvasItem) = New List(Of WHLocationCanvasItem)
            For Each CanvasItem As CanvasItem In Items
                If TypeOf CanvasItem Is WHLocationCanvasItem Then LocationItems.Add(CType(CanvasItem, WHLocationCanvasItem))
            Next
            Me.LocationList_RemoveItemByCanvasItem(LocationItems)
            If Not Me.Selection Is Nothing Then
                Me.Selection.Layout_Add(Items)
            End If
        Finally
            Me.LocationList.EndUpdate()
        End Try
        Me.WorkPanel.UpdateZoomFactorConstraint()
    End Sub

    ''' <summary>
    ''' Selection.Clear runs before the Nothing check below, so this handler needs Selection to
    ''' exist.
    ''' </summary>
    Private Sub WHLayout_Cleared() Handles WHLayout.Cleared
        Me.Selection.Clear()
        WorkPanel.Invalidate()
        If Not Me.Selection Is Nothing Then
            Me.Selection.Layout_Clear()
        End If
    End Sub

    Private Sub WHLayout_Invalidated(ByVal Rect As System.Drawing.Rectangle) Handles WHLayout.Invalidated
        Me.WorkPanel.Invalidate(Rect)
    End Sub

    ''' <summary>
    ''' The pointer op is told about each removed item. Removed locations are appended to the end of
    ''' the list unsorted; SortLocationsMenuItem_Click restores the order.
    ''' </summary>
    Private Sub WHLayout_Removed(ByVal Items As System.Collections.Generic.List(Of CanvasItem)) Handles WHLayout.Removed
        Me.LocationList.BeginUpdate()
        Try
            For Each CanvasItem As CanvasItem In Items
                If TypeOf Me.m_CurrentOp Is PointerOp Then CType(Me.m_CurrentOp, PointerOp).NotifyDeleted(CanvasItem)
                If TypeOf CanvasItem Is WHLocationCanvasItem Then
                    Me.AddLocationToList(CType(CanvasItem, WHLocationCanvasItem))
                End If
            Next
            If Not Me.Selection Is Nothing Then
                Me.Selection.Layout_Remove(Items)
            End If
        Finally
            Me.LocationList.EndUpdate()
        End Try
        Me.WorkPanel.UpdateZoomFactorConstraint()
    End Sub

    ''' <summary>
    ''' Old areas are invalidated, the selected locations' positions are collected in
    ''' Selection.Items order, adjusted by LineUp, and written back in that same order.
    ''' OriginalPoint is refreshed to each item's new point 0 before the new areas are invalidated.
    ''' </summary>
    Private Sub LineUpMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineUpMenuItem.Click
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            Me.WHLayout.Invalidate(Item)
        Next

        Dim Points As New List(Of PointF)
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            If TypeOf Item Is WHLocationCanvasItem Then
                Dim Location As WHLocationCanvasItem = CType(Item, WHLocationCanvasItem)
                Points.Add(Location.Location)
            End If
        Next

        Me.LineUp(Points)

        Dim I As Integer = 0
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            If TypeOf Item Is WHLocationCanvasItem Then
                Dim Location As WHLocationCanvasItem = CType(Item, WHLocationCanvasItem)
                Location.Location = Points(I)
                I += 1
            End If
        Next Item

        For Each ItemPoint As ItemPoint In Me.Selection.ItemPoints
            ItemPoint.OriginalPoint = ItemPoint.Item.Point(0)
        Next

        For Each Item As CanvasItem In Me.Selection.Items.Keys
            Me.WHLayout.Invalidate(Item)
        Next
    End Sub

    ''' <summary>
    ''' Fewer than three points are left as they are. Sxx, Syy and Sxy are the centred sums of
    ''' squares and cross-products. When X varies more, the direction (Sxx, Sxy) follows y on x;
    ''' otherwise (Sxy, Syy) follows x on y, which still works for vertical rows. The line passes
    ''' through the mean point.
    ''' </summary>
    Private Sub LineUp(ByVal Points As List(Of PointF))
        If Points.Count <= 2 Then Return
        Dim SumX As Double
        Dim SumY As Double
        Dim SumX2 As Double
        Dim SumY2 As Double
        Dim SumXY As Double

        For Index As Integer = 0 To Points.Count - 1
            SumX += Points(Index).X
            SumY += Points(Index).Y
            SumX2 += Points(Index).X.Sqr
            SumY2 += Points(Index).Y.Sqr
            SumXY += Points(Index).X * Points(Index).Y
        Next Index
        Dim AvgX As Double = SumX / Points.Count
        Dim AvgY As Double = SumY / Points.Count

        Dim DirX As Double
        Dim DirY As Double
        If Math.Abs(SumY2 - SumY * AvgY) < Math.Abs(SumX2 - SumX * AvgX) Then
            DirX = SumX2 - SumX * AvgX
            DirY = SumXY - SumX * AvgY
        Else
            DirX = SumXY - SumY * AvgX
            DirY = SumY2 - SumY * AvgY
        End If

        Dim Center As PointF = New PointF(CSng(AvgX), CSng(AvgY))


        Dim Line As New LineF(Center, New PointF(CSng(AvgX + DirX), CSng(AvgY + DirY)))

        'Project each point on the line fit to the points
        Dim PointsT As New List(Of LineT)
        Dim StartT As Single
        Dim EndT As Single
        For Index As Integer = 0 To Points.Count - 1
            Dim T As Single = 0
            Dim Unused As PointF = Line.PointClosestTo(Points(Index), T, False, False, False)
            PointsT.Add(New LineT(Index, T))
            If Index = 0 OrElse T < StartT Then StartT = T
            If Index = 0 OrElse T > EndT Then EndT = T
        Next Index

        'Create sorted list
        PointsT.Sort()

        'Spread the points evenly along the found line
        For Index As Integer = 0 To Points.Count - 1
            ' Points are spaced evenly between the smallest and largest T in sorted order. Count ≥
            ' 3, so the divisor is never zero.
            Dim NewT As Single = StartT + (Index * (EndT - StartT)) / (Points.Count - 1)
            Points(PointsT(Index).Index) = Line.PointAlongLine(NewT)
        Next Index
    End Sub

    ''' <summary>
    ''' Turns each point a quarter turn about the mean of the points. With the mean at (0, 0), (10,
    ''' 0) becomes (0, −10) and (0, 10) becomes (10, 0).
    ''' </summary>
    Private Sub RotateCounterclockwise(ByVal Points As List(Of PointF))
        If Points.Count < 1 Then Return
        Dim AvgX As Single
        Dim AvgY As Single

        For Each Point As PointF In Points
            AvgX += Point.X
            AvgY += Point.Y
        Next Point
        AvgX /= Points.Count
        AvgY /= Points.Count

        'To rotate counterclockwise, X' = Y, Y' = -X
        For Index As Integer = 0 To Points.Count - 1
            Dim X As Single = -(Points(Index).X - AvgX)
            Dim Y As Single = (Points(Index).Y - AvgY)
            Points(Index) = New PointF(Y + AvgX, X + AvgY)
        Next Index
    End Sub

    ''' <summary>
    ''' Without Shift, sorts a random set of locations; with Shift, it uses a fixed list of
    ''' descriptions, and any that match no record are dropped. The packing location is put first,
    ''' and the result is shown as Path. A message reports when Sort returns a different count.
    ''' </summary>
    Private Sub SortPathButton_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SortPathButton.MouseUp
        Dim Locations As List(Of Guid)
        If (ModifierKeys And Keys.Shift) = 0 Then
            Locations = Me.RandomLocations(5, 100)
        Else
            Locations = Me.LocationsToGUIDWHLocations("C33;C34;B55;B66;C37;C24;C83;D41;D85;E82;F41;G26;H23;G75;F86;F21;E64;E19;D69;D25;C61;C10;B68;B56;B21;A58;A17;A1;A26;A72;B1;B29;B78;C28;C84;D42;D86;E33;E83;F42;G27".Split(";"c))
        End If

        Locations.Insert(0, WarehouseLayout.Packing_GUIDWHLocation)

        If Not Me.ShowPointsOnPath Then Me.ShowPointsOnPath = True

        Dim Watch1 As New System.Diagnostics.Stopwatch
        Dim Watch2 As New System.Diagnostics.Stopwatch
        Watch2.Start()
        Watch1.Start()
        Me.WHLayout.CleanArrowVertices()
        Dim NewLocations As List(Of Guid) = WarehouseLayoutCalculator.Sort(Me.WHLayout, Locations, 1, 0D, "")
        Watch1.Stop()
        Watch2.Stop()
        Dim Count As Integer = NewLocations.Count
        Me.Path = NewLocations
        If Count <> Locations.Count Then MsgBox("Sort returned different number of locations than passed to it.  Got " & Count & " expected " & Locations.Count)
    End Sub

    ''' <summary>
    ''' Collects the GUIDs of records that are not internal. The count is Random.Next(min(available,
    ''' Max − Min)) + Min, capped at the number available. With 50 available and 5..100 this gives 5
    ''' to 54. Each pick swaps the last index into the chosen slot and drops the last, so no GUID is
    ''' picked twice. With none available the result is empty.
    ''' </summary>
    Private Function RandomLocations(ByVal MinLocationCount As Integer, ByVal MaxLocationCount As Integer) As List(Of Guid)
        Dim LocationsAvailable As New List(Of Guid)
        Dim Indexes As New List(Of Integer)
        Dim GuidToCanvasItem As New Dictionary(Of Guid, WHLocationCanvasItem)

        For Each CanvasItem As WHLocationCanvasItem In Me.WHLayout.Locations
            For Each Record As WarehouseLayout.WHLocationRecord In CanvasItem.Records
                If Not WarehouseLayout.IsInternal(Record.GUIDWHLocation) Then
                    LocationsAvailable.Add(Record.GUIDWHLocation)
                    Indexes.Add(Indexes.Count)
                End If
                ' Dictionary.Add throws on a repeated GUID, so each GUID must occur in one record
                ' only across the canvas locations.
                GuidToCanvasItem.Add(Record.GUIDWHLocation, CanvasItem)
            Next Record
        Next CanvasItem

        Dim Random As New Random
        Dim LocationCount As Integer = Random.Next(Math.Min(Indexes.Count, MaxLocationCount - MinLocationCount)) + MinLocationCount

        Dim ReturnValue As New List(Of Guid)
        LocationCount = Math.Min(LocationCount, Indexes.Count)

        For Index As Integer = 0 To LocationCount - 1
            Dim I As Integer = Random.Next(Indexes.Count)
            ReturnValue.Add(LocationsAvailable(Indexes(I)))
            Indexes(I) = Indexes(Indexes.Count - 1)
            Indexes.RemoveAt(Indexes.Count - 1)
        Next
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Maps descriptions to GUIDs in the order given, skipping unknown ones. Record descriptions
    ''' must be unique, or Add throws.
    ''' </summary>
    Private Function LocationsToGUIDWHLocations(ByVal Locations() As String) As List(Of Guid)
        Dim Result As New List(Of Guid)
        Dim WHLocationCodes As New Dictionary(Of String, WarehouseLayout.WHLocationRecord)

        For Each Record As WarehouseLayout.WHLocationRecord In Me.WHLayout.WHLocationRecords
            WHLocationCodes.Add(Record.Description, Record)
        Next Record

        For Each Location As String In Locations
            If WHLocationCodes.ContainsKey(Location) Then
                Dim Record As WarehouseLayout.WHLocationRecord = WHLocationCodes(Location)
                Result.Add(Record.GUIDWHLocation)
            End If
        Next Location

        Return Result
    End Function

    ''' <summary>
    ''' A missing file is ignored. When the layout is dirty the user must confirm, and the text is
    ''' read with the control's UTF-8 Encoding.
    ''' </summary>
    Private Sub LoadLayout(ByVal Filepath As String)
        If Not IO.File.Exists(Filepath) Then Return
        If Me.WHLayout.Dirty AndAlso MsgBox("This will reset your layout.  Continue?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        Me.LoadLayoutFromXml(IO.File.ReadAllText(Filepath, Me.Encoding))
    End Sub

    ''' <summary>
    ''' Clears first, which also blanks the undo strings. It then parses, zooms to fit, rebuilds the
    ''' list now that the loaded items sit on the canvas, and refreshes the buttons.
    ''' </summary>
    Public Sub LoadLayoutFromXml(ByVal Xml As String)
        Me.ClearLayout()
        Me.WHLayout.FromXml(Xml)
        Me.ZoomAll()
        Me.ResetLocationList()
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' The GUID is stored first; a layout is loaded only when Company is already set. A warehouse
    ''' without a row loads an empty string, so set Company before this property.
    ''' </summary>
    Public Property GUIDWarehouse() As Guid
        Get
            Return Me.WHLayout.GUIDWarehouse
        End Get
        Set(ByVal Value As Guid)
            Me.WHLayout.GUIDWarehouse = Value
            If Me.Company Is Nothing Then Return

            Dim WarehouseRow As DataRow = Me.Company.GetWarehouseRowFromGUIDWarehouse(Value)
            If WarehouseRow IsNot Nothing Then
                Me.LoadLayoutFromXml(Common.CStr2(WarehouseRow.Item("Layout")))
            Else
                Me.LoadLayoutFromXml("")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text is accepted only when it parses and has a WarehouseLayout root; any parse exception
    ''' counts as not a layout.
    ''' </summary>
    Private Function IsXmlLayout(ByVal Xml As String) As Boolean
        Try
            Dim Parser As XPathParser = New XPathParser(Xml)
            Return Parser.Exists(("/WarehouseLayout"))
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub LocationList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LocationList.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.LocationListContext.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the canvas items from the current list rows and re-sorts them with CompareTo,
    ''' undoing manual drags and items appended by WHLayout_Removed.
    ''' </summary>
    Private Sub SortLocationsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortLocationsMenuItem.Click
        Dim Locations As New List(Of WHLocationCanvasItem)
        For Each Item As ListViewItem In Me.LocationList.Items
            Locations.Add(CType(Item.Tag, WHLocationCanvasItem))
        Next Item
        Me.UpdateLocationList(Locations)
    End Sub

    ''' <summary>
    ''' Sorts the caller's list in place with WHLocationCanvasItem.CompareTo, then replaces every
    ''' ListView row inside one update.
    ''' </summary>
    Private Sub UpdateLocationList(ByVal Locations As List(Of WHLocationCanvasItem))
        Me.LocationList.BeginUpdate()
        Try
            Locations.Sort(Function(X As WHLocationCanvasItem, Y As WHLocationCanvasItem) As Integer
                               Return X.CompareTo(Y)
                           End Function)
            Me.LocationList.Items.Clear()
            For Each Location As WHLocationCanvasItem In Locations
                Me.AddLocationToList(Location)
            Next
        Finally
            Me.LocationList.EndUpdate()
        End Try
    End Sub

    Private Sub WHLayout_InvalidateAll() Handles WHLayout.InvalidateAll
        Me.WorkPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Empty or non-layout clipboard text is ignored silently. The confirmation defaults to No, and
    ''' loading the pasted layout clears the undo history.
    ''' </summary>
    Private Sub PasteLayoutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteLayoutButton.Click
        Dim Text As String = Clipboard.GetText()
        If Text = "" OrElse Not IsXmlLayout(Text) Then Return
        If MsgBox("This will replace your layout with the one on the clipboard.  Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Return
        LoadLayoutFromXml(Text)
    End Sub

    ''' <summary>
    ''' Letter keys map to lowercase 'a' to 'z' and top-row digits to '0' to '9', so Keys.D gives
    ''' 'a' + 3 = 'd'. Any other key returns Nothing, which as a Char is Chr(0).
    ''' </summary>
    Protected Function ToChar(ByVal KeyCode As Keys) As Char
        If KeyCode >= Keys.A AndAlso KeyCode <= Keys.Z Then
            Return Chr(Asc("a"c) + (KeyCode - Keys.A))
        ElseIf KeyCode >= Keys.D0 AndAlso KeyCode <= Keys.D9 Then
            Return Chr(Asc("0"c) + (KeyCode - Keys.D0))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Twenty DPI-scaled pixels expressed in design units, so one arrow-key press pans the same
    ''' distance on screen at any zoom.
    ''' </summary>
    Private ReadOnly Property ScrollAmount As Single
        Get
            Return WorkPanel.WHLayout.ToDesignUnits(ScaleX(20))
        End Get
    End Property

    ''' <summary>
    ''' Arrow keys pan the view and then also reach the op. The Static Index counts how much of
    ''' "debug" has been typed in a row; completing it shows the debug button. Any key that breaks
    ''' the run resets to 0 without being matched again, so "ddebug" does not count.
    ''' </summary>
    Private Sub WorkPanel_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles WorkPanel.KeyDown
        Static Index As Integer = 0

        If e.KeyCode = Keys.Up Then
            WorkPanel.Pan(New PointF(0, ScrollAmount))
        ElseIf e.KeyCode = Keys.Down Then
            WorkPanel.Pan(New PointF(0, -ScrollAmount))
        ElseIf e.KeyCode = Keys.Left Then
            WorkPanel.Pan(New PointF(ScrollAmount, 0))
        ElseIf e.KeyCode = Keys.Right Then
            WorkPanel.Pan(New PointF(-ScrollAmount, 0))
        End If

        ' Escape cancels the op and is marked handled. Keys reach the op and the sequence check
        ' only when an op exists.
        If e.KeyCode = Keys.Escape Then
            Me.CancelCurrentOp()
            e.Handled = True
        ElseIf Not m_CurrentOp Is Nothing Then
            m_CurrentOp.KeyDown(e)
            If ToChar(e.KeyCode) = "debug"(Index) Then
                If Index = "debug".Length - 1 Then
                    Index = 0
                    Me.AfterSaveSeparator.Visible = True
                    Me.DebugButton.Visible = True
                Else
                    Index += 1
                End If
            Else
                Index = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same collect, transform, write back and refresh steps as LineUpMenuItem_Click, using
    ''' RotateCounterclockwise on the selected locations' positions.
    ''' </summary>
    Private Sub RotateCounterclockwiseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotateCounterclockwiseMenuItem.Click
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            Me.WHLayout.Invalidate(Item)
        Next

        Dim Points As New List(Of PointF)
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            If TypeOf Item Is WHLocationCanvasItem Then
                Dim Location As WHLocationCanvasItem = CType(Item, WHLocationCanvasItem)
                Points.Add(Location.Location)
            End If
        Next

        Me.RotateCounterclockwise(Points)

        Dim I As Integer = 0
        For Each Item As CanvasItem In Me.Selection.Items.Keys
            If TypeOf Item Is WHLocationCanvasItem Then
                Dim Location As WHLocationCanvasItem = CType(Item, WHLocationCanvasItem)
                Location.Location = Points(I)
                I += 1
            End If
        Next Item

        For Each ItemPoint As ItemPoint In Me.Selection.ItemPoints
            ItemPoint.OriginalPoint = ItemPoint.Item.Point(0)
        Next

        For Each Item As CanvasItem In Me.Selection.Items.Keys
            Me.WHLayout.Invalidate(Item)
        Next
    End Sub

    Private Sub PlaceLocationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceLocationsButton.Click
        Me.ToggleButton(Me.PlaceLocationsButton)
        Me.SetCurrentOp(New PlaceLocationsOp(Me))
    End Sub

    Private Sub UndoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoButton.Click
        Call Me.UndoChange()
    End Sub

    Private Sub RedoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoButton.Click
        Call Me.RedoChange()
    End Sub

    Public ReadOnly Property Dirty() As Boolean
        Get
            Return Me.WHLayout.Dirty
        End Get
    End Property

    ''' <summary>
    ''' The host's save: the layout shown goes into the Layout of the company's warehouse row that
    ''' GUIDWarehouse read it from, and from there to tbWarehouse; Dirty is cleared.
    ''' </summary>
    Public Sub Save()
        ' Wraps the company's warehouse row for GUIDWarehouse and stores the full XML from the
        ' parameterless ToXml in its Layout.
        Dim Warehouse As New Tables.tbWarehouseDataRow(Me.Company.GetWarehouseRowFromGUIDWarehouse(Me.GUIDWarehouse))
        Warehouse.Layout = Me.WHLayout.ToXml()
        Using Connection As Connections = Me.Company.CompanyConnectionInformation.OpenConnections(15)
            Connection.ExecuteADODotNetCommand(Warehouse.GenerateUpdateStatement(True))
        End Using
        ' Dirty is cleared only after the update command has returned without throwing.
        Me.WHLayout.Dirty = False
    End Sub

    Private Sub HeatMapButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeatMapButton.Click
        ' Toggles the heat map in read-only mode; outside it, this always turns the heat map off.
        Me.WorkPanel.ShowHeat = Me.m_ReadOnly AndAlso Not Me.WorkPanel.ShowHeat
        Me.UpdateUI()
    End Sub

    ''' <summary>
    ''' Creates tbWHLocation rows for canvas locations that have none, then saves inserts and group
    ''' changes through a data adapter and reports how many rows were added.
    ''' </summary>
    Private Sub CreateLocationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateLocationsButton.Click
        Dim Count As Integer = 0

        Using Connection As Connections = Me.WHLayout.Company.CompanyConnectionInformation.OpenConnections(15)

            Dim SQL As String = "SELECT * FROM tbWHLocation WHERE GUIDWarehouse = " & Common.DBQuote(Common.ToStringGuid(GUIDWarehouse), False)
            Dim WHLocation As DataTable = Connection.ReturnDataTable(SQL, "tbWHLocation", True)

            ' Two views over the same table, sorted by Group and by Description, serve as lookup
            ' indexes. Views reflect rows added later, so descriptions created in this run are
            ' seen by later uniqueness checks.
            Dim WHLocationByGroup As DataView = New DataView(WHLocation, "", "Group", DataViewRowState.CurrentRows)
            Dim WHLocationByDescription As DataView = New DataView(WHLocation, "", "Description", DataViewRowState.CurrentRows)

            Dim Sequence = 1
            ' Sequence is incremented before use, so new rows get max + 1, max + 2 and so on. With
            ' a highest existing Sequence of 40, the first new row gets 41; with none above 1, it
            ' gets 2.
            Dim AddLocation = Sub(Description As String, Group As String)
                                  Dim NewWHLocation As DataRow = WHLocation.NewRow()

                                  Sequence += 1
                                  NewWHLocation.Item("GUIDWHLocation") = Guid.NewGuid
                                  NewWHLocation.Item("GUIDWarehouse") = Me.GUIDWarehouse
                                  NewWHLocation.Item("Description") = Description
                                  NewWHLocation.Item("Sequence") = Sequence
                                  NewWHLocation.Item("Zone") = DBNull.Value
                                  NewWHLocation.Item("Active") = True
                                  NewWHLocation.Item("Group") = Group

                                  WHLocation.Rows.Add(NewWHLocation)

                                  Count += 1
                              End Sub

            For Each Row As DataRow In WHLocation.Rows
                If Common.CInt2(Row("Sequence"), 0) > Sequence Then Sequence = Common.CInt2(Row("Sequence"), 0).Value
            Next

            Dim Locations As New List(Of WHLocationCanvasItem)
            For Each Location As WHLocationCanvasItem In Me.WHLayout.Locations
                Locations.Add(Location)
            Next
            ' Natural caption order, so "A2" sorts before "A10" and new sequence numbers follow
            ' that order.
            Locations.Sort(Function(X As WHLocationCanvasItem, Y As WHLocationCanvasItem) As Integer
                               Return Common.NaturalStringComparison(X.Caption, Y.Caption)
                           End Function)

            For Each Location As WHLocationCanvasItem In Locations
                If Location.IsGroup Then
                    Dim Rows() As DataRow = WHLocationByGroup.FindDataRows(Location.Caption)
                    ' A group already used by some row needs nothing. Otherwise the first row
                    ' whose Description equals the caption and whose Group is empty takes the
                    ' group. Failing that, a new row is inserted under the first free description
                    ' among caption, caption-1, caption-2 and so on.
                    If Rows Is Nothing OrElse Rows.Length = 0 Then 'If there are none with the caption as the group, then check if any Description = Caption with ref to Group
                        Dim Found As Boolean = False
                        Rows = WHLocationByDescription.FindDataRows(Location.Caption)
                        If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
                            For Index As Integer = 0 To Rows.Length - 1
                                If Common.CStr2(Rows(Index)("Group")) = "" Then
                                    Rows(Index)("Group") = Location.Caption
                                    Found = True
                                    Exit For
                                End If
                            Next Index
                        End If

                        If Not Found Then
                            Dim I As Integer = 0
                            Dim Description As String = Location.Caption
                            Do
                                Rows = WHLocationByDescription.FindDataRows(Description)
                                If Rows Is Nothing OrElse Rows.Length = 0 Then
                                    AddLocation(Description, Location.Caption)
                                    Exit Do
                                End If
                                I += 1
                                Description = Location.Caption & "-" & I
                            Loop
                        End If
                    End If
                Else
                    'A location that holds an internal sub-location needs no entry
                    Dim IsLocationGroup As Boolean = False
                    If Location.Records IsNot Nothing Then
                        For Each Record As WarehouseLayout.WHLocationRecord In Location.Records
                            If WarehouseLayout.IsInternal(Record.GUIDWHLocation) Then
                                IsLocationGroup = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not IsLocationGroup Then
                        Dim Rows() As DataRow = WHLocationByDescription.FindDataRows(Location.Caption)
                        If Rows Is Nothing OrElse Rows.Length = 0 Then
                            AddLocation(Location.Caption, "")
                        End If
                    End If
                End If
            Next

            ' The update command writes only Group, for rows taken into a group above; the insert
            ' command writes every column of new rows. Both run on the connection's open
            ' transaction.
            Dim Adapter As New SqlDataAdapter
            Adapter.UpdateCommand = New SqlCommand("UPDATE tbWHLocation SET [Group] = @Group WHERE [GUIDWHLocation] = @GUIDWHLocation", Connection.ConnectionADODotNet, Connection.TransactionADODotNet)
            Adapter.UpdateCommand.Parameters.Add("@Group", SqlDbType.VarChar).SourceColumn = "Group"
            Adapter.UpdateCommand.Parameters.Add("@GUIDWHLocation", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDWHLocation"
            Adapter.InsertCommand = New SqlCommand("INSERT INTO tbWHLocation([GUIDWHLocation], [GUIDWarehouse], [Description], [Sequence], [Zone], [Active], [Group]) VALUES (@GUIDWHLocation, @GUIDWarehouse, @Description, @Sequence, @Zone, @Active, @Group)", Connection.ConnectionADODotNet, Connection.TransactionADODotNet)
            Adapter.InsertCommand.Parameters.Add("@GUIDWHLocation", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDWHLocation"
            Adapter.InsertCommand.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDWarehouse"
            Adapter.InsertCommand.Parameters.Add("@Description", SqlDbType.VarChar).SourceColumn = "Description"
            Adapter.InsertCommand.Parameters.Add("@Sequence", SqlDbType.Int).SourceColumn = "Sequence"
            Adapter.InsertCommand.Parameters.Add("@Zone", SqlDbType.VarChar).SourceColumn = "Zone"
            Adapter.InsertCommand.Parameters.Add("@Active", SqlDbType.Bit).SourceColumn = "Active"
            Adapter.InsertCommand.Parameters.Add("@Group", SqlDbType.VarChar).SourceColumn = "Group"
            Adapter.SafeUpdate(WHLocation)
        End Using

        ' The company and the layout's records are refreshed so that ResetLocationList sees the
        ' new rows.
        Me.WHLayout.Company.RefreshInPlace()
        Me.WHLayout.RefreshWarehouseLocationRecords()
        ResetLocationList()

        MsgBox(Count & " warehouse location(s) created.", MsgBoxStyle.Exclamation, Common.ProductName)
    End Sub

    ''' <summary>
    ''' Stores zoom as the natural log × 100 rounded to an integer. Zoom 1 gives 0, 2 gives 69, 0.01
    ''' gives −461 and 100 gives 461.
    ''' </summary>
    Private Shared Function ZoomToLog(ByVal ZoomFactor As Single) As Integer
        Return CInt(Math.Log(ZoomFactor) * 100)
    End Function

    ''' <summary>
    ''' Inverse of ZoomToLog. LogToZoom(69) ≈ 1.994, so bar positions do not round-trip to exact
    ''' factors.
    ''' </summary>
    Private Shared Function LogToZoom(ByVal LogZoom As Integer) As Single
        Return CSng(Math.Pow(Math.E, LogZoom / 100))
    End Function

    ''' <summary>
    ''' The bar gets live limits only when both zoom limits are known and zooming is allowed;
    ''' otherwise it is parked at 0 in a 0.01 to 100 range and disabled.
    ''' </summary>
    Public Sub DisplayZoom()
        If Me.WorkPanel.MinZoomFactor.HasValue AndAlso Me.WorkPanel.MaxZoomFactor.HasValue AndAlso Me.WorkPanel.AllowZoom() Then
            Me.ZoomBar.SetValue(ZoomToLog(Me.WorkPanel.ZoomFactor), ZoomToLog(Me.WorkPanel.MinZoomFactor.Value), ZoomToLog(Me.WorkPanel.MaxZoomFactor.Value))
            Me.ZoomBar.Value = ZoomToLog(Me.WorkPanel.ZoomFactor)
            Me.ZoomBar.Enabled = True
        Else
            Me.ZoomBar.SetValue(0, ZoomToLog(0.01F), ZoomToLog(100))
            Me.ZoomBar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The scale bar is redrawn too, because its labels depend on the zoom.
    ''' </summary>
    Private Sub WorkPanel_ZoomChanged(ByVal Sender As Object) Handles WorkPanel.ZoomChanged
        Me.DisplayZoom()
        Me.WHScale.Invalidate()
    End Sub

    Private Sub ZoomBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomBar.Scroll
        Me.WorkPanel.ZoomFactor = LogToZoom(CInt(Me.ZoomBar.Value))
    End Sub

    Private Sub ZoomAllStatusBarButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomAllStatusBarButton.Click
        Me.ZoomAll()
    End Sub

    ''' <summary>
    ''' Zooms by √2 about the panel centre, so two presses double the zoom; MinusLabel uses √0.5 to
    ''' halve it in two.
    ''' </summary>
    Private Sub PlusLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PlusLabel.MouseDown
        Me.Zoom(CSng(Math.Sqrt(2)), New PointF(CSng(Me.WorkPanel.Size.Width / 2), CSng(Me.WorkPanel.Size.Height / 2)))
    End Sub

    Private Sub MinusLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MinusLabel.MouseDown
        Me.Zoom(CSng(Math.Sqrt(0.5)), New PointF(CSng(Me.WorkPanel.Size.Width / 2), CSng(Me.WorkPanel.Size.Height / 2)))
    End Sub

    ''' <summary>
    ''' The panel's own layout object, assigned in the constructor; every canvas query and edit goes
    ''' through it.
    ''' </summary>
    Friend WithEvents WHLayout As WarehouseLayout

    ''' <summary>
    ''' The pixel rectangle HitTestScale checks. It starts empty, so nothing hits the scale until a
    ''' non-empty rectangle is stored here.
    ''' </summary>
    Private ScaleRectangleF As RectangleF = New RectangleF
    ''' <summary>
    ''' Buttons held at the last mouse-down; WorkPanel_MouseUp reads them.
    ''' </summary>
    Private MouseDownButtons As Windows.Forms.MouseButtons = Windows.Forms.MouseButtons.None

    ''' <summary>
    ''' The checked tool button; Nothing until the constructor selects the pointer tool.
    ''' </summary>
    Private CurrentButton As ToolStripButton

    ''' <summary>
    ''' Selected items and points on the canvas; its overlay is painted after the op's, and the
    ''' layout event handlers keep it in step.
    ''' </summary>
    Public Selection As SelectedCanvasItemPoints

    ''' <summary>
    ''' UTF-8 without a byte-order mark, used by LoadLayout to read layout files.
    ''' </summary>
    Private Encoding As New UTF8Encoding(False)
End Class
End Namespace
