' Rewrites a recordset filter string into an OR of ANDs. The nested FilterExpression parser builds
' a tree of comparisons, complements and and/or groups, with not binding tighter than and, and and
' tighter than or. Simplify pushes negations inward by De Morgan's laws and flattens same-kind
' nesting. Distribute multiplies groups out through Permutations. FilterGroup.AddExpression drops
' duplicate and absorbed members as they are added. ToOrsOfAnds, the outer class's only public
' member, drives these steps and renders the tree back to text through ToString.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace ACCTivateApp.ACCTivate
    Public Class RecordsetFilterParser
        ''' <summary>
        ''' Base type of the expression tree and home of the recursive-descent parser. Its functions
        ''' share one token list and a ByRef Index cursor, and each advances Index past the tokens
        ''' it consumes.
        ''' </summary>
        Private Class FilterExpression

            Public Shared Function Parse(Value As String) As FilterExpression
                ' Two-character operators come before single-character ones, so "<=" stays one
                ' token. A quoted literal, with doubled quotes as escapes, is also one token.
                Dim regex As New Regex("\s+|[(]|[)]|=|<>|<=|>=|<|>|'(''|[^'])*'|\w+")
                ' Parsing starts at token 0. Tokens left after the top-level expression, such as a
                ' stray ")", are ignored.
                Return ParseExpression(regex.Lex(Value), 0)
            End Function

            ''' <summary>
            ''' Collects consecutive tokens into one comparison until it reaches a parenthesis or an
            ''' and/or keyword. "Price &gt;= 5" becomes three tokens, kept verbatim. Returns Nothing
            ''' when the cursor already sits on a stopper or at the end, as for "()" or a trailing
            ''' "and". "not" is not a stopper, so a "not" after a comparison token stays inside that
            ''' comparison.
            ''' </summary>
            Private Shared Function ParseBaseExpression(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                Dim baseExp As FilterBaseExpression = Nothing

                Do While Index < Tokens.Count
                    ' LCase makes the keyword stops case-insensitive.
                    Select Case LCase(Tokens(Index).Value)
                        Case "(", ")", "or", "and"
                            Exit Do
                        Case Else
                            ' The node is created lazily, so an empty run yields Nothing rather
                            ' than an empty comparison.
                            If baseExp Is Nothing Then baseExp = New FilterBaseExpression()
                    End Select

                    baseExp.Tokens.Add(Tokens(Index).Value)
                    Index += 1
                Loop

                Return baseExp
            End Function

            Private Shared Function ParseParens(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                If Index < Tokens.Count AndAlso Tokens(Index).Value = "(" Then
                    Index += 1
                    Dim exp As FilterExpression = ParseExpression(Tokens, Index)
                    ' A missing closing parenthesis is tolerated; the group then ends at the end
                    ' of input.
                    If Index < Tokens.Count AndAlso Tokens(Index).Value = ")" Then Index += 1
                    Return exp
                Else
                    Return ParseBaseExpression(Tokens, Index)
                End If
            End Function

            Private Shared Function ParseComplement(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                If Index < Tokens.Count AndAlso String.Equals(Tokens(Index).Value, "not", StringComparison.CurrentCultureIgnoreCase) Then
                    Index += 1
                    ' The recursion handles repeated "not". Because Complement unwraps an existing
                    ' complement, "not not x" yields x itself.
                    Return RecordsetFilterParser.Complement(ParseComplement(Tokens, Index))
                Else
                    Return ParseParens(Tokens, Index)
                End If
            End Function

            ''' <summary>
            ''' ParseOr calls this for each operand, so and binds tighter than or.
            ''' </summary>
            Private Shared Function ParseAnd(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                Dim result As FilterExpression = ParseComplement(Tokens, Index)
                Dim nextTerm As FilterExpression

                Do While Index < Tokens.Count AndAlso String.Equals(Tokens(Index).Value, "and", StringComparison.InvariantCultureIgnoreCase)
                    Index += 1
                    nextTerm = ParseComplement(Tokens, Index)
                    ' Combine appends to result when it is already an and group, so "a and b and
                    ' c" gives one flat group of three.
                    result = RecordsetFilterParser.Combine(result, nextTerm, "and")
                Loop

                Return result
            End Function

            ''' <summary>
            ''' Lowest precedence: "a or b and c" parses as or(a, and(b, c)).
            ''' </summary>
            Private Shared Function ParseOr(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                Dim result As FilterExpression = ParseAnd(Tokens, Index)
                Dim nextTerm As FilterExpression

                Do While Index < Tokens.Count AndAlso String.Equals(Tokens(Index).Value, "or", StringComparison.InvariantCultureIgnoreCase)
                    Index += 1
                    nextTerm = ParseAnd(Tokens, Index)
                    result = RecordsetFilterParser.Combine(result, nextTerm, "or")
                Loop

                Return result
            End Function

            Private Shared Function ParseExpression(Tokens As List(Of Match), ByRef Index As Integer) As FilterExpression
                Return ParseOr(Tokens, Index)
            End Function

            ''' <summary>
            ''' Groups are always parenthesized. A comparison is its tokens joined by single spaces.
            ''' A complement is "not " followed by its inner text.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim Result As New StringBuilder()

                If TypeOf Me Is FilterGroup Then
                    With DirectCast(Me, FilterGroup)
                        Result.Append("(")

                        For Each Exp As FilterExpression In .Expressions
                            ' After "(" the length is 1, so the separator is written only before
                            ' the second and later members.
                            If Result.Length > 1 Then
                                Result.Append(" ")
                                ' Kind is written as stored; parser-built groups carry lowercase
                                ' "and"/"or".
                                Result.Append(.Kind)
                                Result.Append(" ")
                            End If
                            Result.Append(Exp.ToString())
                        Next

                        Result.Append(")")
                    End With
                ElseIf TypeOf Me Is FilterBaseExpression Then
                    With DirectCast(Me, FilterBaseExpression)
                        For Each Clause As String In .Tokens
                            If Result.Length > 0 Then Result.Append(" ")
                            Result.Append(Clause)
                        Next
                    End With
                ElseIf TypeOf Me Is FilterComplement Then
                    Result.Append("not ")
                    Result.Append(DirectCast(Me, FilterComplement).Expression.ToString())
                End If

                Return Result.ToString()
            End Function

        End Class

        Private Class FilterBaseExpression
            Inherits FilterExpression
            ''' <summary>
            ''' Tokens of one comparison in source order; two comparisons are equal only when they
            ''' match token by token.
            ''' </summary>
            Public Tokens As New List(Of String)
        End Class

        Private Class FilterGroup
            Inherits FilterExpression
            ''' <summary>
            ''' "and" or "or", compared case-insensitively. IsOr and InvertKind treat any value
            ''' other than "or" as and.
            ''' </summary>
            Public Kind As String
            ''' <summary>
            ''' Members normally arrive through AddExpression, so flattening and absorption apply.
            ''' ToOrsOfAnds writes entries directly and then re-runs Simplify.
            ''' </summary>
            Public Expressions As New List(Of FilterExpression)

            ''' <summary>
            ''' Used for De Morgan's laws and for the outer kind after distribution. Both "and" and
            ''' Nothing map to "or".
            ''' </summary>
            Public Shared Function InvertKind(Kind As String) As String
                Return If(String.Equals(Kind, "or", StringComparison.InvariantCultureIgnoreCase), "and", "or")
            End Function


            ''' <summary>
            ''' Keeps three rules for members: no Nothing, no same-kind group, and none made
            ''' redundant by another.
            ''' </summary>
            Public Sub AddExpression(Exp As FilterExpression)
                If Exp Is Nothing Then Return

                ' A same-kind group's members are added one by one, so and(a, and(b, c)) stores a,
                ' b and c.
                If TypeOf Exp Is FilterGroup AndAlso String.Equals(Kind, DirectCast(Exp, FilterGroup).Kind, StringComparison.InvariantCultureIgnoreCase) Then
                    For Each Exp2 In DirectCast(Exp, FilterGroup).Expressions
                        AddExpression(Exp2)
                    Next
                Else
                    ' The new member is dropped if an existing member is equivalent to it or
                    ' absorbs it.
                    If Subsumes(Exp) Then Return
                    Expressions.Add(Exp)

                    Dim i As Integer = 0
                    ' The new member sits at the last index and is excluded, so it cannot remove
                    ' itself. i advances only when nothing was removed. Example: in an or group
                    ' holding (a and b and c), adding (a and b) removes the longer group, since
                    ' whatever matches it also matches (a and b).
                    Do While i < Expressions.Count - 1
                        If Subsumes(Kind, Exp, Expressions(i)) Then
                            Expressions.RemoveAt(i)
                        Else
                            i += 1
                        End If
                    Loop
                End If
            End Sub

            ''' <summary>
            ''' Membership is by Equivalent, not by reference.
            ''' </summary>
            Public Function Contains(Exp As FilterExpression) As Boolean
                For i As Integer = 0 To Expressions.Count - 1
                    If Equivalent(Expressions(i), Exp) Then Return True
                Next
                Return False
            End Function

            ''' <summary>
            ''' True when Clause2 is redundant next to SubExp in a group of this Kind. Either they
            ''' are equivalent, or both are groups of the opposite kind and every member of SubExp
            ''' is in Clause2. In an and group, (a or b) makes (a or b or c) redundant. A lone
            ''' comparison a does not absorb (a and b).
            ''' </summary>
            Public Shared Function Subsumes(Kind As String, SubExp As FilterExpression, Clause2 As FilterExpression) As Boolean
                Dim Result As Boolean

                If Equivalent(SubExp, Clause2) Then
                    Result = True
                ElseIf String.Equals(Kind, "or", StringComparison.InvariantCultureIgnoreCase) AndAlso TypeOf Clause2 Is FilterGroup AndAlso Not DirectCast(Clause2, FilterGroup).IsOr Then
                    Dim G2 As FilterGroup = DirectCast(Clause2, FilterGroup)
                    Result = TypeOf SubExp Is FilterGroup AndAlso Not DirectCast(SubExp, FilterGroup).IsOr
                    If Result Then
                        Dim G1 As FilterGroup = DirectCast(SubExp, FilterGroup)
                        Result = True
                        For Each Exp1 As FilterExpression In G1.Expressions
                            If Not G2.Contains(Exp1) Then
                                Result = False
                                Exit For
                            End If
                        Next
                    End If
                ElseIf Not String.Equals(Kind, "or", StringComparison.InvariantCultureIgnoreCase) AndAlso TypeOf Clause2 Is FilterGroup AndAlso DirectCast(Clause2, FilterGroup).IsOr Then
                    Dim G2 As FilterGroup = DirectCast(Clause2, FilterGroup)
                    Result = TypeOf SubExp Is FilterGroup AndAlso DirectCast(SubExp, FilterGroup).IsOr
                    If Result Then
                        Dim G1 As FilterGroup = DirectCast(SubExp, FilterGroup)
                        Result = True
                        For Each Exp1 As FilterExpression In G1.Expressions
                            If Not G2.Contains(Exp1) Then
                                Result = False
                                Exit For
                            End If
                        Next
                    End If
                Else
                    Result = False
                End If

                Return Result
            End Function

            ''' <summary>
            ''' Checked before adding: true if any current member makes Clause redundant.
            ''' </summary>
            Public Function Subsumes(Clause As FilterExpression) As Boolean
                For Each SubExp As FilterExpression In Expressions
                    If Subsumes(Kind, SubExp, Clause) Then Return True
                Next
                Return False
            End Function

            Public ReadOnly Property IsOr As Boolean
                Get
                    Return String.Equals(Kind, "or", StringComparison.InvariantCultureIgnoreCase)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' A negation node. Complement never wraps a FilterComplement, so nested negations do not
        ''' arise.
        ''' </summary>
        Private Class FilterComplement
            Inherits FilterExpression

            Public Expression As FilterExpression
        End Class

        ''' <summary>
        ''' Structural equality between two trees; mixed node types are never equal.
        ''' </summary>
        Private Shared Function Equivalent(Value1 As FilterExpression, Value2 As FilterExpression) As Boolean
            If Value1 Is Nothing Then
                Return Value2 Is Nothing
            ElseIf Value2 Is Nothing Then
                Return False
            ElseIf TypeOf Value1 Is FilterComplement AndAlso TypeOf Value2 Is FilterComplement Then
                Return Equivalent(DirectCast(Value1, FilterComplement).Expression, DirectCast(Value2, FilterComplement).Expression)
            ElseIf TypeOf Value1 Is FilterBaseExpression AndAlso TypeOf Value2 Is FilterBaseExpression Then
                ' These could have been sorted, but instead we're requiring exact match
                Dim A As FilterBaseExpression = DirectCast(Value1, FilterBaseExpression)
                Dim B As FilterBaseExpression = DirectCast(Value2, FilterBaseExpression)

                ' "a = 1" and "1 = a" differ here.
                If A.Tokens.Count <> B.Tokens.Count Then Return False

                For i As Integer = 0 To A.Tokens.Count - 1
                    If A.Tokens(i) <> B.Tokens(i) Then Return False
                Next
                Return True
            ElseIf TypeOf Value1 Is FilterGroup AndAlso TypeOf Value2 Is FilterGroup Then
                Dim G1 As FilterGroup = DirectCast(Value1, FilterGroup)
                Dim G2 As FilterGroup = DirectCast(Value2, FilterGroup)

                If Not String.Equals(G1.Kind, G2.Kind, StringComparison.InvariantCultureIgnoreCase) Then Return False
                If G1.Expressions.Count <> G2.Expressions.Count Then Return False
                For i As Integer = 0 To G1.Expressions.Count - 1
                    ' Order-insensitive: with equal counts, each member of G2 must match some
                    ' member of G1.
                    If Not G1.Contains(G2.Expressions(i)) Then Return False
                Next

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Nothing passes through, so an empty operand stays empty. Negating a complement returns
        ''' its inner expression instead of nesting.
        ''' </summary>
        Private Shared Function Complement(Exp As FilterExpression) As FilterExpression
            If Exp Is Nothing Then
                Return Nothing
            ElseIf TypeOf Exp Is FilterComplement Then
                Return DirectCast(Exp, FilterComplement).Expression
            Else
                Dim Result As New FilterComplement()
                Result.Expression = Exp
                Return Result
            End If
        End Function

        ''' <summary>
        ''' A complement of a group becomes the opposite-kind group of complemented members. Any
        ''' group is then rebuilt with simplified members and same-kind children flattened.
        ''' Comparisons and negated comparisons return unchanged. Example: not(a or (b and c)) first
        ''' gives and(not a, not(b and c)), and the group pass turns the second member into or(not
        ''' b, not c).
        ''' </summary>
        Private Shared Function Simplify(Value As FilterExpression) As FilterExpression
            If TypeOf Value Is FilterComplement Then
                With DirectCast(Value, FilterComplement)
                    If TypeOf .Expression Is FilterGroup Then
                        ' !(p | q) = (!p & !q)
                        ' !(p & q) = (!p | !q)
                        With DirectCast(.Expression, FilterGroup)
                            Dim Result As New FilterGroup()
                            Result.Kind = FilterGroup.InvertKind(.Kind)

                            For Each Exp In .Expressions
                                ' Complement unwraps, so not((not a) or b) gives and(a, not b).
                                Result.AddExpression(Complement(Exp))
                            Next

                            Value = Result
                        End With
                    End If
                End With
            End If

            ' This also runs on the De Morgan result, so the freshly complemented members are
            ' simplified in turn.
            If TypeOf Value Is FilterGroup Then
                With DirectCast(Value, FilterGroup)
                    Dim Result As New FilterGroup()
                    Result.Kind = .Kind

                    For Each Exp As FilterExpression In .Expressions
                        Dim Exp2 As FilterExpression = Simplify(Exp)
                        ' A same-kind child is flattened, and its members are simplified one by
                        ' one before adding.
                        If TypeOf Exp2 Is FilterGroup AndAlso String.Equals(.Kind, DirectCast(Exp2, FilterGroup).Kind, StringComparison.InvariantCultureIgnoreCase) Then
                            With DirectCast(Exp2, FilterGroup)
                                For Each ExpInner As FilterExpression In .Expressions
                                    Result.AddExpression(Simplify(ExpInner))
                                Next
                            End With
                        Else
                            Result.AddExpression(Exp2)
                        End If
                    Next

                    ' Members pass through AddExpression, so the rebuilt group can be smaller than
                    ' the input.
                    Value = Result
                End With
            End If

            Return Value
        End Function

        ''' <summary>
        ''' A Nothing operand returns the other, as in "a and ()". A same-kind Exp1 group is changed
        ''' in place and returned; otherwise a new two-member group is built. Absorption means "a or
        ''' a" yields a one-member group.
        ''' </summary>
        Private Shared Function Combine(Exp1 As FilterExpression, Exp2 As FilterExpression, GroupingKind As String) As FilterExpression
            If Exp1 Is Nothing Then
                Return Exp2
            ElseIf Exp2 Is Nothing Then
                Return Exp1
            ElseIf TypeOf Exp1 Is FilterGroup AndAlso String.Equals(DirectCast(Exp1, FilterGroup).Kind, GroupingKind, StringComparison.InvariantCultureIgnoreCase) Then
                With DirectCast(Exp1, FilterGroup)
                    .AddExpression(Exp2)
                    Return Exp1
                End With
            Else
                Dim Group As New FilterGroup()
                Group.Kind = GroupingKind
                Group.AddExpression(Exp1)
                Group.AddExpression(Exp2)
                Return Group
            End If
        End Function

        ''' <summary>
        ''' Cartesian product over Value's members from Index. A group member contributes one of its
        ''' members per branch; a comparison or complement joins every branch. Each finished
        ''' combination is added to Result. Example: and(a, or(b, c), or(d, e)) gives a,b,d; a,b,e;
        ''' a,c,d; a,c,e, the product of group sizes, less any absorbed.
        ''' </summary>
        Private Shared Sub Permutations(Result As FilterGroup, Value As FilterGroup, CurrentPermutation As FilterGroup, Index As Integer)
            If Index < Value.Expressions.Count Then
                Dim Exp As FilterExpression = Value.Expressions(Index)

                If TypeOf Exp Is FilterGroup Then
                    ' Note: Remove one layer of nesting from A and/or B groups
                    With DirectCast(Exp, FilterGroup)
                        ' Only one layer is opened: inner members are added as they stand.
                        For i As Integer = 0 To .Expressions.Count - 1
                            ' Each branch gets a fresh copy so sibling branches never share an
                            ' accumulator.
                            Dim ANDExp As New FilterGroup()
                            ANDExp.Kind = CurrentPermutation.Kind
                            For Each Exp2 In CurrentPermutation.Expressions
                                ANDExp.AddExpression(Exp2)
                            Next
                            ANDExp.AddExpression(.Expressions(i))

                            Permutations(Result, Value, ANDExp, Index + 1)
                        Next
                    End With
                ElseIf TypeOf Exp Is FilterBaseExpression OrElse TypeOf Exp Is FilterComplement Then
                    Dim ANDExp As New FilterGroup()
                    ANDExp.Kind = CurrentPermutation.Kind
                    For Each Exp2 In CurrentPermutation.Expressions
                        ANDExp.AddExpression(Exp2)
                    Next
                    ANDExp.AddExpression(Exp)

                    Permutations(Result, Value, ANDExp, Index + 1)
                End If
            Else
                ' Permutation is complete, so we now have one AND clause
                Result.AddExpression(CurrentPermutation)
            End If
        End Sub

        ''' <summary>
        ''' Simplifies, distributes each member recursively, and, if a member is still a group,
        ''' multiplies out into the opposite kind. An and group yields an or of ands. An or group
        ''' with group members yields an and of ors, so ToOrsOfAnds distributes the members of a
        ''' top-level or rather than the or itself.
        ''' </summary>
        Private Shared Function Distribute(Value As FilterExpression) As FilterExpression
            ' Conversion to OR's of AND's

            ' Inner-most: !(Exp) => Turn complement inside to outside, OR <=> AND, e.g. DeMorgan's Law
            ' - !(a | b) => (!a & !b)
            ' - !(a & b) => (!a | !b)

            ' Middle: X & (Y|Z) => X&Y | X&Z
            ' - This is the most time consuming op.
            ' - In the worst case, if ALL the ANDs (X & (Y|Z) terms) are structured (Y|Z) if we have A ANDs each with 
            '     N clauses, the resulting expression is going to have (N^A) = N*...*N, A times, clauses.

            Value = Simplify(Value)

            If TypeOf Value Is FilterGroup Then
                With DirectCast(Value, FilterGroup)
                    Dim DoesDistribution As Boolean = False
                    Dim Result As New FilterGroup()
                    Result.Kind = .Kind

                    For Each Exp As FilterExpression In .Expressions
                        Dim Exp2 As FilterExpression = Distribute(Exp)
                        Result.AddExpression(Exp2)
                        ' Records whether any member still needs multiplying out.
                        DoesDistribution = DoesDistribution OrElse TypeOf Exp2 Is FilterGroup
                    Next

                    ' Simplify returns a group for a group, so the cast holds; it flattens members
                    ' that distribution turned into the same kind.
                    Result = DirectCast(Simplify(Result), FilterGroup)
                    Value = Result

                    With DirectCast(Value, FilterGroup)
                        ' Without group members the flat group is returned as simplified.
                        If DoesDistribution Then
                            Dim Result2 As New FilterGroup()
                            Result2.Kind = FilterGroup.InvertKind(.Kind)

                            Dim NewAnd As New FilterGroup()
                            NewAnd.Kind = .Kind

                            ' Starts with an empty accumulator of the group's kind at member 0.
                            Permutations(Result2, DirectCast(Value, FilterGroup), NewAnd, 0)
                            Return Result2
                        End If
                    End With
                End With
            End If

            Return Value
        End Function

        ''' <summary>
        ''' Top must be an or group, and each and-group member may hold only comparisons and negated
        ''' comparisons. Other members are accepted as they stand. Anything but an or group, even a
        ''' single comparison, gives False.
        ''' </summary>
        Private Shared Function IsOrsOfAnds(Value As FilterExpression) As Boolean
            If TypeOf Value Is FilterGroup AndAlso String.Equals(DirectCast(Value, FilterGroup).Kind, "or", StringComparison.InvariantCultureIgnoreCase) Then
                With DirectCast(Value, FilterGroup)
                    For Each Exp As FilterExpression In .Expressions
                        If TypeOf Exp Is FilterGroup AndAlso String.Equals(DirectCast(Exp, FilterGroup).Kind, "and", StringComparison.InvariantCultureIgnoreCase) Then
                            With DirectCast(Exp, FilterGroup)
                                For Each Exp2 As FilterExpression In .Expressions
                                    If TypeOf Exp2 Is FilterGroup Then
                                        Return False
                                    ElseIf TypeOf Exp2 Is FilterComplement AndAlso TypeOf DirectCast(Exp2, FilterComplement).Expression Is FilterGroup Then
                                        Return False
                                    End If
                                Next
                            End With
                        End If
                    Next
                End With

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns an empty string when parsing yields nothing, as for blank input or "()".
        ''' </summary>
        Public Shared Function ToOrsOfAnds(Value As String) As String
            Dim expression As FilterExpression = FilterExpression.Parse(Value)
            If expression Is Nothing Then Return String.Empty

            ' Negations are pushed down and groups flattened before the shape test.
            expression = Simplify(expression)

            If IsOrsOfAnds(expression) Then
                Return expression.ToString()
            End If

            ' Top-level or: each member is distributed alone, so an and member becomes an or of
            ' ands.
            If TypeOf expression Is FilterGroup AndAlso DirectCast(expression, FilterGroup).IsOr Then
                Dim or_group As FilterGroup = DirectCast(expression, FilterGroup)
                For i As Integer = 0 To or_group.Expressions.Count - 1
                    ' The direct assignment bypasses AddExpression. Nested or groups from
                    ' Distribute stay until the Simplify below flattens them into the outer or and
                    ' drops absorbed terms.
                    or_group.Expressions(i) = Distribute(or_group.Expressions(i))
                Next
                expression = Simplify(expression)
                Return expression.ToString()
            Else
                ' An and group or single term is distributed whole: and(a, or(b, c)) becomes
                ' or(and(a, b), and(a, c)). A single comparison comes back unchanged, without
                ' parentheses.
                Return Distribute(expression).ToString()
            End If
        End Function

    End Class
End Namespace
