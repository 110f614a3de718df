' Draws a warehouse location caption at a design point, standing for either one location record or
' a named group of records. FindPointOnPath searches the layout's arrows for the nearest point
' reachable by a straight line that crosses no boundary. It stores that point in
' NearestPointOnPath, which Draw uses for a grey connector and GetInvalidationBounds includes.
' Draw also measures the caption into Size, which GetLabelBounds and label hit testing rely on
' afterwards. CompareTo defines the sort order between locations.
Imports System.Drawing.Drawing2D

Namespace ACCTivateApp.ACCTivate

Public Class WHLocationCanvasItem
    Inherits CanvasItem
    Implements IComparable(Of WHLocationCanvasItem)

    Public Caption As String
    Public Location As PointF
    Public Font As Font
    Private Size As SizeF
    ''' <summary>
    ''' Holds the nearest reachable point on a path arrow, or Nothing when none was found or it was
    ''' cleared.
    ''' </summary>
    Public NearestPointOnPath As PointOnArrow
    ''' <summary>
    ''' When True, and the layout has points on path, the caption is highlighted in red just as when
    ''' it has no path point.
    ''' </summary>
    Public PointOnPathClash As Boolean
    Private m_PathIndex As Integer
    Private m_Temporary As Boolean
    Private m_IsGroup As Boolean

    ''' <summary>
    ''' A candidate point on one arrow, with its distance Dist to the location and its fraction T
    ''' along the arrow; sorting puts the nearest candidates first.
    ''' </summary>
    Public Class PointOnArrow
        Implements IComparable(Of PointOnArrow)

        Public Arrow As ArrowCanvasItem
        Public Point As PointF
        Public Dist As Single
        Public T As Single

        Public Sub New(ByVal Arrow As ArrowCanvasItem, _
                                     ByVal Point As PointF, _
                                     ByVal Dist As Single, ByVal T As Single)
            Me.Arrow = Arrow
            Me.Point = Point
            Me.Dist = Dist
            Me.T = T
        End Sub

        Public Sub New(ByVal Arrow As ArrowCanvasItem, ByVal Location As WHLocationCanvasItem, ByVal T As Single)
            Me.Arrow = Arrow
            ' Places the point at fraction T of the arrow and measures Dist from the location's
            ' single point.
            Me.Point = New LineF(Arrow.BeginPoint, Arrow.EndPoint).PointAlongLine(T)
            Me.Dist = Me.Point.DistanceTo(Location.Point(0))
            Me.T = T
        End Sub

        Public Function CompareTo(ByVal Other As PointOnArrow) As Integer Implements IComparable(Of PointOnArrow).CompareTo
            ' Orders by ascending Dist, returning 1 when this candidate is farther than Other.
            Return If(Other.Dist < Dist, 1, If(Other.Dist > Dist, -1, 0))
        End Function
    End Class

    Public Records As List(Of WarehouseLayout.WHLocationRecord)

    Public Sub New(ByVal Parent As WarehouseLayout, ByVal Caption As String, ByVal Location As PointF, ByVal Font As Font, ByVal Records As List(Of WarehouseLayout.WHLocationRecord))
        MyBase.New(Parent)
        Me.Caption = Caption
        Me.Location = Location
        Me.Font = Font
        Me.m_Temporary = False
        Me.Records = Records
        ' The group form keeps the given records and caption and is never marked temporary.
        m_IsGroup = True
    End Sub

    Public Sub New(ByVal Parent As WarehouseLayout, ByVal Location As PointF, ByVal Font As Font, ByVal Record As WarehouseLayout.WHLocationRecord)
        MyBase.New(Parent)
        Me.Caption = Record.Description
        Me.Location = Location
        ' Built-in records are captioned in a bold copy of the supplied font.
        If (Record.BuiltIn) Then Font = New Font(Font, FontStyle.Bold)
        Me.Font = Font
        Me.m_Temporary = Record.Temporary
        Me.Records = New List(Of WarehouseLayout.WHLocationRecord)
        Me.Records.Add(Record)
        m_IsGroup = False
    End Sub

    Public Overrides Sub Draw(ByVal Context As GraphicsContext)
        Dim P(0) As PointF
        ' A nonzero PathIndex is appended, so caption "A1" with index 3 shows as "A1 (3)".
        Dim FullCaption As String = Caption + If(PathIndex <> 0, " (" & PathIndex & ")", "")
        If (NearestPointOnPath IsNot Nothing) Then
            Dim LocationPoint = Parent.Transform.TransformPoint(Location)
            Dim PathPoint = Parent.Transform.TransformPoint(NearestPointOnPath.Point)
            ' Draws a grey connector from the location to its path point, ending in a 3 by 3 black
            ' dot.
            Context.Graphics.DrawLine(Pens.Gray, LocationPoint, PathPoint)
            Context.Graphics.FillEllipse(Brushes.Black, PathPoint.X - 1, PathPoint.Y - 1, 3, 3)
        End If
        P(0) = Me.Location
        Parent.Transform.TransformPoints(P)
        ' Size is refreshed in drawing units on every paint and reused later by GetLabelBounds.
        Me.Size = Context.Graphics.MeasureString(FullCaption, Font)
        ' Centres the caption on the location; the backslash operator turns the Single sizes into
        ' whole numbers first, so a width of 41.6 gives an offset of 42 \ 2 = 21.
        Dim CaptionPoint As New PointF(P(0).X - Me.Size.Width \ 2, P(0).Y - Me.Size.Height \ 2)
        ' Numbered locations get a white box with a black outline behind the caption.
        If (PathIndex <> 0) Then
            Dim PrevSmoothingMode = Context.Graphics.SmoothingMode
            Try
                Context.Graphics.SmoothingMode = SmoothingMode.Default
                Context.Graphics.FillRectangle(Brushes.White, CaptionPoint.X, CaptionPoint.Y, Me.Size.Width, Me.Size.Height)
                Context.Graphics.DrawRectangle(Pens.Black, CaptionPoint.X, CaptionPoint.Y, Me.Size.Width, Me.Size.Height)
            Finally
                Context.Graphics.SmoothingMode = PrevSmoothingMode
            End Try
        End If
        ' Once the layout has points on path, a location with no path point, or one flagged as
        ' clashing, is highlighted. It gets a red caption (pink if temporary) and a red ellipse
        ' twice the label's width and height, centred on the label.
        If (Parent.HasPointsOnPath AndAlso _
            (NearestPointOnPath Is Nothing OrElse _
             PointOnPathClash)) Then
            Context.Graphics.DrawString(FullCaption, Font, If(m_Temporary, Brushes.Pink, Brushes.Red), CaptionPoint)
            Context.Graphics.DrawEllipse(Pens.Red, CaptionPoint.X - Me.Size.Width * 0.5!, CaptionPoint.Y - Me.Size.Height * 0.5!, _
                                         Me.Size.Width * 2, Me.Size.Height * 2)
        Else
            ' The normal caption colour is black, or grey for temporary records.
            Context.Graphics.DrawString(FullCaption, Font, If(m_Temporary, Brushes.Gray, Brushes.Black), CaptionPoint)
        End If
    End Sub

    Public ReadOnly Property IsGroup() As Boolean
        Get
            Return m_IsGroup
        End Get
    End Property

    Public Overrides ReadOnly Property PointCount() As Integer
        Get
            Return 1
        End Get
    End Property

    Default Public Overrides Property [Point](ByVal Index As Integer) As System.Drawing.PointF
        Get
            Return Location
        End Get
        Set(ByVal Value As System.Drawing.PointF)
            Location = Value
        End Set
    End Property

    Public Function GetLabelBounds() As RectangleF
        ' ToDesignUnits(1) gives the design-unit size of one drawing unit, so a 40 by 12 label at
        ' 0.5 becomes a 20 by 6 box centred on Location. Before the first Draw, Size is zero and
        ' so is the box.
        Dim PointSize = Parent.ToDesignUnits(1)
        Return New RectangleF(Location.X - Size.Width * PointSize / 2, Location.Y - Size.Height * PointSize / 2, _
                              Size.Width * PointSize, Size.Height * PointSize)
    End Function

    Public Overrides Function GetBounds() As System.Drawing.RectangleF
        Return MyBase.GetBounds()
    End Function

    Private ReadOnly Property CaptionBounds() As Rectangle
        Get
            Dim TextSize = TextRenderer.MeasureText(Caption, Parent.Font)
            Dim P(0) As PointF
            P(0) = Location
            Parent.Transform.TransformPoints(P)
            Dim Loc As New Point(P(0).X - CLng(TextSize.Width) \ 2, _
                                 P(0).Y - CLng(TextSize.Height) \ 2)
            Return New Rectangle(Loc.X, Loc.Y, TextSize.Width, TextSize.Height)
        End Get
    End Property

    Private ReadOnly Property CaptionBoundsInDesignUnits() As RectangleF
        Get
            Return Parent.InverseTransform.TransformRectangle(CaptionBounds)
        End Get
    End Property

    ''' <summary>
    ''' Covers the label and, when set, the path point, so a repaint also reaches the connector
    ''' line.
    ''' </summary>
    Public Overrides Function GetInvalidationBounds() As System.Drawing.RectangleF
        Dim r = GetLabelBounds()
        If (NearestPointOnPath IsNot Nothing) Then
            r = r.Union(New RectangleF(NearestPointOnPath.Point, SizeF.Empty))
        End If
        Return r
    End Function

    Public Property PathIndex() As Integer
        Get
            Return m_PathIndex
        End Get
        Set(ByVal Value As Integer)
            m_PathIndex = Value
        End Set
    End Property

    Private Sub FindPointsOnArrow(ByVal PointsOnArrows As List(Of PointOnArrow), ByVal Arrow As ArrowCanvasItem, ByVal Point As PointF, ByVal SplitCount As Integer)
        Dim ArrowDX = Arrow.EndPoint.X - Arrow.BeginPoint.X, _
            ArrowDY = Arrow.EndPoint.Y - Arrow.BeginPoint.Y
        ' Splits the arrow into SplitCount equal pieces and adds the closest point on each, so
        ' SplitCount 1 yields one candidate per arrow and 100 yields one per hundredth.
        For i = 0 To SplitCount - 1
            Dim T1 = i / SplitCount
            Dim T2 = (i + 1) / SplitCount
            Dim L As New LineF( _
                New PointF(Arrow.BeginPoint.X + ArrowDX * T1, Arrow.BeginPoint.Y + ArrowDY * T1), _
                New PointF(Arrow.BeginPoint.X + ArrowDX * T2, Arrow.BeginPoint.Y + ArrowDY * T2) _
            )
            Dim P = L.PointClosestTo(Point, 0!, True, False, False)
            Dim Dist = P.DistanceTo(Point)
            ' ArrowT is the candidate's distance from the arrow's start as a fraction of the
            ' arrow's length.
            Dim ArrowT = Arrow.BeginPoint.DistanceTo(P) / Arrow.Length
            PointsOnArrows.Add(New PointOnArrow(Arrow, P, Dist, ArrowT))
        Next i
    End Sub

    ''' <summary>
    ''' Both wrappers forward unchanged, so the search always runs
    ''' FindClosestPointToLocationLastKnownGood.
    ''' </summary>
    Private Function FindClosestPointToLocation() As PointOnArrow
        Return FindClosestPointToLocationExperimental()
    End Function

    Private Function FindClosestPointToLocationExperimental() As PointOnArrow
        Return FindClosestPointToLocationLastKnownGood()
    End Function

    Private Function FindClosestPointToLocationLastKnownGood() As PointOnArrow
        Dim PointsOnArrows As New List(Of PointOnArrow)
        Dim PointsOnSubArrows As New List(Of PointOnArrow)

        Dim ClosestPointOnArrows As PointOnArrow = Nothing
        ' A negative ClosestDist means no reachable point has been accepted yet.
        Dim ClosestDist As Single = -100

        ' collect critical points
        For Each Arrow In Parent.Arrows
            FindPointsOnArrow(PointsOnArrows, Arrow, Location, 1)
        Next Arrow

        ' sort candidate points by nearness to this point
        PointsOnArrows.Sort()

        ' find nearest point not blocked by boundary
        Dim PointsOnArrowsIndex = 0
        While PointsOnArrowsIndex < PointsOnArrows.Count

            Dim PointOnArrows = PointsOnArrows(PointsOnArrowsIndex)
            ' Candidates are visited nearest first, and each is examined only if it could improve
            ' on the best found so far.
            If (ClosestDist < 0 OrElse PointOnArrows.Dist < ClosestDist) Then
                If (Not IsBlocked(New LineF(Location, PointOnArrows.Point))) Then
                    ClosestPointOnArrows = PointOnArrows
                    ClosestDist = PointOnArrows.Dist
                Else
                    ' When the straight line to an arrow's closest point crosses a boundary, that
                    ' arrow is resampled at 100 points and any unblocked sample closer than the
                    ' best is taken. For example, if arrow A's point at distance 3 is blocked but
                    ' a sample at 4 is clear, arrow B's point at 5 is then skipped.
                    PointsOnSubArrows.Clear()
                    FindPointsOnArrow(PointsOnSubArrows, PointOnArrows.Arrow, Location, 100)
                    For Each PointOnSubArrow In PointsOnSubArrows
                        If (ClosestDist < 0 OrElse PointOnSubArrow.Dist < ClosestDist) Then
                            If (Not IsBlocked(New LineF(Location, PointOnSubArrow.Point))) Then
                                ClosestPointOnArrows = PointOnSubArrow
                                ClosestDist = PointOnSubArrow.Dist
                            End If
                        End If
                    Next PointOnSubArrow
                End If
            End If

            PointsOnArrowsIndex += 1

        End While

        ' Returns Nothing when there are no arrows or every point tried is blocked.
        Return ClosestPointOnArrows

    End Function

    Private Function IsBlocked(ByVal Line As LineF) As Boolean
        For Each Boundary In Parent.Boundaries
            ' The first boundary that the connecting line intersects blocks it; with no
            ' boundaries, nothing is blocked.
            If (Boundary.IntersectionOf(Line, Nothing, False)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub FindPointOnPath()
        ' Invalidates the old connector area before replacing the point and the new area after,
        ' since GetInvalidationBounds depends on NearestPointOnPath.
        If (NearestPointOnPath IsNot Nothing) Then Parent.Invalidate(Me)
        NearestPointOnPath = FindClosestPointToLocation()
        Parent.Invalidate(Me)
    End Sub

    Public Sub ClearPointOnPath()
        NearestPointOnPath = Nothing
    End Sub

    Public Overrides Function HitTest(ByVal ReferencePoint As System.Drawing.PointF, ByVal RadiusInDesignUnits As Single, ByRef Distance As Single, ByRef Result As HitTestResult) As Boolean
        Dim Hit = MyBase.HitTest(ReferencePoint, RadiusInDesignUnits, Distance, Result)
        If (Hit) Then Return Hit
        ' Any position inside the label box counts as a hit with Distance 0, replacing an earlier
        ' result whatever its distance.
        If (GetLabelBounds.Contains(ReferencePoint)) Then
            Result = New HitTestResult(Me, Location, 0, -1)
            Distance = 0
            Hit = True
        End If
        Return Hit
    End Function

    Public Function CompareTo(ByVal Other As WHLocationCanvasItem) As Integer Implements IComparable(Of WHLocationCanvasItem).CompareTo
        ' Sorts an item with a single built-in record first, then items with more records. Two
        ' single-record items compare by their records, and all others by a natural comparison of
        ' captions; a group of 3 sorts before a group of 2.
        Dim IsBuiltIn = Records.Count = 1 AndAlso Records(0).BuiltIn
        Dim OtherIsBuiltIn = Other.Records.Count = 1 AndAlso Other.Records(0).BuiltIn
        If (IsBuiltIn <> OtherIsBuiltIn) Then Return If(IsBuiltIn, -1, 1)
        If (Records.Count > Other.Records.Count) Then Return -1
        If (Records.Count < Other.Records.Count) Then Return 1
        If (Records.Count = 1 AndAlso Other.Records.Count = 1) Then Return Records(0).CompareTo(Other.Records(0))
        Return Common.NaturalStringComparison(Caption, Other.Caption)
    End Function
End Class

End Namespace
