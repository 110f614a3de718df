' Supplies date-period predicates, such as this week, last quarter or a chosen month, as
' DevExpress criteria custom functions, with one registered instance per relation code. Register
' builds or reuses an instance for each code, adds it to CriteriaOperator's function list and
' captures today's date into a shared Timestamp that every instance measures against. Evaluate
' answers the test in memory for one date, and Format writes the same test as SQL text over a
' column expression. ValueList offers the choices for the four Specific relations. Timestamp stays
' fixed until UpdateTimestamp is called again, so after midnight the results still refer to the
' earlier day.
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils

Namespace ACCTivateApp.ACCTivate
    Public Class DateFunctions
        Implements ICustomFunctionOperatorBrowsable, ICustomFunctionOperatorFormattable, ICustomFunctionValueList

        ''' <summary>
        ''' Each code selects the behavior of one instance through the Select Case blocks below.
        ''' Only SW, SM, SQ and SY take a second, text operand naming the period.
        ''' </summary>
        Public Const REL_BT As String = "BT" ' BeforeToday
        Public Const REL_TW As String = "TW" ' ThisWeek
        Public Const REL_TM As String = "TM" ' ThisMonth
        Public Const REL_TQ As String = "TQ" ' ThisQuarter
        Public Const REL_TY As String = "TY" ' ThisYear
        Public Const REL_LW As String = "LW" ' LastWeek
        Public Const REL_LM As String = "LM" ' LastMonth
        Public Const REL_LQ As String = "LQ" ' LastQuarter
        Public Const REL_LY As String = "LY" ' LastYear
        Public Const REL_SW As String = "SW" ' SpecificWeek
        Public Const REL_SM As String = "SM" ' SpecificMonth
        Public Const REL_SQ As String = "SQ" ' SpecificQuarter
        Public Const REL_SY As String = "SY" ' Specificyear
        Public Const REL_WTD As String = "WTD" ' WeekToDate
        Public Const REL_MTD As String = "MTD" ' MonthToDate
        Public Const REL_YTD As String = "YTD" ' YearToDate
        Public Const REL_LYTD As String = "LYTD" ' Previous Year To Date
        Public Const REL_LYMTD As String = "LMTD" ' Previous Year Month To Date

        ''' <summary>
        ''' Relation code fixed at construction. Every member switches on it, and an unrecognized
        ''' code falls through to empty or fallback results.
        ''' </summary>
        Dim Relation As String
        ''' <summary>
        ''' Holds at most one instance per code, so repeated Register calls reuse objects instead of
        ''' creating and registering duplicates.
        ''' </summary>
        Private Shared Instances As New Dictionary(Of String, DateFunctions)
        ''' <summary>
        ''' Shared reference day for all instances, set to Today (midnight) by UpdateTimestamp.
        ''' Evaluate, Format and ValueList all read it rather than the clock, so their results agree
        ''' with each other until it is refreshed.
        ''' </summary>
        Private Shared Timestamp As Date

        Public Sub New(Relation As String)
            Me.Relation = Relation
        End Sub

        Public Shared Sub Register()
            For Each Relation As String In New String() {REL_BT, REL_TW, REL_TM, REL_TQ, REL_TY, _
                REL_LW, REL_LM, REL_LQ, REL_LY, _
                REL_SW, REL_SM, REL_SQ, REL_SY, _
                REL_WTD, REL_MTD, REL_YTD, REL_LYTD, REL_LYMTD
            }
                RegisterInstance(Relation)
            Next
            ' Timestamp is refreshed after the instances are registered, so calling Register again
            ' also rolls the reference day forward.
            UpdateTimestamp()
        End Sub

        Public Shared Sub UpdateTimestamp()
            Timestamp = Today
        End Sub

        Private Shared Sub RegisterInstance(Relation As String)
            Dim Instance As DateFunctions
            ' An existing instance is reused, and the membership test below then skips
            ' registration when DevExpress already lists that instance.
            If Instances.ContainsKey(Relation) Then
                Instance = Instances(Relation)
            Else
                Instance = New DateFunctions(Relation)
                Instances.Add(Relation, Instance)
            End If
            If Not CriteriaOperator.GetCustomFunctions().Contains(Instance) Then
                CriteriaOperator.RegisterCustomFunction(Instance)
            End If
        End Sub

        ''' <summary>
        ''' Removes every cached instance from CriteriaOperator and returns False if any single
        ''' removal fails. The cache is cleared either way, while Timestamp keeps its value.
        ''' </summary>
        Public Shared Function Unregister() As Boolean
            Dim Ret As Boolean = True
            For Each Relation As String In Instances.Keys
                If Not CriteriaOperator.UnregisterCustomFunction(Instances(Relation)) Then
                    Ret = False
                End If
            Next
            Instances.Clear()
            Return Ret
        End Function

        ''' <summary>
        ''' Maps month 1-12 to quarter 1-4 by integer division: month 5 gives (4 \ 3) + 1 = 2, and
        ''' month 12 gives (11 \ 3) + 1 = 4.
        ''' </summary>
        Private Function Quarter(ByVal Value As Date) As Integer
            Return ((Value.Month - 1) \ 3) + 1
        End Function

        ''' <summary>
        ''' Writes the same quarter arithmetic as SQL text around an expression that is already
        ''' formatted, for use inside Format.
        ''' </summary>
        Private Function QuarterSQL(ByVal ValueSQL As String) As String
            Return "((MONTH(" & ValueSQL & ") - 1) / 3 + 1)"
        End Function

        Public Function Evaluate(ParamArray operands() As Object) As Object Implements ICustomFunctionOperator.Evaluate
            Dim Value As Date
            Dim ParameterSQL As String = ""
            ' A missing date matches no relation.
            If operands(0) Is Nothing OrElse IsDBNull(operands(0)) Then Return False

            Value = CDate(operands(0))
            ' Only the Specific relations receive a second operand; for all other relations
            ' ParameterSQL stays empty.
            If UBound(operands) > 0 Then ParameterSQL = CStr2(operands(1))

            ' Defaults describe the period containing Timestamp. The Specific cases hand them,
            ' with the parameter text, to the parse helpers and then compare against the values
            ' they hold afterward.
            Dim Year As Integer = Timestamp.Year
            Dim Month As Integer = Timestamp.Month
            Dim YearWeek As Integer = IsoWeekYear(Timestamp)
            Dim Week As Integer = IsoWeek(Timestamp)
            Dim QuarterNumber As Integer = Quarter(Timestamp)

            Select Case Relation
                Case REL_BT
                    ' Before today
                    Return (Value < Timestamp.Date)

                ' Weeks here run Sunday to Saturday because DayOfWeek counts Sunday as 0. On a
                ' Wednesday (3) the range runs from 3 days back up to, but excluding, 4 days
                ' ahead. Both bounds are at midnight, so any time on Saturday still qualifies.
                Case REL_TW
                    ' This Week
                    Return (Value >= Timestamp.Date.AddDays(-Timestamp.DayOfWeek) AndAlso _
                        Value < Timestamp.Date.AddDays(7 - Timestamp.DayOfWeek))

                Case REL_TM
                    ' This Month
                    Return (Value.Year = Timestamp.Year AndAlso Value.Month = Timestamp.Month)

                Case REL_TQ
                    ' This Quarter
                    Return (Value.Year = Timestamp.Year AndAlso Quarter(Value) = Quarter(Timestamp))

                Case REL_TY
                    ' This Year
                    Return (Value.Year = Timestamp.Year)

                Case REL_LW
                    ' Last Week
                    Return (Value >= Timestamp.Date.AddDays(-Timestamp.DayOfWeek - 7) AndAlso _
                        Value < Timestamp.Date.AddDays(-Timestamp.DayOfWeek))

                ' Compares months as a running count Year*12 + Month - 1, so the year boundary
                ' needs no special case. With Timestamp in January of year Y the right side is
                ' Y*12 - 1, which equals December of Y - 1 as (Y-1)*12 + 12 - 1.
                Case REL_LM
                    ' Last Month
                    Return (Value.Year * 12 + Value.Month - 1 = Timestamp.Year * 12 + Timestamp.Month - 2)

                ' Uses the same running count with four quarters per year, so in Q1 the target
                ' becomes Q4 of the previous year.
                Case REL_LQ
                    ' Last Quarter
                    Return (Value.Year * 4 + Quarter(Value) - 1 = Timestamp.Year * 4 + Quarter(Timestamp) - 2)

                Case REL_LY
                    ' Last Year
                    Return Value.Year = Timestamp.Year - 1

                ' Uses ISO week numbering through IsoWeekYear and IsoWeek, unlike the Sunday-based
                ' ranges of TW and LW.
                Case REL_SW
                    ' Specific Week
                    WeekTryParse(Timestamp, ParameterSQL, YearWeek, Week)
                    Return (IsoWeekYear(Value) = YearWeek AndAlso IsoWeek(Value) = Week)

                Case REL_SM
                    ' Specific Month
                    MonthTryParse(Timestamp, ParameterSQL, Year, Month)
                    Return Value.Year = Year AndAlso Value.Month = Month

                Case REL_SQ
                    ' Specific Quarter
                    QuarterTryParse(Timestamp, ParameterSQL, Year, QuarterNumber)
                    Return Value.Year = Year AndAlso Quarter(Value) = QuarterNumber

                Case REL_SY
                    ' Specific Year
                    YearTryParse(Timestamp, ParameterSQL, Year)
                    Return Value.Year = Year

                ' The lower bound matches TW. Comparing Value.Date lets any time today pass while
                ' excluding the rest of the week that TW would admit.
                Case REL_WTD
                    ' Week To Date
                    Return (Value >= Timestamp.Date.AddDays(-Timestamp.DayOfWeek) AndAlso _
                            Not (Value.Date > Timestamp.Date))

                Case REL_MTD
                    ' Month To Date
                    Return (Value.Year = Timestamp.Year AndAlso Value.Month = Timestamp.Month AndAlso _
                            Not (Value.Date > Timestamp.Date))

                Case REL_YTD
                    ' Year To Date
                    Return (Value.Year = Timestamp.Year AndAlso _
                        Not (Value.Date > Timestamp.Date))

                ' AddYears(-1) turns 29 February into 28 February, which becomes the cutoff in the
                ' previous year.
                Case REL_LYTD
                    ' Last Year To Date
                    Return (Value.Year = Timestamp.Year - 1 AndAlso _
                            Not (Value.Date > Timestamp.Date.AddYears(-1)))

                ' Adds the month match to the same one-year-back cutoff, so only the current
                ' month's days up to the same day last year pass.
                Case REL_LYMTD
                    ' Last Year Month To Date
                    Return (Value.Year = Timestamp.Year - 1 AndAlso Value.Month = Timestamp.Month AndAlso _
                            Not (Value.Date > Timestamp.Date.AddYears(-1)))
            End Select
            ' Reached only for an unrecognized Relation.
            Return False
        End Function

        ''' <summary>
        ''' This is the function name that criteria text uses to call the instance. An unrecognized
        ''' code gives an empty name.
        ''' </summary>
        Public ReadOnly Property Name As String Implements ICustomFunctionOperator.Name
            Get
                Select Case Me.Relation
                    Case REL_BT
                        Return "IsBeforeToday"
                    Case REL_TW
                        Return "IsThisWeek"
                    Case REL_TM
                        Return "IsThisMonth"
                    Case REL_TQ
                        Return "IsThisQuarter"
                    Case REL_TY
                        Return "IsThisYear"
                    Case REL_LW
                        Return "IsLastWeek"
                    Case REL_LM
                        Return "IsLastMonth"
                    Case REL_LQ
                        Return "IsLastQuarter"
                    Case REL_LY
                        Return "IsLastYear"
                    Case REL_SW
                        Return "IsSpecificWeek"
                    Case REL_SM
                        Return "IsSpecificMonth"
                    Case REL_SQ
                        Return "IsSpecificQuarter"
                    Case REL_SY
                        Return "IsSpecificYear"
                    Case REL_WTD
                        Return "IsWeekToDate"
                    Case REL_MTD
                        Return "IsMonthToDate"
                    Case REL_YTD
                        Return "IsYearToDate"
                    Case REL_LYTD
                        Return "IsLastYearToDate"
                    Case REL_LYMTD
                        Return "IsLastYearMonthToDate"
                End Select
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Every relation is a predicate, whatever the operand types.
        ''' </summary>
        Public Function ResultType(ParamArray operands() As Type) As Type Implements ICustomFunctionOperator.ResultType
            Return GetType(Boolean)
        End Function

        Public ReadOnly Property Category As FunctionCategory Implements ICustomFunctionOperatorBrowsable.Category
            Get
                Return FunctionCategory.Logical
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ICustomFunctionOperatorBrowsable.Description
            Get
                Select Case Me.Relation
                    Case REL_BT
                        Return "Is prior to today"
                    Case REL_TW
                        Return "Is this week"
                    Case REL_TM
                        Return "Is this month"
                    Case REL_TQ
                        Return "Is this quarter"
                    Case REL_TY
                        Return "Is this year"
                    Case REL_LW
                        Return "Is last week"
                    Case REL_LM
                        Return "Is last month"
                    Case REL_LQ
                        Return "Is last quarter"
                    Case REL_LY
                        Return "Is last year"
                    Case REL_SW
                        Return "Is in specific week"
                    Case REL_SM
                        Return "Is in specific month"
                    Case REL_SQ
                        Return "Is in specific quarter"
                    Case REL_SY
                        Return "Is in specific year"
                    Case REL_WTD
                        Return "Is week-to-date"
                    Case REL_MTD
                        Return "Is month-to-date"
                    Case REL_YTD
                        Return "Is year-to-date"
                    Case REL_LYTD
                        Return "Is last year-to-date"
                    Case REL_LYMTD
                        Return "Is last year month-to-date"
                End Select
                Return "<undefined>"
            End Get
        End Property

        ''' <summary>
        ''' The count must equal MaxOperandCount exactly, because MinOperandCount returns the same
        ''' value: two for the Specific relations and one otherwise.
        ''' </summary>
        Public Function IsValidOperandCount(ByVal count As Integer) As Boolean Implements ICustomFunctionOperatorBrowsable.IsValidOperandCount
            Return count = Me.MaxOperandCount
        End Function

        ''' <summary>
        ''' The first operand must be a Date and the second a String, and any further index is
        ''' rejected. Types are compared by identity, so Nullable(Of Date) does not pass.
        ''' </summary>
        Public Function IsValidOperandType(ByVal operandIndex As Integer, ByVal operandCount As Integer, ByVal type As Type) As Boolean Implements ICustomFunctionOperatorBrowsable.IsValidOperandType
            If operandIndex = 0 Then Return type Is GetType(Date)
            If operandIndex = 1 Then Return type Is GetType(String)
            Return False
        End Function

        Public ReadOnly Property MaxOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MaxOperandCount
            Get
                If Common.IsIn(Relation, REL_SW, REL_SM, REL_SQ, REL_SY) Then
                    Return 2
                Else
                    Return 1
                End If
            End Get
        End Property

        Public ReadOnly Property MinOperandCount As Integer Implements ICustomFunctionOperatorBrowsable.MinOperandCount
            Get
                Return Me.MaxOperandCount
            End Get
        End Property

        Private Function FormatDate(ByVal Value As Nullable(Of Date)) As String
            If Value.HasValue = False Then Return ""
            Return Value.Value.ToString("s")
        End Function

        ''' <summary>
        ''' Turns the predicate into SQL text. The operands arrive already rendered: operands(0) is
        ''' a column or expression string, and operands(1), when present, is a quoted literal.
        ''' providerType is not consulted, so every provider receives the same syntax.
        ''' </summary>
        Public Function Format(providerType As System.Type, ParamArray operands As String()) As String Implements DevExpress.Data.Filtering.ICustomFunctionOperatorFormattable.Format
            Dim Expression As String
            Dim ParameterSQL As String = ""

            Expression = operands(0)
            If UBound(operands) > 0 Then
                ParameterSQL = CStr2(operands(1))

                ' Strips the N'...' or '...' quoting and undoes doubled quotes. For example,
                ' N'ab''c' has length 8; Mid from position 3 for 5 characters gives ab''c, and the
                ' replacement then gives ab'c.
                If ParameterSQL.StartsWith("N'") AndAlso ParameterSQL.EndsWith("'") Then
                    ParameterSQL = Mid(ParameterSQL, 3, Len(ParameterSQL) - 3)
                    ParameterSQL = Replace(ParameterSQL, "''", "'")
                ElseIf ParameterSQL.StartsWith("'") AndAlso ParameterSQL.EndsWith("'") Then
                    ParameterSQL = Mid(ParameterSQL, 2, Len(ParameterSQL) - 2)
                    ParameterSQL = Replace(ParameterSQL, "''", "'")
                End If

            End If

            ' Same current-period defaults as in Evaluate, which keeps the SQL and in-memory
            ' results aligned.
            Dim Year As Integer = Timestamp.Year
            Dim Month As Integer = Timestamp.Month
            Dim YearWeek As Integer = IsoWeekYear(Timestamp)
            Dim Week As Integer = IsoWeek(Timestamp)
            Dim QuarterNumber As Integer = Quarter(Timestamp)

            Select Case Relation

                ' Dates are written with the sortable "s" pattern (yyyy-MM-ddTHH:mm:ss) inside
                ' single quotes, and the database converts the string for the comparison.
                Case REL_BT
                    ' Before today
                    Return Expression & " < '" & Timestamp.Date.ToString("s") & "'"

                Case REL_TW
                    ' This Week
                    Return Expression & " >= '" & Timestamp.Date.AddDays(-Timestamp.DayOfWeek).ToString("s") & "' AND " & _
                            Expression & " < '" & Timestamp.Date.AddDays(7 - Timestamp.DayOfWeek).ToString("s") & "'"

                Case REL_TM
                    ' This Month
                    Return "YEAR(" & Expression & ") = " & Timestamp.Year & " AND MONTH(" & Expression & ") = " & Timestamp.Month

                Case REL_TQ
                    'This Quarter
                    Return "YEAR(" & Expression & ") = " & Timestamp.Year & " AND " & QuarterSQL(Expression) & " = " & Quarter(Timestamp)

                Case REL_TY
                    ' This Year
                    Return "YEAR(" & Expression & ") = " & Timestamp.Year

                Case REL_LW
                    ' Last Week
                    Return Expression & " >= '" & Timestamp.Date.AddDays(-Timestamp.DayOfWeek - 7).ToString("s") & "' AND " & _
                            Expression & " < '" & Timestamp.Date.AddDays(-Timestamp.DayOfWeek).ToString("s") & "'"

                ' The right side is computed here as a plain number, so the database only
                ' evaluates the left side for each row.
                Case REL_LM
                    ' Last Month
                    Return "YEAR(" & Expression & ") * 12 + MONTH(" & Expression & ") - 1 = " & (Timestamp.Year * 12 + Timestamp.Month - 2)

                Case REL_LQ
                    'Last Quarter
                    Return "YEAR(" & Expression & ") * 4 + " & QuarterSQL(Expression) & " - 1 = " & (Timestamp.Year * 4 + Quarter(Timestamp) - 2)

                Case REL_LY
                    ' Last Year
                    Return "YEAR(" & Expression & ") = " & CStr(Timestamp.Year - 1)

                Case REL_SW
                    ' Specific Week
                    WeekTryParse(Timestamp, ParameterSQL, YearWeek, Week)
                    ' Half-open range from the start returned by IsoWeekStart to seven days later,
                    ' so every time on the week's last day is included.
                    Return Expression & " >= '" & IsoWeekStart(YearWeek, Week).ToString("s") & "' AND " & _
                            Expression & " < '" & IsoWeekStart(YearWeek, Week).AddDays(7).ToString("s") & "'"

                Case REL_SM
                    ' Specific Month
                    MonthTryParse(Timestamp, ParameterSQL, Year, Month)
                    Return "YEAR(" & Expression & ") = " & CStr(Year) & " AND MONTH(" & Expression & ") = " & CStr(Month)

                Case REL_SQ
                    ' Specific Quarter
                    QuarterTryParse(Timestamp, ParameterSQL, Year, QuarterNumber)
                    Return "YEAR(" & Expression & ") = " & CStr(Year) & " AND " & QuarterSQL(Expression) & " = " & QuarterNumber

                Case REL_SY
                    ' Specific Year
                    YearTryParse(Timestamp, ParameterSQL, Year)
                    Return "YEAR(" & Expression & ") = " & CStr(Year)

                ' The upper bound is midnight of the day after Timestamp, which matches the
                ' Value.Date <= Timestamp.Date test in Evaluate.
                Case REL_WTD
                    'Week to date
                    Return Expression & " >= '" & Timestamp.Date.AddDays(-Timestamp.DayOfWeek).ToString("s") & "' AND " & _
                            Expression & " < '" & Timestamp.Date.AddDays(1).ToString("s") & "'"

                Case REL_MTD
                    ' Month to date
                    Return "YEAR(" & Expression & ") = " & Timestamp.Year & " AND MONTH(" & Expression & ") = " & Timestamp.Month & " AND " & _
                            Expression & " < '" & Timestamp.Date.AddDays(1).ToString("s") & "'"

                Case REL_YTD
                    'Year to date
                    Return "YEAR(" & Expression & ") = " & Timestamp.Year & " AND " & _
                        Expression & " < '" & Timestamp.Date.AddDays(1).ToString("s") & "'"
                ' The cutoff is midnight after the same day one year back, matching the Evaluate
                ' test for this relation.
                Case REL_LYTD
                    'Last year to date
                    Return "YEAR(" & Expression & ") = " & (Timestamp.Year - 1) & " AND " & _
                        Expression & " < '" & Timestamp.Date.AddYears(-1).AddDays(1).ToString("s") & "'"
                Case REL_LYMTD
                    'Last year month to date
                    Return "YEAR(" & Expression & ") = " & (Timestamp.Year - 1) & " AND " & _
                            "MONTH(" & Expression & ") = " & Timestamp.Month & " AND " & _
                            Expression & " < '" & Timestamp.Date.AddYears(-1).AddDays(1).ToString("s") & "'"

            End Select
            ' An unrecognized relation yields an always-true condition, so the SQL filter passes
            ' every row, whereas Evaluate returns False.
            Return "1=1"
        End Function

        ''' <summary>
        ''' Builds comma-separated choices for the Specific relations. All other relations return an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property ValueList As String Implements ICustomFunctionValueList.ValueList
            Get
                Dim Values As New System.Text.StringBuilder
                Select Case Relation
                    Case REL_SW

                        ' Week choices come from IsoWeekValueList, given the ISO year and week of
                        ' Timestamp.
                        Return IsoWeekValueList(IsoWeekYear(Timestamp), IsoWeek(Timestamp))
                    Case REL_SM
                        ' Running month count as in LM: Mod 12 + 1 recovers the month and \ 12 the
                        ' year. With Timestamp in March of year Y, Offset 3 gives Y*12 - 1, which
                        ' is month 12 of year Y - 1. The loop yields 13 entries, from the current
                        ' month back to the same month one year earlier.
                        Dim SelectedMonth As Integer = Timestamp.Month + (Timestamp.Year * 12) - 1
                        For Offset As Integer = 0 To 12
                            If Values.Length > 0 Then Values.Append(",")
                            Values.Append(MonthName((SelectedMonth - Offset) Mod 12 + 1, False) & " " & CStr((SelectedMonth - Offset) \ 12))
                        Next
                    Case REL_SQ
                        ' Same scheme over quarters, giving nine entries formatted as the year
                        ' followed by Qn, from the current quarter back two years.
                        Dim SelectedQuarter As Integer = (Timestamp.Year * 4) + Quarter(Timestamp) - 1
                        For Offset As Integer = 0 To 8
                            If Values.Length > 0 Then Values.Append(",")
                            Values.Append(CStr((SelectedQuarter - Offset) \ 4) & " Q" & CStr((SelectedQuarter - Offset) Mod 4 + 1))
                        Next
                    Case REL_SY
                        Dim SelectedYear As Integer = Timestamp.Year
                        ' Ten entries: the current year and the nine years before it.
                        For Offset As Integer = 0 To 9
                            If Values.Length > 0 Then Values.Append(",")
                            Values.Append(CStr(SelectedYear - Offset))
                        Next
                End Select
                Return Values.ToString()
            End Get
        End Property
    End Class
End Namespace
