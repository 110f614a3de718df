Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Text

Namespace ACCTivateApp.ACCTivate.Optimization
Public Class AssignmentProblem
    ''' <summary>
    ''' Given a square matrix would return the vector of minimally weighted assignments
    ''' </summary>
    Public Shared Sub SolveAssignmentProblem(ByVal Weights As Single(,), Results As Integer())
        Dim Weights_ As New AssignmentProblemFlowGraphContext(Weights, Results)

        ' Step 1
        Weights_.NormalizeRowsAndColumns()

        Dim RowIsCrossed As Boolean() = New Boolean(Weights_.N - 1) {}
        Dim ColumnIsCrossed As Boolean() = New Boolean(Weights_.N - 1) {}

        Dim Indexes As New List(Of Integer)()
        Dim MatchIndexes As New List(Of Integer)()


        ' Step 1c: If possible, result in an assignment.
        For I As Integer = 0 To Weights_.N - 1
            For J As Integer = 0 To Weights_.N - 1
                ' Greedy start: pair a zero only when both its row and its column are still free.
                If Weights_.Weights(I, J) = 0 AndAlso
                   Not Weights_(I) AndAlso
                   Not Weights_.ColumnHasAssignment(J) Then
                    Weights_.Assign(I, J)
                End If
            Next
        Next
        Do
            If Weights_.ResultCount = Weights_.N Then
                ' Step 3
                Return
            End If
            Array.Clear(ColumnIsCrossed, 0, Weights_.N)
            Array.Clear(RowIsCrossed, 0, Weights_.N)

            ' > Step 2
            For J As Integer = 0 To Weights_.N - 1
                ColumnIsCrossed(J) = Weights_.ColumnHasAssignment(J)
            Next

            Indexes.Clear()
            Do
                Dim FoundFreeZero As Boolean = False
                ' Try to find an extension to the alternating path.
                For I As Integer = 0 To Weights_.N - 1
                    If RowIsCrossed(I) Then Continue For
                    For J As Integer = 0 To Weights_.N - 1
                        If ColumnIsCrossed(J) Then Continue For
                        If Weights_.Weights(I, J) = 0 Then
                            ' Step 2a, crossed zeros when already inverted for more ones
                            Indexes.Add(Weights_.RowColToIndex(I, J))

                            ' A zero in an assigned row is primed, its row is crossed and its
                            ' assigned column uncrossed. Continue Do then rescans every row from
                            ' the start, because uncrossing the column can expose zeros in rows
                            ' already scanned. Each row is primed at most once per pass, since a
                            ' crossed row is skipped.
                            If Weights_(I) Then
                                RowIsCrossed(I) = True
                                ColumnIsCrossed(Weights_.RowAssignment(I)) = False
                                Continue Do
                            Else
                                FoundFreeZero = True
                                Exit For
                            End If
                        End If
                    Next
                    If FoundFreeZero Then Exit For
                Next
                If FoundFreeZero Then Exit Do

                ' Step 4 is here
                Weights_.CreateZeros(RowIsCrossed, ColumnIsCrossed)
            Loop

            ' Do Step 2a
            ' We have an alternating path that ends in free (un-inverted) zero 
            ' Swap the inversion of the alternating path to create a new assignment
            MatchIndexes.Clear()

            ' Seed alternating path with free vertice
            MatchIndexes.Add(Indexes(Indexes.Count - 1))
            Do
                Dim FromIndex As Integer = MatchIndexes(MatchIndexes.Count - 1)

                ' Even path positions hold primed zeros and odd positions hold assigned zeros. The
                ' path ends on a primed zero whose column has no assignment.
                Select Case (MatchIndexes.Count - 1) Mod 2

                        ' Step 2(a)(i): Even steps in path from row to column
                    Case 0
                        Dim Col As Integer = Weights_.IndexToCol(FromIndex)
                        If Weights_.ColumnHasAssignment(Col) Then
                            MatchIndexes.Add(Weights_.RowColToIndex(Weights_.ColumnAssignment(Col), Col))
                        Else
                            Exit Do
                        End If

                        ' Step 2(a)(ii): Odd steps in path from column to row
                    Case 1
                        Dim Row As Integer = Weights_.IndexToRow(FromIndex)
                        Dim Found As Boolean = False
                        ' Each row holds at most one primed zero in Indexes during a pass, so the
                        ' first match by row is the only one.
                        For I As Integer = 0 To Indexes.Count - 1
                            Dim [To] As Integer = Indexes(I)
                            Dim ToRow As Integer = Weights_.IndexToRow([To])
                            If ToRow = Row Then
                                MatchIndexes.Add([To])
                                Found = True
                                Exit For
                            End If
                        Next
                        If Not Found Then
                            Exit Do
                        End If
                End Select
            Loop

            ' Step 2(a)(iii)
            Dim Cnt As Integer = Weights_.ResultCount
            ' Unassign every odd path entry (the currently assigned zeros) before assigning the
            ' even entries (the primed zeros). Assign ignores a cell whose row or column is still
            ' taken, so reversing these two loops would drop pairs. Example path (0,2),(1,2),(1,0)
            ' frees (1,2), then assigns (0,2) and (1,0): one more pair than before.
            For I As Integer = 1 To MatchIndexes.Count - 1 Step 2
                Dim InvertZeroIndex As Integer = MatchIndexes(I)
                Weights_.Unassign(Weights_.IndexToRow(InvertZeroIndex), Weights_.IndexToCol(InvertZeroIndex))
            Next

            For I As Integer = 0 To MatchIndexes.Count - 1 Step 2
                Dim ToZeroIndex As Integer = MatchIndexes(I)
                Weights_.Assign(Weights_.IndexToRow(ToZeroIndex), Weights_.IndexToCol(ToZeroIndex))
            Next

            If Weights_.ResultCount <> Cnt + 1 Then
            End If
        Loop
    End Sub

    Public Shared Sub SolveAssignmentProblemHungarian(ByVal Weights As Single(,), Results As Integer())
        Dim Weights_ As New AssignmentProblemFlowGraphContext(Weights, Results)

        ' Step 1
        Weights_.NormalizeRowsAndColumns()

        Dim RowIsCrossed As Boolean() = New Boolean(Weights_.N - 1) {}
        Dim ColumnIsCrossed As Boolean() = New Boolean(Weights_.N - 1) {}

        Do
            ' Step 2: Find minimum covering
            FindMinimumZeroTermCovering(Weights_.Weights, RowIsCrossed, ColumnIsCrossed, Weights_.Results)

            ' The loop ends once the cover uses exactly N lines.
            Dim ColumnCrossings As Integer = 0
            For J As Integer = 0 To Weights_.N - 1
                ColumnCrossings += If(ColumnIsCrossed(J), 1, 0)
            Next
            Dim RowCrossings As Integer = 0
            For I As Integer = 0 To Weights_.N - 1
                RowCrossings += If(RowIsCrossed(I), 1, 0)
            Next

            If ColumnCrossings + RowCrossings > Weights_.N Then
            End If
            If ColumnCrossings + RowCrossings = Weights_.N Then
                ' Step 3
                Return
            End If

            ' Step 4
            Weights_.CreateZeros(RowIsCrossed, ColumnIsCrossed)
        Loop
    End Sub

    Public Shared Sub FindMinimumZeroTermCovering(ByVal Matrix As Single(,), ByVal RowIsCrossed As Boolean(), ByVal ColumnIsCrossed As Boolean(), ByVal MatchedToCol As Integer())
        ' Set up the graph
        ' Features: Cross from the row to the column if the weight is zero
        ' Algorithm: Find a vertex cover of the bipartite graph / 
        ' * Set up the flow graph vertices
        ' * Create a source with an edge to every row, with weight 1
        ' * Create a sink with an edge to every column, with weight 1
        ' * all edges have a weight of one.
        ' * From the row to the column

        Dim Capacities As Single(,)
        Dim Flows As Single(,)

        Dim VertexCounter As Integer
        Dim I2 As Integer = UBound(Matrix, 1) + 1
        Dim J2 As Integer = UBound(Matrix, 2) + 1

        ' Vertex numbering: rows 0..I2-1, columns I2..I2+J2-1, then the source, then the sink.
        ' RowOffset is 0 and ColOffset is I2, so vertex numbers match the AdjacencyLists indexes
        ' used below.
        Dim RowOffset As Integer = VertexCounter
        VertexCounter += I2
        Dim ColOffset As Integer = VertexCounter
        VertexCounter += J2

        Dim Source As Integer = VertexCounter
        VertexCounter += 1
        Dim Sink As Integer = VertexCounter
        VertexCounter += 1

        ReDim Capacities(VertexCounter - 1, VertexCounter - 1)

        ' Calcualte the source edges
        For I As Integer = RowOffset To RowOffset + I2 - 1
            Capacities(Source, I) = 1
        Next

        ' Calculate the sink edges
        For J As Integer = ColOffset To ColOffset + J2 - 1
            Capacities(J, Sink) = 1
        Next

        ' Calculate the bipartite edges
        For I As Integer = 0 To I2 - 1
            For J As Integer = 0 To J2 - 1
                If Matrix(I, J) = 0 Then
                    ' Only zero-cost cells become edges. A maximum flow through unit capacities is
                    ' therefore a maximum matching on the zeros.
                    Capacities(RowOffset + I, ColOffset + J) = 1
                End If
            Next
        Next

        ' Get a maximal match
        ReDim Flows(VertexCounter - 1, VertexCounter - 1)
        FlowGraph.CalculateMaximumFlow(VertexCounter, Function(I As Integer, J As Integer) Capacities(I, J), Source, Sink, Flows)

        ' Compute mapping from column to row
        ' Also, results the per row match (since we know it from initial weights
        ' Create a set of unmatched rows which are the starting stack
        Dim BFSStack As New List(Of Integer)()

        ' Initially unmatch every column.
        Dim MaxVertexes As Integer = UBound(Matrix, 1) + UBound(Matrix, 2) + 2
        For J As Integer = 0 To I2 - 1
            MatchedToCol(J) = -1
        Next

        ' Only rows and columns get lists, not the source or the sink. A list stays Nothing when
        ' its vertex touches no zero.
        Dim AdjacencyLists As List(Of Integer)() = New List(Of Integer)(MaxVertexes - 1) {}

        For I As Integer = 0 To UBound(Matrix, 1)
            Dim Unmatched As Boolean = True
            For J As Integer = 0 To UBound(Matrix, 2)
                If Capacities(I + RowOffset, J + ColOffset) <> 0 Then
                    ' Keep track of what's adjacent
                    If AdjacencyLists(I) Is Nothing Then
                        AdjacencyLists(I) = New List(Of Integer)()
                    End If
                    AdjacencyLists(I).Add(J + I2)
                End If
                ' A nonzero flow on a row-column edge marks that pair as matched. The matched
                ' column is recorded per row.
                If Flows(I + RowOffset, J + ColOffset) <> 0 Then
                    Unmatched = False
                    MatchedToCol(I) = J
                End If
            Next
            If Unmatched Then
                BFSStack.Add(I)
            End If
        Next

        For J As Integer = 0 To UBound(Matrix, 2)
            Dim Unmatched As Boolean = True
            For I As Integer = 0 To UBound(Matrix, 1)
                If Capacities(I + RowOffset, J + ColOffset) <> 0 Then
                    ' Keep track of what's adjacent
                    If AdjacencyLists(J + I2) Is Nothing Then
                        AdjacencyLists(J + I2) = New List(Of Integer)()
                    End If
                    AdjacencyLists(J + I2).Add(I)
                End If
                If Flows(I + RowOffset, J + ColOffset) <> 0 Then
                    Unmatched = False
                End If
            Next
            If Unmatched Then
            End If
        Next

        ' Constructing the minimum vertex cover for a bipartite
        ' Final Z set = { unmached rows } + { currently matched columns reachable from unmatched rows }
        ' * Run breadth first search on unmached rows, tracking the path
        ' * Accumulate the list of vertexes to get too
        ' * Matching columns are scheduled
        ' * Once a column is scheduled, it's corresponding row is part of the set.

        ' The result must be a minimum covering, (sum of all the rows if the row were a node of the alternating path)
        Dim LeftReachable As New List(Of Integer)()
        Dim RightReachable As New List(Of Integer)()

        For I As Integer = 0 To UBound(Matrix, 1)
            If AdjacencyLists(I) IsNot Nothing Then
                LeftReachable.Add(I)
            End If
        Next

        ' Get reachable set
        For J As Integer = 0 To UBound(Matrix, 2)
            If AdjacencyLists(J + I2) IsNot Nothing Then
                RightReachable.Add(J + I2)
            End If
        Next

        ' Continuation function / similar for Stack/Queue search
        Dim Continuation As New Func(Of Integer, Integer, Boolean)(
            Function(V1 As Integer, V2 As Integer) Flows(Math.Min(V1, V2), Math.Max(V1, V2)) <> 0
            )

        ' Breadth first search
        Dim ReachedColumns As New List(Of Integer)()
        Dim Offset As Integer = 0

        Dim Adjacents As List(Of Integer)
        Dim Idx As Integer

        ' Here is the actual loop, expand the BFS stack
        ' s = end of BFSStack before expanding it, s is proposed new start
        ' Step through every element in the BFSStack starting with the last one
        Dim CheckStackSize As Integer

        ' Offset marks where the newest layer of rows begins. The loop repeats only while the
        ' previous layer added rows.
        Do
            ' Capture the last size of the stack before expanding
            CheckStackSize = BFSStack.Count

            ' proposed new start
            For I As Integer = Offset To CheckStackSize - 1
                ' Get the vertex associatedwith the stack
                Idx = BFSStack(I)

                ' Find it's adjacents and see if there is a valid continuation again
                Adjacents = AdjacencyLists(Idx)

                ' If there is a valid continuation possible, add it to the bfs stack
                If Adjacents IsNot Nothing Then
                    For Each Adjacent As Integer In Adjacents
                        ' The search follows a zero without flow from a row to a column, then the
                        ' edge carrying flow from that column back to a row.
                        If Not Continuation(Idx, Adjacent) Then
                            If Not ReachedColumns.Contains(Adjacent) Then
                                ReachedColumns.Add(Adjacent)
                            End If
                            Dim RightAdjacents As List(Of Integer) = AdjacencyLists(Adjacent)
                            If RightAdjacents IsNot Nothing Then

                                For Each L As Integer In RightAdjacents
                                    If L <> Idx AndAlso Continuation(Adjacent, L) Then
                                        If Not BFSStack.Contains(L) Then
                                            BFSStack.Add(L)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
            Offset = CheckStackSize
            ' If the BFS stack was expanded then repeat the loop to expand the stack
        Loop While BFSStack.Count > CheckStackSize

        ' BFSStack now holds the reached rows followed by the reached column vertex numbers. Both
        ' lists are filtered against it below.
        BFSStack.AddRange(ReachedColumns)

        ' Now that the BFS stack has been processed, select minimum set of nodes to span all edges (excluding
        ' since they are all satisfied

        ' Set Z to unmatched rows, and matched columns reachable from unmatched rows
        ' Select from Z
        ' Remove matched rows
        ' Intersect matched columns
        ' The intersection is the top of the unmatched stack.
        Dim ZSet As New List(Of Integer)()

        ' Go Ahead and construct S.
        RemoveRange(LeftReachable, BFSStack)
        IntersectRange(RightReachable, BFSStack)

        ZSet.AddRange(LeftReachable)
        ZSet.AddRange(RightReachable)

        For I As Integer = 0 To UBound(Matrix, 1)
            RowIsCrossed(I) = False
        Next
        For J As Integer = 0 To UBound(Matrix, 2)
            ColumnIsCrossed(J) = False
        Next
        For V As Integer = 0 To ZSet.Count - 1
            Dim Vertex As Integer = ZSet(V)
            If Vertex < I2 Then
                RowIsCrossed(Vertex) = True
            Else
                ColumnIsCrossed(Vertex - I2) = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Return the total edge weight of the assignments between the 
    ''' left set and right set.  
    ''' </summary>
    Public Shared Function ComputeResultWeight(ByVal Weights As Single(,), Results As Integer()) As Single
        Dim Result As Single = 0.0F
        For I As Integer = 0 To UBound(Results)
            ' Every Results entry must be a valid column. An entry of -1 raises an index error.
            Result += Weights(I, Results(I))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Remove everything from LeftSet that's also in RightSet
    ''' </summary>
    Protected Shared Sub RemoveRange(ByVal LeftSet As List(Of Integer), ByVal RightSet As List(Of Integer))
        Dim NewList As New List(Of Integer)()
        ' The dictionary gives constant-time membership tests. LeftSet keeps its order and its
        ' duplicates, and is changed in place.
        Dim Dictionary As New Dictionary(Of Integer, Boolean)()
        For I As Integer = 0 To RightSet.Count - 1
            If Not Dictionary.ContainsKey(RightSet(I)) Then
                Dictionary.Add(RightSet(I), True)
            End If
        Next
        For I As Integer = 0 To LeftSet.Count - 1
            If Not Dictionary.ContainsKey(LeftSet(I)) Then
                NewList.Add(LeftSet(I))
            End If
        Next
        LeftSet.Clear()
        LeftSet.AddRange(NewList)
    End Sub

    ''' <summary>
    ''' Remove everything from LeftSet that's not also in RightSet
    ''' </summary>
    Protected Shared Sub IntersectRange(ByVal LeftSet As List(Of Integer), ByVal RightSet As List(Of Integer))
        Dim NewList As New List(Of Integer)()
        Dim Dictionary As New Dictionary(Of Integer, Boolean)()
        For I As Integer = 0 To RightSet.Count - 1
            If Not Dictionary.ContainsKey(RightSet(I)) Then
                Dictionary.Add(RightSet(I), True)
            End If
        Next
        For I As Integer = 0 To LeftSet.Count - 1
            If Dictionary.ContainsKey(LeftSet(I)) Then
                NewList.Add(LeftSet(I))
            End If
        Next
        LeftSet.Clear()
        LeftSet.AddRange(NewList)
    End Sub

    ''' <summary>
    ''' Given an array of assignments, find the list of nodes that form a subtour
    ''' </summary>
    Public Shared Function GetSubtoursFromAssignments(ByVal Assignments As Integer()) As List(Of List(Of Integer))

        ' Each vertex is removed once it joins a subtour, and the walk stops on reaching an
        ' already removed vertex. Example: [1,0,3,2] gives [3,2] then [1,0].
        Dim QuickRemoveList As New QuickRemoveList(UBound(Assignments) + 1)
        Dim Results As New List(Of List(Of Integer))()
        Do While QuickRemoveList.Count > 0
            Dim SubTour As New List(Of Integer)()
            Dim Vertex As Integer = QuickRemoveList.Last

            Do While QuickRemoveList.Contains(Vertex)
                SubTour.Add(Vertex)
                QuickRemoveList.RemoveValue(Vertex)
                Vertex = Assignments(Vertex)
            Loop
            Results.Add(SubTour)
        Loop
        Return Results
    End Function

    Private Class AssignmentProblemFlowGraphContext

        Private m_N As Integer
        Public Weights As Single(,)
        Public Results As Integer()
        ''' <summary>
        ''' Kept as the mirror of Results: Results(I) = J exactly when InvertedResults(J) = I, and
        ''' m_ResultCount counts these pairs.
        ''' </summary>
        Private InvertedResults As Integer()
        Private m_ResultCount As Integer

        Public Sub New(ByVal Weights As Single(,), ByVal Results As Integer())
            m_N = UBound(Weights, 1) + 1
            ' The weights are copied, so the caller's matrix is never modified. Results is the
            ' caller's own array; it is reset to -1 and filled in place and must hold at least N
            ' entries.
            Me.Weights = CType(Weights.Clone(), Single(,))
            Me.Results = Results

            For I As Integer = 0 To m_N - 1
                Results(I) = -1
            Next
            ReDim InvertedResults(m_N - 1)
            For J As Integer = 0 To m_N - 1
                InvertedResults(J) = -1
            Next
        End Sub

        Public ReadOnly Property N As Integer
            Get
                Return m_N
            End Get
        End Property

        Public ReadOnly Property ResultCount As Integer
            Get
                Return m_ResultCount
            End Get
        End Property

        ' Four row / col Operators
        ' N^2: New list of min values, Subtract, midrange
        ' Just one row/col: What's the best decision?  Who gets the zero?
        Public Sub NormalizeRows()
            For I As Integer = 0 To N - 1
                NormalizeRow(I)
            Next
        End Sub

        Public Sub NormalizeRow(ByVal I As Integer)
            Dim MinValue As Single = [Single].MaxValue
            ' Only free rows are shifted, and only across free columns, so assigned zeros are
            ' kept.
            If Me(I) Then
                Return
            End If
            For J As Integer = 0 To N - 1
                If Not ColumnHasAssignment(J) Then
                    MinValue = Math.Min(MinValue, Weights(I, J))
                End If
            Next
            ' When the minimum is already 0, the row is left as it is.
            If MinValue > 0 Then
                For J As Integer = 0 To N - 1
                    If Not ColumnHasAssignment(J) Then
                        Dim NewWeight As Single = Weights(I, J) - MinValue
                        ' Near-zero results are snapped to exactly 0, because the solver compares
                        ' Single weights to 0 with =. Example: row 3,5,4 becomes 0,2,1.
                        Weights(I, J) = If(FloatBits.IsNearZero(NewWeight), 0, NewWeight)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adjust the cost matrix so that for every column, at least one cell is zero.  Don't
        ''' disturb the other zeros
        ''' </summary>
        Public Sub NormalizeColumns()
            For I As Integer = 0 To N - 1
                NormalizeColumn(I)
            Next
        End Sub

        Public Sub NormalizeColumn(ByVal J As Integer)
            Dim MinValue As Single = [Single].MaxValue
            If ColumnHasAssignment(J) Then
                Return
            End If
            For I As Integer = 0 To N - 1
                If Not Me(I) Then
                    MinValue = Math.Min(MinValue, Weights(I, J))
                End If
            Next
            If MinValue > 0 Then
                For I As Integer = 0 To N - 1
                    If Not Me(I) Then
                        Dim NewWeight As Single = Weights(I, J) - MinValue
                        Weights(I, J) = If(FloatBits.IsNearZero(NewWeight), 0, NewWeight)
                    End If
                Next
            End If
        End Sub

        Public Sub NormalizeRowsAndColumns()
            NormalizeRows()
            NormalizeColumns()
        End Sub

        ''' <summary>
        ''' If possible, will create the minimum zero-terms.  For all rows not contained in RowIsCrossed, and columns
        ''' not contained in ColumnIsCrossed, find the smallest uncrossed value.  Subtract the uncrossed value from
        ''' every cell not crossed, add the value to every cell with a row or column cross.
        ''' </summary>
        ''' <param name="RowIsCrossed"></param>
        ''' <param name="ColumnIsCrossed"></param>
        Public Sub NormalizeUncrossedValues(ByVal RowIsCrossed As Boolean(), ByVal ColumnIsCrossed As Boolean())
            Dim MinValue As Single = [Single].MaxValue
            For I As Integer = 0 To N - 1
                If RowIsCrossed(I) Then
                    Continue For
                End If
                For J As Integer = 0 To N - 1
                    If ColumnIsCrossed(J) Then
                        Continue For
                    End If
                    MinValue = Math.Min(MinValue, Weights(I, J))
                Next
            Next
            If MinValue <= 0 Then
                ' error
            End If
            ' Unlike CreateZeros, this adds MinValue to every crossed cell, including cells
            ' crossed only once.
            For I As Integer = 0 To N - 1
                For J As Integer = 0 To N - 1
                    Dim NewWeight As Single = Weights(I, J)
                    If RowIsCrossed(I) OrElse ColumnIsCrossed(J) Then
                        NewWeight += MinValue
                    Else
                        NewWeight -= MinValue
                    End If
                    If NewWeight < 0 Then
                    End If
                    Weights(I, J) = If(FloatBits.IsNearZero(NewWeight), 0, NewWeight)
                Next
            Next
        End Sub

        ''' <summary>
        ''' UnCrossed Rows, Crossed Columns minus loner
        ''' or everything crossed by 1 (by setting col=1 too
        ''' </summary>
        ''' <param name="RowIsCrossed"></param>
        ''' <param name="ColumnIsCrossed"></param>
        Public Sub CreateZeros(ByVal RowIsCrossed As Boolean(), ByVal ColumnIsCrossed As Boolean())
            Dim MinValue As Single = [Single].MaxValue
            For I As Integer = 0 To N - 1
                If RowIsCrossed(I) Then
                    Continue For
                End If
                For J As Integer = 0 To N - 1
                    If ColumnIsCrossed(J) Then
                        Continue For
                    End If
                    MinValue = Math.Min(MinValue, Weights(I, J))
                Next
            Next
            If MinValue <= 0 Then
                ' error
            End If
            ' Cells not crossed lose MinValue, cells crossed twice gain it, and cells crossed once
            ' are unchanged, so existing assigned zeros stay zero. Example: with MinValue 2, an
            ' uncovered 5 becomes 3 and a doubly crossed 1 becomes 3.
            For I As Integer = 0 To N - 1
                For J As Integer = 0 To N - 1
                    Dim NewWeight As Single = Weights(I, J)
                    If RowIsCrossed(I) AndAlso ColumnIsCrossed(J) Then
                        NewWeight += MinValue
                    ElseIf Not RowIsCrossed(I) AndAlso Not ColumnIsCrossed(J) Then
                        NewWeight -= MinValue
                    End If
                    If NewWeight < 0 Then
                    End If
                    Weights(I, J) = If(FloatBits.IsNearZero(NewWeight), 0, NewWeight)
                Next
            Next
        End Sub

        Public Sub Assign(ByVal I As Integer, ByVal J As Integer)
            ' A cell whose row or column is already paired is ignored without any error.
            If Results(I) >= 0 OrElse InvertedResults(J) >= 0 Then
                Return
            End If
            Results(I) = J
            InvertedResults(J) = I
            m_ResultCount += 1
        End Sub
        Public Sub Unassign(ByVal I As Integer, ByVal J As Integer)
            ' These checks run only in debug builds, and J is not checked against Results(I).
            Debug.Assert(Results(I) >= 0)
            Debug.Assert(InvertedResults(J) >= 0)
            Results(I) = -1
            InvertedResults(J) = -1
            m_ResultCount -= 1
        End Sub


        Default Public ReadOnly Property RowHasAssignment(ByVal I As Integer) As Boolean
            Get
                Return Results(I) >= 0
            End Get
        End Property

        Public ReadOnly Property ColumnHasAssignment(ByVal J As Integer) As Boolean
            Get
                Return InvertedResults(J) >= 0
            End Get
        End Property

        Public ReadOnly Property RowAssignment(ByVal I As Integer) As Integer
            Get
                Return Results(I)
            End Get
        End Property
        Public ReadOnly Property ColumnAssignment(ByVal J As Integer) As Integer
            Get
                Return InvertedResults(J)
            End Get
        End Property

        ''' <summary>
        ''' Print out the weight matrix, comma delimited
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim SB As New StringBuilder()
            SB.AppendLine("Weights:")
            For I As Integer = 0 To m_N - 1
                For J As Integer = 0 To m_N - 1
                    If J <> 0 Then
                        SB.Append(",")
                    End If
                    SB.Append(Weights(I, J))
                Next
                SB.AppendLine()
            Next
            Return SB.ToString()
        End Function

        Public Function RowColToIndex(ByVal I As Integer, ByVal J As Integer) As Integer
            ' Example with N = 4: cell (2,3) maps to 11, and 11 \ 4 = 2, 11 Mod 4 = 3.
            Return I * N + J
        End Function

        Public Function IndexToRow(ByVal Index As Integer) As Integer
            Return Index \ N
        End Function

        Public Function IndexToCol(ByVal Index As Integer) As Integer
            Return Index Mod N
        End Function

    End Class
    ''' <summary>
    ''' Removal swaps the last remaining value into the removed slot, so it takes constant time but
    ''' changes the order. Example: 0,1,2,3 without 1 becomes 0,3,2.
    ''' </summary>
    Public Class QuickRemoveList
        Private Remaining As Integer()
        Private RemainingCount As Integer
        Private InverseRemaining As Integer()
        Private m_MinValue As Integer

        Public Sub New(ByVal Count As Integer)
            ReDim Remaining(Count - 1)
            For I As Integer = 0 To Count - 1
                Remaining(I) = I
            Next

            Init()

        End Sub

        Public Sub New(ByVal Values As Integer())
            Remaining = CType(Values.Clone(), Integer())
            Init()


        End Sub

        Private Sub Init()
            RemainingCount = UBound(Remaining) + 1
            ' With no values, InverseRemaining stays unallocated.
            If UBound(Remaining) >= 0 Then
                m_MinValue = Remaining(0)
                Dim MaxValue As Integer = Remaining(0)

                For I As Integer = 1 To UBound(Remaining)
                    m_MinValue = Math.Min(m_MinValue, Remaining(I))
                    MaxValue = Math.Max(MaxValue, Remaining(I))
                Next

                ' InverseRemaining maps value minus minimum to its position, or to -1 once
                ' removed. Values must be distinct, and callers may pass only values between the
                ' initial minimum and maximum.
                ReDim InverseRemaining(MaxValue - m_MinValue)

                For I As Integer = 0 To UBound(InverseRemaining)
                    InverseRemaining(I) = -1
                Next

                For I As Integer = 0 To UBound(Remaining)
                    InverseRemaining(Remaining(I) - m_MinValue) = I
                Next
            End If

        End Sub

        Public Sub RemoveValue(ByVal Value As Integer)
            Dim ValueIdx As Integer = InverseRemaining(Value - m_MinValue)
            If ValueIdx < 0 Then
                Return
            End If
            InverseRemaining(Remaining(RemainingCount - 1) - m_MinValue) = ValueIdx
            InverseRemaining(Value - m_MinValue) = -1
            Remaining(ValueIdx) = Remaining(RemainingCount - 1)
            RemainingCount -= 1
        End Sub

        Public Function Contains(ByVal Value As Integer) As Boolean
            Return InverseRemaining(Value - m_MinValue) >= 0
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return RemainingCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Integer
            Get
                If Index < 0 OrElse Index >= RemainingCount Then
                    ' m_MinValue - 1 lies outside every stored value, so it serves as the "none"
                    ' result.
                    Return m_MinValue - 1
                End If
                Return Remaining(Index)
            End Get
        End Property
        Public ReadOnly Property First() As Integer
            Get
                If RemainingCount = 0 Then
                    Return m_MinValue - 1
                End If
                Return Remaining(0)
            End Get
        End Property

        Public ReadOnly Property Last() As Integer
            Get
                If RemainingCount = 0 Then
                    Return m_MinValue - 1
                End If
                Return Remaining(RemainingCount - 1)
            End Get
        End Property

    End Class


End Class
''' <summary>
''' Steps through every K-item combination of Choices. The indices stay strictly increasing and
''' advance in lexicographic order.
''' </summary>
Public Class Chooser(Of T)
    Private m_Choices As T()
    Private m_Indices As Integer()
    Private m_K As Integer
    Private m_Started As Boolean

    Public Sub New(ByVal Choices As T(), ByVal K As Integer)
        m_Choices = Choices
        m_K = K
        ReDim m_Indices(m_K - 1)
        For I As Integer = 0 To m_K - 1
            m_Indices(I) = I
        Next
    End Sub

    Public ReadOnly Property N As Integer
        Get
            Return m_Choices.Length
        End Get
    End Property

    Public ReadOnly Property K As Integer
        Get
            Return m_K
        End Get
    End Property

    Public Function ComputeNext() As Boolean
        ' There are no combinations when K is 0 or larger than the number of choices.
        If m_Choices.Count() < m_K OrElse m_K = 0 Then
            Return False
        End If

        ' The first call reports the initial 0..K-1 selection without advancing.
        If Not m_Started Then
            m_Started = True
            Return True
        End If

        ' Find the last slot that is not maxed out, m_indices(SlotIdx) is the farthest over.
        Dim SlotIdx As Integer = UBound(m_Indices, 1)
        ' Slot s can rise to at most N - K + s. Example with N = 5 and K = 3: from 0,3,4, slot 0
        ' advances and the next selection is 1,2,3.
        While SlotIdx >= 0 AndAlso m_Indices(SlotIdx) >= m_Choices.Count() - (UBound(m_Indices, 1) - SlotIdx) - 1
            SlotIdx -= 1
        End While

        ' if this is negative, then there is no slot that can be advanced
        If SlotIdx < 0 Then
            Return False
        End If

        ' Advance.  This will reset the slots on my right with the next highest possible value
        m_Indices(SlotIdx) += 1
        SlotIdx += 1

        While SlotIdx <= UBound(m_Indices, 1)
            m_Indices(SlotIdx) = m_Indices(SlotIdx - 1) + 1

            SlotIdx += 1
        End While
        Return True
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            Return m_Choices(m_Indices(Index))
        End Get
    End Property


    Public Function ToList() As List(Of T)
        Dim Result As New List(Of T)()
        For I As Integer = 0 To m_K - 1
            Result.Add(Item(I))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Fills List with the choices not in the current selection, in their original order, relying
    ''' on the indices being ascending. Example: with N = 5 and indices 1,3, the list gets items 0,
    ''' 2 and 4.
    ''' </summary>
    Public Sub RemainingToList(ByVal List As List(Of T))
        List.Clear()
        Dim Offset As Integer = 0

        For I As Integer = 0 To UBound(m_Indices)
            For J As Integer = Offset To m_Indices(I) - 1
                List.Add(m_Choices(J))
            Next
            Offset = m_Indices(I) + 1
        Next

        For I As Integer = Offset To UBound(m_Choices)
            List.Add(m_Choices(I))
        Next
    End Sub
End Class

End Namespace
