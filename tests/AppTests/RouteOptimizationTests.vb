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
End Class
