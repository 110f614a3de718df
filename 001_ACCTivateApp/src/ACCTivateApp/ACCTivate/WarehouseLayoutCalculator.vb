' Turns a warehouse layout into a routing graph and orders a pick list of warehouse locations
' along a short round trip. LoadLayout breaks the layout's path arrows into segments and attaches
' each location to a segment with a position T along it. ComputeVertexDistances then builds
' all-pairs travel distances between segment endpoints. Sort creates a calculator filtered to the
' requested GUIDs and calls SortInternal, which runs several ArcGraph tour heuristics over the
' segments holding requested locations, keeps the tour with the smallest transition cost, expands
' it into location GUIDs, and then has fixed and unplaced locations placed around that result.
' Loading must finish before any distance or sorting method runs, since it fills the shared point,
' segment, location and distance tables.
Imports ACCTivateApp.ACCTivate.Optimization
Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' An instance holds the tables of one loaded layout; the shared Sort creates a fresh one per
    ''' call.
    ''' </summary>
    Public Class WarehouseLayoutCalculator

        ''' <summary>
        ''' Distinct path and location points; a point's index in this list is the point id stored
        ''' in segments and locations.
        ''' </summary>
        Private m_Points As New List(Of PointF)
        ''' <summary>
        ''' Reverse lookup for m_Points, so PointToIndex returns the same id for coordinates that
        ''' compare exactly equal.
        ''' </summary>
        Private m_PointsHash As New Dictionary(Of PointF, Integer)
        ''' <summary>
        ''' Every segment built by LoadLayout, including the zero-length segments created for
        ''' locations lying exactly on an arrow end.
        ''' </summary>
        Private m_Arrows As New List(Of Arrow)
        ''' <summary>
        ''' Locations attached to segments, in the order LoadLayout added them; positions in this
        ''' list are the values stored in m_LocationIndex.
        ''' </summary>
        Private m_Locations As New List(Of WHLocation)
        ''' <summary>
        ''' Maps each location record GUID to its WHLocation's index in m_Locations; several GUIDs
        ''' share one index when a location holds several records.
        ''' </summary>
        Private m_LocationIndex As New Dictionary(Of Guid, Integer)
        ''' <summary>
        ''' Kept for ScaleValue and ScaleUnit, which SortInternal uses to turn graph length into the
        ''' reported length.
        ''' </summary>
        Private m_Layout As WarehouseLayout

        ''' <summary>
        ''' A straight segment between two point ids. BeginVertex and EndVertex stay zero until
        ''' ComputeVertexDistances assigns them, and the distance fields are filled at the end of
        ''' LoadLayout after Locations has been sorted by T.
        ''' </summary>
        Public Class Arrow
            Public BeginPoint As Integer
            Public EndPoint As Integer
            Public BeginVertex As Integer
            Public EndVertex As Integer
            Public TwoWay As Boolean
            Public Locations As New List(Of WHLocation)
            ''' <summary>
            ''' Straight-line distance between the begin and end points; zero for the segments
            ''' created around a single point.
            ''' </summary>
            Public Length As Single
            ''' <summary>
            ''' Span from the first to the last attached location, or the whole Length when none is
            ''' attached. For Length 10 with locations at T 0.2 and 0.7 this is 5, with 2 before and
            ''' 3 after.
            ''' </summary>
            Public DistanceBetweenLocations As Single
            ''' <summary>
            ''' Distance from the begin point to the first location; 0 when the segment has no
            ''' locations.
            ''' </summary>
            Public DistanceBeforeLocations As Single
            ''' <summary>
            ''' Distance from the last location to the end point; 0 when the segment has no
            ''' locations.
            ''' </summary>
            Public DistanceAfterLocations As Single

            Public Sub New(BeginPoint As Integer, EndPoint As Integer, TwoWay As Boolean)
                Me.BeginPoint = BeginPoint
                Me.EndPoint = EndPoint
                Me.TwoWay = TwoWay
            End Sub

            ''' <summary>
            ''' Depends on Locations being sorted by T, which LoadLayout does; returns Nothing for
            ''' an empty segment.
            ''' </summary>
            Public ReadOnly Property FirstLocation As WHLocation
                Get
                    Return If(Locations.Count = 0, Nothing, Locations(0))
                End Get
            End Property

            Public ReadOnly Property LastLocation As WHLocation
                Get
                    Return If(Locations.Count = 0, Nothing, Locations(Locations.Count - 1))
                End Get
            End Property

            ''' <summary>
            ''' Shows vertex ids, so the text is only meaningful after ComputeVertexDistances has
            ''' run.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return If(TwoWay, BeginVertex & "<->" & EndVertex, BeginVertex & "->" & EndVertex)
            End Function

            ''' <summary>
            ''' A segment together with the direction it is walked. With Reverse set, every
            ''' begin/end and before/after accessor swaps, so tour code can treat both directions of
            ''' a two-way segment alike.
            ''' </summary>
            Public Class Config
                Public Arrow As Arrow
                Public Reverse As Boolean

                Public Sub New(Arrow As Arrow, Reverse As Boolean)
                    Me.Arrow = Arrow
                    Me.Reverse = Reverse
                End Sub

                Public ReadOnly Property FirstLocation As WHLocation
                    Get
                        Return If(Reverse, Arrow.LastLocation, Arrow.FirstLocation)
                    End Get
                End Property

                Public ReadOnly Property LastLocation As WHLocation
                    Get
                        Return If(Reverse, Arrow.FirstLocation, Arrow.LastLocation)
                    End Get
                End Property

                ''' <summary>
                ''' Point ids of the entry and exit ends in travel direction, used to look up
                ''' coordinates in m_Points.
                ''' </summary>
                Public ReadOnly Property BeginArrowPoint As Integer
                    Get
                        Return If(Reverse, Arrow.EndPoint, Arrow.BeginPoint)
                    End Get
                End Property

                Public ReadOnly Property EndArrowPoint As Integer
                    Get
                        Return If(Reverse, Arrow.BeginPoint, Arrow.EndPoint)
                    End Get
                End Property

                Public ReadOnly Property BeginVertex As Integer
                    Get
                        Return If(Reverse, Arrow.EndVertex, Arrow.BeginVertex)
                    End Get
                End Property

                Public ReadOnly Property EndVertex As Integer
                    Get
                        Return If(Reverse, Arrow.BeginVertex, Arrow.EndVertex)
                    End Get
                End Property

                ''' <summary>
                ''' Walking the segment backwards reaches its last location first, so the gap before
                ''' the locations is the segment's after-gap.
                ''' </summary>
                Public ReadOnly Property DistanceBeforeLocations As Single
                    Get
                        Return If(Reverse, Arrow.DistanceAfterLocations, Arrow.DistanceBeforeLocations)
                    End Get
                End Property

                Public ReadOnly Property DistanceAfterLocations As Single
                    Get
                        Return If(Reverse, Arrow.DistanceBeforeLocations, Arrow.DistanceAfterLocations)
                    End Get
                End Property


                ''' <summary>
                ''' The copy refers to the same Arrow object; only Reverse is independent, so
                ''' flipping the copy leaves the original's direction unchanged.
                ''' </summary>
                Public Function Clone() As Config
                    Return New Config(Arrow, Reverse)
                End Function

                ''' <summary>
                ''' Mutates in place; callers that only probe the other direction flip twice to
                ''' restore it.
                ''' </summary>
                Public Sub FlipDirection()
                    Reverse = Not Reverse
                End Sub

                Public Overrides Function ToString() As String
                    Return "{" & BeginVertex & "," & EndVertex & "}"
                End Function
            End Class
        End Class

        ''' <summary>
        ''' One stop on a segment: Location is the point id of the stop's own coordinates, T its
        ''' position along Arrow from 0 at the begin point to 1 at the end, and Records the layout
        ''' records that share this stop.
        ''' </summary>
        Public Class WHLocation
            Public Location As Integer
            Public Arrow As Arrow
            Public T As Single
            Public Records As List(Of WarehouseLayout.WHLocationRecord)

            Public Sub New(Records As List(Of WarehouseLayout.WHLocationRecord), Location As Integer, Arrow As Arrow, T As Single)
                Me.Records = Records
                Me.Location = Location
                Me.Arrow = Arrow
                Me.T = T
            End Sub
        End Class

#Region "Internal Heuristics"
        ''' <summary>
        ''' Returns the existing id or appends the point. Matching is by exact PointF equality, so
        ''' coordinates that differ by any amount become separate points and later separate
        ''' vertices.
        ''' </summary>
        Private Function PointToIndex(Point As PointF) As Integer
            If m_PointsHash.ContainsKey(Point) Then Return m_PointsHash(Point)
            m_Points.Add(Point)
            m_PointsHash.Add(Point, m_Points.Count - 1)
            Return m_Points.Count - 1
        End Function

        ''' <summary>
        ''' Distance from the segment's begin point to the location; for Length 10 and T 0.3 this
        ''' gives 3, and GetDistanceInv gives the remaining 7.
        ''' </summary>
        Private Function GetDistance(Location As WHLocation) As Single
            Return Location.Arrow.Length * Location.T
        End Function

        Private Function GetDistanceInv(Location As WHLocation) As Single
            Return Location.Arrow.Length * (1# - Location.T)
        End Function

        ''' <summary>
        ''' Empties the point, segment and location lists before a layout is loaded.
        ''' </summary>
        Private Sub Clear()
            m_Points.Clear()
            m_Arrows.Clear()
            m_Locations.Clear()
        End Sub

        ''' <summary>
        ''' Builds m_Points, m_Arrows and m_Locations from the layout, keeping only locations with
        ''' at least one record in the filter, then computes segment distances and vertex distances.
        ''' A Nothing filter keeps every location.
        ''' </summary>
        Protected Sub LoadLayout(WHLayout As WarehouseLayout, GUIDWHLocationFilter As List(Of Guid))
            ' Only key membership of the resulting dictionary is used.
            Dim LocationFilter As Dictionary(Of Guid, Integer) = If(GUIDWHLocationFilter Is Nothing, Nothing, GUIDWHLocationFilter.ToIndex)

            ' Keyed by point id: one shared zero-length segment per arrow end point that has a
            ' location sitting exactly on it.
            Dim ArrowToArrowSegmentConfig As New Dictionary(Of Integer, Arrow)
            Dim AddArrowSegment As New Action(Of Arrow)(Sub(Arrow As Arrow) m_Arrows.Add(Arrow))
            ' Attaches a location to a segment. A location with T exactly 0 or 1 on a
            ' non-degenerate segment is moved onto the zero-length segment at that end point,
            ' keeping its T, so it can be visited without walking the segment it touched. A
            ' Nothing segment drops the location.
            Dim AddLocation As New Action(Of WHLocationCanvasItem, PointF, Arrow, Double)(
                 Sub(WHLocation As WHLocationCanvasItem, Point As PointF, Arrow As Arrow, T As Double)
                     If Arrow Is Nothing Then Return
                     ' Zero-length segments are left as they are, since both of their ends are the
                     ' same point.
                     If Not Arrow.BeginPoint = Arrow.EndPoint Then
                         Dim ZeroOne As Boolean = False
                         Dim SingularPoint As Integer = -1
                         If T = 0 Then
                             ZeroOne = True
                             SingularPoint = Arrow.BeginPoint
                         ElseIf T = 1 Then
                             ZeroOne = True
                             SingularPoint = Arrow.EndPoint
                         End If
                         If ZeroOne Then
                             ' Later locations on the same end point reuse the segment created for
                             ' the first one.
                             If ArrowToArrowSegmentConfig.ContainsKey(SingularPoint) Then
                                 Arrow = ArrowToArrowSegmentConfig(SingularPoint)
                             Else
                                 Arrow = New Arrow(SingularPoint, SingularPoint, False)
                                 AddArrowSegment(Arrow)
                                 ArrowToArrowSegmentConfig.Add(SingularPoint, Arrow)
                             End If
                         End If
                     End If

                     ' The stop's point id comes from the location's own coordinates, not from its
                     ' nearest point on the path.
                     m_Locations.Add(New WHLocation(WHLocation.Records, PointToIndex(Point), Arrow, T))
                 End Sub)

            Clear()
            ' Groups the kept locations by the layout arrow their nearest path point lies on;
            ' locations without a nearest path point are left out entirely.
            Dim ArrowLocations As New Dictionary(Of ArrowCanvasItem, List(Of WHLocationCanvasItem))
            For Each WHLocation In WHLayout.Locations
                ' A location passes the filter when any one of its records does.
                Dim CanBeDrawn As Boolean = False
                For Each R In WHLocation.Records
                    If LocationFilter Is Nothing OrElse LocationFilter.ContainsKey(R.GUIDWHLocation) Then
                        CanBeDrawn = True
                        Exit For
                    End If
                Next
                If CanBeDrawn Then
                    Dim Arrow = If(WHLocation.NearestPointOnPath Is Nothing, Nothing, WHLocation.NearestPointOnPath.Arrow)
                    If Arrow IsNot Nothing Then
                        If Not ArrowLocations.ContainsKey(Arrow) Then ArrowLocations.Add(Arrow, New List(Of WHLocationCanvasItem))
                        ArrowLocations(Arrow).Add(WHLocation)
                    End If
                End If
            Next

            ' Used when an arrow is not split: locations keep their original T on the single
            ' segment.
            Dim AddLocationsOnArrowSegment As New Action(Of List(Of WHLocationCanvasItem), Arrow)(
                Sub(Locations As List(Of WHLocationCanvasItem), Arrow As Arrow)
                    For Each Location In Locations
                        AddLocation(Location, Location.Location, Arrow, Location.NearestPointOnPath.T)
                    Next
                End Sub)

            For Each Arrow In WHLayout.Arrows
                Dim TwoWayHandled As Boolean = False
                ' For a two-way arrow with locations, the sorted T values are scanned for a gap
                ' wider than half the arrow, counting the stretch from 0 to the first location and
                ' from the last location to 1. The gaps add up to exactly 1, so at most one can
                ' exceed 0.5. When found, the arrow is cut so the empty stretch becomes its own
                ' segment without locations and the locations on each side sit on separate
                ' segments with T rescaled to them.
                If Arrow.TwoWay Then
                    TwoWayHandled = ArrowLocations.ContainsKey(Arrow)
                    If TwoWayHandled Then
                        Dim MinDistance As Single = 0
                        Dim MaxDistance As Single = 0
                        Dim MaxDistanceIdx As Integer = -1
                        Dim SortedNearestPointOnPath As List(Of WHLocationCanvasItem) = ArrowLocations(Arrow)
                        ' Sorts the list stored in ArrowLocations in place, by T along the arrow.
                        SortedNearestPointOnPath.Sort(Function(X, Y) X.NearestPointOnPath.T.CompareTo(Y.NearestPointOnPath.T))
                        ' Reset here; it becomes True again only when a wide gap is found,
                        ' otherwise the arrow falls through to the single-segment branch below.
                        TwoWayHandled = False
                        For I As Integer = -1 To SortedNearestPointOnPath.Count - 1
                            Dim A As Single = If(I = -1, 0, SortedNearestPointOnPath(I).NearestPointOnPath.T)
                            Dim B As Single = If(I = SortedNearestPointOnPath.Count - 1, 1, SortedNearestPointOnPath(I + 1).NearestPointOnPath.T)
                            If (B - A > 0.5) Then
                                TwoWayHandled = True
                                MaxDistanceIdx = I
                                MinDistance = A
                                MaxDistance = B
                                Exit For
                            End If
                        Next

                        If (TwoWayHandled) Then
                            ' Gap before the first location: a segment from the arrow start to the
                            ' first location's path point (skipped when they coincide), then one
                            ' from that point to the arrow end carrying every location. For T
                            ' values 0.6 and 0.8 the new T are 0 and 0.5; the first location
                            ' therefore lands at T 0 and AddLocation moves it to the zero-length
                            ' segment at the cut point.
                            If MaxDistanceIdx = -1 Then
                                MaxDistanceIdx = 0
                                Dim Len As Single = MaxDistance
                                Dim BeginVertex As Integer = PointToIndex(Arrow.BeginPoint)
                                Dim EndVertex As Integer = PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point)
                                Dim ArrowSeg As Arrow = Nothing
                                If Not BeginVertex = EndVertex Then
                                    ArrowSeg = New Arrow(BeginVertex, EndVertex, Arrow.TwoWay)
                                    AddArrowSegment(ArrowSeg)
                                End If
                                ArrowSeg = New Arrow(PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point),
                                                                    PointToIndex(Arrow.EndPoint), Arrow.TwoWay)
                                AddArrowSegment(ArrowSeg)
                                For I As Integer = MaxDistanceIdx To SortedNearestPointOnPath.Count - 1
                                    Dim Location = SortedNearestPointOnPath(I)
                                    ' Rescales T to the remaining stretch; the Len = 1 test avoids
                                    ' dividing by zero when the first location sits at T 1.
                                    Dim T As Double = If(Len = 1, 0, (Location.NearestPointOnPath.T - MaxDistance) / (1# - MaxDistance))
                                    AddLocation(Location, Location.Location, ArrowSeg, T)
                                Next
                            ElseIf MaxDistanceIdx = SortedNearestPointOnPath.Count - 1 Then
                                Dim Len As Single = MinDistance
                                Dim ArrowSeg As New Arrow(PointToIndex(Arrow.BeginPoint), PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point), Arrow.TwoWay)
                                AddArrowSegment(ArrowSeg)
                                For I As Integer = 0 To MaxDistanceIdx
                                    Dim Location = SortedNearestPointOnPath(I)
                                    Dim T As Single = If(Len = 0, 0, Location.NearestPointOnPath.T / Len)
                                    AddLocation(Location, Location.Location, ArrowSeg, T)
                                Next

                                Dim BeginVertex As Integer = PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point)
                                Dim EndVertex As Integer = PointToIndex(Arrow.EndPoint)
                                If Not BeginVertex = EndVertex Then
                                    ArrowSeg = New Arrow(BeginVertex, EndVertex, Arrow.TwoWay)
                                    AddArrowSegment(ArrowSeg)
                                End If
                            Else
                                Dim ArrowSeg As New Arrow(PointToIndex(Arrow.BeginPoint), PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point), Arrow.TwoWay)
                                AddArrowSegment(ArrowSeg)
                                For I As Integer = 0 To MaxDistanceIdx
                                    Dim Location = SortedNearestPointOnPath(I)
                                    Dim T As Single = If(MinDistance = 0, 0, Location.NearestPointOnPath.T / MinDistance)
                                    AddLocation(Location, Location.Location, ArrowSeg, T)
                                Next
                                ArrowSeg = New Arrow(PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx).NearestPointOnPath.Point), PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx + 1).NearestPointOnPath.Point), Arrow.TwoWay)
                                AddArrowSegment(ArrowSeg)
                                ArrowSeg = New Arrow(PointToIndex(SortedNearestPointOnPath(MaxDistanceIdx + 1).NearestPointOnPath.Point),
                                                            PointToIndex(Arrow.EndPoint), Arrow.TwoWay)
                                AddArrowSegment(ArrowSeg)
                                For I As Integer = MaxDistanceIdx + 1 To SortedNearestPointOnPath.Count - 1
                                    Dim Location = SortedNearestPointOnPath(I)
                                    Dim T As Double = If(MaxDistance = 1, 0, (Location.NearestPointOnPath.T - MaxDistance) / (1# - MaxDistance))
                                    AddLocation(Location, Location.Location, ArrowSeg, T)
                                Next
                            End If
                        End If
                    End If
                End If

                ' One-way arrows, two-way arrows without locations and two-way arrows without a
                ' wide gap become one segment with unchanged T.
                If Not TwoWayHandled Then
                    Dim ArrowSeg As New Arrow(PointToIndex(Arrow.BeginPoint), PointToIndex(Arrow.EndPoint), Arrow.TwoWay)
                    AddArrowSegment(ArrowSeg)
                    If ArrowLocations.ContainsKey(Arrow) Then
                        AddLocationsOnArrowSegment(ArrowLocations(Arrow), ArrowSeg)
                    End If
                End If
            Next

            ' Registers each location with its segment and indexes its record GUIDs.
            ' Dictionary.Add throws if the same GUID is met twice.
            For I As Integer = 0 To m_Locations.Count - 1
                Dim L = m_Locations(I)
                If L.Arrow Is Nothing Then
                Else
                    L.Arrow.Locations.Add(L)
                    For Each R In L.Records
                        m_LocationIndex.Add(R.GUIDWHLocation, I)
                    Next
                End If
            Next

            ' Runs only after every location is attached: sorting by T makes FirstLocation and
            ' LastLocation the extremes that the distance fields below are measured from.
            For Each Arrow In m_Arrows
                Arrow.Locations.Sort(Function(X, Y) X.T.CompareTo(Y.T))
                Arrow.Length = m_Points(Arrow.BeginPoint).DistanceTo(m_Points(Arrow.EndPoint))
                Arrow.DistanceBetweenLocations = If(Arrow.Locations.Count = 0, Arrow.Length, Math.Abs(GetDistance(Arrow.LastLocation) - GetDistance(Arrow.FirstLocation)))
                Arrow.DistanceBeforeLocations = If(Arrow.Locations.Count = 0, 0, GetDistance(Arrow.FirstLocation))
                Arrow.DistanceAfterLocations = If(Arrow.Locations.Count = 0, 0, GetDistanceInv(Arrow.LastLocation))
            Next

            ' Must follow the segment build, because it assigns vertex ids to every segment in
            ' m_Arrows.
            ComputeVertexDistances()
            m_Layout = WHLayout
        End Sub

        ''' <summary>
        ''' Parses the layout from XML for the given company and warehouse, then loads it through
        ''' the overload above.
        ''' </summary>
        Protected Sub LoadLayout(Company As Company, GUIDWarehouse As Guid, Xml As String, GUIDWHLocationFilter As List(Of Guid))
            Dim WHLayout As New WarehouseLayout
            WHLayout.FromXml(Company, GUIDWarehouse, Xml)
            LoadLayout(WHLayout, GUIDWHLocationFilter)
        End Sub

        Protected Sub New(Company As Company, GUIDWarehouse As Guid, Xml As String, GUIDWHLocationFilter As List(Of Guid))
            LoadLayout(Company, GUIDWarehouse, Xml, GUIDWHLocationFilter)
        End Sub

        ''' <summary>
        ''' Used by Sort, with the list of GUIDs being sorted as the filter.
        ''' </summary>
        Protected Sub New(WHLayout As WarehouseLayout, GUIDWHLocationFilter As List(Of Guid))
            LoadLayout(WHLayout, GUIDWHLocationFilter)
        End Sub

        ''' <summary>
        ''' Vertex id to point id. Only points that are segment ends become vertices, numbered in
        ''' the order ComputeVertexDistances first meets them.
        ''' </summary>
        Private VertexToPoint As New List(Of Integer)
        ''' <summary>
        ''' Point id to vertex id, the inverse of VertexToPoint.
        ''' </summary>
        Private PointToVertex As New Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Outgoing adjacency per vertex id. Entries are Nothing, or the list is shorter than the
        ''' vertex count, for vertices with no outgoing edge.
        ''' </summary>
        Private Edge As New List(Of List(Of Integer))
        ''' <summary>
        ''' Shortest travel distance from row vertex to column vertex along segment directions; -1
        ''' while unknown or unreachable.
        ''' </summary>
        Private EdgeDistances(,) As Single
        ''' <summary>
        ''' EdgeDistances with every -1 replaced by a fallback, so tour code can add these values
        ''' without checking.
        ''' </summary>
        Private EdgeDistancesSanitized(,) As Single
        Private EdgeFromVertex() As Integer
        ''' <summary>
        ''' Straight-line distance between every pair of vertices; also the weight of each edge,
        ''' since segments are straight.
        ''' </summary>
        Private EdgeCrowFlyDistance(,) As Single

        ''' <summary>
        ''' Assigns vertex ids, builds directed adjacency from the segments, fills the straight-line
        ''' and shortest-path matrices, sanitizes unreachable pairs and finally orders each
        ''' adjacency list from nearest to furthest.
        ''' </summary>
        Private Sub ComputeVertexDistances()
            Dim PointToVertexIfNot As New Func(Of Integer, Integer)(
                Function(PointIndex As Integer) As Integer
                    If Not PointToVertex.ContainsKey(PointIndex) Then
                        VertexToPoint.Add(PointIndex)
                        PointToVertex.Add(PointIndex, VertexToPoint.Count - 1)
                        Return VertexToPoint.Count - 1
                    Else
                        Return PointToVertex(PointIndex)
                    End If
                End Function)

            ' Adds a directed edge. Zero-length segments give From = To and add nothing; the list
            ' grows with Nothing slots up to From, and repeated edges are stored once.
            Dim AddArrowToEdge As New Action(Of Integer, Integer)(
                Sub(FromVertexIndex As Integer, ToVertexIndex As Integer)
                    If FromVertexIndex = ToVertexIndex Then Return
                    While Not Edge.Count > FromVertexIndex
                        Edge.Add(Nothing)
                    End While
                    If Edge(FromVertexIndex) Is Nothing Then
                        Edge(FromVertexIndex) = New List(Of Integer)
                    End If
                    If Not Edge(FromVertexIndex).Contains(ToVertexIndex) Then
                        Edge(FromVertexIndex).Add(ToVertexIndex)
                    End If
                End Sub)

            For Each Arrow In m_Arrows
                Arrow.BeginVertex = PointToVertexIfNot(Arrow.BeginPoint)
                Arrow.EndVertex = PointToVertexIfNot(Arrow.EndPoint)
                AddArrowToEdge(Arrow.BeginVertex, Arrow.EndVertex)
                ' Two-way segments are walkable in both directions, so they add the reverse edge
                ' too.
                If Arrow.TwoWay Then
                    AddArrowToEdge(Arrow.EndVertex, Arrow.BeginVertex)
                End If
            Next

            ReDim EdgeDistances(VertexToPoint.Count - 1, VertexToPoint.Count - 1)
            ReDim EdgeDistancesSanitized(VertexToPoint.Count - 1, VertexToPoint.Count - 1)
            ReDim EdgeCrowFlyDistance(VertexToPoint.Count - 1, VertexToPoint.Count - 1)
            For I As Integer = 0 To VertexToPoint.Count - 1
                For J As Integer = 0 To VertexToPoint.Count - 1
                    EdgeCrowFlyDistance(I, J) = m_Points(VertexToPoint(I)).DistanceTo(m_Points(VertexToPoint(J)))
                Next
            Next

            ' Priority-queue shortest-path search from one start vertex over Edge, using
            ' straight-line lengths as edge weights. A -1 entry counts as infinite, and a vertex
            ' is queued again whenever a shorter distance to it is found. It relies on
            ' EdgeDistances having been initialised by the loop that follows its definition.
            Dim Dijkstra As New Action(Of Integer)(
                Sub(StartVertexIndex As Integer)
                    Dim PQ As New PriorityQueue(Of Single, Integer)
                    PQ.Update(0, StartVertexIndex)
                    Do While PQ.Count > 0
                        Dim Parent As KeyValuePair(Of Single, Integer) = PQ.RemoveMin
                        ' Vertices with no outgoing list have nothing to relax.
                        If Parent.Value >= Edge.Count Then Continue Do
                        If Edge(Parent.Value) Is Nothing Then Continue Do
                        For Each ChildVertexIndex In Edge(Parent.Value)
                            ' Builds on the distance carried in the queue entry rather than on the
                            ' stored matrix value.
                            Dim D As Single = EdgeCrowFlyDistance(Parent.Value, ChildVertexIndex) + Parent.Key
                            ' The start's own distance stays 0, and self-edges are ignored.
                            If StartVertexIndex = ChildVertexIndex OrElse Parent.Value = ChildVertexIndex Then Continue For
                            If EdgeDistances(StartVertexIndex, ChildVertexIndex) < 0 OrElse D < EdgeDistances(StartVertexIndex, ChildVertexIndex) Then
                                EdgeDistances(StartVertexIndex, ChildVertexIndex) = D
                                PQ.Update(D, ChildVertexIndex)
                            End If
                        Next
                    Loop
                End Sub)

            ' Diagonal 0, everything else -1 (unknown) before the searches run.
            For I As Integer = 0 To VertexToPoint.Count - 1
                For J As Integer = 0 To VertexToPoint.Count - 1
                    EdgeDistances(I, J) = If(I = J, 0, -1)
                Next
            Next

            For I As Integer = 0 To VertexToPoint.Count - 1
                Dijkstra(I)
            Next

            ' Unreachable pairs fall back to twice the reverse distance, then to twice the
            ' straight-line distance. For two vertices 5 apart with no path in either direction
            ' the sanitized value is 10. The matrix may be asymmetric.
            For I As Integer = 0 To VertexToPoint.Count - 1
                For J As Integer = 0 To VertexToPoint.Count - 1
                    Dim D As Single = EdgeDistances(I, J)
                    If D < 0 Then D = EdgeDistances(J, I) * 2
                    If D < 0 Then D = EdgeCrowFlyDistance(I, J) * 2
                    EdgeDistancesSanitized(I, J) = D
                Next
            Next

            ' Orders each vertex's neighbours by sanitized distance, nearest first.
            For I As Integer = 0 To Edge.Count - 1
                If Edge(I) Is Nothing Then Continue For
                Edge(I).Sort(Function(X, Y) EdgeDistancesSanitized(I, X).CompareTo(EdgeDistancesSanitized(I, Y)))
            Next
        End Sub

        ''' <summary>
        ''' One line per segment with its end coordinates and direction marker; it reads vertex ids,
        ''' so it works only after loading.
        ''' </summary>
        Public Function ArrowsToCoordinates(Arrows As List(Of Arrow)) As String
            Dim Res As New Text.StringBuilder
            For Each A In Arrows
                Dim BegP As PointF = m_Points(VertexToPoint(A.BeginVertex))
                Dim EndP As PointF = m_Points(VertexToPoint(A.EndVertex))
                Res.AppendLine("(" & BegP.X & ", " & BegP.Y & ")" & If(A.TwoWay, " <-> ", " -> ") & "(" & EndP.X & ", " & EndP.Y & ")")
            Next
            Return Res.ToString
        End Function

        ''' <summary>
        ''' Rotates the list in place so the first occurrence of Location comes first while keeping
        ''' the cyclic order; [a, b, c, d] rotated at c becomes [c, d, a, b]. Returns False and
        ''' leaves the list as it was when Location is absent.
        ''' </summary>
        Private Function RotateToBeginning(Locations As List(Of Guid), Location As Guid) As Boolean
            Dim LocInd As Integer = Locations.IndexOf(Location)
            If LocInd < 0 Then
                Return False
            Else
                Dim TempList As New List(Of Guid)
                TempList.AddRange(Locations.GetRange(LocInd, Locations.Count - LocInd))
                TempList.AddRange(Locations.GetRange(0, LocInd))
                Locations.Clear()
                Locations.AddRange(TempList)
                Return True
            End If
        End Function
#End Region

        ''' <summary>
        ''' Position, within the segment's T-sorted locations, of the first location having a record
        ''' with the GUID; -1 when none does.
        ''' </summary>
        Private Function FindLocationIndex(Segment As Arrow, GUIDWHLocation As Guid) As Integer
            For I As Integer = 0 To Segment.Locations.Count - 1
                For Each R In Segment.Locations(I).Records
                    If R.GUIDWHLocation.Equals(GUIDWHLocation) Then Return I
                Next
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Holds the lowest-scoring tour seen and its score. Length starts at Single.MaxValue so
        ''' the first candidate always wins, and the strict comparison keeps the earlier tour on
        ''' ties.
        ''' </summary>
        Public Class BestConfig
            Public Config As List(Of Arrow.Config)
            Public Length As Single = Single.MaxValue
            Public Sub CheckBest(Config As List(Of Arrow.Config), Length As Single)
                If Length < Me.Length Then
                    ' Stores the result of CloneElements rather than the caller's list.
                    Me.Config = Config.CloneElements
                    Me.Length = Length
                End If
            End Sub
            Public Sub CheckBest(Value As BestConfig)
                CheckBest(Value.Config, Value.Length)
            End Sub
            Public Sub Clear()
                Config = Nothing
                Length = Single.MaxValue
            End Sub
        End Class

        ''' <summary>
        ''' Shared entry point: orders Locations along a short round trip through the layout and
        ''' returns the GUIDs. The first FixedCount entries are treated as fixed, and FixedCount
        ''' must not exceed Locations.Count. Length and LengthUnit receive the scaled tour length
        ''' and its unit.
        ''' </summary>
        Public Shared Function Sort(Layout As WarehouseLayout, Locations As List(Of Guid), FixedCount As Integer, ByRef Length As Decimal, ByRef LengthUnit As String) As List(Of Guid)
            Dim WHLayoutCalc As New WarehouseLayoutCalculator(Layout, Locations)
            Dim Result As List(Of Guid) = WHLayoutCalc.SortInternal(Locations, FixedCount, Length, LengthUnit)
            Dim Added As New Dictionary(Of Guid, Boolean)
            Dim Missing As New List(Of Guid)
            ' Marks a GUID as placed and returns True only the first time it is seen.
            Dim AddIfNew = Function(GUIDWHLocation As Guid?) As Boolean
                               If Not Added.ContainsKey(GUIDWHLocation.Value) Then
                                   Added.Add(GUIDWHLocation.Value, True)
                                   Return True
                               Else
                                   Return False
                               End If
                           End Function
            Dim InsertIndex As Integer
            ' Marks everything SortInternal placed; repeats already in Result are not removed.
            For Each SortedLocation In Result
                AddIfNew(SortedLocation)
            Next
            ' A fixed GUID that SortInternal did not place is inserted at its own index, so fixed
            ' entries missing from the route keep their input position.
            For I As Integer = 0 To FixedCount - 1
                Dim FixedLocation As Guid = Locations(I)
                If AddIfNew(FixedLocation) Then Result.Insert(I, FixedLocation)
            Next
            ' Remaining GUIDs not placed by SortInternal, such as those without a segment, are
            ' collected to be put at the ends of the result.
            For I As Integer = FixedCount To Locations.Count - 1
                Dim OtherLocation As Guid = Locations(I)
                If AddIfNew(OtherLocation) Then Missing.Add(OtherLocation)
            Next
            ' Orders by the layout record's own comparison; GUIDs with no record sort before those
            ' with one.
            Missing.Sort(Function(X As Guid, Y As Guid) As Integer
                             Dim RecordX As WarehouseLayout.WHLocationRecord = Layout.GetLocationRecord(X)
                             Dim RecordY As WarehouseLayout.WHLocationRecord = Layout.GetLocationRecord(Y)
                             If RecordX Is Nothing Then
                                 Return If(RecordY Is Nothing, 0, -1)
                             ElseIf RecordY Is Nothing Then
                                 Return 1
                             Else
                                 Return RecordX.CompareTo(RecordY)
                             End If
                         End Function)
            InsertIndex = 0
            For Each MissingLocation In Missing
                ' Internal locations go to the front in their sorted order, the rest to the end.
                If WarehouseLayout.IsInternal(MissingLocation) Then
                    Result.Insert(InsertIndex, MissingLocation)
                    InsertIndex += 1
                Else
                    Result.Add(MissingLocation)
                End If
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Travel cost from where the first segment is left to where the next is entered, taking
        ''' each one's direction into account.
        ''' </summary>
        Private Function GetDistanceBetweenArrows(FromCfg As Arrow.Config, ToCfg As Arrow.Config) As Single
            Return EdgeDistancesSanitized(FromCfg.EndVertex, ToCfg.BeginVertex)
        End Function

        ''' <summary>
        ''' Cheapest transition when the next segment is two-way and may be entered from either end;
        ''' ToCfg is flipped and restored, so its direction is unchanged on return.
        ''' </summary>
        Private Function GetDistanceBetweenArrowsBothWays(FromCfg As Arrow.Config, ToCfg As Arrow.Config) As Single
            Dim D As Single = GetDistanceBetweenArrows(FromCfg, ToCfg)
            If ToCfg.Arrow.TwoWay Then
                ToCfg.FlipDirection()
                D = Math.Min(D, GetDistanceBetweenArrows(FromCfg, ToCfg))
                ToCfg.FlipDirection()
            End If
            Return D
        End Function

        ''' <summary>
        ''' Walking distance from the last location of one segment to the first location of the
        ''' next: the tail after the locations, the transition, and the head before them.
        ''' </summary>
        Private Function GetDistanceBetweenLocations(FromCfg As Arrow.Config, ToCfg As Arrow.Config) As Single
            GetDistanceBetweenLocations = 0
            GetDistanceBetweenLocations += FromCfg.DistanceAfterLocations
            GetDistanceBetweenLocations += GetDistanceBetweenArrows(FromCfg, ToCfg)
            GetDistanceBetweenLocations += ToCfg.DistanceBeforeLocations
        End Function

        ''' <summary>
        ''' Length of the closed tour: every segment's full length plus the transition to the next,
        ''' wrapping from the last to the first. Two segments of 4 and 6 with transitions 3 and 5
        ''' give 18. A tour of zero or one segment returns 0.
        ''' </summary>
        Private Function GetPathLength(Cfg As List(Of Arrow.Config)) As Single
            GetPathLength = 0
            If Cfg Is Nothing OrElse Cfg.Count <= 1 Then Return 0
            Dim Curr = Cfg(0)
            For I As Integer = 0 To Cfg.Count - 1
                Dim Nxt = Cfg((I + 1) Mod Cfg.Count)
                GetPathLength += Curr.Arrow.Length
                GetPathLength += GetDistanceBetweenArrows(Curr, Nxt)
                Curr = Nxt
            Next
        End Function

        ''' <summary>
        ''' Transition cost only, including the wrap back to the first segment; for the example
        ''' above it is 8. Segment lengths do not depend on order or direction, so this ranks tours
        ''' the same way as GetPathLength and is the score used for selection.
        ''' </summary>
        Private Function GetPathExcess(Cfg As List(Of Arrow.Config)) As Single
            GetPathExcess = 0
            If Cfg Is Nothing OrElse Cfg.Count <= 1 Then Return 0
            For I As Integer = 0 To Cfg.Count - 2
                GetPathExcess += GetDistanceBetweenArrows(Cfg(I), Cfg(I + 1))
            Next
            GetPathExcess += GetDistanceBetweenArrows(Cfg(Cfg.Count - 1), Cfg(0))
        End Function

        ''' <summary>
        ''' For a two-way NextCfg, keeps whichever direction gives the cheaper transition from Prev
        ''' and returns True only when it was flipped. Ties and one-way segments leave the direction
        ''' unchanged.
        ''' </summary>
        Private Function SetNextDirection(Prev As Arrow.Config, NextCfg As Arrow.Config) As Boolean
            If NextCfg.Arrow.TwoWay Then
                NextCfg.FlipDirection()
                Dim D1 As Single = GetDistanceBetweenArrows(Prev, NextCfg)
                NextCfg.FlipDirection()
                Dim D2 As Single = GetDistanceBetweenArrows(Prev, NextCfg)
                If D1 < D2 Then
                    NextCfg.FlipDirection()
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Starts forward and then orients against Prev.
        ''' </summary>
        Private Function GetNext(Prev As Arrow.Config, NextArrow As Arrow) As Arrow.Config
            GetNext = New Arrow.Config(NextArrow, False)
            SetNextDirection(Prev, GetNext)
        End Function

        ''' <summary>
        ''' Orients each config against its predecessor from left to right; the first config keeps
        ''' its direction.
        ''' </summary>
        Private Sub GreedyFlip(Cfg As List(Of Arrow.Config))
            For I As Integer = 1 To Cfg.Count - 1
                SetNextDirection(Cfg(I - 1), Cfg(I))
            Next
        End Sub

        ''' <summary>
        ''' Reorients StartIndex through EndIndex, then keeps going past EndIndex while the last
        ''' step flipped, because a flip changes where the next segment is reached from. StartIndex
        ''' must be at least 1.
        ''' </summary>
        Private Sub GreedyFlip(Cfg As List(Of Arrow.Config), StartIndex As Integer, EndIndex As Integer)
            Dim Flipped As Boolean = False
            Dim I As Integer = StartIndex
            While I <= EndIndex
                Flipped = SetNextDirection(Cfg(I - 1), Cfg(I))
                I += 1
            End While
            While Flipped AndAlso I < Cfg.Count
                Flipped = SetNextDirection(Cfg(I - 1), Cfg(I))
                I += 1
            End While
        End Sub


        ''' <summary>
        ''' Same rule as BestConfig.CheckBest but scored by GetPathExcess; returns True when the
        ''' tour became the new best.
        ''' </summary>
        Private Function CheckBest(Best As BestConfig, Cfg As List(Of Arrow.Config)) As Boolean
            Dim Len As Single = GetPathExcess(Cfg)
            If Len < Best.Length Then
                Best.Config = Cfg.CloneElements
                Best.Length = Len
                Return True
            End If
            Return False
        End Function

        Private Sub Swap(Cfg As List(Of Arrow.Config), ConfigIndex1 As Integer, ConfigIndex2 As Integer)
            Dim Temp = Cfg(ConfigIndex1)
            Cfg(ConfigIndex1) = Cfg(ConfigIndex2)
            Cfg(ConfigIndex2) = Temp
        End Sub

        ''' <summary>
        ''' Builds forward configs in the order given by the index array, then orients them
        ''' greedily.
        ''' </summary>
        Private Function IndexArrayToConfigList(Arrows As List(Of Arrow), Indices() As Integer) As List(Of Arrow.Config)
            IndexArrayToConfigList = New List(Of Arrow.Config)
            For I As Integer = 0 To Indices.Count - 1
                IndexArrayToConfigList.Add(New Arrow.Config(Arrows(Indices(I)), False))
            Next
            GreedyFlip(IndexArrayToConfigList)
        End Function

        Private Function ArrowWeights(Arrows As List(Of Arrow)) As Single(,)
            Dim Weights As Single(,) = New Single(Arrows.Count - 1, Arrows.Count - 1) {}
            For I As Integer = 0 To Arrows.Count - 1
                For J As Integer = 0 To Arrows.Count - 1
                    Weights(I, J) = EdgeDistancesSanitized(Arrows(I).EndVertex, Arrows(J).BeginVertex)
                Next
            Next
            Return Weights
        End Function

#Region "Traveling Salesman Heuristics"
        ''' <summary>
        ''' Runs the AntColony optimiser over the segments, starting from InitialPath or, when that
        ''' is Nothing, from its assignment-problem initialisation. Steps repeat up to 1000 times or
        ''' until Milliseconds have passed, and the temperature falls linearly to 0 over that time:
        ''' with StartTemperature 0.1 and 300 ms it is 0.05 after 150 ms. The final tour is offered
        ''' to Best and the return value tells whether it won.
        ''' </summary>
        Private Function AntColony(Best As BestConfig, Arrows As List(Of Arrow), Root As List(Of Guid), InitialPath As List(Of Arrow.Config),
                                   Optional Milliseconds As Integer = -1, Optional WithSA As Boolean = False, Optional StartTemperature As Single = 0.1) As Boolean
            ' Nothing converts to False for the Boolean result.
            If Arrows.Count = 0 Then Return Nothing
            Dim AC As New AntColony(Arrows, EdgeDistancesSanitized, 10, InitialPath)
            AC.SetRoot(Root)
            If InitialPath Is Nothing Then
                AC.InitializeFromAssignmentProblem(0)
            End If
            Dim SW As Stopwatch = Nothing
            If Milliseconds >= 0 Then
                SW = New Stopwatch
                SW.Start()
            End If
            For A As Integer = 1 To 1000
                Dim Temperature As Single = StartTemperature * Math.Max(Milliseconds - SW.ElapsedMilliseconds, 0) / Milliseconds
                AC.MoveStep(WithSA, Temperature)
                If Milliseconds < 0 OrElse SW.ElapsedMilliseconds > Milliseconds Then Exit For
            Next
            If Milliseconds >= 0 Then SW.Stop()
            Dim Cfg = AC.Config
            If Cfg IsNot Nothing Then Return CheckBest(Best, Cfg)
            Return False
        End Function

        ''' <summary>
        ''' Collects the segments holding at least one requested location, runs a fixed series of
        ''' tour heuristics over them, keeps the tour with the lowest transition cost, and turns it
        ''' into an ordered GUID list rotated to start at a fixed location.
        ''' </summary>
        Protected Function SortInternal(Locations As List(Of Guid), FixedCount As Integer, ByRef Length As Decimal, ByRef LengthUnit As String) As List(Of Guid)
            Dim Random As New Random
            ' Used as a set of segments carrying requested locations; GUIDs not in m_LocationIndex
            ' are skipped here.
            Dim ArrowHas As New Dictionary(Of Arrow, Boolean)
            Dim AddLocation As New Action(Of Guid)(
                Sub(GUIDWHLocation As Guid)
                    If m_LocationIndex.ContainsKey(GUIDWHLocation) Then
                        Dim LocInd As Integer = m_LocationIndex(GUIDWHLocation)
                        Dim Loc As WHLocation = m_Locations(LocInd)
                        If Loc.Arrow IsNot Nothing Then
                            If Not ArrowHas.ContainsKey(Loc.Arrow) Then
                                ArrowHas.Add(Loc.Arrow, True)
                            End If
                        End If
                    End If
                End Sub)

            For Each Loc As Guid In Locations
                AddLocation(Loc)
            Next

            ' The segment order follows the dictionary's enumeration order.
            Dim RelArrows As New List(Of Arrow)
            For Each Arr In ArrowHas.Keys
                RelArrows.Add(Arr)
            Next

            ' Scratch list filled by the enumeration routine; CheckAlgorithm empties it before
            ' each run.
            Dim Best As New List(Of Arrow.Config)
            Dim BestPath As New BestConfig

            ' Scores a candidate into BestPath, the best of the algorithm currently running.
            Dim AddConfig = Function(Cfg As List(Of Arrow.Config)) CheckBest(BestPath, Cfg)

            Dim InitGreedy As New Action(
                Sub()
                    Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                    Pi.SetRoot(Locations.GetRange(0, FixedCount))
                    Pi.RandomInsertion()
                    AddConfig(Pi.Config)
                End Sub)

            ' Tries every order of the segments with RelArrows(0) held first. Counter is a
            ' mixed-radix number whose digit D picks among the Counter.Count - D segments still
            ' unused, giving (n-1)! orders for n segments; each pick is removed by moving the last
            ' remaining segment into its slot. Every order is oriented greedily and scored.
            ' RelArrows must not be empty.
            Dim EnumerateAll As New Action(
                Sub()
                    Dim Zero As New Arrow.Config(RelArrows(0), False)
                    Dim Arrows As New List(Of Arrow)
                    Dim Counter As New List(Of Integer)
                    For I As Integer = 1 To RelArrows.Count - 1
                        Counter.Add(0)
                    Next
                    Do
                        Arrows.Clear()
                        For I As Integer = 1 To RelArrows.Count - 1
                            Arrows.Add(RelArrows(I))
                        Next
                        Best.Clear()
                        Best.Add(Zero)
                        For I As Integer = 0 To Counter.Count - 1
                            Dim Index As Integer = Counter(I)
                            Best.Add(New Arrow.Config(Arrows(Index), False))
                            Arrows(Index) = Arrows(Arrows.Count - 1)
                            Arrows.RemoveAt(Arrows.Count - 1)
                        Next
                        GreedyFlip(Best)
                        AddConfig(Best)
                        Dim Digit As Integer = Counter.Count - 1
                        Do
                            ' All digits rolled over, so every order has been tried.
                            If Digit < 0 Then Return
                            Counter(Digit) += 1
                            If Counter(Digit) < Counter.Count - Digit Then Exit Do
                            Counter(Digit) = 0
                            Digit -= 1
                        Loop
                    Loop
                End Sub)

            ' Resets BestPath so each algorithm is scored on its own.
            Dim CheckAlgorithm As New Action(Of Action)(
                Sub(Algorithm As Action)
                    BestPath.Clear()
                    If Best Is Nothing Then Best = New List(Of Arrow.Config) Else Best.Clear()
                    Algorithm()
                End Sub)


            Dim Insert As New Action(
                Sub()
                    Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                    Pi.SetRoot(Locations.GetRange(0, FixedCount))
                    Pi.InsertFurthest()
                    AddConfig(Pi.Config)
                End Sub)
            Dim Insert3OPT As New Action(
                Sub()
                    Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                    Pi.SetRoot(Locations.GetRange(0, FixedCount))
                    Pi.InsertFurthest()
                    Pi.ThreeOpt(True, True)
                    AddConfig(Pi.Config)
                End Sub)

            ' Best tour and score across all algorithms run so far.
            Dim BestConfigLength As Single = Single.MaxValue
            Dim BestConfig As List(Of Arrow.Config) = Nothing
            ' Runs one algorithm and copies its best into BestConfig only if it strictly beats
            ' every earlier one; an algorithm that offered nothing leaves BestPath.Length at
            ' Single.MaxValue and changes nothing.
            Dim ComputeAndCheck = Sub(Description As String, Algorithm As Action)
                                      Dim SW = New Stopwatch
                                      SW.Start()
                                      CheckAlgorithm(Algorithm)
                                      SW.Stop()
                                      If BestPath.Length < BestConfigLength Then
                                          BestConfig = BestPath.Config.CloneElements
                                          BestConfigLength = BestPath.Length
                                      End If
                                  End Sub
            ' Each heuristic builds a fresh ArcGraph over the same segments and distance matrix,
            ' with the first FixedCount GUIDs passed as its root.
            ComputeAndCheck("Nearest neighbor",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.NearestNeighbor()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Greedy",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.GreedyInsertion()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Insert furthest", Insert)
            ComputeAndCheck("Furthest best",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.FurthestBestInsertion()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Experimental insertion",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.ExperimentalInsertion()
                                AddConfig(Pi.Config)
                            End Sub)

            ComputeAndCheck("Experimental insertion and 2-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.ExperimentalInsertion()
                                Pi.TwoOpt()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Greedy and 2-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.GreedyInsertion()
                                Pi.TwoOpt()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Insert furthest and 2-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.InsertFurthest()
                                Pi.TwoOpt()
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Insert furthest and 3-opt", Insert3OPT)
            ComputeAndCheck("Experimental insertion and 3-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.ExperimentalInsertion()
                                Pi.ThreeOpt(True, True)
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Greedy and 3-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.GreedyInsertion()
                                Pi.ThreeOpt(True, True)
                                AddConfig(Pi.Config)
                            End Sub)
            ComputeAndCheck("Furthest best and 3-opt",
                            Sub()
                                Dim Pi As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                Pi.SetRoot(Locations.GetRange(0, FixedCount))
                                Pi.FurthestBestInsertion()
                                Pi.ThreeOpt(True, True)
                                AddConfig(Pi.Config)
                            End Sub)

            ComputeAndCheck("Best solution, 3-opt, and k-opt kick",
                            Sub()
                                ' With two or fewer segments, a greedily oriented list in
                                ' collection order is scored directly.
                                If RelArrows.Count <= 2 Then
                                    Dim Temp As New List(Of Arrow.Config)
                                    For I As Integer = 0 To RelArrows.Count - 1
                                        Temp.Add(New Arrow.Config(RelArrows(I), False))
                                    Next
                                    GreedyFlip(Temp)
                                    AddConfig(Temp)
                                    Exit Sub
                                End If
                                Dim B As New ArcGraph(RelArrows, EdgeDistancesSanitized)
                                B.SetRoot(Locations.GetRange(0, FixedCount))
                                Dim SW As Stopwatch = Nothing
                                Dim HasTimeLimit As Boolean = True
                                SW = New Stopwatch
                                SW.Start()
                                ' Seeds this run with the overall best so the kicks start from it.
                                AddConfig(BestConfig)
                                ' Each pass reloads the current best, perturbs it with
                                ' KOptKick(4), repairs it with 3-opt and reorientation, and scores
                                ' the result; it stops after 1000 passes or once about 50 ms have
                                ' passed.
                                For I As Integer = 1 To 1000
                                    B.SetBestTour(BestPath.Config)
                                    B.KOptKick(4)
                                    B.ThreeOpt(True, True)
                                    B.NotSoGreedyFlip()
                                    AddConfig(B.Config)
                                    If SW.ElapsedMilliseconds > 50 Then Exit For
                                Next
                                Dim RunOnce As Boolean = HasTimeLimit
                                SW.Stop()
                            End Sub)

            ' Seeds with the overall best and lets the ant colony refine a copy of it for 300 ms
            ' without annealing.
            ComputeAndCheck("Take the best so far, ant colony, and 3-opt",
                            Sub()
                                AddConfig(BestConfig)
                                AntColony(BestPath, RelArrows, Locations.GetRange(0, FixedCount), BestPath.Config.CloneElements, 300, False, 0.1)
                            End Sub)

            ' The answer is the best across all algorithms, not just the last one run.
            BestPath.Config = BestConfig

            ' Reported length is the full closed-tour length, segment lengths included, multiplied
            ' by the layout scale.
            Length = CDec(GetPathLength(BestPath.Config) * Convert.ToSingle(m_Layout.ScaleValue))
            LengthUnit = m_Layout.ScaleUnit

            ' Only membership of this map is used when expanding segments into GUIDs.
            Dim LocationIndicesSource As Dictionary(Of Guid, Integer) = Locations.ToIndex
            Dim LocationResult As List(Of Guid) = ToGUIDWHLocationList(BestPath.Config, LocationIndicesSource)
            ' The first fixed GUID found in the result becomes its first entry; if none is present
            ' the order is left as built.
            For I As Integer = 0 To FixedCount - 1
                If RotateToBeginning(LocationResult, Locations(I)) Then
                    Exit For
                End If
            Next
            Return LocationResult
        End Function

        ''' <summary>
        ''' Text dump of a tour: each segment's coordinates in travel direction, the transition to
        ''' the next, and the closed-tour total.
        ''' </summary>
        Private Function ConfigToString(Config As List(Of Arrow.Config)) As String
            Dim Res As New Text.StringBuilder
            For I As Integer = 0 To Config.Count - 1
                Dim A As Arrow.Config = Config(I)
                Dim P As PointF = m_Points(A.BeginArrowPoint)
                Dim P2 As PointF = m_Points(A.EndArrowPoint)
                Res.AppendLine("(" & P.X & ", " & P.Y & ") -> (" & P2.X & ", " & P2.Y & ")")
                Dim AA As Arrow.Config = Config((I + 1) Mod Config.Count)
                Res.AppendLine(GetDistanceBetweenArrows(A, AA))
            Next
            Res.AppendLine("Total: " & GetPathLength(Config))
            Return Res.ToString
        End Function

        ''' <summary>
        ''' Expands a tour into GUIDs by listing each segment's locations in T order, reversed for
        ''' reversed segments, keeping only GUIDs in LocationHash.
        ''' </summary>
        Private Function ToGUIDWHLocationListSequential(Configs As List(Of Arrow.Config), LocationHash As Dictionary(Of Guid, Boolean)) As List(Of Guid)
            Dim Result As New List(Of Guid)
            For Each C In Configs
                If C.Reverse Then
                    For I As Integer = C.Arrow.Locations.Count - 1 To 0 Step -1
                        For Each R In C.Arrow.Locations(I).Records
                            Dim GUIDWHLocation = R.GUIDWHLocation
                            If LocationHash.ContainsKey(GUIDWHLocation) Then
                                Result.Add(GUIDWHLocation)
                            End If
                        Next
                    Next
                Else
                    For I As Integer = 0 To C.Arrow.Locations.Count - 1
                        For Each R In C.Arrow.Locations(I).Records
                            Dim GUIDWHLocation = R.GUIDWHLocation
                            If LocationHash.ContainsKey(GUIDWHLocation) Then
                                Result.Add(GUIDWHLocation)
                            End If
                        Next
                    Next
                End If
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Expands a tour into GUIDs, ordering the requested stops on each segment by a small route
        ''' search instead of plain T order. Returns an empty list for a Nothing tour.
        ''' </summary>
        Private Function ToGUIDWHLocationList(Configs As List(Of Arrow.Config), LocationHash As Dictionary(Of Guid, Integer)) As List(Of Guid)
            Dim Locations As PointGraph.Location = Nothing
            Dim LocationsWithVertices As PointGraph.Location = Nothing
            Dim LocationsWithVerticesList As New List(Of PointGraph.Location)
            Dim Result As New List(Of Guid)
            If Configs Is Nothing Then Return Result
            For C As Integer = 0 To Configs.Count - 1
                Dim CConfig As Arrow.Config = Configs(C)
                LocationsWithVerticesList.Clear()
                Dim BeginPoint = m_Points(CConfig.BeginArrowPoint)
                Dim EndPoint = m_Points(CConfig.EndArrowPoint)
                ' Node 0 is the segment's entry point and node 1 its exit point in travel
                ' direction; both carry a Nothing tag.
                Locations = New PointGraph.Location(BeginPoint, Nothing)
                LocationsWithVertices = New PointGraph.Location(EndPoint, Nothing)
                LocationsWithVerticesList.Add(Locations)
                LocationsWithVerticesList.Add(LocationsWithVertices)
                If CConfig.Reverse Then
                    ' A stop is added once when any of its records is requested, tagged with its
                    ' WHLocation, in travel order.
                    For I As Integer = CConfig.Arrow.Locations.Count - 1 To 0 Step -1
                        Dim CurrentLocation = CConfig.Arrow.Locations(I)
                        For Each R In CurrentLocation.Records
                            Dim GUIDWHLocation = R.GUIDWHLocation
                            If LocationHash.ContainsKey(GUIDWHLocation) Then
                                LocationsWithVerticesList.Add(New PointGraph.Location(m_Points(CurrentLocation.Location), CurrentLocation))
                                Exit For
                            End If
                        Next
                    Next
                Else
                    For I As Integer = 0 To CConfig.Arrow.Locations.Count - 1
                        Dim CurrentLocation = CConfig.Arrow.Locations(I)
                        For Each R In CurrentLocation.Records
                            Dim GUIDWHLocation = R.GUIDWHLocation
                            If LocationHash.ContainsKey(GUIDWHLocation) Then
                                LocationsWithVerticesList.Add(New PointGraph.Location(m_Points(CurrentLocation.Location), CurrentLocation))
                                Exit For
                            End If
                        Next
                    Next
                End If
                Dim G As New PointGraph(LocationsWithVerticesList)
                ' Route.GeneralAlgorithm produces a node order over this graph, and Route.ThreeOpt
                ' is then called on it with bounds 1 and UBound(TSPResult) - 1.
                Dim TSPResult() As Integer = Route.GeneralAlgorithm(G, True, 0, AddressOf Route.NoHeuristic, 1)
                TSPResult = Route.ThreeOpt(G, TSPResult, 1, UBound(TSPResult) - 1)
                ' The first and last entries are skipped; every entry between is read through its
                ' Tag as a WHLocation.
                For I As Integer = 1 To UBound(TSPResult) - 1
                    Dim CurrentLocation = DirectCast(G(TSPResult(I)).Tag, WHLocation)
                    ' A stop holding several requested records emits each of them, in record
                    ' order.
                    For Each Record In CurrentLocation.Records
                        If LocationHash.ContainsKey(Record.GUIDWHLocation) Then
                            Result.Add(Record.GUIDWHLocation)
                        End If
                    Next
                Next
            Next
            Return Result
        End Function
#End Region
    End Class
End Namespace
