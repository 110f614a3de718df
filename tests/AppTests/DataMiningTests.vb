Imports ACCTivateApp.ACCTivate.DataMining

''' <summary>Association rules that the FP-growth tree draws from baskets.</summary>
<TestFixture>
Public Class DataMiningTests
    ' Eight baskets, a minimum support of 0.25, a left side of one or two items and a right side of
    ' one: no rule has an empty right side, nor two items on it.
    <Test>
    Public Sub AssociationRulesKeepTheSizesOfTheirSides()
        Dim Tree As New FPGrowthTree(Of String)({"MUG", "TEA", "CUP", "SPOON"})
        For Each Basket In {"MUG TEA", "MUG TEA CUP", "MUG TEA SPOON", "MUG CUP", "TEA CUP", "TEA SPOON", "MUG TEA CUP", "CUP SPOON"}
            Tree.AddTransaction(Basket.Split(" "c))
        Next
        Dim Rules = Tree.GenerateAssociations(100, 0.25, 1, 2, 1, 1, Function(A) A.Lift, Function(A) True, New FPGrowthTree(Of String).ProcessControl)
        Dim Shown = String.Join(vbLf, Rules.Select(Function(R) String.Join(",", R.Left) & " => " & String.Join(",", R.Right)))
        Assert.IsTrue(Rules.All(Function(R) R.Left.Count >= 1 AndAlso R.Left.Count <= 2 AndAlso R.Right.Count = 1), Shown)
        CollectionAssert.Contains(Rules.Select(Function(R) String.Join(",", R.Left) & " => " & String.Join(",", R.Right)), "MUG,TEA => CUP", Shown)
    End Sub
End Class
