' Builds weighted graphs from a square weight matrix and precomputes an adjacency list, all-pairs
' shortest distances and, per vertex, the reachable vertices ordered by distance. Each concrete
' graph's constructor stores the weights and then calls BuildEdgeList, ComputeDistances and
' BuildEdgesSortedByDistance in that order, because each step reads the result of the one before
' through the overridable accessors. ATSPGraph turns an asymmetric weight matrix into an
' undirected graph with twice as many vertices. Its shared helpers run the spanning-tree or route
' routines on that doubled graph and map the resulting vertices back to the asymmetric indices.
Namespace ACCTivateApp.ACCTivate.Optimization
    ''' <summary>
    ''' Every member throws NotImplementedException, so a subclass must override VertexCount,
    ''' Weight, Distance, Edges and EdgesSortedByDistance before the shared Dijkstra or the
    ''' protected builders can be used on it.
    ''' </summary>
    Public Class GraphBase
        Implements IGraph

        Public Overridable ReadOnly Property VertexCount() As Integer Implements IGraph.VertexCount
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable Function Weight(ByVal I As Integer, ByVal J As Integer) As Single Implements IGraph.Weight
            Throw New NotImplementedException()
        End Function

        Public Overridable Function Distance(ByVal I As Integer, ByVal J As Integer) As Single Implements IGraph.Distance
            Throw New NotImplementedException()
        End Function

        Public Overridable Function Edges(ByVal I As Integer) As Integer() Implements IGraph.Edges
            Throw New NotImplementedException()
        End Function

        Public Overridable Function EdgesSortedByDistance(ByVal I As Integer) As Integer() Implements IGraph.EdgesSortedByDistance
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Fills only row StartVertexIndex of Result. It does not keep a visited set: a vertex is
        ''' pushed again whenever a shorter sum is found, and PQ.Update replaces its earlier queue
        ''' entry. For weights 0→1=2, 1→2=3 and 0→2=10, it pops 0 and sets 1=2 and 2=10, then pops 1
        ''' and lowers 2 to 5, giving row [0,2,5].
        ''' </summary>
        Private Shared Sub Dijkstra(ByVal Graph As IGraph, ByVal StartVertexIndex As Integer, ByVal Result(,) As Single)
            Dim PQ As New PriorityQueue(Of Single, Integer)
            ' The start vertex enters with cost 0, so every sum pushed afterwards is a path length
            ' measured from it.
            PQ.Update(0, StartVertexIndex)
            While PQ.Count > 0
                Dim CurrentVertex As KeyValuePair(Of Single, Integer) = PQ.RemoveMin()
                Dim Edges() As Integer = Graph.Edges(CurrentVertex.Value)
                If Edges IsNot Nothing Then
                    For Each EdgeIndex As Integer In Edges
                        Dim NewSum = Graph.Weight(CurrentVertex.Value, EdgeIndex) + CurrentVertex.Key
                        ' Edges back to the start vertex and self-loops are skipped, so the
                        ' diagonal keeps the 0 set by the public overload. A value is replaced
                        ' only by a strictly smaller sum.
                        If StartVertexIndex <> EdgeIndex AndAlso _
                           CurrentVertex.Value <> EdgeIndex AndAlso _
                           (Result(StartVertexIndex, EdgeIndex) < 0 OrElse NewSum < Result(StartVertexIndex, EdgeIndex)) Then

                            Result(StartVertexIndex, EdgeIndex) = NewSum
                            PQ.Update(NewSum, EdgeIndex)
                        End If
                    Next
                End If
            End While
        End Sub

        Public Shared Function Dijkstra(ByVal Graph As IGraph) As Single(,)
            Dim Result(Graph.VertexCount - 1, Graph.VertexCount - 1) As Single
            For I As Integer = 0 To Graph.VertexCount - 1
                For J As Integer = 0 To Graph.VertexCount - 1
                    ' Off-diagonal entries start at Single.MaxValue, so the first real path to a
                    ' vertex always passes the "NewSum < Result" test in the private overload.
                    Result(I, J) = If(I <> J, Single.MaxValue, 0)
                Next
            Next
            For StartVertexIndex As Integer = 0 To Graph.VertexCount - 1
                Dijkstra(Graph, StartVertexIndex, Result)
            Next
            Return Result
        End Function

        Protected Function BuildEdgeList() As Integer()()
            Dim L As New List(Of Integer)
            Dim Edges(VertexCount - 1)() As Integer
            For I As Integer = 0 To VertexCount - 1
                L.Clear()
                For J As Integer = 0 To VertexCount - 1
                    Dim D As Single = Weight(I, J)
                    If D >= 0 AndAlso D < Single.MaxValue Then L.Add(J)
                Next
                Edges(I) = L.ToArray()
            Next
            Return Edges
        End Function

        Protected Function ComputeDistances() As Single(,)
            Return Dijkstra(Me)
        End Function

        ''' <summary>
        ''' Lists, for each vertex, every vertex with a finite distance, nearest first. It depends
        ''' on Distance, so it must run after ComputeDistances has filled the distance matrix.
        ''' </summary>
        Protected Function BuildEdgesSortedByDistance() As Integer()()
            Dim L As New List(Of Integer)
            Dim Edges(VertexCount - 1)() As Integer
            For I As Integer = 0 To VertexCount - 1
                L.Clear()
                For J As Integer = 0 To VertexCount - 1
                    Dim D As Single = Distance(I, J)
                    If D >= 0 AndAlso D < Single.MaxValue Then L.Add(J)
                Next
                ' The vertex itself has distance 0 and sorts to the front of its own list.
                L.Sort(Function(X, Y) Distance(I, X).CompareTo(Distance(I, Y)))
                Edges(I) = L.ToArray()
            Next
            Return Edges
        End Function
    End Class

    ''' <summary>
    ''' Marker type: SpanningTree.Prim accepts only graphs derived from this class.
    ''' </summary>
    Public Class UndirectedGraphBase
        Inherits GraphBase
    End Class

    ''' <summary>
    ''' Adjacency, distances and sorted edges are computed once in the constructor. The weight array
    ''' is kept by reference, so changing it later leaves those cached results stale.
    ''' </summary>
    Public Class UndirectedGraph
        Inherits UndirectedGraphBase

        Private m_VertexCount As Integer
        Private m_Weights(,) As Single
        Private m_Edges()() As Integer
        Private m_EdgesSortedByDistance()() As Integer
        Private m_Distances(,) As Single

        Public Sub New(ByVal VertexCount As Integer, ByVal Weights(,) As Single)
            m_VertexCount = VertexCount
            m_Weights = Weights
            ' Order matters: Dijkstra reads Edges, which returns m_Edges, and
            ' BuildEdgesSortedByDistance reads Distance, which returns m_Distances.
            m_Edges = BuildEdgeList()
            m_Distances = ComputeDistances()
            m_EdgesSortedByDistance = BuildEdgesSortedByDistance()
        End Sub

        Public Overrides ReadOnly Property VertexCount() As Integer
            Get
                Return m_VertexCount
            End Get
        End Property

        Public Overrides Function Weight(ByVal I As Integer, ByVal J As Integer) As Single
            Return m_Weights(I, J)
        End Function

        Public Overrides Function Distance(ByVal I As Integer, ByVal J As Integer) As Single
            Return m_Distances(I, J)
        End Function

        Public Overrides Function Edges(ByVal I As Integer) As Integer()
            Return m_Edges(I)
        End Function

        Public Overrides Function EdgesSortedByDistance(ByVal I As Integer) As Integer()
            Return m_EdgesSortedByDistance(I)
        End Function
    End Class

    Public Class DirectedGraphBase
        Inherits GraphBase
    End Class

    ''' <summary>
    ''' Same storage and construction order as UndirectedGraph. Distance(I,J) follows edges in the
    ''' I→J direction of the matrix rows.
    ''' </summary>
    Public Class DirectedGraph
        Inherits DirectedGraphBase

        Private m_VertexCount As Integer
        Private m_Weights(,) As Single
        Private m_Edges()() As Integer
        Private m_EdgesSortedByDistance()() As Integer
        Private m_Distances(,) As Single

        Public Sub New(ByVal VertexCount As Integer, ByVal Weights(,) As Single)
            m_VertexCount = VertexCount
            m_Weights = Weights
            m_Edges = BuildEdgeList()
            m_Distances = ComputeDistances()
            m_EdgesSortedByDistance = BuildEdgesSortedByDistance()
        End Sub

        Public Overrides ReadOnly Property VertexCount() As Integer
            Get
                Return m_VertexCount
            End Get
        End Property

        Public Overrides Function Weight(ByVal I As Integer, ByVal J As Integer) As Single
            Return m_Weights(I, J)
        End Function

        Public Overrides Function Distance(ByVal I As Integer, ByVal J As Integer) As Single
            Return m_Distances(I, J)
        End Function

        Public Overrides Function Edges(ByVal I As Integer) As Integer()
            Return m_Edges(I)
        End Function

        Public Overrides Function EdgesSortedByDistance(ByVal I As Integer) As Integer()
            Return m_EdgesSortedByDistance(I)
        End Function
    End Class

    ' Symmetric Asymmetric Graph
    '    Performs calculations on an asymmetric
    '    graph using a symmetric graph. The symmetric
    '    graph has AsymmetricVertexCount x 2 vertices

    Public Class ATSPGraph
        Inherits UndirectedGraphBase

        Protected m_VertexCount As Integer
        Protected m_AsymmetricWeights(,) As Single
        ''' <summary>
        ''' Added to every edge between different asymmetric vertices, so that any such edge costs
        ''' more than the free link joining a vertex's two halves.
        ''' </summary>
        Protected m_WeightOffset As Single
        Protected m_Edges()() As Integer
        Protected m_EdgesSortedByDistance()() As Integer
        Protected m_Distances(,) As Single

        Public Sub New(ByVal AsymmetricVertexCount As Integer, ByVal AsymmetricWeights(,) As Single)
            m_VertexCount = AsymmetricVertexCount * 2
            m_AsymmetricWeights = AsymmetricWeights

            ' The offset is 1.5 times the largest finite, non-negative asymmetric weight. For a
            ' largest weight of 10 it is 15, so an asymmetric edge of 4 becomes 19 in the doubled
            ' graph.
            m_WeightOffset = 0
            For I As Integer = 0 To AsymmetricVertexCount - 1
                For J As Integer = 0 To AsymmetricVertexCount - 1
                    Dim W As Single = AsymmetricWeights(I, J)
                    If W >= 0 AndAlso W < Single.MaxValue Then
                        m_WeightOffset = System.Math.Max(m_WeightOffset, W)
                    End If
                Next
            Next
            m_WeightOffset *= 1.5

            ' m_WeightOffset must be set before this, because BuildEdgeList calls Weight, which
            ' adds the offset.
            m_Edges = BuildEdgeList()
            m_Distances = ComputeDistances()
            m_EdgesSortedByDistance = BuildEdgesSortedByDistance()
        End Sub

        Public Overrides ReadOnly Property VertexCount() As Integer
            Get
                Return m_VertexCount
            End Get
        End Property

        ''' <summary>
        ''' Even vertex 2k is the "From" half of asymmetric vertex k, and odd vertex 2k+1 is its
        ''' "To" half. With max weight 10 and asym(0,1)=4, both Weight(0,3) and Weight(3,0) return
        ''' 4+15=19, which keeps the graph symmetric. Weight(0,1) returns 0.
        ''' </summary>
        Public Overrides Function Weight(ByVal I As Integer, ByVal J As Integer) As Single
            Dim ITo As Boolean = IsTo(I)
            Dim JTo As Boolean = IsTo(J)
            If ITo = JTo Then
                'No weight between two "To" or two "From" vertices
                Return Single.MaxValue
            Else
                Dim ROW As Integer = ToAsymmetric(I)
                Dim COL As Integer = ToAsymmetric(J)
                ' The two halves of one asymmetric vertex are joined at zero cost.
                If ROW = COL Then
                    Return 0.0F
                End If
                Dim Result As Single
                If ITo Then Result = m_AsymmetricWeights(COL, ROW) Else Result = m_AsymmetricWeights(ROW, COL)

                If Result >= 0 AndAlso Result < Single.MaxValue Then
                    Return Result + m_WeightOffset
                Else
                    Return Single.MaxValue
                End If
            End If
        End Function

        Public Overrides Function Distance(ByVal I As Integer, ByVal J As Integer) As Single
            Return m_Distances(I, J)
        End Function

        ''' <summary>
        ''' Vertex Mod 2 is converted to Boolean: odd means True ("To"), even means False ("From").
        ''' </summary>
        Public Shared Function IsTo(ByVal Vertex As Integer) As Boolean
            Return Vertex Mod 2
        End Function

        Public Shared Function ToAsymmetric(ByVal Vertex As Integer) As Integer
            Return Vertex \ 2
        End Function

        ''' <summary>
        ''' Maps symmetric vertices to asymmetric ones, keeping only the first occurrence of each,
        ''' so the two halves of a vertex collapse into one entry in order of first appearance.
        ''' Nothing gives an empty array.
        ''' </summary>
        Public Shared Function ToAsymmetric(ByVal Vertices() As Integer) As Integer()
            Dim L As New List(Of Integer)
            If Vertices IsNot Nothing Then
                Dim D As New Dictionary(Of Integer, Boolean)
                For Each Vertex As Integer In Vertices
                    Dim V = ToAsymmetric(Vertex)
                    If Not D.ContainsKey(V) Then
                        D.Add(V, True)
                        L.Add(V)
                    End If
                Next
            End If
            Return L.ToArray()
        End Function

        ''' <summary>
        ''' Inverse of the single-vertex ToAsymmetric: (k, False) gives 2k and (k, True) gives 2k+1.
        ''' </summary>
        Public Shared Function ToSymmetric(ByVal Vertex As Integer, ByVal IsTo As Boolean) As Integer
            Return Vertex * 2 + If(IsTo, 1, 0)
        End Function

        ''' <summary>
        ''' Runs Prim on the doubled graph starting from the root's "From" half. It lists the tree
        ''' in preorder and collapses that list to asymmetric vertex indices.
        ''' </summary>
        Public Shared Function MinimumSpanAsymmetric(ByVal AsymmetricVertexCount As Integer, _
                                                     ByVal AsymmetricWeights(,) As Single, _
                                                     ByVal AsymmetricRootVertex As Integer) As Integer()
            Return ToAsymmetric( _
                SpanningTree.ParentsToList( _
                    SpanningTree.Prim( _
                        New ATSPGraph(AsymmetricVertexCount, AsymmetricWeights), _
                        ToSymmetric(AsymmetricRootVertex, False))))
        End Function

        ''' <summary>
        ''' Builds the doubled graph and passes it to Route.GeneralAlgorithm with the root's "From"
        ''' half and Route.FurthestHeuristic. The returned symmetric vertices are then collapsed to
        ''' asymmetric indices.
        ''' </summary>
        Public Shared Function InsertFurthest(ByVal AsymmetricVertexCount As Integer, _
                                              ByVal AsymmetricWeights(,) As Single, _
                                              ByVal AsymmetricRootVertex As Integer) As Integer()
            Return ToAsymmetric( _
                Route.GeneralAlgorithm( _
                    New ATSPGraph(AsymmetricVertexCount, AsymmetricWeights), _
                    False, _
                    ToSymmetric(AsymmetricRootVertex, False), _
                    AddressOf Route.FurthestHeuristic, _
                    -1))
        End Function

        ''' <summary>
        ''' Identical to InsertFurthest except that Route.GreedyHeuristic is passed as the
        ''' heuristic.
        ''' </summary>
        Public Shared Function Greedy(ByVal AsymmetricVertexCount As Integer, _
                                      ByVal AsymmetricWeights(,) As Single, _
                                      ByVal AsymmetricRootVertex As Integer) As Integer()
            Return ToAsymmetric( _
                Route.GeneralAlgorithm( _
                    New ATSPGraph(AsymmetricVertexCount, AsymmetricWeights), _
                    False, _
                    ToSymmetric(AsymmetricRootVertex, False), _
                    AddressOf Route.GreedyHeuristic, _
                    -1))
        End Function

        Public Overrides Function Edges(ByVal I As Integer) As Integer()
            Return m_Edges(I)
        End Function

        Public Overrides Function EdgesSortedByDistance(ByVal I As Integer) As Integer()
            Return m_EdgesSortedByDistance(I)
        End Function
    End Class
End Namespace
