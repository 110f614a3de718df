Imports ACCTivateApp.ACCTivate.Optimization

''' <summary>Route optimisation: the assignment step that pairs each stop with its cheapest successor.</summary>
<TestFixture>
Public Class RouteOptimizationTests
    <Test>
    Public Sub AssignmentFindsTheCheapestPairing()
        Dim Weights As Single(,) = {{4, 1, 3}, {2, 0, 5}, {3, 2, 2}}
        Dim Results(2) As Integer
        AssignmentProblem.SolveAssignmentProblem(Weights, Results)
        Assert.AreEqual({1, 0, 2}, Results)
        Assert.AreEqual(5.0F, AssignmentProblem.ComputeResultWeight(Weights, Results))
    End Sub

    <Test>
    Public Sub SubtoursFollowTheAssignments()
        Dim Tours = AssignmentProblem.GetSubtoursFromAssignments({1, 0, 3, 2})
        Assert.AreEqual(2, Tours.Count)
        Assert.AreEqual({0, 1, 2, 3}, Tours.SelectMany(Function(T) T).OrderBy(Function(V) V).ToArray())
    End Sub

    ' Source 0 sends 3 into the dead-end chain 2 -> 3 -> 4, all of which has to flow back.
    <Test, Timeout(20000)>
    Public Sub MaximumFlowSendsTheExcessOfADeadEndChainBack()
        Dim Capacities(4, 4) As Single
        Capacities(0, 1) = 1 : Capacities(0, 2) = 3 : Capacities(2, 3) = 2 : Capacities(3, 4) = 1
        Dim Flows(4, 4) As Single
        FlowGraph.CalculateMaximumFlow(5, Function(I, J) Capacities(I, J), 0, 1, Flows)
        Assert.AreEqual(1.0F, Flows(0, 1))
        Assert.AreEqual(0.0F, Flows(0, 2))
    End Sub

    <Test>
    Public Sub SpanningTreeLeavesAnUnreachablePairWithoutParents()
        Dim N = Single.MaxValue
        Dim Graph As New UndirectedGraph(4, {{N, 1, N, N}, {1, N, N, N}, {N, N, N, 1}, {N, N, 1, N}})
        Assert.AreEqual({-1, 0, -1, -1}, SpanningTree.Prim(Graph, 0))
    End Sub

    ' Stop 1 leads cheaply to 2 and 3, so the first spanning tree branches at 1 and is no path:
    ' the vertex weights have to change before the tour 0, 1, 3, 2 (20) turns up.
    <Test, Timeout(20000)>
    Public Sub SubgradientRouteVisitsEachStopOnce()
        Dim Weights As Single(,) = {{0, 9, 9, 1}, {9, 0, 1, 1}, {9, 9, 0, 9}, {9, 9, 1, 0}}
        Assert.AreEqual({0, 1, 3, 2}, New ATSPOneTree(4, Weights).ComputeRouteFromSubgradient())
    End Sub
End Class
