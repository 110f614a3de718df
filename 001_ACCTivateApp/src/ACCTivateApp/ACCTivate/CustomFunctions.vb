' Registers custom functions with DevExpress filtering and implements each one twice: Evaluate
' tests values in memory, and Format writes an equivalent SQL fragment. OffsetFromTodayFunctions
' is one class whose four shared instances each differ only by name, and both Evaluate and Format
' branch on that name. FindFunction matches text against parsed SearchTerms and caches them by
' search string. StringParameterFunctions compares a value with the current user or salesperson
' held in shared fields. Call each class's Register before parsing or evaluating criteria that use
' these names.
Imports DevExpress.Data.Filtering

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Defines a list of custom operators which use the today's date to calculate an offset.
    ''' </summary>
    Public Class OffsetFromTodayFunctions
        Implements ICustomFunctionOperatorBrowsable
        Implements ICustomFunctionOperatorFormattable

        ' Initialize object code =============================================

        Public Sub New(ByVal Name As String, ByVal Description As String)
            ' Name selects the comparison rule in Evaluate and Format, so it must be one of the
            ' four constants below. Description is what a filter editor shows for the function.
            m_Name = Name
            m_Description = Description
        End Sub ' New

        ' Define operators ===================================================

        Private Const DaysFromTodayOrEarlier As String = "DaysFromTodayOrEarlier"
        Private Const DaysFromTodayOrLater As String = "DaysFromTodayOrLater"
        Private Const DaysAgoOrEarlier As String = "DaysAgoOrEarlier"
        Private Const DaysAgoOrLater As String = "DaysAgoOrLater"

        ''' <summary>
        ''' The only instances Register exposes, one for each rule name. Because they are shared,
        ''' one object per rule serves the whole application.
        ''' </summary>
        Private Shared Instances() As OffsetFromTodayFunctions = { _
            New OffsetFromTodayFunctions(DaysFromTodayOrEarlier, "Is N days from today or earlier"), _
            New OffsetFromTodayFunctions(DaysFromTodayOrLater, "Is N days from today or later"), _
            New OffsetFromTodayFunctions(DaysAgoOrEarlier, "Is N days ago or earlier"), _
            New OffsetFromTodayFunctions(DaysAgoOrLater, "Is N days ago or later")}

        ' Data ===============================================================

        Protected m_Name As String
        Protected m_Description As String

        ' Class code =========================================================

        Public Shared Sub Register()

            For Each Instance As OffsetFromTodayFunctions In Instances
                ' Registers each instance in turn; calling Register again skips those already
                ' present, so repeated calls do not add duplicates.
                Register(Instance)
            Next
        End Sub

        Protected Shared Sub Register(ByVal Instance As ICustomFunctionOperator)
            ' Contains tests whether this same instance is already registered; this class does not
            ' override Equals.
            If Not CriteriaOperator.GetCustomFunctions().Contains(Instance) Then
                CriteriaOperator.RegisterCustomFunction(Instance)
            End If
        End Sub ' Register

        ' ICustomFunctionOperatorBrowsable implementation ====================

        Public ReadOnly Property MinOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MinOperandCount
            Get
                Return 2
            End Get
        End Property 'MinOperandCount

        Public ReadOnly Property MaxOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MaxOperandCount
            Get
                Return 2
            End Get
        End Property 'MaxOperandCount

        Public ReadOnly Property Description As String Implements ICustomFunctionOperatorBrowsable.Description
            Get
                Return m_Description
            End Get
        End Property 'Description

        Public ReadOnly Property Category As FunctionCategory Implements ICustomFunctionOperatorBrowsable.Category
            Get
                Return FunctionCategory.Logical
            End Get
        End Property 'Category

        ' ICustomFunctionOperator implementation =============================

        Public ReadOnly Property Name As String Implements ICustomFunctionOperator.Name
            Get
                Return m_Name
            End Get
        End Property 'Name

        Public Function IsValidOperandCount(ByVal Count As Integer) As Boolean Implements ICustomFunctionOperator.IsValidOperandCount
            ' Both operands are always required: the date being tested and the whole-day offset.
            Return Count = 2
        End Function 'ICustomFunctionOperator.IsValidOperandCount

        Public Function IsValidOperandType(ByVal OperandIndex As Integer, _
                                           ByVal OperandCount As Integer, _
                                           ByVal Type As Type) _
            As Boolean Implements ICustomFunctionOperator.IsValidOperandType
            ' Operand 0 must be a Date and operand 1 an Integer. Any other index leaves the
            ' function at its default value, False.
            If OperandIndex = 0 Then
                IsValidOperandType = Type Is GetType(Date)
            ElseIf OperandIndex = 1 Then
                IsValidOperandType = Type Is GetType(Integer)
            End If
        End Function 'ICustomFunctionOperator.IsValidOperandType

        Public Function ResultType(ParamArray Operands() As Type) As Type Implements ICustomFunctionOperator.ResultType
            Return GetType(Boolean)
        End Function 'ICustomFunctionOperator.ResultType

        Public Function Evaluate(ParamArray Operands() As Object) As Object Implements ICustomFunctionOperator.Evaluate
            ' CDate and CInt throw if an operand cannot be converted, including a null from a
            ' database field.
            Dim ToTest As Date = CDate(Operands(0))
            Dim Offset As Integer = CInt(Operands(1))

            ' The time of day is dropped before the comparison. For example, with Offset 3 and
            ' today being the 10th, DaysAgoOrEarlier is true for the 7th or earlier, and
            ' DaysFromTodayOrLater is true for the 13th or later.
            Select Case m_Name
                Case DaysFromTodayOrEarlier
                    Return ToTest.Date <= [DateAndTime].Today.AddDays(Offset)
                Case DaysFromTodayOrLater
                    Return ToTest.Date >= [DateAndTime].Today.AddDays(Offset)
                Case DaysAgoOrEarlier
                    Return ToTest.Date <= [DateAndTime].Today.AddDays(-Offset)
                Case DaysAgoOrLater
                    Return ToTest.Date >= [DateAndTime].Today.AddDays(-Offset)
                Case Else
                    Return False
            End Select
        End Function 'ICustomFunctionOperator.Evaluate

        ' ICustomFunctionOperatorFormattable implementation =============================

        Protected Function StripSingleQuotes(ByVal Value As String) As String
            ' Turns a provider-quoted literal back into plain text by removing the N' prefix and
            ' the closing quote and halving doubled quotes, so N'it''s' becomes it's. Other values
            ' are returned unchanged.
            If Value.StartsWith("N'") AndAlso Value.EndsWith("'") Then
                Return Value.Substring(2, Value.Length - 3).Replace("''", "'")
            Else
                Return Value
            End If
        End Function

        ''' <summary>
        ''' Produces the SQL form of the same test. The cutoff date is worked out when the SQL is
        ''' generated and written in as a fixed literal, so the SQL does not recompute today when it
        ''' runs.
        ''' </summary>
        Public Function Format(ProviderType As Type, ParamArray Operands As String()) As String Implements ICustomFunctionOperatorFormattable.Format
            Dim ColumnValue As String
            Dim Offset As Integer

            ' CONVERT(DATE, ...) drops the time of day from the column, matching the .Date used in
            ' Evaluate.
            ColumnValue = "CONVERT(DATE, " & Operands(0) & ")"
            ' A null offset is treated as 0, which compares against today. Otherwise the text goes
            ' through CInt2 with 0 as its second argument.
            If String.Equals(Operands(1), "null", StringComparison.InvariantCultureIgnoreCase) Then
                Offset = 0
            Else
                Offset = CInt2(Operands(1), 0).Value
            End If

            Select Case m_Name
                Case DaysFromTodayOrEarlier
                    ' With Offset 5 the fragment is CONVERT(DATE, col) <= followed by today plus
                    ' five days, as a quoted date from ToSQLDate.
                    Return ColumnValue & " <= '" & ([DateAndTime].Today.AddDays(Offset)).ToSQLDate & "'"
                Case DaysFromTodayOrLater
                    Return ColumnValue & " >= '" & ([DateAndTime].Today.AddDays(Offset)).ToSQLDate & "'"
                Case DaysAgoOrEarlier
                    Return ColumnValue & " <= '" & ([DateAndTime].Today.AddDays(Offset * -1)).ToSQLDate & "'"
                Case DaysAgoOrLater
                    Return ColumnValue & " >= '" & ([DateAndTime].Today.AddDays(Offset * -1)).ToSQLDate & "'"
                Case Else
                    ' A name that matches no rule gives an empty fragment rather than an
                    ' exception.
                    Return ""
            End Select
        End Function 'ICustomFunctionOperatorFormattable.Format

    End Class 'OffsetFromTodayFunctions

    ''' <summary>
    ''' Defines a custom operator which finds a search text within a string according to specific search terms.
    ''' </summary>
    Public Class FindFunction
        Implements ICustomFunctionOperatorBrowsable
        Implements ICustomFunctionOperatorFormattable

        ''' <summary>
        ''' One shared instance is registered, and Unregister removes it. Its cache therefore lasts
        ''' for the life of the application.
        ''' </summary>
        Private Shared Instance As FindFunction = New FindFunction()
        Private CachedTerms As ImmutableExpiringDictionary(Of String, SearchTerms) = New ImmutableExpiringDictionary(Of String, SearchTerms)(1)

        Public Shared Sub Register()
            If (Not CriteriaOperator.GetCustomFunctions().Contains(Instance)) Then
                CriteriaOperator.RegisterCustomFunction(Instance)
            End If
        End Sub

        Public Shared Function Unregister() As Boolean
            Return CriteriaOperator.UnregisterCustomFunction(Instance)
        End Function

        Private Function GetTermsObj(ToFind As String) As SearchTerms
            ' Parsing a search string into SearchTerms is done once for each distinct string;
            ' later calls with the same text reuse the cached object until it expires.
            Dim Terms As SearchTerms = ImmutableExpiringDictionary(Of String, SearchTerms).GetValue(CachedTerms, ToFind)
            If (Terms Is Nothing) Then
                Terms = New SearchTerms(ToFind)
                ImmutableExpiringDictionary(Of String, SearchTerms).Add(CachedTerms, ToFind, Terms)
            End If

            Return Terms
        End Function

        Public Function Evaluate(ByVal ParamArray operands() As Object) As Object Implements ICustomFunctionOperator.Evaluate
            ' Operand 0 is the text being searched and operand 1 is the search expression. Both
            ' are cast to String, so a value of another type throws here.
            Dim text As String = CType(operands(0), String)
            Dim ToFind As String = CType(operands(1), String)

            Dim Terms As SearchTerms = GetTermsObj(ToFind)
            ' The result is whatever SearchTerms.Match returns, so both the parsing rules and the
            ' matching rules live in SearchTerms.
            Return Terms.Match(New SearchText(text))
        End Function

        Public ReadOnly Property Name As String Implements ICustomFunctionOperator.Name
            Get
                Return "Find"
            End Get
        End Property

        Public Function ResultType(ByVal ParamArray operands() As Type) As Type Implements ICustomFunctionOperator.ResultType
            Return GetType(Boolean)
        End Function

        Public ReadOnly Property Category As FunctionCategory Implements ICustomFunctionOperatorBrowsable.Category
            Get
                Return CType(8, FunctionCategory)
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ICustomFunctionOperatorBrowsable.Description
            Get
                Return "Find"
            End Get
        End Property

        Public Function IsValidOperandCount(ByVal count As Integer) As Boolean Implements ICustomFunctionOperator.IsValidOperandCount
            Return count = 2
        End Function

        Public Function IsValidOperandType(ByVal operandIndex As Integer, ByVal operandCount As Integer, ByVal type As Type) As Boolean Implements ICustomFunctionOperator.IsValidOperandType
            Return type Is GetType(String)
        End Function

        Public ReadOnly Property MaxOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MaxOperandCount
            Get
                Return 2
            End Get
        End Property

        Public ReadOnly Property MinOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MinOperandCount
            Get
                Return 2
            End Get
        End Property

        Public Function Format(ByVal providerType As Type, ByVal ParamArray operands() As String) As String Implements ICustomFunctionOperatorFormattable.Format
            Dim Field As String = operands(0)
            Dim ToFind As String = CStr2(operands(1))
            ' Unwraps an N'...' literal in the same way StripSingleQuotes does: Mid(value, 3, Len
            ' - 3) on N'ab' gives ab, and doubled quotes become single.
            If (ToFind.StartsWith("N'") AndAlso ToFind.EndsWith("'")) Then ToFind = Replace(Mid(ToFind, 3, Len(ToFind) - 3), "''", "'")
            ' A double-quoted column name becomes a bracketed one, so "Name" becomes [Name],
            ' before the column is handed to SearchTerms.ToSql.
            If (Field.StartsWith("""") AndAlso Field.EndsWith("""")) Then Field = "[" & Mid(Field, 2, Len(Field) - 2) & "]"
            Dim Terms As SearchTerms = GetTermsObj(ToFind)
            Return Terms.ToSql(Field)
        End Function
    End Class

    ''' <summary>
    ''' Defines a list of custom operators which check for common string parameters.
    ''' </summary>
    Public Class StringParameterFunctions
        Implements ICustomFunctionOperatorBrowsable
        Implements ICustomFunctionOperatorFormattable
        Implements ICustomFunctionValueList


        ''' <summary>
        ''' These shared values must be assigned before filters are evaluated or formatted, because
        ''' GetParameterValue reads them on every call.
        ''' </summary>
        Public Shared LogonID As String
        Public Shared LogonName As String
        Public Shared SalespersonID As String
        Public Shared SalespersonName As String

        Private Shared Instance As StringParameterFunctions = New StringParameterFunctions()

        ' Register and Unregister functions

        Public Shared Sub Register()
            ' Rebuilds the instance if Unregister cleared it, so Register and Unregister can
            ' alternate.
            If Instance Is Nothing Then Instance = New StringParameterFunctions()
            If (Not CriteriaOperator.GetCustomFunctions().Contains(Instance)) Then
                CriteriaOperator.RegisterCustomFunction(Instance)
            End If
        End Sub

        Public Shared Function Unregister() As Boolean
            ' The result reports whether DevExpress removed the function. Instance is cleared
            ' whatever that result is.
            Dim Result As Boolean = CriteriaOperator.UnregisterCustomFunction(Instance)
            Instance = Nothing
            Return Result
        End Function

        Public Function Evaluate(ByVal ParamArray operands() As Object) As Object Implements ICustomFunctionOperator.Evaluate
            Dim text As String = CType(operands(0), String)
            Dim ParameterName As String = CType(operands(1), String)

            ' Get the value of the parameter
            Dim Value As String = GetParameterValue(ParameterName)
            ' The comparison ignores case. An unrecognised parameter name compares the text
            ' against an empty string.
            Return String.Compare(text, Value, True) = 0
        End Function

        Public ReadOnly Property Name As String Implements ICustomFunctionOperator.Name
            Get
                Return "MatchesParameter"
            End Get
        End Property

        Public Function ResultType(ByVal ParamArray operands() As Type) As Type Implements ICustomFunctionOperator.ResultType
            Return GetType(Boolean)
        End Function

        Public ReadOnly Property Category As FunctionCategory Implements ICustomFunctionOperatorBrowsable.Category
            Get
                Return CType(8, FunctionCategory)
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ICustomFunctionOperatorBrowsable.Description
            Get
                Return "Matches Parameter"
            End Get
        End Property

        ''' <summary>
        ''' Returns whether the number of operands the filter has is acceptable
        ''' </summary>
        Public Function IsValidOperandCount(ByVal count As Integer) As Boolean Implements ICustomFunctionOperator.IsValidOperandCount
            ' For any count other than 2, the function falls through and returns its default
            ' value, False.
            If (count = 2) Then Return True
        End Function

        Public Function IsValidOperandType(ByVal operandIndex As Integer, ByVal operandCount As Integer, ByVal type As Type) As Boolean Implements ICustomFunctionOperator.IsValidOperandType
            ' Allow parameter names as strings
            Return type Is GetType(String)
        End Function

        Public ReadOnly Property MaxOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MaxOperandCount
            Get
                Return 2
            End Get
        End Property

        Public ReadOnly Property MinOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MinOperandCount
            Get
                Return 2
            End Get
        End Property

        ' Gets the corresponding value for a parameter name
        Private Function GetParameterValue(ParameterName As String) As String

            ' The four names handled here match ValueList word for word; a name that differs in
            ' spelling or case gives an empty string.
            Select Case ParameterName
                Case "User ID"
                    Return LogonID
                Case "User Name"
                    Return LogonName
                Case "Salesperson ID"
                    Return SalespersonID
                Case "Salesperson Name"
                    Return SalespersonName
                Case Else
                    Return ""
            End Select
        End Function

        Public Function Format(ByVal providerType As Type, ByVal ParamArray operands() As String) As String Implements ICustomFunctionOperatorFormattable.Format
            Dim Field As String = operands(0)
            Dim ParameterName As String = CStr2(operands(1))
            ' Removes the provider's N'...' quoting from the parameter name so it can be looked
            ' up; for example N'User ID' becomes User ID.
            If (ParameterName.StartsWith("N'") AndAlso ParameterName.EndsWith("'")) Then ParameterName = Replace(Mid(ParameterName, 3, Len(ParameterName) - 3), "''", "'")
            If (Field.StartsWith("""") AndAlso Field.EndsWith("""")) Then Field = "[" & Mid(Field, 2, Len(Field) - 2) & "]"

            ' Get the value of the parameter
            Dim Value As String = GetParameterValue(ParameterName)

            ' The parameter is resolved now and written in as a quoted literal through DBQuote.
            ' The SQL therefore compares the column with the value at formatting time, for example
            ' [Rep] = followed by the quoted SalespersonID.
            Return Field + " = " & DBQuote(Value, True)
        End Function

        Public ReadOnly Property ValueList As String Implements ICustomFunctionValueList.ValueList
            Get
                ' The comma-separated choices offered for operand 1. They must stay in step with
                ' the cases in GetParameterValue.
                Return "User ID,User Name,Salesperson ID,Salesperson Name"
            End Get
        End Property

    End Class

End Namespace
