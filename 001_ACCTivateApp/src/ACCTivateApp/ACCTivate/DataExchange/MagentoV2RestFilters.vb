' Turns a FilterOperator tree into Magento REST searchCriteria query-string parameters.
' ToMagentoFilter simplifies the tree and rewrites it with ToAndsOfOrs into one comparison, one
' group, or an And of comparisons and Or groups. ToMagentoFilterB then writes each comparison as a
' field/value/condition_type triple, indexed by filter group and position. Magento ORs the filters
' within a group and ANDs the groups, which is why the tree must be reduced to this form first.
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange

  Public Class MagentoV2RestFilters

    ''' <summary>
    ''' An operator not listed gives an empty condition_type.
    ''' </summary>
    Private Shared Function ToConditionType(ByVal Op As String) As String
      Select Case Op
        Case "="
          Return "eq"
        Case "<="
          Return "lteq"
        Case "<"
          Return "lt"
        Case ">="
          Return "gteq"
        Case ">"
          Return "gt"
        Case "<>"
          Return "neq"
        Case Else
          Return ""
      End Select
    End Function

    ''' <summary>
    ''' Matching is case-insensitive. Unlisted field names pass through unchanged.
    ''' </summary>
    Private Shared Function ToField(ByVal Field As String) As String
      Select Case LCase(Field)
        Case "orderdate"
          Return "created_at"
        Case "ordernumber"
          Return "increment_id"
        Case "customerid"
          Return "customer_id"
        Case Else
          Return Field
      End Select
    End Function

    Private Shared Function ToValue(ByVal Value As Object) As String
      If (TypeOf Value Is DateTime) Then
        ' Dates are written as "yyyy-MM-dd HH:mm:ss", because the T and Z are replaced after
        ' formatting.
        Return Replace(Replace(FormatDate(CDate(Value), "yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'"), "T", " "), "Z", "")
      Else
        Return CStr2(Value)
      End If
    End Function

    Private Shared Function ToMagentoFilterB(ByVal Op As ComparisonOperator, ByVal GroupIndex As Integer, ByVal FilterIndex As Integer) As String
      Dim RetVal As New StringBuilder

      ' Each parameter starts with "&", so the result can be appended to an existing query string.
      ' Field and value are URL-escaped.
      RetVal.Append("&searchCriteria[filter_groups][" & GroupIndex & "][filters][" & FilterIndex & "][field]=" & EscapeURL(ToField(Op.Field)))
      RetVal.Append("&searchCriteria[filter_groups][" & GroupIndex & "][filters][" & FilterIndex & "][value]=" & EscapeURL(ToValue(Op.Value)))
      RetVal.Append("&searchCriteria[filter_groups][" & GroupIndex & "][filters][" & FilterIndex & "][condition_type]=" & EscapeURL(ToConditionType(Op.Op)))

      Return RetVal.ToString
    End Function

    Private Shared Function ToMagentoFilterB(ByVal Op As FilterOperator) As String
      If (Op Is Nothing) Then Return ""
      ' Depth 0 is a single comparison placed at group 0, filter 0. Under an And, each child
      ' becomes its own group, and an Or child's members fill that group. Under a depth-1 Or, all
      ' children share group 0. For example, And(A, Or(B, C)) gives A at [0][0], B at [1][0] and C
      ' at [1][1]. The casts rely on the shape that ToAndsOfOrs produces.
      Dim Depth = GroupDepth(Op)
      Dim Op2 As LogicalOperator = TryCast(Op, LogicalOperator)
      If (Depth = 0) Then
        Return ToMagentoFilterB(CType(Op, ComparisonOperator), 0, 0)
      ElseIf (Op2.IsAnd) Then
        Dim RetVal As New StringBuilder
        Dim GroupIndex As Integer = 0
        For Each Child In Op2.Operations
          Dim FilterIndex As Integer = 0
          If (TypeOf (Child) Is ComparisonOperator) Then
            RetVal.Append(ToMagentoFilterB(CType(Child, ComparisonOperator), GroupIndex, FilterIndex))
          Else
            For Each GrandChild In CType(Child, LogicalOperator).Operations
              RetVal.Append(ToMagentoFilterB(CType(GrandChild, ComparisonOperator), GroupIndex, FilterIndex))
              FilterIndex += 1
            Next
          End If
          GroupIndex += 1
        Next
        Return RetVal.ToString
      ElseIf (Op2.IsOr) Then
        Dim RetVal As New StringBuilder
        Dim FilterIndex As Integer = 0
        For Each Child In Op2.Operations
          RetVal.Append(ToMagentoFilterB(CType(Child, ComparisonOperator), 0, FilterIndex))
          FilterIndex += 1
        Next
        Return RetVal.ToString
      Else
        Return ""
      End If
    End Function

    Public Shared Function ToMagentoFilter(ByVal Op As FilterOperator) As String
      ' Simplifying first lets ToAndsOfOrs work on an already reduced tree.
      Dim Op2 As FilterOperator = FilterOperator.Simplify(Op)
      Op2 = ToAndsOfOrs(Op2)
      Return ToMagentoFilterB(Op2)
    End Function

    ''' <summary>
    ''' Repeats until the depth is at most 1, or is 2 under an And. An And at greater depth has each
    ''' child distributed in turn; any other operator is distributed as a whole. The result is
    ''' re-simplified on every pass. For example, Or(And(A, B), C) becomes groups Or(A, C) and Or(B,
    ''' C), joined by InvertOp of "Or".
    ''' </summary>
    Public Shared Function ToAndsOfOrs(ByVal Op As FilterOperator) As FilterOperator
      If (Op Is Nothing) Then Return Nothing
      Dim Depth = GroupDepth(Op)

      Do While (Depth > 1)

        If (Depth = 2 AndAlso String.Equals(CType(Op, LogicalOperator).Op, "And", StringComparison.InvariantCultureIgnoreCase)) Then
          Return Op
        End If

        Dim LOp = CType(Op, LogicalOperator)
        If (String.Equals(LOp.Op, "And", StringComparison.InvariantCultureIgnoreCase)) Then
          Dim NewChildren As New List(Of FilterOperator)
          For Each Child In LOp.Operations
            NewChildren.Add(DistributeChildren(Child))
          Next
          Op = FilterOperator.Simplify(New LogicalOperator(LOp.Op, NewChildren))
        Else
          Op = FilterOperator.Simplify(DistributeChildren(Op))
        End If
        Depth = GroupDepth(Op)
      Loop
      Return Op
    End Function

    ''' <summary>
    ''' Return the depth of the filter group.
    ''' 0 = No groups, just comparisons.
    ''' 1 = One group of comparisons.
    ''' 2 = A list of groups of comparisons.
    ''' 3 = A list of groups of groups.
    ''' ...etc.
    ''' </summary>
    Public Shared Function GroupDepth(ByVal Op As FilterOperator) As Integer
      ' Nothing, a comparison, or a logical operator with no children gives 0.
      Dim Depth = 0
      If (TypeOf Op Is LogicalOperator) Then
        For Each Child In CType(Op, LogicalOperator).Operations
          Depth = Math.Max(Depth, GroupDepth(Child) + 1)
        Next
      End If
      Return Depth
    End Function

    ''' <summary>
    ''' A child that is not a logical operator acts as a one-member group, so it is returned only
    ''' for index 0. Any index out of range gives Nothing.
    ''' </summary>
    Private Shared Function GetGrandchild(ByVal Op As FilterOperator, ByVal ChildIndex As Integer, ByVal GrandchildIndex As Integer) As FilterOperator
      If (Op Is Nothing OrElse Not TypeOf Op Is LogicalOperator) Then Return Nothing
      Dim Children = CType(Op, LogicalOperator).Operations
      If (Children Is Nothing OrElse ChildIndex < 0 OrElse ChildIndex >= Children.Count) Then Return Nothing
      Dim Child = Children(ChildIndex)
      If (TypeOf Child Is LogicalOperator) Then
        Dim Op2 = CType(Child, LogicalOperator)
        Dim GrandChildren = Op2.Operations
        If (GrandChildren Is Nothing OrElse GrandchildIndex < 0 OrElse GrandchildIndex >= GrandChildren.Count) Then Return Nothing
        Return GrandChildren(GrandchildIndex)
      Else
        If (GrandchildIndex = 0) Then
          Return Child
        End If
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' Builds every combination that takes one member from each child. Each combination is joined
    ''' with the node's own operator, and all combinations are joined under its InvertOp. The group
    ''' count is the product of the child sizes, so sizes 2, 3 and 1 give 6 groups. Leaves and empty
    ''' logical operators are returned as they are.
    ''' </summary>
    Private Shared Function DistributeChildren(ByVal Op As FilterOperator) As FilterOperator
      If (Not TypeOf Op Is LogicalOperator OrElse CType(Op, LogicalOperator).Operations.Count = 0) Then
        Return Op
      End If

      Dim Op2 As LogicalOperator = CType(Op, LogicalOperator)

      Dim CountList As New List(Of Integer)
      Dim IndexList As New List(Of Integer)
      For Each Child In Op2.Operations
        If (TypeOf Child Is LogicalOperator) Then
          CountList.Add((CType(Child, LogicalOperator)).Operations.Count)
        Else
          CountList.Add(1)
        End If
        IndexList.Add(0)
      Next
      Dim TopOp As String = LogicalOperator.InvertOp(Op2.Op)
      Dim BottomOp As String = Op2.Op

      Dim Groups As New List(Of FilterOperator)
      Do
        Dim NewGroup As New List(Of FilterOperator)
        For i = 0 To CountList.Count - 1
          NewGroup.Add(GetGrandchild(Op, i, IndexList(i)))
        Next
        Groups.Add(New LogicalOperator(BottomOp, NewGroup))

        ' IndexList works as a mixed-radix counter with the rightmost position moving fastest. The
        ' result is returned once every position has rolled over. Each position runs from 0 up to
        ' one below its CountList value, so GetGrandchild always finds a member.
        Dim Position As Integer = CountList.Count - 1
        Do
          If (Position < 0) Then
            Return New LogicalOperator(TopOp, Groups)
          End If
          If (IndexList(Position) + 1 < CountList(Position)) Then
            IndexList(Position) += 1
            Exit Do
          Else
            IndexList(Position) = 0
            Position -= 1
          End If
        Loop
      Loop
    End Function

    ''' <summary>
    ''' Creates one equality comparison per id under an Or, which ToMagentoFilter places as filters
    ''' of group 0. An empty list gives an Or with no members.
    ''' </summary>
    Public Shared Function CustomerIDsToFilter(ByVal CustomerIDs As List(Of String)) As FilterOperator
      Dim FilterSet As New List(Of FilterOperator)
      For Each CustomerID In CustomerIDs
        FilterSet.Add(New ComparisonOperator("CustomerID", "=", CustomerID))
      Next
      Return New LogicalOperator("Or", FilterSet)
    End Function

  End Class

End Namespace
