Imports ACCTivateApp.ACCTivate.WarehouseLayoutCalculator

Namespace ACCTivateApp.ACCTivate.Optimization
    ''' <summary>
    ''' A closed tour over arrows, each walked in one direction (a one-way arrow only forward). A
    ''' transfer from one arrow to the next costs Distances(end vertex, begin vertex of the next), and
    ''' the tour length compared here is the sum of its transfers, the return to the first included.
    ''' The arrows holding the root locations (SetRoot) stay at the front in root order; the
    ''' heuristics build or improve the rest of Config.
    ''' </summary>
    Public Class ArcGraph
        Protected Arrows As List(Of Arrow)
        Protected Distances As Single(,)
        Protected Root As New List(Of Arrow.Config)
        Protected Tour As New List(Of Arrow.Config)
        Protected Random As New Random

        Public Sub New(Arrows As List(Of Arrow), Distances As Single(,))
            Me.Arrows = Arrows
            Me.Distances = Distances
        End Sub

        Public ReadOnly Property Config As List(Of Arrow.Config)
            Get
                Return Tour
            End Get
        End Property

        ''' <summary>
        ''' The arrows that hold one of the GUIDs, each once, in the order of the GUIDs.
        ''' </summary>
        Public Overridable Sub SetRoot(RootLocations As List(Of Guid))
            Root.Clear()
            For Each GUIDWHLocation In RootLocations
                For Each A In Arrows
                    If Not Root.Any(Function(C) C.Arrow Is A) AndAlso A.Locations.Any(Function(L) L.Records.Any(Function(R) R.GUIDWHLocation.Equals(GUIDWHLocation))) Then
                        Root.Add(New Arrow.Config(A, False))
                    End If
                Next
            Next
            Tour = Root.CloneElements
        End Sub

        Public Sub SetBestTour(Config As List(Of Arrow.Config))
            If Config IsNot Nothing Then Tour = Config.CloneElements
        End Sub

        ''' <summary>
        ''' The first index that a move may change: the root stays, and with no root the first arrow
        ''' stays, as rotating a closed tour does not change it.
        ''' </summary>
        Protected ReadOnly Property FirstFree As Integer
            Get
                Return Math.Max(Root.Count, 1)
            End Get
        End Property

        Protected Function Transfer(FromCfg As Arrow.Config, ToCfg As Arrow.Config) As Single
            Return Distances(FromCfg.EndVertex, ToCfg.BeginVertex)
        End Function

        Protected Function Excess(Cfg As List(Of Arrow.Config)) As Single
            Excess = 0
            For I As Integer = 0 To Cfg.Count - 1
                Excess += Transfer(Cfg(I), Cfg((I + 1) Mod Cfg.Count))
            Next
        End Function

        Private Shared Function Reversed(Cfg As Arrow.Config) As Arrow.Config
            Return New Arrow.Config(Cfg.Arrow, Not Cfg.Reverse)
        End Function

        ''' <summary>
        ''' The added length of placing A, in its better direction, after Tour(Index - 1).
        ''' </summary>
        Private Function CheapestInsertion(A As Arrow, ByRef Index As Integer, ByRef Cfg As Arrow.Config) As Single
            Dim Best As Single = Single.MaxValue
            For Each Candidate In If(A.TwoWay, {New Arrow.Config(A, False), New Arrow.Config(A, True)}, {New Arrow.Config(A, False)})
                If Tour.Count = 0 Then
                    Index = 0 : Cfg = Candidate : Return 0
                End If
                For I As Integer = FirstFree To Tour.Count
                    Dim Prev = Tour(I - 1), Nxt = Tour(I Mod Tour.Count)
                    Dim D As Single = Transfer(Prev, Candidate) + Transfer(Candidate, Nxt) - Transfer(Prev, Nxt)
                    If D < Best Then
                        Best = D : Index = I : Cfg = Candidate
                    End If
                Next
            Next
            Return Best
        End Function

        Private Sub InsertCheapest(A As Arrow)
            Dim Index As Integer, Cfg As Arrow.Config = Nothing
            CheapestInsertion(A, Index, Cfg)
            Tour.Insert(Index, Cfg)
        End Sub

        Private Function Remaining() As List(Of Arrow)
            Return Arrows.Where(Function(A) Not Tour.Any(Function(C) C.Arrow Is A)).ToList()
        End Function

        ''' <summary>
        ''' Adds the arrows not yet in the tour one at a time, each where it adds the least length;
        ''' Pick chooses which arrow goes next.
        ''' </summary>
        Private Sub Build(Pick As Func(Of List(Of Arrow), Arrow))
            Dim Rest = Remaining()
            While Rest.Count > 0
                Dim A = Pick(Rest)
                Rest.Remove(A)
                InsertCheapest(A)
            End While
        End Sub

        Private Function InsertionCost(A As Arrow) As Single
            Dim Index As Integer, Cfg As Arrow.Config = Nothing
            Return CheapestInsertion(A, Index, Cfg)
        End Function

        ''' <summary>
        ''' The shortest transfer between A, either way round, and any arrow of the tour.
        ''' </summary>
        Private Function DistanceToTour(A As Arrow) As Single
            DistanceToTour = Single.MaxValue
            For Each C In Tour
                For Each Candidate In If(A.TwoWay, {New Arrow.Config(A, False), New Arrow.Config(A, True)}, {New Arrow.Config(A, False)})
                    DistanceToTour = Math.Min(DistanceToTour, Math.Min(Transfer(C, Candidate), Transfer(Candidate, C)))
                Next
            Next
        End Function

        Private Shared Function ArgBest(Rest As List(Of Arrow), Value As Func(Of Arrow, Single), Largest As Boolean) As Arrow
            Dim Best As Arrow = Rest(0)
            Dim BestValue As Single = Value(Best)
            For Each A In Rest.Skip(1)
                Dim V As Single = Value(A)
                If If(Largest, V > BestValue, V < BestValue) Then
                    Best = A : BestValue = V
                End If
            Next
            Return Best
        End Function

        Public Sub RandomInsertion()
            Build(Function(Rest) Rest(Random.Next(Rest.Count)))
        End Sub

        ''' <summary>
        ''' Takes the arrows in their own order.
        ''' </summary>
        Public Sub ExperimentalInsertion()
            Build(Function(Rest) Rest(0))
        End Sub

        ''' <summary>
        ''' Next is the arrow that adds the least length.
        ''' </summary>
        Public Sub GreedyInsertion()
            Build(Function(Rest) ArgBest(Rest, AddressOf InsertionCost, False))
        End Sub

        ''' <summary>
        ''' Next is the arrow furthest from the tour.
        ''' </summary>
        Public Sub InsertFurthest()
            Build(Function(Rest) ArgBest(Rest, AddressOf DistanceToTour, True))
        End Sub

        ''' <summary>
        ''' Next is the arrow whose cheapest place adds the most length.
        ''' </summary>
        Public Sub FurthestBestInsertion()
            Build(Function(Rest) ArgBest(Rest, AddressOf InsertionCost, True))
        End Sub

        ''' <summary>
        ''' From the last arrow of the tour, walks on to the nearest arrow not yet walked.
        ''' </summary>
        Public Sub NearestNeighbor()
            Dim Rest = Remaining()
            If Tour.Count = 0 AndAlso Rest.Count > 0 Then
                Tour.Add(New Arrow.Config(Rest(0), False))
                Rest.RemoveAt(0)
            End If
            While Rest.Count > 0
                Dim Last = Tour(Tour.Count - 1)
                Dim Best As Arrow.Config = Nothing
                For Each A In Rest
                    For Each Candidate In If(A.TwoWay, {New Arrow.Config(A, False), New Arrow.Config(A, True)}, {New Arrow.Config(A, False)})
                        If Best Is Nothing OrElse Transfer(Last, Candidate) < Transfer(Last, Best) Then Best = Candidate
                    Next
                Next
                Tour.Add(Best)
                Rest.Remove(Best.Arrow)
            End While
        End Sub

        ''' <summary>
        ''' Turns each two-way arrow round wherever that shortens the tour, until no turn does.
        ''' </summary>
        Public Sub NotSoGreedyFlip()
            FlipAll(Tour)
        End Sub

        Protected Sub FlipAll(Cfg As List(Of Arrow.Config))
            Dim Improved As Boolean = Cfg.Count > 1
            While Improved
                Improved = False
                For I As Integer = 0 To Cfg.Count - 1
                    If Not Cfg(I).Arrow.TwoWay Then Continue For
                    Dim Prev = Cfg((I + Cfg.Count - 1) Mod Cfg.Count), Nxt = Cfg((I + 1) Mod Cfg.Count)
                    Dim Turned = Reversed(Cfg(I))
                    If Transfer(Prev, Turned) + Transfer(Turned, Nxt) < Transfer(Prev, Cfg(I)) + Transfer(Cfg(I), Nxt) - 0.0001 Then
                        Cfg(I) = Turned
                        Improved = True
                    End If
                Next
            End While
        End Sub

        ''' <summary>
        ''' Walks a run of two-way arrows backwards wherever that shortens the tour, until no
        ''' reversal does.
        ''' </summary>
        Public Sub TwoOpt()
            Dim Improved As Boolean = True
            While Improved
                Improved = False
                For I As Integer = FirstFree To Tour.Count - 2
                    Dim Forward As Single = 0, Backward As Single = 0
                    For J As Integer = I To Tour.Count - 1
                        If Not Tour(J).Arrow.TwoWay Then Exit For
                        If J > I Then
                            Forward += Transfer(Tour(J - 1), Tour(J))
                            Backward += Transfer(Reversed(Tour(J)), Reversed(Tour(J - 1)))
                        End If
                        Dim Prev = Tour(I - 1), Nxt = Tour((J + 1) Mod Tour.Count)
                        If Nxt Is Tour(I) Then Exit For
                        Dim Before As Single = Transfer(Prev, Tour(I)) + Forward + Transfer(Tour(J), Nxt)
                        Dim After As Single = Transfer(Prev, Reversed(Tour(J))) + Backward + Transfer(Reversed(Tour(I)), Nxt)
                        If After < Before - 0.0001 Then
                            Dim Segment = Tour.GetRange(I, J - I + 1)
                            Segment.Reverse()
                            For K As Integer = 0 To Segment.Count - 1
                                Tour(I + K) = Reversed(Segment(K))
                            Next
                            Improved = True
                            Exit For
                        End If
                    Next
                Next
            End While
        End Sub

        ''' <summary>
        ''' Moves a run of arrows to another place in the tour (three transfers replaced), walked
        ''' backwards too when AllowReverse and every arrow of the run is two-way. Repeats until no
        ''' move shortens the tour when UntilNoImprovement, else makes one pass.
        ''' </summary>
        Public Sub ThreeOpt(AllowReverse As Boolean, UntilNoImprovement As Boolean)
            Dim Improved As Boolean = True
            While Improved
                Improved = False
                Dim N As Integer = Tour.Count
                For I As Integer = FirstFree To N - 1
                    Dim Forward As Single = 0, Backward As Single = 0, AllTwoWay As Boolean = True
                    For J As Integer = I To N - 1
                        AllTwoWay = AllTwoWay AndAlso Tour(J).Arrow.TwoWay
                        If J > I Then
                            Forward += Transfer(Tour(J - 1), Tour(J))
                            Backward += Transfer(Reversed(Tour(J)), Reversed(Tour(J - 1)))
                        End If
                        If N - (J - I + 1) < 2 Then Exit For
                        Dim P = Tour(I - 1), Q = Tour((J + 1) Mod N)
                        Dim Removed As Single = Transfer(P, Tour(I)) + Transfer(Tour(J), Q) - Transfer(P, Q)
                        For A As Integer = FirstFree - 1 To N - 1
                            If A >= I - 1 AndAlso A <= J Then Continue For
                            Dim X = Tour(A), Y = Tour((A + 1) Mod N)
                            Dim Reverse As Boolean = False
                            Dim Added As Single = Transfer(X, Tour(I)) + Transfer(Tour(J), Y) - Transfer(X, Y)
                            If AllowReverse AndAlso AllTwoWay Then
                                Dim AddedBackward As Single = Transfer(X, Reversed(Tour(J))) + Backward - Forward + Transfer(Reversed(Tour(I)), Y) - Transfer(X, Y)
                                If AddedBackward < Added Then
                                    Added = AddedBackward : Reverse = True
                                End If
                            End If
                            If Added < Removed - 0.0001 Then
                                Dim Segment = Tour.GetRange(I, J - I + 1)
                                Tour.RemoveRange(I, J - I + 1)
                                If Reverse Then
                                    Segment.Reverse()
                                    Segment = Segment.Select(Function(C) Reversed(C)).ToList()
                                End If
                                Tour.InsertRange(Tour.IndexOf(X) + 1, Segment)
                                Improved = UntilNoImprovement
                                GoTo NextPass
                            End If
                        Next
                    Next
                Next
NextPass:
            End While
        End Sub

        ''' <summary>
        ''' Cuts the free part of the tour into K runs and puts them back in another order, to leave
        ''' a local optimum.
        ''' </summary>
        Public Sub KOptKick(K As Integer)
            Dim Free As Integer = Tour.Count - FirstFree
            If K < 2 OrElse Free < K Then Return
            Dim Cuts = Enumerable.Range(FirstFree + 1, Free - 1).OrderBy(Function(X) Random.Next()).Take(K - 1).ToList()
            Cuts.Add(FirstFree) : Cuts.Add(Tour.Count) : Cuts.Sort()
            Dim Runs As New List(Of List(Of Arrow.Config))
            For I As Integer = 0 To Cuts.Count - 2
                Runs.Add(Tour.GetRange(Cuts(I), Cuts(I + 1) - Cuts(I)))
            Next
            Dim Order = Enumerable.Range(0, Runs.Count).ToList()
            While Order.SequenceEqual(Enumerable.Range(0, Runs.Count))
                Order = Order.OrderBy(Function(X) Random.Next()).ToList()
            End While
            Dim Result = Tour.GetRange(0, FirstFree)
            For Each R In Order
                Result.AddRange(Runs(R))
            Next
            Tour = Result
        End Sub
    End Class
End Namespace
