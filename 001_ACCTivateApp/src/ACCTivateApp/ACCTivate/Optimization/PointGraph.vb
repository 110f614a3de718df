Namespace ACCTivateApp.ACCTivate.Optimization
    ''' <summary>
    ''' Points in the plane, with every pair joined by straight-line distance, so Weight and
    ''' Distance agree.
    ''' </summary>
    Public Class PointGraph
        Implements IGraph

        ''' <summary>
        ''' Pairs a plane point with a caller-supplied Tag; the graph only ever reads Point.
        ''' </summary>
        Public Class Location
            Public Point As PointF
            Public Tag

            Public Sub New(ByVal Point As PointF, ByVal Tag As Object)
                Me.Point = Point
                Me.Tag = Tag
            End Sub
        End Class

        Private m_Locations As List(Of Location)
        ''' <summary>
        ''' One neighbour array per vertex, filled lazily by Edges; m_EdgesCalced records which
        ''' slots are filled, since an unfilled slot is Nothing.
        ''' </summary>
        Private m_Edges()() As Integer
        Private m_EdgesCalced() As Boolean

        ''' <summary>
        ''' The list is kept by reference and the edge cache is sized here, so locations must not be
        ''' added or removed afterwards.
        ''' </summary>
        Public Sub New(ByVal Locations As List(Of Location))
            m_Locations = Locations
            ' ReDim to Count - 1 gives exactly one slot per location, and zero slots for an empty
            ' list.
            ReDim m_Edges(m_Locations.Count - 1)
            ReDim m_EdgesCalced(m_Locations.Count - 1)
        End Sub

        Public ReadOnly Property VertexCount() As Integer Implements IGraph.VertexCount
            Get
                Return m_Locations.Count
            End Get
        End Property

        Default Public ReadOnly Property Locations(ByVal Index As Integer) As Location
            Get
                Return m_Locations(Index)
            End Get
        End Property

        Public Function Weight(ByVal I As Integer, ByVal J As Integer) As Single Implements IGraph.Weight
            Return WarehouseLayoutObjectExtensions.DistanceTo(m_Locations(I).Point, m_Locations(J).Point)
        End Function

        Public Function Distance(ByVal I As Integer, ByVal J As Integer) As Single Implements IGraph.Distance
            Return WarehouseLayoutObjectExtensions.DistanceTo(m_Locations(I).Point, m_Locations(J).Point)
        End Function

        Public Function Edges(ByVal I As Integer) As Integer() Implements IGraph.Edges
            ' Each vertex's list is built once and the cached array is returned on every later
            ' call.
            If Not m_EdgesCalced(I) Then
                Dim L As New List(Of Integer)
                For J = 0 To m_Locations.Count - 1
                    Dim D = Distance(I, J)
                    If D >= 0 AndAlso D < Single.MaxValue Then L.Add(J)
                Next
                ' Orders neighbours nearest first, recomputing distances for each comparison. For
                ' distances I=0, A=5, B=3 the order is I, B, A; ties may come out in any order.
                L.Sort(Function(X, Y) Distance(I, X).CompareTo(Distance(I, Y)))
                m_Edges(I) = L.ToArray()
                m_EdgesCalced(I) = True
            End If
            Return m_Edges(I)
        End Function

        Public Function EdgesSortedByDistance(ByVal I As Integer) As Integer() Implements IGraph.EdgesSortedByDistance
            ' Returns the same cached array instance as Edges.
            Return Edges(I)
        End Function
    End Class
End Namespace
