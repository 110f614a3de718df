' Filter tree model that adds custom function operators to the filter control and converts between
' criteria and the node tree. RegisterCustomNodeTypes fills shared lists of eligible functions,
' and each one gets the clause type 100 plus its registration index. ClauseTypeToCustomFunction
' and CustomFunctionToClauseType translate in both directions. CreateTree recursively parses a
' CriteriaOperator into group and clause nodes under a root group, and ToCriteria goes back
' through OurNodeToCriteriaProcessor. The registry is shared by all model instances and must be
' filled before criteria naming a custom function are loaded.
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.XtraEditors.Filtering

Namespace ACCTivateApp.ACCTivate
' Implements FilterTreeNodeModel for WinForms.
Public Class OurFilterTreeNodeModel
    Inherits DevExpress.XtraEditors.Filtering.WinFilterTreeNodeModel
    Public Sub New(ByVal Control As DevExpress.XtraEditors.FilterControl)
        MyBase.New(Control)
    End Sub

    ''' <summary>
    ''' Registered function names; a name's list index is its custom clause number minus 100.
    ''' </summary>
    Private Shared CustomNodeTypes As New List(Of String)
    ''' <summary>
    ''' Keyed by the same index as CustomNodeTypes; both only grow by appending, so they stay in
    ''' step.
    ''' </summary>
    Private Shared CustomNodeFunctions As New Dictionary(Of Integer, ICustomFunctionOperatorBrowsable)
    ''' <summary>
    ''' Maps a registered name to its clause type, so the third registered name yields 102. An
    ''' unregistered name throws, which also aborts tree building for criteria that use it.
    ''' </summary>
    Friend Shared Function CustomFunctionToClauseType(ByVal Name As String) As ClauseType
        If Not CustomNodeTypes.Contains(Name) Then
            Throw New Exception("Custom function " & Name & " not found.")
        End If
        Return CType(100 + CustomNodeTypes.IndexOf(Name), ClauseType)
    End Function
    ''' <summary>
    ''' Inverse mapping: 102 gives index 2. Values below 100 or past the registered count return
    ''' Nothing, which callers treat as a built-in operation.
    ''' </summary>
    Friend Shared Function ClauseTypeToCustomFunction(ByVal Value As ClauseType) As ICustomFunctionOperatorBrowsable
        Dim Index As Integer = Value - 100
        If Value < 100 OrElse Index >= CustomNodeTypes.Count Then
            Return Nothing
        End If
        Return CustomNodeFunctions(Index)
    End Function
    ''' <summary>
    ''' Probes the function with each candidate type in a fixed order and returns the first one it
    ''' accepts. A parameter valid for both Double and Integer is therefore reported as Double, and
    ''' String is the fallback when none is accepted.
    ''' </summary>
    Friend Shared Function GetParameterType(ByVal Func As ICustomFunctionOperatorBrowsable, ByVal ParameterIndex As Integer, ByVal ParameterCount As Integer) As Type
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(DateTime)) Then Return GetType(DateTime)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(Decimal)) Then Return GetType(Decimal)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(Double)) Then Return GetType(Double)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(Single)) Then Return GetType(Single)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(Long)) Then Return GetType(Long)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(Integer)) Then Return GetType(Integer)
        If Func.IsValidOperandType(ParameterIndex, ParameterCount, GetType(DateTime)) Then Return GetType(DateTime)
        Return GetType(String)
    End Function
    Friend Shared Function CustomFunctionCount() As Integer
        Return CustomNodeFunctions.Count
    End Function
    ''' <summary>
    ''' Scans the globally registered custom functions and keeps only browsable ones with a fixed
    ''' operand count of at least one, since the first operand is used for the property. Names
    ''' already present are skipped, so repeated calls add no duplicates.
    ''' </summary>
    Public Shared Sub RegisterCustomNodeTypes()
        For Each fop As ICustomFunctionOperator In CriteriaOperator.GetCustomFunctions()
            If Not (TypeOf fop Is ICustomFunctionOperatorBrowsable) Then Continue For
            Dim Op As ICustomFunctionOperatorBrowsable = CType(fop, ICustomFunctionOperatorBrowsable)
            If Op.MinOperandCount = Op.MaxOperandCount And Op.MinOperandCount >= 1 Then
                If Not CustomNodeTypes.Contains(Op.Name) Then
                    CustomNodeFunctions.Add(CustomNodeTypes.Count, Op)
                    CustomNodeTypes.Add(Op.Name)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every clause node this model creates is a CustomClauseNode, which is what lets the custom
    ''' operations be edited.
    ''' </summary>
    Public Overrides Function CreateClauseNode() As ClauseNode
        Return New CustomClauseNode(Me)
    End Function

    ''' <summary>
    ''' Uses the derived processor so custom clause types are written back as function operators.
    ''' </summary>
    Public Overrides Function ToCriteria(ByVal Node As INode) As CriteriaOperator
        Return New OurNodeToCriteriaProcessor().Process(Node)
    End Function

    ''' <summary>
    ''' The getter serializes the current tree; the setter rebuilds the tree from the given
    ''' criteria.
    ''' </summary>
    Public Property FilterCriteria() As CriteriaOperator
        Get
            Return ToCriteria(RootNode)
        End Get
        Set(ByVal value As CriteriaOperator)
            CreateTree(value)
        End Set
    End Property
    ''' <summary>
    ''' The root must be a group. An existing group is returned as is, a single node is wrapped in
    ''' an And group, and Nothing yields an empty And group.
    ''' </summary>
    Private Function NodeToGroupNode(ByVal Node As Node) As GroupNode
        If TypeOf Node Is GroupNode Then
            Return CType(Node, GroupNode)
        End If
        Dim resultNode As New GroupNode(Me)
        resultNode.NodeType = GroupType.And
        If Node IsNot Nothing Then
            resultNode.AddNode(Node)
        End If
        Return resultNode
    End Function
    ''' <summary>
    ''' Negates a node in place where possible. Groups toggle between And and NotAnd or between Or
    ''' and NotOr. Clauses swap to their complementary operation, so Less becomes GreaterOrEqual;
    ''' clauses with no complement fall back to NotNodeB.
    ''' </summary>
    Private Function NotNode(ByVal OriginalNode As Node) As Node
        If TypeOf OriginalNode Is GroupNode Then
            Dim gNode As GroupNode = Nothing
            gNode = CType(OriginalNode, GroupNode)
            Select Case gNode.NodeType
                Case GroupType.And
                    gNode.NodeType = GroupType.NotAnd
                Case GroupType.Or
                    gNode.NodeType = GroupType.NotOr
                Case GroupType.NotAnd
                    gNode.NodeType = GroupType.And
                Case GroupType.NotOr
                    gNode.NodeType = GroupType.Or
                ' Any other group type cannot be negated here, so the conversion yields Nothing.
                Case Else
                    Return Nothing
            End Select
            Return OriginalNode
        End If
        If TypeOf OriginalNode Is ClauseNode Then
            Dim cNode As ClauseNode = Nothing
            cNode = CType(OriginalNode, ClauseNode)
            Select Case cNode.Operation
                Case ClauseType.Equals
                    cNode.Operation = ClauseType.DoesNotEqual
                Case ClauseType.DoesNotEqual
                    cNode.Operation = ClauseType.Equals
                Case ClauseType.Less
                    cNode.Operation = ClauseType.GreaterOrEqual
                Case ClauseType.LessOrEqual
                    cNode.Operation = ClauseType.Greater
                Case ClauseType.Greater
                    cNode.Operation = ClauseType.LessOrEqual
                Case ClauseType.GreaterOrEqual
                    cNode.Operation = ClauseType.Less
                Case ClauseType.AnyOf
                    cNode.Operation = ClauseType.NoneOf
                Case ClauseType.NoneOf
                    cNode.Operation = ClauseType.AnyOf
                Case ClauseType.Between
                    cNode.Operation = ClauseType.NotBetween
                Case ClauseType.NotBetween
                    cNode.Operation = ClauseType.Between
                Case ClauseType.IsNull
                    cNode.Operation = ClauseType.IsNotNull
                Case ClauseType.IsNotNull
                    cNode.Operation = ClauseType.IsNull
                Case ClauseType.IsNullOrEmpty
                    cNode.Operation = ClauseType.IsNotNullOrEmpty
                Case ClauseType.IsNotNullOrEmpty
                    cNode.Operation = ClauseType.IsNullOrEmpty
                Case ClauseType.Contains
                    cNode.Operation = ClauseType.DoesNotContain
                Case ClauseType.DoesNotContain
                    cNode.Operation = ClauseType.Contains
                Case Else
                    Return NotNodeB(OriginalNode)
            End Select
            Return OriginalNode
        End If
        ' Reached for Nothing and for nodes that are neither groups nor clauses.
        Return NotNodeB(OriginalNode)
    End Function
    ''' <summary>
    ''' Negates by wrapping the node in a NotAnd group; Nothing stays Nothing, so a failed inner
    ''' conversion carries upward.
    ''' </summary>
    Private Function NotNodeB(ByVal OriginalNode As Node) As Node
        If OriginalNode Is Nothing Then
            Return Nothing
        End If
        Dim resultNode As New GroupNode(Me)
        resultNode.NodeType = GroupType.NotAnd
        resultNode.AddNode(OriginalNode)
        Return resultNode
    End Function
    ''' <summary>
    ''' Recursively converts criteria into nodes, returning Nothing when the criteria cannot be
    ''' shown as a tree. An operand that becomes a clause's first operand must be a property
    ''' reference, or the CType cast throws.
    ''' </summary>
    Private Function CriteriaOperatorToNode(ByVal Criteria As CriteriaOperator) As Node
        If TypeOf Criteria Is NotOperator Then
            Return NotNode(CriteriaOperatorToNode(CType(Criteria, UnaryOperator).Operand))
        End If
        If TypeOf Criteria Is GroupOperator Then
            Dim resultNode As GroupNode = Nothing
            Dim groupOp As GroupOperator
            groupOp = CType(Criteria, GroupOperator)
            resultNode = New GroupNode(Me)
            resultNode.NodeType = If(groupOp.OperatorType = GroupOperatorType.And, GroupType.And, GroupType.Or)
            For Each operand As CriteriaOperator In groupOp.Operands
                Dim subNode As Node = CriteriaOperatorToNode(operand)
                ' Stops at the first unconvertible operand instead of dropping it, so one
                ' unsupported part fails the whole group.
                If subNode Is Nothing Then Return Nothing
                resultNode.AddNode(subNode)
            Next
            Return resultNode
        End If
        If TypeOf Criteria Is FunctionOperator Then
            Dim resultNode As ClauseNode = Nothing
            Dim funcOperator As FunctionOperator
            Dim FirstOperandIndex As Integer = 0
            funcOperator = CType(Criteria, FunctionOperator)
            ' With no operands, resultNode stays Nothing and is returned as such.
            If (funcOperator.Operands.Count > 0) Then
                resultNode = CreateClauseNode()
                Select Case funcOperator.OperatorType
                    Case FunctionOperatorType.Custom
                        ' For custom functions, operand 0 holds the function name, so the property
                        ' is operand 1 and the values follow it.
                        Dim FuncName As String = CStr(CType(funcOperator.Operands(0), OperandValue).Value)
                        If FuncName = "Like" Then
                            resultNode.Operation = ClauseType.Like
                        Else
                            resultNode.Operation = CustomFunctionToClauseType(FuncName)
                        End If
                        ' A function name with no property operand cannot form a clause.
                        If funcOperator.Operands.Count = 1 Then
                            Return Nothing
                        End If
                        FirstOperandIndex = 1
                    Case FunctionOperatorType.StartsWith
                        resultNode.Operation = ClauseType.BeginsWith
                    Case FunctionOperatorType.EndsWith
                        resultNode.Operation = ClauseType.EndsWith
                    Case FunctionOperatorType.Contains
                        resultNode.Operation = ClauseType.Contains
                    Case FunctionOperatorType.IsOutlookIntervalBeyondThisYear
                        resultNode.Operation = ClauseType.IsBeyondThisYear
                    Case FunctionOperatorType.IsOutlookIntervalLastWeek
                        resultNode.Operation = ClauseType.IsLastWeek
                    Case FunctionOperatorType.IsOutlookIntervalLaterThisYear
                        resultNode.Operation = ClauseType.IsLaterThisYear
                    Case FunctionOperatorType.IsOutlookIntervalLaterThisMonth
                        resultNode.Operation = ClauseType.IsLaterThisMonth
                    Case FunctionOperatorType.IsOutlookIntervalLaterThisWeek
                        resultNode.Operation = ClauseType.IsLaterThisWeek
                    Case FunctionOperatorType.IsOutlookIntervalNextWeek
                        resultNode.Operation = ClauseType.IsNextWeek
                    Case FunctionOperatorType.IsOutlookIntervalEarlierThisYear
                        resultNode.Operation = ClauseType.IsEarlierThisYear
                    Case FunctionOperatorType.IsOutlookIntervalEarlierThisMonth
                        resultNode.Operation = ClauseType.IsEarlierThisMonth
                    Case FunctionOperatorType.IsOutlookIntervalEarlierThisWeek
                        resultNode.Operation = ClauseType.IsEarlierThisWeek
                    Case FunctionOperatorType.IsOutlookIntervalTomorrow
                        resultNode.Operation = ClauseType.IsTomorrow
                    Case FunctionOperatorType.IsOutlookIntervalToday
                        resultNode.Operation = ClauseType.IsToday
                    Case FunctionOperatorType.IsOutlookIntervalYesterday
                        resultNode.Operation = ClauseType.IsYesterday
                    Case FunctionOperatorType.IsOutlookIntervalPriorThisYear
                        resultNode.Operation = ClauseType.IsPriorThisYear
                    Case FunctionOperatorType.IsNullOrEmpty
                        resultNode.Operation = ClauseType.IsNullOrEmpty
                    Case Else
                        Return Nothing
                End Select
                ' Everything after the property becomes an additional operand; for example,
                ' Contains([Name], 'x') gives the property [Name] and one additional operand.
                resultNode.FirstOperand = CType(funcOperator.Operands(FirstOperandIndex), OperandProperty)
                For i As Integer = FirstOperandIndex + 1 To funcOperator.Operands.Count - 1
                    resultNode.AdditionalOperands.Add(funcOperator.Operands(i))
                Next
            End If
            Return resultNode
        End If
        If TypeOf Criteria Is BinaryOperator Then
            Dim resultNode As ClauseNode = Nothing
            Dim binaryCriteria As BinaryOperator = CType(Criteria, BinaryOperator)
            resultNode = CreateClauseNode()
            ' Only the six comparison operators map to clauses; any other binary operator is
            ' rejected.
            Select Case (binaryCriteria.OperatorType)
                Case BinaryOperatorType.Equal
                    resultNode.Operation = ClauseType.Equals
                Case BinaryOperatorType.NotEqual
                    resultNode.Operation = ClauseType.DoesNotEqual
                Case BinaryOperatorType.Greater
                    resultNode.Operation = ClauseType.Greater
                Case BinaryOperatorType.GreaterOrEqual
                    resultNode.Operation = ClauseType.GreaterOrEqual
                Case BinaryOperatorType.Less
                    resultNode.Operation = ClauseType.Less
                Case BinaryOperatorType.LessOrEqual
                    resultNode.Operation = ClauseType.LessOrEqual
                Case Else
                    Return Nothing
            End Select
            resultNode.FirstOperand = CType(binaryCriteria.LeftOperand, OperandProperty)
            resultNode.AdditionalOperands.Add(binaryCriteria.RightOperand)
            Return resultNode
        End If
        ' Each list item becomes one additional operand of an AnyOf clause.
        If TypeOf Criteria Is InOperator Then
            Dim resultNode As ClauseNode
            Dim inOp As InOperator
            resultNode = Nothing
            inOp = CType(Criteria, InOperator)
            resultNode = CreateClauseNode()
            resultNode.Operation = ClauseType.AnyOf
            resultNode.FirstOperand = CType(inOp.LeftOperand, OperandProperty)
            For Each operand As CriteriaOperator In inOp.Operands
                resultNode.AdditionalOperands.Add(operand)
            Next
            Return resultNode
        End If
        ' The begin and end expressions become the first and second additional operands, in that
        ' order.
        If TypeOf Criteria Is BetweenOperator Then
            Dim resultNode As ClauseNode
            Dim betweenCriteria As BetweenOperator
            resultNode = Nothing
            betweenCriteria = CType(Criteria, BetweenOperator)
            resultNode = CreateClauseNode()
            resultNode.Operation = ClauseType.Between
            resultNode.FirstOperand = CType(betweenCriteria.TestExpression, OperandProperty)
            resultNode.AdditionalOperands.Add(betweenCriteria.BeginExpression)
            resultNode.AdditionalOperands.Add(betweenCriteria.EndExpression)
            Return resultNode
        End If
        If TypeOf Criteria Is UnaryOperator AndAlso CType(Criteria, UnaryOperator).OperatorType = UnaryOperatorType.Not Then
            Dim unaryCriteria As UnaryOperator
            unaryCriteria = CType(Criteria, UnaryOperator)
            Return NotNode(CriteriaOperatorToNode(unaryCriteria.Operand))
        End If
        ' Among the remaining unary operators, only IsNull is converted.
        If TypeOf Criteria Is UnaryOperator Then
            Dim resultNode As ClauseNode
            Dim unaryCriteria As UnaryOperator
            resultNode = Nothing
            unaryCriteria = CType(Criteria, UnaryOperator)
            resultNode = CreateClauseNode()
            Select Case unaryCriteria.OperatorType
                Case UnaryOperatorType.IsNull
                    resultNode.Operation = ClauseType.IsNull
                Case Else
                    Return Nothing
            End Select
            resultNode.FirstOperand = CType(unaryCriteria.Operand, OperandProperty)
            Return resultNode
        End If
        If TypeOf Criteria Is NullOperator Then
            Dim ResultNode As ClauseNode
            Dim NullOp As NullOperator
            ResultNode = Nothing
            NullOp = CType(Criteria, NullOperator)
            ResultNode = CreateClauseNode()
            ResultNode.Operation = ClauseType.IsNull
            ResultNode.FirstOperand = CType(NullOp.Operand, OperandProperty)
            Return ResultNode
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' BeginUpdate and EndUpdate batch the rebuild into one RebuildWholeTree change. Focus is reset
    ''' to the new root's first position so it refers to a node in the rebuilt tree.
    ''' </summary>
    Public Sub CreateTree(ByVal Criteria As CriteriaOperator)
        BeginUpdate()
        RootNode = NodeToGroupNode(CriteriaOperatorToNode(Criteria))
        FocusInfo = New FilterControlFocusInfo(RootNode, 0)
        EndUpdate(DevExpress.XtraEditors.FilterChangedAction.RebuildWholeTree)
    End Sub
    ''' <summary>
    ''' The setter parses the string, rebuilds the tree through FilterCriteria, then raises
    ''' ModelChanged with an AddNode action and no specific node.
    ''' </summary>
    Public Property FilterString() As String
        Get
            Return CriteriaToString(Me.FilterCriteria)
        End Get
        Set(ByVal value As String)
            Me.FilterCriteria = CriteriaFromString(value)
            ModelChanged(New DevExpress.XtraEditors.FilterChangedEventArgs(DevExpress.XtraEditors.FilterChangedAction.AddNode, Nothing))
        End Set
    End Property
    ''' <summary>
    ''' Defined clause types use the base menu text. Custom types show the function's Description,
    ''' and an unregistered custom number shows "&lt;undefined&gt;".
    ''' </summary>
    Public Overrides Function GetMenuStringByType(ByVal Type As ClauseType) As String
        If [Enum].IsDefined(GetType(ClauseType), Type) Then Return MyBase.GetMenuStringByType(Type)
        Dim f As ICustomFunctionOperatorBrowsable = ClauseTypeToCustomFunction(Type)
        If f Is Nothing Then Return "<undefined>"
        Return f.Description
    End Function
End Class
End Namespace
