Imports ACCTivateApp.ACCTivate.WarehouseLayoutCalculator

Namespace ACCTivateApp.ACCTivate.Optimization
    ''' <summary>
    ''' Ant colony search over the same tours as ArcGraph: each step, every ant walks from the root
    ''' to the arrows not yet walked, choosing the next by the trail left on that transfer and its
    ''' shortness; the trail then fades and the kept tour lays new trail. Config is the best tour
    ''' found.
    ''' </summary>
    Public Class AntColony
        Inherits ArcGraph

        Private ReadOnly AntCount As Integer
        Private ReadOnly Index As New Dictionary(Of Arrow, Integer)
        Private ReadOnly Trail As Single(,)
        Private Best As List(Of Arrow.Config)
        Private Current As List(Of Arrow.Config)

        Public Sub New(Arrows As List(Of Arrow), Distances As Single(,), AntCount As Integer, InitialPath As List(Of Arrow.Config))
            MyBase.New(Arrows, Distances)
            Me.AntCount = AntCount
            For I As Integer = 0 To Arrows.Count - 1
                Index(Arrows(I)) = I
            Next
            Trail = New Single(Arrows.Count - 1, Arrows.Count - 1) {}
            For I As Integer = 0 To Arrows.Count - 1
                For J As Integer = 0 To Arrows.Count - 1
                    Trail(I, J) = 1
                Next
            Next
            If InitialPath IsNot Nothing Then Keep(InitialPath.CloneElements)
        End Sub

        Public Overrides Sub SetRoot(RootLocations As List(Of Guid))
            MyBase.SetRoot(RootLocations)
            If Best IsNot Nothing Then Tour = Best.CloneElements
        End Sub

        Private Sub Keep(Cfg As List(Of Arrow.Config))
            Best = Cfg : Current = Cfg : Tour = Cfg.CloneElements
        End Sub

        ''' <summary>
        ''' Starts from the assignment of each arrow to its cheapest successor: the root first, then
        ''' the subtours of the assignment one after another beginning with the one holding arrow
        ''' Start, each arrow then turned where that shortens the tour.
        ''' </summary>
        Public Sub InitializeFromAssignmentProblem(Start As Integer)
            Dim N As Integer = Arrows.Count
            Dim Weights As Single(,) = New Single(N - 1, N - 1) {}
            Dim Never As Single = 1
            For I As Integer = 0 To N - 1
                For J As Integer = 0 To N - 1
                    Weights(I, J) = Distances(Arrows(I).EndVertex, Arrows(J).BeginVertex)
                    Never += Weights(I, J)
                Next
            Next
            For I As Integer = 0 To N - 1
                Weights(I, I) = Never
            Next
            Dim Results(N - 1) As Integer
            If N > 1 Then AssignmentProblem.SolveAssignmentProblem(Weights, Results)
            Dim Subtours = AssignmentProblem.GetSubtoursFromAssignments(Results)
            Dim Cfg = Root.CloneElements
            For Each Subtour In Subtours.OrderBy(Function(S) If(S.Contains(Start), 0, 1))
                For Each I In Subtour
                    If Not Cfg.Any(Function(C) C.Arrow Is Arrows(I)) Then Cfg.Add(New Arrow.Config(Arrows(I), False))
                Next
            Next
            FlipAll(Cfg)
            Keep(Cfg)
        End Sub

        Private Function Walk() As List(Of Arrow.Config)
            Dim Cfg = Root.CloneElements
            Dim Rest = Arrows.Where(Function(A) Not Cfg.Any(Function(C) C.Arrow Is A)).ToList()
            If Cfg.Count = 0 Then
                Dim First = Rest(Random.Next(Rest.Count))
                Cfg.Add(New Arrow.Config(First, False))
                Rest.Remove(First)
            End If
            While Rest.Count > 0
                Dim Last = Cfg(Cfg.Count - 1)
                Dim Candidates As New List(Of Arrow.Config)
                Dim Weights As New List(Of Double)
                For Each A In Rest
                    For Each Candidate In If(A.TwoWay, {New Arrow.Config(A, False), New Arrow.Config(A, True)}, {New Arrow.Config(A, False)})
                        Candidates.Add(Candidate)
                        Weights.Add(Trail(Index(Last.Arrow), Index(A)) / (1 + Transfer(Last, Candidate)) ^ 2)
                    Next
                Next
                Dim Pick As Double = Random.NextDouble() * Weights.Sum()
                Dim K As Integer = 0
                While K < Candidates.Count - 1 AndAlso Pick > Weights(K)
                    Pick -= Weights(K)
                    K += 1
                End While
                Cfg.Add(Candidates(K))
                Rest.Remove(Candidates(K).Arrow)
            End While
            FlipAll(Cfg)
            Return Cfg
        End Function

        ''' <summary>
        ''' One round of AntCount ants. The shortest ant replaces the kept tour when shorter; with
        ''' WithSA a longer one may too, the likelier the higher Temperature (a fraction of the best
        ''' length). The best tour found is never lost.
        ''' </summary>
        Public Sub MoveStep(WithSA As Boolean, Temperature As Single)
            If Arrows.Count = 0 Then Return
            If Current Is Nothing Then Keep(Walk())
            Dim StepBest As List(Of Arrow.Config) = Nothing
            For A As Integer = 1 To AntCount
                Dim Cfg = Walk()
                If StepBest Is Nothing OrElse Excess(Cfg) < Excess(StepBest) Then StepBest = Cfg
            Next
            Dim BestLength As Single = Excess(Best), StepLength As Single = Excess(StepBest)
            If StepLength < BestLength Then
                Keep(StepBest)
            ElseIf WithSA AndAlso Temperature > 0 AndAlso Random.NextDouble() < Math.Exp(-(StepLength - Excess(Current)) / (Temperature * Math.Max(BestLength, 1))) Then
                Current = StepBest
            End If
            For I As Integer = 0 To Arrows.Count - 1
                For J As Integer = 0 To Arrows.Count - 1
                    Trail(I, J) *= 0.9F
                Next
            Next
            For I As Integer = 0 To Current.Count - 1
                Trail(Index(Current(I).Arrow), Index(Current((I + 1) Mod Current.Count).Arrow)) += 1
            Next
            Tour = Best.CloneElements
        End Sub
    End Class
End Namespace
