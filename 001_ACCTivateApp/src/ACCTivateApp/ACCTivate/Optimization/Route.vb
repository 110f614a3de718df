' Builds and improves tours over an IGraph. GeneralAlgorithm grows a tour from a root vertex,
' optionally pinned to an end vertex, by asking a pluggable heuristic which remaining vertex to
' add next. It places that vertex either at the tail or at its cheapest insertion point.
' GreedyHeuristic, FurthestHeuristic and NoHeuristic fill that heuristic slot, and each returns an
' index into the Remaining list rather than a vertex number. GetDistance measures a closed tour,
' and ThreeOpt improves a tour by moving or reversing segments; LinearSolver seeds a 0/1 edge
' matrix from a greedy insertion tour and builds a nearest-neighbour tour from vertex 0.
Namespace ACCTivateApp.ACCTivate.Optimization
Public Class Route

    ' Generalizations of tour finding algorithms for an arbitrary root and termination vertex.
    ' This is based on Rosenkrantz's algorithmic framework
    Public Shared Function GeneralAlgorithm(Graph As IGraph, Insert As Boolean, RootVertex As Integer, _
                                     Heuristic As Func(Of IGraph, List(Of Integer), List(Of Integer), Integer), _
                                     Optional EndVertex As Integer = -1) As Integer()
        ' CurrentTour is the growing tour, Remaining lists the unplaced vertices, and InTour maps
        ' each vertex to its index in Remaining, or to -1 once it is placed.
        Dim CurrentTour As New List(Of Integer)
        Dim Remaining As New List(Of Integer)
        Dim InTour As New List(Of Integer)
        Dim BestTour As New BestTour
        ' The last remaining vertex takes over the removed vertex's index before the removed
        ' vertex is marked -1. This keeps the map right when the removal moves the last element
        ' into the freed slot. The order also means a vertex that is itself last ends at -1.
        Dim RemoveVertex As Action(Of Integer) = Sub(Vertex As Integer)
                                                     Dim Index As Integer = InTour(Vertex)
                                                     InTour(Remaining(Remaining.Count - 1)) = Index
                                                     InTour(Vertex) = -1
                                                     Remaining.QuickRemoveAt(Index)
                                                 End Sub

        'Populate vertices not in the tour.
        For I = 0 To Graph.VertexCount - 1
            ' At the start Remaining(I) = I, so InTour begins as the identity map.
            Remaining.Add(I)
            InTour.Add(I)
        Next

        CurrentTour.Add(RootVertex)
        RemoveVertex(RootVertex)
        ' With an end vertex the tour starts as [Root, End], and End stays last because every
        ' later insertion lands before it.
        If EndVertex >= 0 Then
            CurrentTour.Add(EndVertex)
            RemoveVertex(EndVertex)
        End If

        Do While Remaining.Count > 0
            ' The heuristic returns a position in Remaining, which is turned into a vertex just
            ' below.
            Dim J As Integer = Heuristic(Graph, CurrentTour, Remaining)

            Dim InsertionPoint As Integer            'Place before CurrentTour(InsertionPoint)

            Dim InsertedVertex As Integer = Remaining(J)

            'Determine where to insert the vertex.
            If EndVertex >= 0 Then
                ' The default is to go just before the pinned end vertex, or otherwise to be
                ' appended after the current tail.
                InsertionPoint = CurrentTour.Count - 1
            Else
                InsertionPoint = CurrentTour.Count
            End If


            ' Cheapest insertion scores each slot I, between CurrentTour(I-1) and CurrentTour(I),
            ' by the detour it adds. VB evaluates the For limit once, so changing InsertionPoint
            ' inside the loop does not change the range.
            If Insert Then
                Dim BestWeight As Single = Single.MaxValue
                For I = 1 To InsertionPoint

                    Dim Before As Integer = CurrentTour(I - 1)
                    Dim After As Integer = CurrentTour((I) Mod CurrentTour.Count)

                    ' For example, d(B,v)=3, d(v,A)=4 and d(B,A)=5 cost 2. Ties keep the earliest
                    ' slot, and if no cost is below Single.MaxValue the default point stays.
                    Dim Weight As Single = Graph.Distance(Before, InsertedVertex) + Graph.Distance(InsertedVertex, After) _
                        - Graph.Distance(Before, After)

                    If Weight < BestWeight Then
                        BestWeight = Weight
                        InsertionPoint = I
                    End If

                Next I
            End If

            CurrentTour.Insert(InsertionPoint, InsertedVertex)

            RemoveVertex(InsertedVertex)
        Loop

        Return CurrentTour.ToArray
    End Function

    'Choose the vertex not in the tour that is nearest to the last vertex of the tour.
    Public Shared Function GreedyHeuristic(Graph As IGraph, CurrentTour As List(Of Integer), Remaining As List(Of Integer)) As Integer

        ' Walks the tail vertex's neighbours in EdgesSortedByDistance order and returns the
        ' Remaining index of the first one still unplaced. It returns -1 when the list is Nothing
        ' or holds no unplaced vertex.
        Dim AvailableVertex As Integer = CurrentTour(CurrentTour.Count - 1)

        Dim SortedVertices = Graph.EdgesSortedByDistance(AvailableVertex)
        If SortedVertices IsNot Nothing Then
            For I = 0 To SortedVertices.Count - 1
                Dim J As Integer = SortedVertices(I)
                'If the vertex is not in the tour, choose it.
                Dim K As Integer = Remaining.IndexOf(J)
                If K >= 0 Then Return K
            Next
        End If
        Return -1
    End Function

    Public Shared Function FurthestHeuristic(Graph As IGraph, CurrentTour As List(Of Integer), Remaining As List(Of Integer)) As Integer
        Dim BestWeight As Single = -1
        Dim BestTerminal As Integer = -1

        ' For each remaining vertex, adds up the distances along its edges that lead into the
        ' current tour. The largest sum wins; for example, edges into the tour of 2 and 5 give 7.
        For I = 0 To Remaining.Count - 1
            Dim U As Integer = Remaining(I)
            Dim Edges As Integer() = Graph.Edges(U)
            Dim Weight As Single = 0

            If Edges IsNot Nothing Then
                For J = 0 To Edges.Count - 1
                    Dim V As Integer = Edges(J)

                    If CurrentTour.Contains(V) Then
                        Weight += Graph.Distance(U, Edges(J))
                    End If
                Next
            End If

            ' The BestWeight < 0 test lets the first candidate win even with a sum of 0. Ties keep
            ' the earlier index, and -1 comes back only when Remaining is empty.
            If BestWeight < 0 OrElse Weight > BestWeight Then
                BestWeight = Weight
                BestTerminal = I
            End If
        Next

        Return BestTerminal
    End Function

    'No heuristic. Use to get an arbitrary tour.
    Public Shared Function NoHeuristic(Graph As IGraph, CurrentTour As List(Of Integer), Remaining As List(Of Integer)) As Integer
        ' Takes the last Remaining entry without looking at any distances.
        Return Remaining.Count - 1
    End Function

    ''' <summary>
    ''' Measures the closed tour, including the edge from the last vertex back to the first. For
    ''' example, 0→1→2→0 with edges 1, 2 and 3 gives 6.
    ''' </summary>
    Public Shared Function GetDistance(Graph As IGraph, Tour As List(Of Integer)) As Single
        If Tour.Count <= 1 Then Return 0
        Dim Length As Single = 0, W As Single = 0
        'Compute length.
        For I = 0 To Tour.Count - 2
            W = Graph.Distance(Tour(I), Tour(I + 1))
            ' Single.MaxValue on any edge is passed straight through as the tour's length instead
            ' of being added to the sum.
            If W = Single.MaxValue Then Return Single.MaxValue
            Length += W
        Next
        W = Graph.Distance(Tour(Tour.Count - 1), Tour(0))
        If W = Single.MaxValue Then Return Single.MaxValue
        Return Length + W
    End Function

    ''' <summary>
    ''' Returns an improved copy and leaves the caller's array unchanged. It tries relocating every
    ''' segment of the range BeginIndex..EndIndex, either as it is or reversed, to every other
    ''' position.
    ''' </summary>
    Public Shared Function ThreeOpt(Graph As IGraph, Tour As Integer(), BeginIndex As Integer, EndIndex As Integer) As Integer()
        ' Temp holds the tour with the moving segment cut out; only its first Count-K entries are
        ' filled and read.
        Dim Temp(UBound(Tour) - 1) As Integer

        'Optimize by choosing a city and moving it.
        Tour = DirectCast(Tour.Clone, Integer())
        ' NewTour is the build buffer, and it trades places with Tour after each accepted move, so
        ' no array is allocated per move.
        Dim NewTour(UBound(Tour)) As Integer
McLinTop:
        ' K is the segment length. The segment Tour(I..I+K-1) runs from V to T, with X before it
        ' and Y after it; Y wraps to Tour(0) through Mod when the segment ends the array.
        For K = 1 To EndIndex - BeginIndex
            For I = BeginIndex To EndIndex - K + 1
                'Move repeatedly deeper into the tour.
                Dim X As Integer = Tour(I - 1)
                Dim V As Integer = Tour(I)

                Dim T As Integer = Tour(I + K - 1)
                Dim Y As Integer = Tour((I + K) Mod Tour.Count)

                For J = BeginIndex To EndIndex - K
                    'Insert the city before Tour[J].
                    'Function to inject city K before point J and after point J-1.
                    Dim J1 As Integer
                    ' J is a position in the tour with the segment removed, and J1/J2 map it back
                    ' to the original indices of the neighbours Z and W. For example, I=3, K=2,
                    ' J=5 gives J1=6 and J2=7. For J=I, Z is X and W is Y, which is the segment's
                    ' own place.
                    If J - 1 >= I Then J1 = J + K - 1 Else J1 = J - 1
                    Dim J2 As Integer
                    If J >= I Then J2 = J + K Else J2 = J

                    Dim Z As Integer = Tour(J1)
                    Dim W As Integer = Tour(J2)
                    ' The plain move swaps edges X-V, T-Y and Z-W for Z-V, T-W and X-Y. It is
                    ' skipped when Z is X, because that would put the segment back where it was.
                    If X <> Z Then
                        If Graph.Distance(X, V) + Graph.Distance(T, Y) + Graph.Distance(Z, W) > _
                                    Graph.Distance(Z, V) + Graph.Distance(T, W) + Graph.Distance(X, Y) Then
                            'X   V  ... T  Y
                            'Z   W
                            Array.Copy(Tour, 0, Temp, 0, I)
                            ' Temp becomes Tour(0..I-1) followed by the part after the segment.
                            ' NewTour is then Temp(0..J-1), the segment, and Temp from J on.
                            Array.Copy(Tour, I + K, Temp, I, UBound(Tour) - I - K + 1)
                            'X Y
                            '     Temp(I-1), Temp(I+1) = 0,..,UBound(Temp)
                            Array.Copy(Temp, 0, NewTour, 0, J)
                            Array.Copy(Tour, I, NewTour, J, K)
                            'X ... V   Y
                            '      Z   W
                            Array.Copy(Temp, J, NewTour, J + K, UBound(NewTour) - J - K + 1)
                            '0                UBound(NewTour)
                            '            J1,  J2 = J1+K-1, J1+K = J2+1 ...
                            Dim Swap As Integer() = NewTour
                            NewTour = Tour
                            Tour = Swap
                            GoTo McLinTop
                        End If
                    End If

                    ' The reversed move links Z-T and V-W instead. It is still tried when Z is X
                    ' and K > 1, because flipping the segment in place changes the tour.
                    If X <> Z OrElse K > 1 Then
                        If Graph.Distance(X, V) + Graph.Distance(T, Y) + Graph.Distance(Z, W) > _
                                   Graph.Distance(Z, T) + Graph.Distance(V, W) + Graph.Distance(X, Y) Then

                            'X   V  ...  T   Y
                            'Z       W       ~
                            Array.Copy(Tour, 0, Temp, 0, I)
                            Array.Copy(Tour, I + K, Temp, I, UBound(Tour) - I - K + 1)
                            'X                ~
                            '     Temp[I-1]; Temp[I] = 0, I+1, ..., UBound(Temp)
                            Array.Copy(Temp, 0, NewTour, 0, J)
                            Dim Swap As Integer()
                            For Index As Integer = 0 To K - 1
                                ' Writes the segment backwards, so Tour(I) lands at NewTour(J+K-1)
                                ' and Tour(I+K-1) lands at NewTour(J).
                                NewTour(J + K - Index - 1) = Tour(I + Index)
                            Next
                            'X    ... V   T   Y
                            '      Z       W    
                            Array.Copy(Temp, J, NewTour, J + K, UBound(NewTour) - J - K + 1)
                            Swap = NewTour
                            NewTour = Tour
                            Tour = Swap
                            GoTo McLinTop
                        End If
                    End If
                Next
            Next
        Next

        Return Tour
    End Function

    ''' <summary>
    ''' Returns whatever LinearSolver.GetSolution builds; constructing the solver first runs a
    ''' greedy insertion tour from vertex 0.
    ''' </summary>
    Public Shared Function LinearAlgorithm(Graph As DirectedGraph) As Integer()
        '
        '  minimize    sum( w(i,j) x(i,j) : i,j in E)
        '    s.t.      sum( x(i,j) : j in N(i) ) = 1        for i in V
        '              sum( x(i,j) : i in N(j) ) = 1        for j in V
        '              0 <= x(i,j)                          for (i,j) in E
        '
        '     create linear solver object with directed graph
        '

        Dim LinearSolver As New LinearSolver(Graph)

        Return LinearSolver.GetSolution

    End Function

    ''' <summary>
    ''' Weights(I,J) holds one coefficient for each directed edge I→J of the graph.
    ''' </summary>
    Public Class LinearSolver
        Public Graph As DirectedGraph
        Public Weights(,) As Single
        Public Sub New(Graph As DirectedGraph)
            Me.Graph = Graph

            ReDim Weights(Graph.VertexCount - 1, Graph.VertexCount - 1)

            'Initialize the matrix.
            For I = 0 To Graph.VertexCount - 1
                For J = 0 To Graph.VertexCount - 1
                    Weights(I, J) = 0
                Next
            Next

            'Initialize weights from the greedy tour.
            Dim GreedyTour() As Integer = Route.GeneralAlgorithm(Graph, True, 0, AddressOf Route.GreedyHeuristic)

            ' Sets a 1 for each consecutive pair in the greedy tour, plus the wrap from its last
            ' vertex back to vertex 0, so each vertex in the tour gets exactly one outgoing 1.
            For I = 0 To GreedyTour.Count - 1
                Dim X As Integer = GreedyTour(I)
                Dim Y As Integer = GreedyTour((I + 1) Mod GreedyTour.Count)
                Weights(X, Y) = 1
            Next

        End Sub

        Public Sub NormalizeWeights()
            For I = 0 To Graph.VertexCount - 1
                NormalizeWeights(I)
            Next
        End Sub

        ''' <summary>
        ''' Scales one row so it sums to 1; for example, a row of 2 and 2 becomes 0.5 and 0.5. An
        ''' all-zero row uses a factor of 1 and stays unchanged.
        ''' </summary>
        Public Sub NormalizeWeights(FromIndex As Integer)
            Dim SumWeights As Single = 0

            For J = 0 To Graph.VertexCount - 1
                SumWeights += Weights(FromIndex, J)
            Next

            Dim NormalizationFactor As Double
            If SumWeights = 0 Then
                NormalizationFactor = 1
            Else
                NormalizationFactor = 1 / SumWeights
            End If

            For I = 0 To Graph.VertexCount - 1
                Weights(FromIndex, I) *= NormalizationFactor
            Next
        End Sub

        'Compute the integrand.
        Public Function ComputeDistance() As Single
            ' Adds Weights(I,J) * Graph.Weight(I,J) over all pairs. With the constructor's 0/1
            ' entries, this is the Weight total over the greedy tour's edges.
            Dim Total As Single = 0

            For I = 0 To Graph.VertexCount - 1
                For J = 0 To Graph.VertexCount - 1
                    Total += Weights(I, J) * Graph.Weight(I, J)
                Next
            Next

            Return Total
        End Function

        ''' <summary>
        ''' Builds a nearest-neighbour tour from vertex 0 by appending the closest unplaced
        ''' neighbour of the last vertex. A graph with 0 vertices gives an empty array and one with
        ''' 1 vertex gives [0]; the closing edge is not added.
        ''' </summary>
        Public Function GetSolution() As Integer()
            'Returns the best solution.

            Dim CurrentTour As New List(Of Integer)
            Dim Remaining As New List(Of Integer)

            If Graph.VertexCount = 0 Then
                Return CurrentTour.ToArray
            Else
                CurrentTour.Add(0)
            End If

            If Graph.VertexCount = 1 Then
                Return CurrentTour.ToArray
            End If

            For I = 1 To Graph.VertexCount - 1
                Remaining.Add(I)
            Next

            Do While Remaining.Count > 0
                Dim Last As Integer = CurrentTour(CurrentTour.Count - 1)
                Dim Sorted() As Integer = Graph.EdgesSortedByDistance(Last)
                Dim Added As Boolean = False

                If Sorted IsNot Nothing Then
                    For I = 0 To Sorted.Count - 1
                        Dim J As Integer = Sorted(I)
                        'If the vertex is not in the tour, append it.
                        Dim K As Integer = Remaining.IndexOf(J)
                        If K >= 0 Then
                            Remaining.QuickRemoveAt(K)
                            CurrentTour.Add(J)
                            Added = True
                            Exit For
                        End If
                    Next
                End If
                ' Throws when the last vertex's sorted neighbour list has no unplaced vertex left,
                ' for example in a sparse graph.
                If Not Added Then
                    Throw New Exception("Got stuck.")
                End If
            Loop

            Return CurrentTour.ToArray
        End Function

    End Class

End Class
End Namespace
