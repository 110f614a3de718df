Namespace ACCTivateApp.ACCTivate.Optimization
Public Class ATSPOneTree
    Inherits ATSPGraph
    Protected m_VertexWeights() As Single

    Public Sub New(AsymmetricVertexCount As Integer, AsymmetricWeights(,) As Single)
        MyBase.New(AsymmetricVertexCount, AsymmetricWeights)
        ReDim m_VertexWeights(AsymmetricVertexCount * 2 - 1)
    End Sub


    Public Overrides ReadOnly Property VertexCount As Integer
        Get
            Return MyBase.VertexCount - 2
        End Get
    End Property

    Public Overrides Function Weight(I As Integer, J As Integer) As Single
        Dim W As Single = MyBase.Weight(I + 2, J + 2)

        ' Negative and Single.MaxValue weights come back without penalties, as do all weights
        ' while the base constructor builds the edge lists, before the vertex weights exist.
        ' Otherwise, e.g. W=5 with vertex weights 1 and 2 gives 8.
        If W < 0 OrElse W >= Single.MaxValue OrElse m_VertexWeights Is Nothing Then Return W

        Return W + m_VertexWeights(I + 2) + m_VertexWeights(J + 2)
    End Function


    Private Shared Function Degree(Parent() As Integer) As Integer()
        Dim ChildCount(UBound(Parent)) As Integer

        'Count the number of children.
        For I = 0 To UBound(Parent)
            If Parent(I) >= 0 Then ChildCount(Parent(I)) += 1
        Next

        Return ChildCount
    End Function

    Private Function RunPrim() As Integer()
        Return SpanningTree.Prim(Me, ToSymmetric(0, False))
    End Function

    Function ComputeRouteFromSubgradient() As Integer()

        ' Clears the vertex weights so a previous run does not carry over.
        For I = 0 To UBound(m_VertexWeights)
            m_VertexWeights(I) = 0
        Next

        Dim Parent() As Integer
        Dim Children() As Integer
        Dim Pass As Integer
        Do
            'Build the spanning tree.
            Parent = RunPrim()
            Children = Degree(Parent)

            ' The tree is a path, which vertex 0 closes into a tour, when at most its two ends
            ' have a degree (children plus the parent) other than 2.
            Dim RootChildren As New List(Of Integer)
            For I = 0 To UBound(Children)
                If Children(I) + If(Parent(I) >= 0, 1, 0) <> 2 Then
                    RootChildren.Add(I)
                End If
            Next
            Pass += 1
            If RootChildren.Count <= 2 OrElse Pass = 100 Then Exit Do

            ' Subgradient step: a vertex of degree above 2 gets dearer and a leaf cheaper, so the
            ' next pass builds a different tree. A graph whose trees never form a path stops after
            ' 100 passes with the last tree.
            For I = 0 To UBound(Children)
                m_VertexWeights(I + 2) += Children(I) + If(Parent(I) >= 0, 1, 0) - 2
            Next
        Loop

        Dim Result As New List(Of Integer)
        ' Vertex 0 leads, followed by the tree's vertices mapped back to asymmetric indices. The
        ' tree leaves out vertex 0, so each of its indices is one below the stop's.
        Result.Add(0)
        Result.AddRange(ToAsymmetric(SpanningTree.ParentsToList(Parent)).Select(Function(V) V + 1))

        Return Result.ToArray
    End Function
End Class
End Namespace
