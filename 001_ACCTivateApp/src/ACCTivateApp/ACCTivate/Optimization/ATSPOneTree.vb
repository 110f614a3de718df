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

        ' Negative and Single.MaxValue weights come back without penalties. Otherwise, e.g. W=5
        ' with vertex weights 1 and 2 gives 8.
        If W < 0 OrElse W >= Single.MaxValue Then Return W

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
        Do
            'Build the spanning tree.
            Parent = RunPrim()
            Children = Degree(Parent)

            Dim RootChildren As New List(Of Integer)
            For I = 0 To UBound(Children)
                If Children(I) <> 0 Then
                    RootChildren.Add(I)
                End If
            Next
            If RootChildren.Count = 2 Then Exit Do

        Loop

        Dim Result As New List(Of Integer)
        ' Vertex 0 leads, followed by the tree's vertices mapped back to asymmetric indices.
        Result.Add(0)
        Result.AddRange(ToAsymmetric(SpanningTree.ParentsToList(Parent)))

        Return Result.ToArray
    End Function
End Class
End Namespace
