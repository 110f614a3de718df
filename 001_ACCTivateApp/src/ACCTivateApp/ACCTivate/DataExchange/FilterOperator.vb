' Turns typed range lists, such as order numbers or dates, into a tree of filter nodes, and turns
' such trees back into flat start/end ranges. Tokenize splits the text into tokens. ParseRange
' consumes one range and advances an index shared by reference, and ParseRanges turns each range
' into a comparison or a two-sided And, collecting several under one Or. ConvertToRanges walks a
' tree and accepts only single comparisons, two-sided And bounds and Ors of these on one field.
' Simplify and GroupOrsByField build new LogicalOperator nodes instead of editing the ones passed
' in.
Namespace ACCTivateApp.ACCTivate.DataExchange
''' <summary>
''' Abstract node of a filter tree: leaves are ComparisonOperator and inner nodes are
''' LogicalOperator, and every helper here is Shared and works on both kinds.
''' </summary>
Public MustInherit Class FilterOperator
    ''' <summary>
    ''' Holds a comparison symbol in a leaf or a logical keyword such as And, Or or Not in an inner
    ''' node; the logical checks below ignore case.
    ''' </summary>
    Public Op As String

    ''' <summary>
    ''' Each comma and each hyphen becomes a token of its own, and everything else becomes a value
    ''' token, so -15,17-18 gives -, 15, ",", 17, -, 18. An unquoted value stops at the first comma
    ''' or hyphen, so values containing either, such as dates written with hyphens, must be wrapped
    ''' in double quotes.
    ''' </summary>
    Public Shared Function Tokenize(ByVal Value As String) As List(Of String)
        Dim Result As New List(Of String)
        Dim i As Integer = 0

        Do While i < Value.Length
            ' Skips spaces and every control character, since both sort at or below a space.
            Do While i < Value.Length AndAlso Value(i) <= " "c
                i = i + 1
            Loop

            ' Trailing whitespace ends the input without adding an empty token.
            If i >= Value.Length Then Exit Do

            If Value(i) = ","c Then
                Result.Add(",")
                i = i + 1
            ElseIf Value(i) = "-"c Then
                Result.Add("-")
                i = i + 1
            ElseIf Value(i) = """"c Then
                i = i + 1 'Skip Leading quote
                Dim sb As New Text.StringBuilder
                ' Reads up to the closing quote; a doubled quote inside stands for one literal
                ' quote, and running off the end throws.
                Do
                    If i >= Value.Length Then Throw New ACCTivateException("Missing ending double quote")

                    If Value(i) = """"c Then
                        If i + 1 < Value.Length AndAlso Value(i + 1) = """"c Then 'Escape sequence "" for double quotes
                            sb.Append("""")
                            i = i + 2
                        Else
                            i = i + 1
                            Exit Do
                        End If
                    Else
                        sb.Append(Value(i))
                        i = i + 1
                    End If
                Loop
                ' Quoted content is trimmed as well, so quotes protect commas and hyphens but not
                ' leading or trailing spaces.
                Result.Add(Trim(sb.ToString))
            Else
                Dim TempResult As New Text.StringBuilder
                ' Inner spaces do not end the token, so "12 34" without quotes stays one value;
                ' only its ends are trimmed.
                Do While i < Value.Length AndAlso Value(i) <> "," AndAlso Value(i) <> "-"
                    TempResult.Append(Value(i))
                    i = i + 1
                Loop
                Result.Add(Trim(TempResult.ToString))
            End If
        Loop

        Return Result
    End Function

    ''' <summary>
    ''' Reads one range starting at TokenIndex and leaves TokenIndex on the token after it, normally
    ''' a comma or the end; the caller must keep TokenIndex inside Tokens. 15 gives 15..15, -15
    ''' gives empty..15, 17-18 gives 17..18 and 17- gives 17..empty, where an empty bound means
    ''' open.
    ''' </summary>
    Public Shared Sub ParseRange(ByVal Tokens As List(Of String), ByRef TokenIndex As Integer, ByRef StartRange As String, ByRef EndRange As String)
        ' A comma here means an empty entry, as from a leading comma or ",," in the input.
        If Tokens(TokenIndex) = "," Then Throw New ACCTivateException("Range expected")

        'Parse Range
        If Tokens(TokenIndex) = "-" Then
            'No start value
            StartRange = ""
            TokenIndex = TokenIndex + 1
            ' A lone trailing hyphen, as in 5,- , throws here.
            If TokenIndex >= Tokens.Count Then Throw New ACCTivateException("Expected an end value for range")
            EndRange = Tokens(TokenIndex)
            TokenIndex = TokenIndex + 1
        Else
            'Start Range
            StartRange = Tokens(TokenIndex)
            ' A single value is a one-value range unless a hyphen follows.
            EndRange = StartRange
            TokenIndex = TokenIndex + 1
            If TokenIndex < Tokens.Count Then
                ' A comma right after the start ends this range as a single value and is left for
                ' the caller to consume.
                If Tokens(TokenIndex) <> "," Then
                    If Tokens(TokenIndex) <> "-" Then Throw New ACCTivateException("Expected range seperator")
                    TokenIndex = TokenIndex + 1
                    EndRange = ""

                    'Possibly end range
                    If TokenIndex < Tokens.Count Then
                        ' A second hyphen, as in 5--6, is rejected.
                        If Tokens(TokenIndex) = "-" Then
                            Throw New ACCTivateException("Expected end of range value")
                        ElseIf Tokens(TokenIndex) <> "," Then
                            ' If a comma follows the hyphen instead, the end stays open and the
                            ' comma is left for the caller.
                            EndRange = Tokens(TokenIndex)
                            TokenIndex = TokenIndex + 1
                        End If
                    Else
                        'No end range
                        EndRange = ""
                    End If

                    'Else : No end range
                End If
                'Else : No end range
            End If
        End If
    End Sub

    Public Shared Function ParseOrderNumberRanges(ByVal OrderRanges As String) As FilterOperator
        ' Order numbers stay as raw strings; no numeric parsing happens.
        Return ParseRanges(OrderRanges, "OrderNumber", GetType(String))
    End Function

    Public Shared Function ParseOrderDateRanges(ByVal DateRanges As String) As FilterOperator
        ' GetType(DateTime) is the same type as GetType(Date), so ParseRanges converts these
        ' bounds with Date.Parse.
        Return ParseRanges(DateRanges, "OrderDate", GetType(DateTime))
    End Function

    ''' <summary>
    ''' Trims each comma-separated entry, skips blanks and makes an OrderID equality for each
    ''' remaining one. It returns Nothing for none, the lone comparison for one and an Or of all of
    ''' them for several.
    ''' </summary>
    Public Shared Function ParseOrderIDs(ByVal IDs As String) As FilterOperator
        Dim Filters As New List(Of FilterOperator)
        Dim Orders() As String = ObjectExtensions.Map(Of String, String)(Common.SplitCSV(IDs), AddressOf Trim)
        For i As Integer = 0 To UBound(Orders)
            If Orders(i) <> "" Then Filters.Add(New ComparisonOperator("OrderID", "=", Orders(i)))
        Next

        If Filters.Count = 0 Then
            Return Nothing
        ElseIf Filters.Count = 1 Then
            Return Filters(0)
        Else
            Return New LogicalOperator("Or", Filters)
        End If
    End Function

    ''' <summary>
    ''' Each range becomes an = when both bounds are equal, a &lt;= or &gt;= when one side is open,
    ''' or an And of &gt;= and &lt;= otherwise. For example, -15,17-18 on OrderNumber gives
    ''' (OrderNumber &lt;= '15') Or ((OrderNumber &gt;= '17') And (OrderNumber &lt;= '18')). Blank
    ''' input returns Nothing.
    ''' </summary>
    Public Shared Function ParseRanges(ByVal OrderRanges As String, ByVal FieldName As String, ByVal RangeType As Type) As FilterOperator
        Dim Result As FilterOperator = Nothing

        'Parse Integer Ranges
        Dim StartRange As String = ""
        Dim EndRange As String = ""
        Dim RangeTokens As List(Of String) = FilterOperator.Tokenize(OrderRanges)
        Dim TokenIndex As Integer = 0
        ' Each pass consumes one range and then the comma after it.
        Do While TokenIndex < RangeTokens.Count
            FilterOperator.ParseRange(RangeTokens, TokenIndex, StartRange, EndRange)

            Dim StartValue As Object
            Dim EndValue As Object

            If RangeType Is GetType(Date) Then
                'Convert to Date
                StartValue = If(StartRange = "", Now, Date.Parse(StartRange))
                EndValue = If(EndRange = "", Now, Date.Parse(EndRange))
            Else
                'Treat as string
                StartValue = StartRange
                EndValue = EndRange
            End If

            'Create operation
            Dim NewFilter As FilterOperator

            ' Compares the raw strings, not the converted values, so 5-5 becomes an equality while
            ' 5-05 becomes a two-sided And.
            If StartRange = EndRange Then
                NewFilter = New ComparisonOperator(FieldName, "=", StartValue)
            ElseIf StartRange = "" Then
                NewFilter = New ComparisonOperator(FieldName, "<=", EndValue)
            ElseIf EndRange = "" Then
                NewFilter = New ComparisonOperator(FieldName, ">=", StartValue)
            Else
                Dim Ops As New List(Of FilterOperator)
                Ops.Add(New ComparisonOperator(FieldName, ">=", StartValue))
                Ops.Add(New ComparisonOperator(FieldName, "<=", EndValue))
                NewFilter = New LogicalOperator("And", Ops)
            End If

            If NewFilter IsNot Nothing Then
                ' A comparison or an And cannot hold siblings, so the second range wraps both in a
                ' new Or; once Result is an Or, later ranges are appended to it.
                If Result Is Nothing Then
                    'First filter
                    Result = NewFilter
                ElseIf TypeOf Result Is ComparisonOperator OrElse (TypeOf Result Is LogicalOperator AndAlso Not DirectCast(Result, LogicalOperator).IsOr) Then
                    'Second filter : Create Or Filter
                    Dim Ops As New List(Of FilterOperator)
                    Ops.Add(Result)
                    Ops.Add(NewFilter)
                    Result = New LogicalOperator("Or", Ops)
                ElseIf TypeOf Result Is LogicalOperator Then
                    'More filters
                    DirectCast(Result, LogicalOperator).Operations.Add(NewFilter)
                End If
            End If

            'If not comma, then should be end of range string
            If TokenIndex >= RangeTokens.Count Then Exit Do
            ' For example, -5-6 leaves the index on the second hyphen and throws here.
            If RangeTokens(TokenIndex) <> "," Then Throw New ACCTivateException("Range separator expected")
            ' Skips the comma; a trailing comma, as in 1-2, , simply ends the loop.
            TokenIndex = TokenIndex + 1
        Loop

        Return Result
    End Function

    ''' <summary>
    ''' Appends ranges to Out and throws for any shape it cannot express as ranges on FieldName.
    ''' Nothing adds one Range with both bounds unset, an Or recurses into each child, and an And
    ''' must be exactly a &gt;= and a &lt;= on FieldName. Logical operators other than And and Or
    ''' add nothing.
    ''' </summary>
    Private Shared Sub ConvertToRanges(ByVal Filters As FilterOperator, ByVal Out As List(Of Range), ByVal FieldName As String, ByVal FieldType As Type)
        'Returns a list of ranges
        'Order numbers are assumed to be strings, since its easier to sort numberic ranges as String than as Integer (10 is not greater than 9 in integers)
        'Take the following example:
        ' -15,17-18

        If Filters Is Nothing Then
            'No filters whatsoever : Get everything
            Out.Add(New Range)
        ElseIf TypeOf Filters Is LogicalOperator Then
            Dim Filter As LogicalOperator = DirectCast(Filters, LogicalOperator)

            If String.Equals(Filter.Op, "And", StringComparison.InvariantCultureIgnoreCase) Then
                'And
                If Filter.Operations.Count <> 2 Then Throw New ACCTivateException("Unsupported filter for downloading orders")

                'Check for Min-Max range
                If TypeOf Filter.Operations(0) IsNot ComparisonOperator OrElse TypeOf Filter.Operations(1) IsNot ComparisonOperator Then Throw New ACCTivateException("Unsupported filter for downloading orders")
                If Not String.Equals(DirectCast(Filter.Operations(0), ComparisonOperator).Field, FieldName, StringComparison.CurrentCultureIgnoreCase) OrElse
                   Not String.Equals(DirectCast(Filter.Operations(1), ComparisonOperator).Field, FieldName, StringComparison.CurrentCultureIgnoreCase) Then
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If

                Dim StartID As Object
                Dim EndID As Object
                ' The pair may come in either order; two >= or two <= bounds are rejected.
                If Filter.Operations(0).Op = ">=" AndAlso Filter.Operations(1).Op = "<=" Then
                    StartID = DirectCast(Filter.Operations(0), ComparisonOperator).Value
                    EndID = DirectCast(Filter.Operations(1), ComparisonOperator).Value
                ElseIf Filter.Operations(0).Op = "<=" AndAlso Filter.Operations(1).Op = ">=" Then
                    StartID = DirectCast(Filter.Operations(1), ComparisonOperator).Value
                    EndID = DirectCast(Filter.Operations(0), ComparisonOperator).Value
                Else
                    Throw New ACCTivateException("Unsupported filter for downloading orders")
                End If

                Out.Add(New Range(StartID, EndID))
                Return
            ElseIf String.Equals(Filter.Op, "Or", StringComparison.InvariantCultureIgnoreCase) Then
                'Or : Handle each operation separately
                For Each Op As FilterOperator In Filter.Operations
                    ' Nested ranges land in the same Out list in tree order, so the tree built
                    ' from -15,17-18 yields empty..15 and then 17..18.
                    ConvertToRanges(Op, Out, FieldName, FieldType)
                Next
            Else
                'Cannot handle this
            End If
        ElseIf TypeOf Filters Is ComparisonOperator Then
            Dim Op As ComparisonOperator = DirectCast(Filters, ComparisonOperator)
            ' Only these five symbols are supported, so <> throws.
            If Op.Op <> "=" AndAlso Op.Op <> ">=" AndAlso Op.Op <> "<=" AndAlso Op.Op <> ">" AndAlso Op.Op <> "<" Then Throw New ACCTivateException("Unsupported filter for downloading orders")

            ' Field names match without regard to case.
            If Not String.Compare(Op.Field, FieldName, True) = 0 Then Throw New ACCTivateException("Unsupported filter for downloading orders")

            ' Each operator maps to one range, with an empty bound meaning no limit on that side.
            If Op.Op = "=" Then
                Out.Add(New Range(Op.Value, Op.Value))
            ElseIf Op.Op = ">=" Then
                Out.Add(New Range(Op.Value, ""))
            ElseIf Op.Op = "<=" Then
                Out.Add(New Range("", Op.Value))
            ElseIf Op.Op = ">" Then
                ' For whole-number fields a strict bound becomes inclusive by stepping past it, so
                ' > 9 gives 10..open; other types keep the value, so their range includes it.
                If FieldType Is GetType(Integer) Or FieldType Is GetType(Long) Then
                    'Increment by 1
                    Out.Add(New Range(Common.CLng2(Op.Value) + 1, ""))
                Else
                    Out.Add(New Range(Op.Value, ""))
                End If
            ElseIf Op.Op = "<" Then
                ' Likewise, < 10 on an integer field gives open..9.
                If FieldType Is GetType(Integer) Or FieldType Is GetType(Long) Then
                    'Decrement by 1
                    Out.Add(New Range("", Common.CLng2(Op.Value) - 1))
                Else
                    Out.Add(New Range("", Op.Value))
                End If
            End If
        Else
            Throw New ACCTivateException("Unsupported filter for downloading orders")
        End If
    End Sub

    ''' <summary>
    ''' Supplies a fresh list to the recursive overload; a Nothing filter yields one Range with both
    ''' bounds unset.
    ''' </summary>
    Public Shared Function ConvertToRanges(ByVal Filters As FilterOperator, ByVal FieldName As String, ByVal FieldType As Type) As List(Of Range)
        Dim Result As New List(Of Range)
        ConvertToRanges(Filters, Result, FieldName, FieldType)
        Return Result
    End Function

    ''' <summary>
    ''' Normalizes a tree. A logical node with one child is replaced by that child once, an empty
    ''' logical node becomes Nothing, and children are simplified recursively. A child with the same
    ''' operator as its parent is merged into it, so And(a, And(b, c)) becomes And(a, b, c), while
    ''' Or(a, And(b, c)) keeps the inner And.
    ''' </summary>
    Public Shared Function Simplify(ByVal Filter As FilterOperator) As FilterOperator
        'Retuns Nothing if there are no filters
        If TypeOf Filter Is LogicalOperator AndAlso DirectCast(Filter, LogicalOperator).Operations.Count = 1 Then Filter = DirectCast(Filter, LogicalOperator).Operations(0) 'Remove extra logical operators
        If TypeOf Filter Is LogicalOperator Then
            Dim LO As LogicalOperator = DirectCast(Filter, LogicalOperator)
            Dim Ops As New List(Of FilterOperator)
            If LO.Operations.Count = 0 Then
                Return Nothing
            Else
                For Each Op As FilterOperator In LO.Operations
                    Dim NewOp As FilterOperator = Simplify(Op)
                    If TypeOf NewOp Is LogicalOperator Then
                        Dim NewLO As LogicalOperator = DirectCast(NewOp, LogicalOperator)
                        ' Merging goes one level per call, but the child was already simplified,
                        ' so its own same-operator children were merged before this step.
                        If String.Equals(LO.Op, NewLO.Op, StringComparison.InvariantCultureIgnoreCase) Then
                            For Each NewLOSubOp As FilterOperator In NewLO.Operations
                                Ops.Add(NewLOSubOp)
                            Next
                        Else
                            Ops.Add(NewOp)
                        End If
                    Else
                        Ops.Add(NewOp)
                    End If
                Next
                Return New LogicalOperator(LO.Op, Ops)
            End If
        Else
            Return Filter
        End If
    End Function

    ''' <summary>
    ''' Within an Or, comparisons on the same field, ignoring case, are gathered together after each
    ''' child is regrouped first. Other children keep their order at the front, and then each field
    ''' adds its lone comparison or a nested Or, in dictionary enumeration order. Or(a = 1, b = 2, A
    ''' = 3) ends up holding b = 2 and Or(a = 1, A = 3). Non-Or input, an And included, is returned
    ''' without visiting its children.
    ''' </summary>
    Public Shared Function GroupOrsByField(ByVal Filter As FilterOperator) As FilterOperator
        'Groups the comparisons of an "Or" operation by field
        If TypeOf Filter Is LogicalOperator AndAlso String.Equals(DirectCast(Filter, LogicalOperator).Op, "Or", StringComparison.InvariantCultureIgnoreCase) Then
            Dim LO As LogicalOperator = DirectCast(Filter, LogicalOperator)
            Dim Ops As New List(Of FilterOperator)
            Dim FieldFilters As New Dictionary(Of String, List(Of FilterOperator))

            For Each Op As FilterOperator In LO.Operations
                Dim NewOp As FilterOperator = GroupOrsByField(Op)
                If TypeOf NewOp Is ComparisonOperator Then
                    Dim ComparisonOp As ComparisonOperator = DirectCast(NewOp, ComparisonOperator)
                    ' Lower-casing puts a and A in one bucket while each comparison keeps its own
                    ' casing.
                    Dim Key As String = LCase(ComparisonOp.Field)
                    If Not FieldFilters.ContainsKey(Key) Then FieldFilters.Add(Key, New List(Of FilterOperator))
                    FieldFilters(Key).Add(NewOp)
                Else
                    Ops.Add(NewOp)
                End If
            Next

            For Each kvp As KeyValuePair(Of String, List(Of FilterOperator)) In FieldFilters
                Dim Filters As List(Of FilterOperator) = kvp.Value
                If Filters.Count = 1 Then
                    'Only 1 item, don't change it
                    Ops.Add(Filters(0))
                Else
                    ' Reuses the parent's operator, which is Or here, so the grouped tree matches
                    ' the same rows.
                    Ops.Add(New LogicalOperator(LO.Op, Filters))
                End If
            Next

            Return New LogicalOperator(LO.Op, Ops)
        Else
            Return Filter
        End If
    End Function
