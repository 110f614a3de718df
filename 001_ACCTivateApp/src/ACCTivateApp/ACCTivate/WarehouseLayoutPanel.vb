' A Windows Forms control that draws a warehouse layout (arrows, boundaries and locations) through
' the layout's workspace transform. It can add a dot grid, a highlighted pick route and a heat-map
' background. Setting Path maps location GUIDs to canvas items, numbers them and collects route
' points, which painting then layers between unrouted and routed locations. Zoom limits come from
' the fit-all zoom factor and are applied in the transform's ConstrainZoom handler. Heat data is
' loaded from the database into HeatData, and a one-second timer delays re-rendering after
' transform changes; the rendered bitmap replaces, and disposes, the previous background image.
Imports ACCTivateApp.ACCTivate.WarehouseLayoutObjectExtensions

Namespace ACCTivateApp.ACCTivate

Public Class WarehouseLayoutPanel
    Inherits Control

    Protected WithEvents m_WHLayout As New WarehouseLayout

    ''' <summary>
    ''' Field initializers run in declaration order, so m_WHLayout is already created when its
    ''' WorkspaceTransform is read here; WithEvents lets the ConstrainZoom and Modified handlers
    ''' below attach to that transform.
    ''' </summary>
    Protected WithEvents m_Transform As WorkspaceTransform = m_WHLayout.WorkspaceTransform

    ''' <summary>
    ''' If true, the grid is shown
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowGrid As Boolean

    ''' <summary>
    ''' List of GUIDWHLocations to route
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Path As List(Of Guid)
    ''' <summary>
    ''' List of points that network will route through
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PathPt As New List(Of PointF)

    ''' <summary>
    ''' Min zoom factor, or null if there are less than two items (cannot zoom)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_MinZoomFactor As Single?

    ''' <summary>
    ''' Max zoom factor, or null if there are less than two items (cannot zoom)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_MaxZoomFactor As Single?

    ''' <summary>
    ''' True if the heat data is being shown as the background
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowHeat As Boolean

    ''' <summary>
    ''' The computed heat data
    ''' </summary>
    ''' <remarks></remarks>
    Private m_HeatData As HeatData

    ''' <summary>
    ''' Fires when the layout is updated (trigger heat map recalculation)
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_HeatTimer As Timer

    Public Sub New()
        SetStyle(ControlStyles.ContainerControl, False)

        SetStyle(ControlStyles.Selectable, True)

        m_HeatTimer = New Timer
        m_HeatTimer.Interval = 1000

        ' Resets the layout, drops any path, zooms the transform by 10 about the origin and sets
        ' the scale unit to feet.
        ClearLayout()
    End Sub

    Public Property ShowGrid() As Boolean
        Get
            Return m_ShowGrid
        End Get
        Set(ByVal value As Boolean)
            ' Repaints only when the value actually changes.
            If value <> m_ShowGrid Then
                m_ShowGrid = value
                Invalidate()
            End If
        End Set
    End Property

    Public Property ShowPointsOnPath() As Boolean
        Get
            ' The state lives in the layout itself, so this reflects
            ' FindPathPoints/ClearPathPoints calls made elsewhere too.
            Return WHLayout.HasPointsOnPath
        End Get
        Set(ByVal value As Boolean)
            If WHLayout.HasPointsOnPath <> value Then
                If value Then
                    WHLayout.FindPathPoints()
                Else
                    WHLayout.ClearPathPoints()
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property Path() As List(Of Guid)
        Get
            Return m_Path
        End Get
        Set(value As List(Of Guid))
            ' Compared by reference: mutating the current list and assigning it again does
            ' nothing, so a new list must be assigned to recompute indices and points.
            If m_Path Is value Then
                Return
            End If
            ' Maps every record GUID to the canvas item that owns it; Dictionary.Add throws if two
            ' records anywhere in the layout share a GUIDWHLocation.
            Dim RecToCanvasItem As New Dictionary(Of Guid, WHLocationCanvasItem)
            For Each Canvas As WHLocationCanvasItem In WHLayout.Locations
                For Each Rec In Canvas.Records
                    RecToCanvasItem.Add(Rec.GUIDWHLocation, Canvas)
                Next
            Next
            ' Items on the previous path are reset to PathIndex 0 first, so a location dropped
            ' from the new path paints as unrouted again.
            If m_Path IsNot Nothing Then
                For iGUIDWHLocation As Integer = 0 To m_Path.Count - 1
                    If RecToCanvasItem.ContainsKey(m_Path(iGUIDWHLocation)) Then
                        Dim Canvas As WHLocationCanvasItem = RecToCanvasItem(m_Path(iGUIDWHLocation))
                        Canvas.PathIndex = 0
                    End If
                Next
            End If
            m_Path = value
            m_PathPt.Clear()

            ' Indices are 1-based in first-visit order, and consecutive GUIDs on the same item
            ' collapse to one point. For example [A1, A2, B, A1], with A1 and A2 on item A, gives
            ' A=1, B=2 and points A, B, A. GUIDs with no canvas item are skipped.
            If m_Path IsNot Nothing Then
                Dim PathIndex As Integer = 1
                Dim LastCanvas As WHLocationCanvasItem = Nothing
                For iGUIDWHLocation As Integer = 0 To m_Path.Count - 1
                    If RecToCanvasItem.ContainsKey(m_Path(iGUIDWHLocation)) Then
                        Dim Canvas As WHLocationCanvasItem = RecToCanvasItem(m_Path(iGUIDWHLocation))
                        If Canvas IsNot LastCanvas Then
                            ' A revisited item keeps its first index but still adds another route
                            ' point.
                            If Canvas.PathIndex = 0 Then
                                Canvas.PathIndex = PathIndex
                                PathIndex += 1
                            End If
                            m_PathPt.Add(Canvas.Location)
                            LastCanvas = Canvas
                        End If
                    End If
                Next
            End If

            Invalidate()
        End Set
    End Property

    Public ReadOnly Property MinZoomFactor() As Single?
        Get
            Return m_MinZoomFactor
        End Get
    End Property

    Public ReadOnly Property MaxZoomFactor() As Single?
        Get
            Return m_MaxZoomFactor
        End Get
    End Property

    Public Property ZoomFactor() As Single
        Get
            Return WHLayout.WorkspaceTransform.ZoomFactor
        End Get
        Set(value As Single)
            WHLayout.WorkspaceTransform.ZoomFactor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Clears all computed data (routing, etc.)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearComputedData()
        ' Clears path points before the path, leaving no routing data in the layout or the
        ' control.
        ShowPointsOnPath = False
        Path = Nothing
    End Sub

    ''' <summary>
    ''' Clear all layout data, computed data, and transformations
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearLayout()
        ClearComputedData()
        WHLayout.Clear()
        WHLayout.WorkspaceTransform.Zoom(10, PointF.Empty)
        WHLayout.ScaleUnit = "ft"
    End Sub

    Public Sub LoadLayoutFromXml(Xml As String)
        ' Clearing first discards the old path indices and points before the new locations are
        ' loaded; ZoomAll then fits the view and sets the zoom limits.
        ClearLayout()
        WHLayout.FromXml(Xml)
        ZoomAll()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Takes focus on click so that arrow keys reach this control.
        Focus()
    End Sub

    Protected Overrides Function IsInputKey(ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        Select Case KeyData
            ' Arrow keys are reported as input keys, so they arrive as key events instead of
            ' moving focus to another control.
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                Return True
        End Select

        Return MyBase.IsInputKey(KeyData)
    End Function

    Public ReadOnly Property WHLayout() As WarehouseLayout
        Get
            Return m_WHLayout
        End Get
    End Property

    Public Sub Pan(Offset As PointF)
        WHLayout.WorkspaceTransform.Pan(Offset)
        ' Refresh repaints immediately rather than waiting for the next paint message.
        Refresh()
    End Sub

    Public Sub ZoomIn(Pt As PointF)
        Zoom(2, Pt)
    End Sub

    Public Sub ZoomIn()
        ' Zooms about the centre of the control.
        ZoomIn(New PointF(Me.Width / 2, Me.Height / 2))
    End Sub

    Public Sub ZoomOut(Pt As PointF)
        Zoom(0.5, Pt)
    End Sub

    Public Sub ZoomOut()
        ZoomOut(New PointF(Me.Width / 2, Me.Height / 2))
    End Sub

    Public Function AllowZoom() As Boolean
        ' Arrows and boundaries count double, so one arrow or boundary alone allows zooming while
        ' one location does not: 1 location gives 1, which is not above 1; 1 arrow gives 2.
        Return WHLayout.Arrows.Count * 2 + WHLayout.Boundaries.Count * 2 + WHLayout.Locations.Count > 1
    End Function

    ''' <summary>
    ''' Unions the bounds of every item. It returns False and leaves Bounds untouched when the
    ''' layout has no items.
    ''' </summary>
    Public Function GetBounds(ByRef Bounds As RectangleF) As Boolean
        Dim FirstCanvasItem As Boolean = True

        For Each Item As ArrowCanvasItem In WHLayout.Arrows
            If Not FirstCanvasItem Then
                Bounds = Bounds.Union(Item.GetBounds)
            Else
                Bounds = Item.GetBounds
                FirstCanvasItem = False
            End If
        Next
        For Each Item As BoundaryCanvasItem In WHLayout.Boundaries
            If Not FirstCanvasItem Then
                Bounds = Bounds.Union(Item.GetBounds)
            Else
                Bounds = Item.GetBounds
                FirstCanvasItem = False
            End If
        Next
        For Each Item As WHLocationCanvasItem In WHLayout.Locations
            If Not FirstCanvasItem Then
                Bounds = Bounds.Union(Item.GetBounds)
            Else
                Bounds = Item.GetBounds
                FirstCanvasItem = False
            End If
        Next

        If Not FirstCanvasItem Then
            ' A dimension below 0.001 is widened to 0.001 about the same centre, and a larger one
            ' is kept. A zero-size item at (5,5) becomes (4.9995, 4.9995, 0.001, 0.001), so
            ' fitting never divides by zero.
            If (Bounds.Size.Width < 0.001) OrElse (Bounds.Size.Height < 0.001) Then
                ' The bounds are empty: set the width and height to their smallest positive value
                Dim X As Single = Bounds.X + Bounds.Size.Width / 2
                Dim Y As Single = Bounds.Y + Bounds.Size.Height / 2
                Dim Width As Single = Math.Max(0.001, Bounds.Size.Width)
                Dim Height As Single = Math.Max(0.001, Bounds.Size.Height)
                Bounds = New RectangleF(X - Width / 2, Y - Height / 2, Width, Height)
            End If
        End If

        Return Not FirstCanvasItem
    End Function

    Public ReadOnly Property DefaultTopBottomPadding As Integer
        Get
            Using Graphics As Graphics = Me.CreateGraphics
                ' 10 logical pixels scaled by the vertical DPI: at 144 DPI, round(1440) \ 96 = 15.
                Return CInt(CLng(Math.Round(10 * Graphics.DpiY)) \ 96)
            End Using
        End Get
    End Property

    Public ReadOnly Property DefaultLeftRightPadding As Integer
        Get
            Using Graphics As Graphics = Me.CreateGraphics
                ' 40 logical pixels scaled by the horizontal DPI: at 144 DPI this gives 60.
                Return CInt(CLng(Math.Round(40 * Graphics.DpiX)) \ 96)
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Zooms to fit the whole layout
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ZoomAll()
        Dim Bounds As RectangleF
        ' Limits are derived from the fit-all factor F before zooming, and the fit zoom itself
        ' lies inside them (F/100 ≤ F ≤ F×100).
        If GetBounds(Bounds) AndAlso AllowZoom() Then
            SetZoomFactorConstraint(Bounds)
            Dim BoundsPt2 As New PointF(Bounds.X + Bounds.Width, Bounds.Y + Bounds.Height)
            Zoom(DefaultTopBottomPadding, DefaultLeftRightPadding, Bounds.Location, BoundsPt2)
        Else
            ' With nothing to fit, limits become 0.01 to 100 around a factor of 1 and the
            ' transform is reset.
            SetZoomFactorConstraint(1)
            WHLayout.WorkspaceTransform.Clear()
        End If
        Invalidate()
    End Sub

    Protected Sub SetZoomFactorConstraint(Bounds As RectangleF)
        Dim BoundsPt2 As New PointF(Bounds.X + Bounds.Width, Bounds.Y + Bounds.Height)
        ' Uses the same paddings as ZoomAll, so the limits centre on the factor ZoomAll would
        ' produce.
        SetZoomFactorConstraint(WHLayout.WorkspaceTransform.GetZoomFactor(DefaultTopBottomPadding, DefaultLeftRightPadding, Bounds.Location, BoundsPt2))
    End Sub

    Protected Sub SetZoomFactorConstraint(ZoomFactor As Single)
        ' A fit factor of 4 gives limits of 0.04 and 400; ZoomChanged lets listeners pick up the
        ' new range.
        m_MinZoomFactor = ZoomFactor / 100
        m_MaxZoomFactor = ZoomFactor * 100

        RaiseEvent ZoomChanged(Me)
    End Sub

    ''' <summary>
    ''' Recomputes the limits after layout edits without moving the view, unless zooming is no
    ''' longer allowed; in that case the view is reset.
    ''' </summary>
    Public Sub UpdateZoomFactorConstraint()
        If AllowZoom() Then
            Dim Bounds As RectangleF
            If GetBounds(Bounds) Then
                SetZoomFactorConstraint(Bounds)
            Else
                SetZoomFactorConstraint(1)
                WHLayout.WorkspaceTransform.Clear()
                Refresh()
            End If
        Else
            SetZoomFactorConstraint(1)
            WHLayout.WorkspaceTransform.Clear()
            Refresh()
        End If
    End Sub

    Public Sub Zoom(Scale As Single, OnPoint As PointF)
        ' The transform receives the current control size before zooming, so the zoom centre and
        ' fit use up-to-date dimensions.
        WHLayout.WorkspaceTransform.WorkspaceSize = Size
        WHLayout.WorkspaceTransform.Zoom(Scale, OnPoint)
        Refresh()
    End Sub

    Public Sub Zoom(TopBottomPadding As Single, LeftRightPadding As Single, Point1 As PointF, Point2 As PointF)
        WHLayout.WorkspaceTransform.WorkspaceSize = Size
        WHLayout.WorkspaceTransform.Zoom(TopBottomPadding, LeftRightPadding, Point1, Point2)
        Refresh()
    End Sub

    ''' <summary>
    ''' Returns the closest power of ten that is greater than or equal to Value
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToPow10(Value As Single) As Single
        ' Rounds the exponent to the nearest integer: 30 gives log10 1.48, then 10; 40 gives 1.60,
        ' then 100.
        Return CSng(Math.Pow(10, Math.Round(Math.Log10(Value))))
    End Function

    ''' <summary>
    ''' Returns the grid size in real world units.  This is a power of ten that is big enough that the pixel spacing is at least 20 pixels.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GridSizeInRealWorldUnits() As Single
        Get
            ' Converts 20 pixels to design units, then to real-world units through ScaleValue. For
            ' example, 2.5 design units at scale 4 gives 10. Because the exponent is rounded, an
            ' approximate size of 30 becomes 10.
            Dim ApproximateGridSizeInDesignUnits As Single = WHLayout.ToDesignUnits(20)
            Dim ApproximateGridSizeInRealWorldUnits As Single = CSng(WHLayout.ScaleValue) * ApproximateGridSizeInDesignUnits
            Dim RoundedGridSize As Single = ToPow10(ApproximateGridSizeInRealWorldUnits)
            ' The grid is never finer than one real-world unit.
            Return Math.Max(RoundedGridSize, 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns the grid size in design units.  Note that the result may be doubled or halved to keep the pixel spacing greater than or equal to twenty pixels.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GridSizeInDesignUnits() As Single
        Get
            ' Converts the rounded real-world size back to design units so PaintGrid can work in
            ' the layout's coordinates.
            Return GridSizeInRealWorldUnits / CSng(WHLayout.ScaleValue)
        End Get
    End Property

    Public Sub PaintGrid(Context As GraphicsContext, GridSizeInDesignUnits As Single)
        Dim Unit As Single = GridSizeInDesignUnits
        Dim PixelSpacing As Single = WHLayout.ToPixels(Unit)
        ' The control's corners are mapped back to design coordinates to find which part of the
        ' design is visible.
        Dim ULDesign As PointF = WHLayout.InverseTransform.TransformPoint(PointF.Empty)
        Dim LRDesign As PointF = WHLayout.InverseTransform.TransformPoint(New PointF(Me.Size.Width - 1, Me.Size.Height - 1))

        ' Snaps to the grid multiple at or before the top-left corner, so dots sit on design-space
        ' multiples: with X=13 and Unit=5, floor(2.6)×5 = 10.
        Dim Origin As PointF = WHLayout.Transform.TransformPoint(New PointF(CSng(Math.Floor(ULDesign.X / Unit) * Unit), CSng(Math.Floor(ULDesign.Y / Unit) * Unit)))

        ' Two extra rows and columns cover the partial cells at both edges that the snapped origin
        ' leaves uncovered.
        Dim RowCount As Integer = Math.Ceiling((LRDesign.Y - ULDesign.Y) / Unit) + 2
        Dim ColumnCount As Integer = Math.Ceiling((LRDesign.X - ULDesign.X) / Unit) + 2
        Dim Brush As Brush = Brushes.Black
        For iRow As Integer = 0 To RowCount - 1
            Dim PtY As Single = iRow * PixelSpacing + Origin.Y
            For iColumn As Integer = 0 To ColumnCount - 1
                Dim PtX As Single = iColumn * PixelSpacing + Origin.X
                ' Each grid point is one 1×1 pixel dot, spaced by the unit's pixel length.
                Context.Graphics.FillRectangle(Brush, PtX, PtY, 1, 1)
            Next
        Next
    End Sub

    Protected Sub PaintArrows(Context As GraphicsContext)
        For Each Item As ArrowCanvasItem In WHLayout.Arrows
            Item.Draw(Context)
        Next
    End Sub

    Protected Sub PaintBoundaries(Context As GraphicsContext)
        For Each Item As BoundaryCanvasItem In WHLayout.Boundaries
            Item.Draw(Context)
        Next
    End Sub

    Protected Sub PaintLocations(Context As GraphicsContext)
        For Each Item As WHLocationCanvasItem In WHLayout.Locations
            Item.Draw(Context)
        Next
    End Sub

    Protected Sub PaintLocationsAndPath(Context As GraphicsContext)
        ' Unrouted locations are drawn first, then the route lines, then the routed locations, so
        ' route markers sit on top of the lines.
        For Each Item As WHLocationCanvasItem In WHLayout.Locations
            If Item.PathIndex = 0 Then
                Item.Draw(Context)
            End If
        Next
        If Path IsNot Nothing Then
            ' A 5-pixel white line under a 2-pixel orange line gives an orange route with a white
            ' outline; Using disposes both pens.
            Using PicklistPen As New Pen(Color.White, 5), OutlinePen As New Pen(Color.Orange, 2)
            For i As Integer = 0 To m_PathPt.Count - 1
                Dim PtA As PointF = WHLayout.Transform.TransformPoint(m_PathPt(i))
                ' Mod wraps the last point back to the first, closing the route into a loop. A
                ' single point draws a zero-length line, and an empty list draws nothing.
                Dim PtB As PointF = WHLayout.Transform.TransformPoint(m_PathPt((i + 1) Mod m_PathPt.Count))
                Context.Graphics.DrawLine(PicklistPen, PtA, PtB)
                Context.Graphics.DrawLine(OutlinePen, PtA, PtB)
            Next
            End Using
        End If
        If Path IsNot Nothing Then
            For Each Item As WHLocationCanvasItem In WHLayout.Locations
                If Item.PathIndex <> 0 Then
                    Item.Draw(Context)
                End If
            Next
        End If
    End Sub

    Protected Sub PaintLayout(Context As GraphicsContext)
        If ShowGrid Then
            PaintGrid(Context, GridSizeInDesignUnits)
        End If
        PaintArrows(Context)
        PaintBoundaries(Context)
        ' Layers from back to front: grid, arrows, boundaries, then locations.
        If m_Path Is Nothing Then
            PaintLocations(Context)
        Else
            PaintLocationsAndPath(Context)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The context carries the points-on-path flag to each item's Draw.
        Dim Context As New GraphicsContext(e.Graphics, ShowPointsOnPath)
        Context.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Listeners draw under the layout before it paints and over it afterwards.
        RaiseEvent PaintUnderlay(Me, Context)
        ' Any exception while painting the layout is discarded, so the overlay event still fires.
        Try
            PaintLayout(Context)
        Catch ex As Exception
        End Try
        RaiseEvent PaintOverlay(Me, Context)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' Keeps the transform's workspace size in step with the control.
        WHLayout.WorkspaceTransform.WorkspaceSize = Size
        Refresh()
    End Sub

    ''' <summary>
    ''' Wait for arrows, etc.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HeatTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_HeatTimer.Tick
        ' Heat timer pops when it's time to recalculate the heat map (delay to update after a series of rapid edits)
        RecalculateHeatMap()
        ' Disabling after the tick makes each queued request produce exactly one recalculation.
        m_HeatTimer.Enabled = False
    End Sub

    Public Sub ReloadHeatData()
        If m_ShowHeat Then
            ' Loads pick counts for the last month; this runs the database query synchronously on
            ' the calling thread.
            m_HeatData = New HeatData(WHLayout, Now.AddMonths(-1))
            QueueRecalculateHeatMap()
        Else
            ' Turning heat off drops the data, stops any pending recalculation and removes (and
            ' disposes) the current heat image.
            m_HeatData = Nothing
            m_HeatTimer.Enabled = False
            ReplaceBackgroundImage(Nothing)
        End If
    End Sub

    Private Sub QueueRecalculateHeatMap()
        If m_HeatData IsNot Nothing Then
            ' Toggling Enabled off and on restarts the one-second interval. Three changes 300 ms
            ' apart therefore give one recalculation, one second after the last change.
            m_HeatTimer.Enabled = False
            m_HeatTimer.Enabled = True
            ' The old heat image is removed at once because its points were placed with the
            ' previous transform.
            ReplaceBackgroundImage(Nothing)
        End If
    End Sub

    Private Sub RecalculateHeatMap()
        ' Skipped at zero size, where ToBitmap would divide by a zero panel dimension.
        If m_HeatData IsNot Nothing AndAlso Me.Width > 0 AndAlso Me.Height > 0 Then
            Me.BackgroundImageLayout = ImageLayout.Stretch
            ' Renders at a quarter of the control size and stretches it: 800×600 gives a 200×150
            ' bitmap.
            ReplaceBackgroundImage(m_HeatData.ToBitmap(Me.Width \ 4, Me.Height \ 4, Me.Width, Me.Height))
        End If
    End Sub

    Private Sub ReplaceBackgroundImage(NewImage As Image)
        ' The old image is disposed only after it is replaced, and never when the same instance is
        ' set again, because the control owns images it installs here.
        Dim OldImage As Image = Me.BackgroundImage
        Me.BackgroundImage = NewImage
        If OldImage IsNot Nothing AndAlso OldImage IsNot NewImage Then
            OldImage.Dispose()
        End If
    End Sub

    Private Sub m_WHLayout_TransformModified() Handles m_WHLayout.TransformModified
        ' Pan or zoom moves every heat point, so the map is re-rendered after the changes settle.
        QueueRecalculateHeatMap()
    End Sub

    Private Sub m_Transform_ConstrainZoom(ByRef NewZoomFactor As Single) Handles m_Transform.ConstrainZoom
        ' Clamps through the ByRef argument. While no limits have been set, only the AllowZoom
        ' rule applies.
        If Not AllowZoom() Then
            ' Not enough items: no zooming is allowed
            NewZoomFactor = 1

        ElseIf m_MinZoomFactor IsNot Nothing AndAlso NewZoomFactor < CSng(m_MinZoomFactor) Then
            ' Too small: constrain to the minimum value
            NewZoomFactor = CSng(m_MinZoomFactor)

        ElseIf m_MaxZoomFactor IsNot Nothing AndAlso NewZoomFactor > CSng(m_MaxZoomFactor) Then
            ' Too large: constrain to the maximum value
            NewZoomFactor = CSng(m_MaxZoomFactor)

        End If
    End Sub

    Private Sub m_Transform_Modified() Handles m_Transform.Modified
        ' Every transform change, including a pan, is reported as ZoomChanged.
        RaiseEvent ZoomChanged(Me)
    End Sub

    Public Event PaintUnderlay(ByVal Sender As Object, ByVal Context As GraphicsContext)
    Public Event PaintOverlay(ByVal Sender As Object, ByVal Context As GraphicsContext)
    Public Event ZoomChanged(ByVal Sender As Object)

    ''' <summary>
    ''' Holds pick counts per location and the route point where each location's heat is placed;
    ''' points are transformed only at render time.
    ''' </summary>
    Public Class HeatData
        Private m_Layout As WarehouseLayout
        Private m_HeatData As DataTable
        Private m_GUIDWHLocationPoints As New Dictionary(Of Guid, PointF)
        ''' <summary>
        ''' Creates Heat Map data in the form of a DataTable
        ''' </summary>
        ''' <param name="Layout">The whlayout to get the heat data for</param>
        ''' <param name="FromDate">Picklist created date must be greater than or equal to this date and time</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Layout As WarehouseLayout, FromDate As Date?)
            m_Layout = Layout
            'for each location record get the location coordinates
            For Each Item As WHLocationCanvasItem In Layout.Locations
                For Each rec In Item.Records
                    If Not m_GUIDWHLocationPoints.ContainsKey(rec.GUIDWHLocation) Then
                        'location with route
                        If Item.NearestPointOnPath IsNot Nothing Then
                            m_GUIDWHLocationPoints.Add(rec.GUIDWHLocation, Item.NearestPointOnPath.Point)
                        End If
                    End If
                Next
            Next

            ' Counts picklist detail rows per location for this warehouse, excluding status 'X',
            ' optionally limited by creation date; values go in as parameters.
            Dim sql As String = "SELECT pd.GUIDWHLocation, COUNT(*) AS [Value]" &
                    " FROM tbPicklistDetail pd INNER JOIN tbPicklist p ON p.GUIDPicklist = pd.GUIDPicklist" &
                    " WHERE NOT pd.GUIDWHLocation IS NULL" &
                    " AND NOT p.PicklistStatus IN ('X')" &
                    " AND p.GUIDWarehouse = @GUIDWarehouse" &
                    If(FromDate.HasValue, " AND p.CreatedDate >= @FromDate", "") &
                    " GROUP BY pd.GUIDWHLocation"

            Dim cmd As New SqlClient.SqlCommand(sql)
            cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Layout.GUIDWarehouse
            If FromDate.HasValue Then
                cmd.Parameters.Add("@FromDate", SqlDbType.DateTime).Value = FromDate.Value
            End If
            ' Using disposes the connections once the table is filled.
            Using conns As Connections = Layout.Company.CompanyConnectionInformation.OpenConnections(15)
                m_HeatData = conns.ReturnDataTable(cmd, "PicklistDetail", False)
            End Using
        End Sub

        Public Function ToBitmap(BitmapWidth As Integer, BitmapHeight As Integer, PanelWidth As Integer, PanelHeight As Integer) As Image
            Dim hm As New HeatMap(BitmapWidth, BitmapHeight)
            'BlurSize is based on percentage of the minimum of the Bitmap Width and Bitmap Height
            Dim BlurSize As Single = Math.Min(BitmapWidth, BitmapHeight) / 10
            ' Scales panel pixel coordinates down to bitmap pixels: 200/800 = 0.25.
            Dim multX As Single = (BitmapWidth / PanelWidth)
            Dim multY As Single = (BitmapHeight / PanelHeight)
            For Each Row In m_HeatData.Rows
                Dim GUIDWHLocation As Guid = Row("GUIDWHLocation")
                ' Rows whose location has no route point are skipped.
                If m_GUIDWHLocationPoints.ContainsKey(GUIDWHLocation) Then
                    'get nearest point transform with the layout
                    Dim pt As PointF = m_Layout.Transform.TransformPoint(m_GUIDWHLocationPoints(GUIDWHLocation))
                    hm.AddPoint(CInt(pt.X * multX), CInt(pt.Y * multY), Row("Value"), 1)
                End If
            Next
            hm.Blur(BlurSize, 5)
            Return hm.ToBitmap(HeatMap.HeatPalette)
        End Function
    End Class

    Public Property ShowHeat() As Boolean
        Get
            Return m_ShowHeat
        End Get
        Set(Value As Boolean)
            ' Only an actual change reloads, so setting True again does not repeat the query.
            If Value <> m_ShowHeat Then
                m_ShowHeat = Value
                ReloadHeatData()
            End If
        End Set
    End Property

End Class

End Namespace
