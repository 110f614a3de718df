' Turns a filter expression string into a readable English sentence for display. The constructor
' gathers filter columns from a grid or a DataTable and builds two lookups keyed by field name:
' caption and data type. It then parses the expression and hands the tree to Process. Process
' walks the tree recursively and sends each negation down through the ByRef Negated flag: a node
' that can word its own negation clears the flag, and ProcessNot adds "not" for any node that did
' not. Operators it cannot word are rendered as SQL text instead.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Filtering
Imports System.Data
Imports DevExpress.Data.Filtering
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Creates a user-friendly Filter Description for an existing Filter
''' Expression.
''' </summary>
''' <remarks>This class creates a user-friendly description for
''' the Filter Expression.</remarks>
Public Class FriendlyExpressionCreator

    'The user-friendly filter description
    Private m_Result As String

    'The columns available for the corresponding Constraint,
    'filled from either a DetailGrid or a DataTable
    Dim m_Columns As New FilterColumnCollection

    'A lookup table with field names and their associated
    'descriptions -- or "friendly" names
    Private m_Descriptions As New Dictionary(Of String, String)

    'A lookup table with field names and their associated
    'data type
    Private m_Types As New Dictionary(Of String, Type)

    ''' <summary>
    ''' Creates a friendly filter expression based upon the
    ''' supplied Criteria Operator.
    ''' </summary>
    ''' <param name="SourceControl">An object from which
    ''' columns can be drawn. This can be an instance of a
    ''' DetailGrid, or it can be
    ''' System.Data.DataTable</param>
    ''' <param name="Expression">The Filter Expression</param>
    Public Sub New(SourceControl As Object, Expression As String)
        ' The parsed criteria tree is used only within the constructor; only the finished text in
        ' m_Result outlives it.
        Dim coCriteria As CriteriaOperator

        ' The DetailGrid call is late-bound on the Object parameter. If the source is neither a
        ' DetailGrid nor a DataTable, m_Columns stays empty, every field is shown as
        ' "[FieldName]", and no date wording is used.
        If TypeOf SourceControl Is DetailGrid Then
            SourceControl.AddFilterColumns(m_Columns)
        ElseIf TypeOf SourceControl Is DataTable Then
            FilterControl.AddFilterColumns(DirectCast(SourceControl, DataTable).Columns, m_Columns)
        End If


        'Add to lookup table
        For Each FC As FilterColumn In m_Columns
            ' Dictionary.Add throws ArgumentException if two filter columns share a FieldName.
            ' Both lookups are filled together, so they always hold the same keys.
            m_Descriptions.Add(FC.FieldName, FC.ColumnCaption)
            m_Types.Add(FC.FieldName, FC.ColumnType)
        Next


        'Parse the Filter Expression into Criteria Operators
        coCriteria = CriteriaOperator.Parse(Expression)

        'Process the Criteria
        Me.m_Result = Process(coCriteria, False)
    End Sub

    ''' <summary>
    ''' Renders Op and then handles any negation that Process left unconsumed. It prefixes "not",
    ''' using parentheses for a group and a space otherwise. For example, a Not around an unhandled
    ''' binary operator comes back as "not " followed by its SQL text.
    ''' </summary>
    Private Function ProcessNot(Op As CriteriaOperator, ByRef Negated As Boolean) As String
        Dim Ret As String = ""

        Ret = Process(Op, Negated)

        If Negated Then
            ' A group always clears Negated inside Process, so in practice the parenthesised form
            ' is reached only if that changes.
            Dim NeedParens As Boolean = TypeOf Op Is GroupOperator
            Ret = "not" & If(NeedParens, "(", " ") & Ret & If(NeedParens, ")", "")
            ' Clearing the ByRef flag tells the caller the negation has been written out.
            Negated = False
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Applies De Morgan's rule to the joining word. A negated And is spoken as "or", and any other
    ''' group type is spoken as "and".
    ''' </summary>
    Private Shared Function NotGroupOperatorType(Op As DevExpress.Data.Filtering.GroupOperatorType) As DevExpress.Data.Filtering.GroupOperatorType
        Return If(Op = DevExpress.Data.Filtering.GroupOperatorType.And, DevExpress.Data.Filtering.GroupOperatorType.Or, DevExpress.Data.Filtering.GroupOperatorType.And)
    End Function

    ''' <summary>
    ''' Returns the English text for one criteria node and recurses into its children. When Negated
    ''' is True on entry, the node should word the inverse condition and set Negated to False if it
    ''' did so. A node of an unhandled type, or Nothing, yields an empty string.
    ''' </summary>
    Private Function Process(Criteria As CriteriaOperator, ByRef Negated As Boolean) As String
        Dim ret As String = ""

        If TypeOf Criteria Is GroupOperator Then
            Dim g As GroupOperator = Criteria
            ret = ""

            ' For example, Not([A] = 1 And [B] > 2) arrives here negated with And. It joins its
            ' parts with "or" and renders "A is not 1 or B is less than or equal to 2".
            Dim OperatorType As String = If(If(Negated, NotGroupOperatorType(g.OperatorType), g.OperatorType) = GroupOperatorType.And, "and", "or")

            For op As Integer = 0 To g.Operands.Count - 1
                If op <> 0 Then
                    ret = ret & " " & OperatorType & " "
                End If

                ' Parentheses are added when a child group joins with a different word than its
                ' parent. They are also added when the child is Not applied to a group of the
                ' parent's type, since negating that group flips its joining word. Under an And
                ' parent, Not(x And y) reads "x or y" and needs the brackets.
                Dim bParens = (Not (Not TypeOf g.Operands.Item(op) Is GroupOperator OrElse DirectCast(g.Operands.Item(op), GroupOperator).OperatorType = g.OperatorType) OrElse
                    (TypeOf g.Operands.Item(op) Is UnaryOperator AndAlso DirectCast(g.Operands.Item(op), UnaryOperator).OperatorType = UnaryOperatorType.Not AndAlso TypeOf DirectCast(g.Operands.Item(op), UnaryOperator).Operand Is GroupOperator AndAlso DirectCast(DirectCast(g.Operands.Item(op), UnaryOperator).Operand, GroupOperator).OperatorType = g.OperatorType))

                ' Wrapping Negated in parentheses passes a copy to the ByRef parameter. One child
                ' consuming the negation therefore cannot clear it for its siblings.
                ret = ret & (If(bParens, "(", "")) & ProcessNot(g.Operands(op), (Negated)) & (If(bParens, ")", ""))
            Next
            ' The group has distributed the negation into its operands, so the caller must not add
            ' another "not".
            Negated = False
        ElseIf TypeOf Criteria Is BinaryOperator Then
            ' sDays selects calendar wording ("before", "on or after") instead of numeric wording.
            ' It is set only when the left side is a known field whose column type is exactly
            ' DateTime.
            Dim sDays As Boolean
            Dim r As BinaryOperator = Criteria

            'Do we need to process this differently based upon data type?
            If TypeOf r.LeftOperand Is OperandProperty Then
                Dim OpP As OperandProperty
                OpP = r.LeftOperand
                sDays = m_Types.ContainsKey(OpP.PropertyName) AndAlso
                    m_Types.Item(OpP.PropertyName) Is GetType(DateTime)
            End If

            'Process the left operand
            ret = Process(r.LeftOperand, False) & " "

            ' Each comparison is inverted when negated. Not([Qty] < 5) becomes "Qty is greater
            ' than or equal to 5", and for a date field it becomes "is on or after".
            Select Case r.OperatorType
                Case BinaryOperatorType.Less
                    If sDays Then
                        ret = ret & (If(Negated, "is on or after", "is before"))
                    Else
                        ret = ret & (If(Negated, "is greater than or equal to", "is less than"))
                    End If
                Case BinaryOperatorType.LessOrEqual
                    If sDays Then
                        ret = ret & (If(Negated, "is after", "is on or before"))
                    Else
                        ret = ret & (If(Negated, "is greater than", "is less than or equal to"))
                    End If
                Case BinaryOperatorType.Greater
                    If sDays Then
                        ret = ret & (If(Negated, "is on or before", "is after"))
                    Else
                        ret = ret & (If(Negated, "is less than or equal to", "is greater than"))
                    End If
                Case BinaryOperatorType.GreaterOrEqual
                    If sDays Then
                        ret = ret & (If(Negated, "is before", "is on or after"))
                    Else
                        ret = ret & (If(Negated, "is less than", "is greater than or equal to"))
                    End If
                Case BinaryOperatorType.Equal
                    ret = ret & (If(Negated, "is not", "is"))
                Case BinaryOperatorType.NotEqual
                    ret = ret & (If(Negated, "is", "is not"))
                ' Returning here skips the text already built for the left operand and leaves
                ' Negated set. ProcessNot then writes "not " before the SQL text.
                Case Else
                    '' generate sql for criteria operator; the negation is left for ProcessNot
                    Return CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
            End Select
            ' Every comparison case above words its own negation, so the flag is consumed before
            ' the right operand is added.
            Negated = False
            ret = ret & " " & Process(r.RightOperand, False)
        ElseIf TypeOf Criteria Is FunctionOperator Then
            Dim f As FunctionOperator = Criteria

            Select Case f.OperatorType
                Case DevExpress.Data.Filtering.FunctionOperatorType.Custom
                    Dim myConstantOperator As ConstantValue = Nothing
                    Dim myCustomOperatorBase As ICustomFunctionOperator = Nothing
                    Dim myFunctionOperator As ICustomFunctionOperatorBrowsable = Nothing

                    ' The first operand of a custom function is expected to be a constant holding
                    ' the registered function name. Only functions that implement
                    ' ICustomFunctionOperatorBrowsable supply a Description to use as the verb.
                    If TypeOf f.Operands(0) Is ConstantValue Then
                        myConstantOperator = f.Operands(0)
                        myCustomOperatorBase = CriteriaOperator.GetCustomFunction(myConstantOperator.Value)
                        If TypeOf myCustomOperatorBase Is ICustomFunctionOperatorBrowsable Then
                            myFunctionOperator = myCustomOperatorBase
                        End If
                    End If

                    ' Text is built as "operand1 description [operand2]". Negated is untouched on
                    ' this path, so a surrounding Not comes out as a "not " prefix.
                    If myFunctionOperator IsNot Nothing Then
                        'This is an operator within another operator format
                        ret = Process(f.Operands(1), False) & " " & LCase(myFunctionOperator.Description)

                        If f.Operands.Count >= 3 Then
                            ret = ret & " " & Process(f.Operands(2), False)
                        End If
                    Else
                        '' generate sql for criteria operator
                        ret = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
                    End If

                Case Else
                    Dim sfn As String

                    ' Negated is passed ByRef so the name lookup can consume it. For example, a
                    ' negated Contains([Name], 'ab') gives "does not contain", and the result is
                    ' "Name does not contain 'ab'".
                    sfn = LCase(GetFriendlyFunctionName(f.OperatorType, Nothing, Negated))

                    'This is an operator within another operator format
                    If sfn <> "" Then
                        ' An empty name means there is no wording or no active localizer, so the
                        ' function falls back to SQL text below.
                        ret = Process(f.Operands(0), False) & " " & sfn
                        If f.Operands.Count >= 2 Then
                            ret = ret & " " & Process(f.Operands(1), False)
                        End If

                        '' a function we have to process with generic getter
                    Else
                        '' generate sql for criteria operator
                        ret = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
                    End If

            End Select
        ElseIf TypeOf Criteria Is UnaryOperator Then
            Dim uo As UnaryOperator = Criteria

            Select Case uo.OperatorType
                Case DevExpress.Data.Filtering.UnaryOperatorType.Not
                    ' Flipping the flag instead of setting it lets double negation cancel out:
                    ' Not(Not(x)) reaches x with Negated False.
                    Negated = Not Negated
                    ret = ProcessNot(uo.Operand, Negated)
                Case DevExpress.Data.Filtering.UnaryOperatorType.IsNull
                    Dim bParens As Boolean = TypeOf uo.Operand Is GroupOperator

                    ' A null test words its own negation, for example "Region is not null".
                    ret = (If(bParens, "(", "")) & Process(uo.Operand, False) & (If(bParens, ")", "")) & " is " & (If(Negated, "not ", "")) & "null"
                    Negated = False
                Case Else
                    '' generate sql for criteria operator
                    ret = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
            End Select
        ElseIf TypeOf Criteria Is ConstantValue Then
            Dim cvCriteria As ConstantValue = Criteria
            ' Text constants are quoted after passing through Common.PrepLIKEString.
            If TypeOf cvCriteria.Value Is String Then
                ret = "'" & Common.PrepLIKEString(cvCriteria.Value) & "'"
            ElseIf TypeOf cvCriteria.Value Is DateTime Then
                Dim d As DateTime
                d = cvCriteria.Value
                ' A date at exactly midnight prints with the current culture's short date pattern
                ' ("d"). Any other time prints date and short time ("g").
                If d.TimeOfDay = New TimeSpan(0) Then
                    ret = d.ToString("d")
                Else
                    ret = d.ToString("g")
                End If
            Else
                '' generate sql for criteria operator
                ret = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
            End If
        ElseIf TypeOf Criteria Is OperandValue Then
            ' The ConstantValue branch is tested first, so this branch formats any other
            ' OperandValue with the same rules.
            Dim ov As OperandValue = Criteria
            If TypeOf ov.Value Is String Then
                ret = "'" & Common.PrepLIKEString(ov.Value) & "'"
            ElseIf TypeOf ov.Value Is DateTime Then
                Dim d As DateTime
                d = ov.Value
                If d.TimeOfDay = New TimeSpan(0) Then
                    ret = d.ToString("d")
                Else
                    ret = d.ToString("g")
                End If
            Else
                '' generate sql for criteria operator
                ret = CriteriaToWhereClauseHelper.GetMsSqlWhere(Criteria)
            End If
        ElseIf TypeOf Criteria Is BetweenOperator Then
            Dim bt As BetweenOperator = Criteria
            ' Each bound that is a group gets its own parentheses, so its inner "and"/"or" cannot
            ' blend with the "and" between the bounds.
            Dim bParens As Boolean = TypeOf bt.BeginExpression Is GroupOperator

            ret = Process(bt.TestExpression, False) & " is " & (If(Negated, "not ", "")) & "between " & (If(bParens, "(", "")) & Process(bt.BeginExpression, False) & (If(bParens, ")", ""))
            bParens = TypeOf bt.EndExpression Is GroupOperator

            ret = ret & " and " & (If(bParens, "(", "")) & Process(bt.EndExpression, False) & (If(bParens, ")", ""))

            Negated = False
        ElseIf TypeOf Criteria Is InOperator Then
            Dim io As InOperator = Criteria
            ' A list of exactly one value reads as a plain equality, "Status is 'Open'". Any other
            ' count uses "is in (...)", and an empty list gives "is in ()".
            ret = Process(io.LeftOperand, False) & " is " & (If(Negated, "not ", "")) &
                           (If(io.Operands.Count <> 1, "in (", ""))
            If io.Operands.Count > 0 Then
                For Each op As CriteriaOperator In io.Operands
                    ret = ret & Process(op, False) & ", "
                Next
                ' Removes the ", " left after the last list item.
                ret = ret.Substring(0, Len(ret) - 2)
            End If
            ret = ret & (If(io.Operands.Count <> 1, ")", ""))
            Negated = False
        ElseIf TypeOf Criteria Is DevExpress.Data.Filtering.OperandProperty Then
            Dim op As OperandProperty
            Dim dc As DataColumn = Nothing

            op = Criteria

            ' A field found among the source columns is shown by its caption. Anything else keeps
            ' its raw name in square brackets.
            If m_Descriptions.ContainsKey(op.PropertyName) Then
                ret = m_Descriptions.Item(op.PropertyName)

            Else
                ret = "[" & op.PropertyName & "]"
            End If

        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns the user-friendly filter description.
    ''' </summary>
    ''' <value>The user-friendly filter description.</value>
    ''' <remarks>ReadOnly</remarks>
    Public ReadOnly Property Result As String
        Get
            ' Set once by the constructor, so every read returns the same text.
            Return m_Result
        End Get
    End Property

    ''' <summary>
    ''' Returns the human-friendly version of a function.
    ''' </summary>
    ''' <param name="OpType">The FunctionOperatorType</param>
    ''' <param name="DataType">The column data type upon
    ''' which the function operates.</param>
    ''' <param name="Negated">True if the function the caller is
    ''' requesting is the logical inverse of the function named
    ''' in FunctionOperatorType.</param>
    ''' <returns>A human-friendly function, or an empty string
    ''' if the return value cannot be ascertained.</returns>
    Private Shared Function GetFriendlyFunctionName(OpType As DevExpress.Data.Filtering.FunctionOperatorType,
                                                    DataType As Type, ByRef Negated As Boolean) As String

        ' stID is read only when s is still empty after the Select. The literal English cases
        ' therefore never consult the localizer.
        Dim stID As StringId
        Dim s As String = ""

        'Cannot continue without access to the
        'Localizer
        If Localizer.Active Is Nothing Then
            ' With no active localizer every type returns "", and Process then falls back to SQL
            ' text for the function.
            Return ""
        End If

        'Otherwise, look up the FunctionOperatorType and return
        'the User-friendly value
        Select Case OpType
            Case DevExpress.Data.Filtering.FunctionOperatorType.Contains
                If Negated Then
                    ' These five types supply their own negated wording and clear Negated, so no
                    ' later "not" is added.
                    s = "Does not contain"
                    Negated = False
                Else
                    stID = CType(261, StringId)
                End If
            Case DevExpress.Data.Filtering.FunctionOperatorType.EndsWith
                If Negated Then
                    s = "Does not end with"
                    Negated = False
                Else
                    stID = CType(260, StringId)
                End If
            Case DevExpress.Data.Filtering.FunctionOperatorType.StartsWith
                If Negated Then
                    s = "Does not start with"
                    Negated = False
                Else
                    stID = CType(259, StringId)
                End If
            Case DevExpress.Data.Filtering.FunctionOperatorType.IsNull
                If Negated Then
                    s = "Is not null"
                    Negated = False
                Else
                    stID = CType(149, StringId)
                End If
            Case DevExpress.Data.Filtering.FunctionOperatorType.IsNullOrEmpty
                If Negated Then
                    s = "Is not blank"
                    Negated = False
                Else
                    ' Is-null-or-empty is worded literally in both forms and never uses the
                    ' localizer.
                    s = "Is blank"
                End If
            ' The remaining types ignore Negated here. Their negation is handled by the "Is"
            ' rewrite after the lookup, or else left for ProcessNot.
            Case CType(72, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(172, StringId)
            Case CType(82, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(182, StringId)
            Case CType(80, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(180, StringId)
            Case CType(83, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(183, StringId)
            Case CType(81, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(181, StringId)
            Case CType(74, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(174, StringId)
            Case CType(76, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(176, StringId)
            Case CType(73, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(173, StringId)
            Case CType(75, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(175, StringId)
            Case CType(84, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(184, StringId)
            Case CType(78, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(178, StringId)
            Case CType(77, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(177, StringId)
            Case CType(79, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(179, StringId)
            Case CType(86, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(157, StringId)
            Case CType(85, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(158, StringId)
            Case CType(87, DevExpress.Data.Filtering.FunctionOperatorType)
                stID = CType(156, StringId)
            Case Else
                Return ""
        End Select

        ' For localized types, s is still empty at this point, so it is filled from the StringId
        ' chosen above.
        If s = "" Then s = Localizer.Active.GetLocalizedString(stID)

        s = Common.CStr2(s)

        ' A still-negated name starting with "Is " gets "not" inserted. For example, "Is X"
        ' becomes "Is not X". Mid(s, 4) keeps everything after the four-character prefix.
        If Negated And s.StartsWith("Is ") Then
            s = "Is not " & Mid(s, 4)
            Negated = False
        ElseIf Negated And s = "Is" Then
            s = "Is not"
            Negated = False
        End If

        ' If Negated is still True here, the caller's ProcessNot will add "not" in front of the
        ' whole phrase.
        Return s

    End Function

End Class
End Namespace
