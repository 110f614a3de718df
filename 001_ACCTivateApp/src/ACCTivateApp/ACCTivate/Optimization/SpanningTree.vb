' Computes a minimum spanning tree with Prim's algorithm as a parent array, then turns that array
' into a preorder list of vertices. ATSPGraph chains the two: Prim's output feeds ParentsToList.
Namespace ACCTivateApp.ACCTivate.Optimization
    Public Class SpanningTree
        ''' <summary>
        ''' Adds the vertex, then recurses into its children in the order they appear in their list.
        ''' A vertex with no children has a Nothing entry.
        ''' </summary>
        Private Shared Sub TraversePreorder(ByVal Result As List(Of Integer), _
                                            ByVal RootVertex As Integer, _
                                            ByVal Children() As List(Of Integer))
            Result.Add(RootVertex)
            Dim C As List(Of Integer) = Children(RootVertex)
            If C Is Nothing Then Exit Sub
            For Each V In C
                TraversePreorder(Result, V, Children)
            Next
        End Sub

        ''' <summary>
        ''' Returns each vertex's parent in the tree. The root and any vertex not reached from it
        ''' keep -1. Every vertex is queued at the start, the root with 0 and the rest with
        ''' Single.MaxValue. A vertex's priority is the cheapest known edge weight linking it to the
        ''' tree, and it changes only while the vertex is still queued.
        ''' </summary>
        Public Shared Function Prim(ByVal Graph As UndirectedGraphBase, ByVal RootVertex As Integer) As Integer()
            Dim Result(Graph.VertexCount - 1) As Integer
            For I As Integer = 0 To Graph.VertexCount - 1
                Result(I) = -1
            Next

            Dim PQ As New PriorityQueue(Of Single, Integer)
            For I As Integer = 0 To Graph.VertexCount - 1
                PQ.Update(If(I = RootVertex, 0, Single.MaxValue), I)
            Next

            While PQ.Count > 0
                Dim KVP As KeyValuePair(Of Single, Integer) = PQ.RemoveMin()
                Dim U As Integer = KVP.Value
                ' A popped vertex whose key is still Single.MaxValue has no edge to the tree, and
                ' neither do the vertices left behind it, so the loop stops.
                If KVP.Key = Single.MaxValue Then Exit While

                For V As Integer = 0 To Graph.VertexCount - 1
                    Dim W As Single = Graph.Weight(U, V)

                    ' Scans every vertex rather than Graph.Edges, using Weight directly.
                    ' Single.MaxValue means no edge.
                    If W < Single.MaxValue AndAlso _
                       PQ.Contains(V) AndAlso _
                       W < PQ.Priority(V) Then

                        Result(V) = U
                        PQ.Update(W, V)
                    End If
                Next
            End While

            Return Result
        End Function

        ''' <summary>
        ''' Builds child lists from the parent array and walks them from the root. Children are
        ''' appended in increasing vertex order, so siblings are visited lowest index first.
        ''' </summary>
        Public Shared Function ParentsToList(ByVal Parent() As Integer) As Integer()
            Dim RootVertex As Integer = -1
            Dim Children(UBound(Parent)) As List(Of Integer)
            For V = 0 To UBound(Parent)
                Dim P As Integer = Parent(V)
                If P >= 0 Then
                    If Children(P) Is Nothing Then Children(P) = New List(Of Integer)
                    Children(P).Add(V)
                Else
                    ' If more than one vertex has a negative parent, the last one seen (the
                    ' highest index) becomes the root.
                    RootVertex = V
                End If
            Next
            Dim L As New List(Of Integer)
            TraversePreorder(L, RootVertex, Children)
            Return L.ToArray()
        End Function
    End Class
End Namespace