End Class

''' <summary>
''' Leaf node that compares Field with Value using the symbol in Op.
''' </summary>
Public Class ComparisonOperator
    Inherits FilterOperator
    Public Field As String
    ''' <summary>
    ''' ParseRanges stores a String or a Date here; ToString quotes only strings.
    ''' </summary>
    Public Value As Object

    Public Sub New(ByVal Field As String, ByVal Op As String, ByVal Value As Object)
        Me.Field = Field
        Me.Op = Op
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' Strings are wrapped in single quotes, as in OrderNumber &gt;= '17', and other values go
    ''' through CStr.
    ''' </summary>
    Public Overrides Function ToString() As String
        If TypeOf Value Is String Then
            Return Field + " " + Op + " '" & Value & "'"
        Else
            Return Field + " " + Op + " " + CStr(Value)
        End If
    End Function
End Class

''' <summary>
''' Inner node that joins its children with Op.
''' </summary>
Public Class LogicalOperator
    Inherits FilterOperator
    Public Operations As New List(Of FilterOperator)

    ''' <summary>
    ''' The given list's items are copied into this node's own list, so later changes to that list
    ''' do not affect the node; Nothing leaves the node empty.
    ''' </summary>
    Public Sub New(ByVal Op As String, ByVal Operations As List(Of FilterOperator))
        Me.Op = Op
        If Operations IsNot Nothing Then
            Me.Operations.AddRange(Operations)
        End If
    End Sub

    Public Overrides Function ToString() As String
        '(filter1) And (filter2) ...
        '(filter1) Or (filter2) ...
        'Not (sub-filter)

        Dim Result As New Text.StringBuilder
        If Operations.Count = 0 Then
            'Return operator to allow everything
            Return "1 = 1"
        Else
            ' Not renders only its first child, and any further children are ignored.
            If String.Compare(Op, "Not", True) = 0 Then
                Result.Append(Op + " (" + Operations(0).ToString + ")")
            Else
                ' Separators go only between children, so a single child renders as (a = 1) with
                ' no operator.
                For i As Integer = 0 To Operations.Count - 1
                    Result.Append("(" + Operations(i).ToString + ")")
                    If i <> Operations.Count - 1 Then Result.Append(" " + Op + " ")
                Next
            End If

            Return Result.ToString
        End If
    End Function

    ''' <summary>
    ''' Only And maps to Or; anything else, including Or and Not, maps to And.
    ''' </summary>
    Public Shared Function InvertOp(ByVal Op As String) As String
        If String.Equals(Op, "And", StringComparison.InvariantCultureIgnoreCase) Then Return "Or"
        Return "And"
    End Function

    ''' <summary>
    ''' Gives the same mapping as InvertOp, applied to this node's own Op.
    ''' </summary>
    Public ReadOnly Property OpInverted As String
        Get
            Return If(IsAnd, "Or", "And")
        End Get
    End Property

    ''' <summary>
    ''' Ignores case, so AND, and and And all count.
    ''' </summary>
    Public ReadOnly Property IsAnd As Boolean
        Get
            Return String.Equals(Op, "And", StringComparison.InvariantCultureIgnoreCase)
        End Get
    End Property

    Public ReadOnly Property IsOr As Boolean
        Get
            Return String.Equals(Op, "Or", StringComparison.InvariantCultureIgnoreCase)
        End Get
    End Property
End Class

''' <summary>
''' Bounds of one range kept as text; the parameterless constructor leaves both unset, meaning no
''' limit.
''' </summary>
Public Class Range
    Public StartValue As String
    Public EndValue As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal StartValue As String, ByVal EndValue As String)
        Me.StartValue = StartValue
        Me.EndValue = EndValue
    End Sub

    Public Overrides Function ToString() As String
        ' Joins the bounds with a hyphen, so 17..18 prints as 17-18 and an empty start prints as
        ' -15.
        Return StartValue + "-" + EndValue
    End Function
End Class
End Namespace
