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

    ' CUP and SAUCER share three baskets that lie on three paths of the tree, each below the minimum
    ' support: every rule that holds by hand is given, with its support in baskets (of eight).
    <Test>
    Public Sub AssociationRulesCountASetOverAllItsPaths()
        Dim Tree As New FPGrowthTree(Of String)({"TEA", "CUP", "MUG", "SPOON", "SAUCER"})
        For Each Basket In {"CUP MUG SPOON", "CUP MUG SPOON", "CUP SAUCER", "CUP MUG", "TEA SPOON", "CUP MUG SAUCER", "TEA SAUCER", "TEA CUP SAUCER"}
            Tree.AddTransaction(Basket.Split(" "c))
        Next
        Dim Rules = Tree.GenerateAssociations(100, 0.25, 1, 2, 1, 1, Function(A) A.Lift, Function(A) True, New FPGrowthTree(Of String).ProcessControl)
        CollectionAssert.AreEquivalent({"CUP => MUG 4", "MUG => CUP 4", "CUP => SAUCER 3", "SAUCER => CUP 3", "CUP => SPOON 2", "SPOON => CUP 2",
                                        "MUG => SPOON 2", "SPOON => MUG 2", "TEA => SAUCER 2", "SAUCER => TEA 2", "CUP,MUG => SPOON 2", "CUP,SPOON => MUG 2", "MUG,SPOON => CUP 2"},
                                       Rules.Select(Function(R) String.Join(",", R.Left) & " => " & String.Join(",", R.Right) & " " & R.Support * 8))
    End Sub

    ' CUP lies in 6 of the 8 baskets, MUG in 4, both in 4: leverage is 4/8 - 6/8 * 4/8.
    <Test>
    Public Sub LeverageSubtractsTheProductOfTheSupports()
        Dim Tree As New FPGrowthTree(Of String)({"TEA", "CUP", "MUG", "SPOON", "SAUCER"})
        For Each Basket In {"CUP MUG SPOON", "CUP MUG SPOON", "CUP SAUCER", "CUP MUG", "TEA SPOON", "CUP MUG SAUCER", "TEA SAUCER", "TEA CUP SAUCER"}
            Tree.AddTransaction(Basket.Split(" "c))
        Next
        Dim Rules = Tree.GenerateAssociations(100, 0.25, 1, 1, 1, 1, Function(A) A.Lift, Function(A) True, New FPGrowthTree(Of String).ProcessControl)
        Assert.AreEqual(0.125, Rules.Single(Function(R) R.Left(0) = "CUP" AndAlso R.Right(0) = "MUG").Leverage, 0.000001)
    End Sub
End Class
