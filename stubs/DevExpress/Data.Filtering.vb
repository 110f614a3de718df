' Stand-in for DevExpress.Data.Filtering (criteria language), written from the program's calls:
' parse, print, evaluate and turn criteria into MS SQL WHERE text; custom functions register here.
Imports System.Globalization
Imports System.Text

Namespace DevExpress.Data.Filtering

    Public Enum BinaryOperatorType
        Equal
        NotEqual
        Greater
        Less
        LessOrEqual
        GreaterOrEqual
        [Like]
        BitwiseAnd
        BitwiseOr
        BitwiseXor
        Divide
        Modulo
        Multiply
        Plus
        Minus
    End Enum

    Public Enum GroupOperatorType
        [And]
        [Or]
    End Enum

    Public Enum UnaryOperatorType
        BitwiseNot
        Plus
        Minus
        [Not]
        IsNull
    End Enum

    Public Enum FunctionOperatorType
        None
        Custom
        CustomNonDeterministic
        Iif
        IsNull
        IsNullOrEmpty
        Trim
        Len
        Substring
        Upper
        Lower
        Concat
        ToStr
        Contains
        StartsWith
        EndsWith
        Abs
        Round
        GetDate
        Now
        Today
        IsOutlookIntervalBeyondThisYear
        IsOutlookIntervalLaterThisYear
        IsOutlookIntervalLaterThisMonth
        IsOutlookIntervalNextWeek
        IsOutlookIntervalLaterThisWeek
        IsOutlookIntervalTomorrow
        IsOutlookIntervalToday
        IsOutlookIntervalYesterday
        IsOutlookIntervalEarlierThisWeek
        IsOutlookIntervalLastWeek
        IsOutlookIntervalEarlierThisMonth
        IsOutlookIntervalEarlierThisYear
        IsOutlookIntervalPriorThisYear
    End Enum

    Public Enum FunctionCategory
        DateTime
        Logical
        Math
        Text
        All
    End Enum

    Public Enum Aggregate
        Exists
        Count
        Max
        Min
        Avg
        Sum
    End Enum

    Public Interface ICustomFunctionOperator
        ReadOnly Property Name As String
        Function Evaluate(ParamArray operands() As Object) As Object
        Function ResultType(ParamArray operands() As Type) As Type
        Function IsValidOperandCount(count As Integer) As Boolean
        Function IsValidOperandType(operandIndex As Integer, operandCount As Integer, type As Type) As Boolean
    End Interface

    Public Interface ICustomFunctionOperatorBrowsable
        Inherits ICustomFunctionOperator
        ReadOnly Property MinOperandCount As Integer
        ReadOnly Property MaxOperandCount As Integer
        ReadOnly Property Description As String
        ReadOnly Property Category As FunctionCategory
    End Interface

    Public Interface ICustomFunctionOperatorFormattable
        Inherits ICustomFunctionOperator
        Function Format(providerType As Type, ParamArray operands() As String) As String
    End Interface

    Public Class CriteriaOperatorCollection
        Inherits List(Of CriteriaOperator)
        Public Sub New()
        End Sub
        Public Sub New(items As IEnumerable(Of CriteriaOperator))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>Base of every criteria node.</summary>
    Public MustInherit Class CriteriaOperator
        Private Shared ReadOnly CustomFunctions As New List(Of ICustomFunctionOperator)

        Public Shared Function Parse(criteria As String, ParamArray parameters() As Object) As CriteriaOperator
            If String.IsNullOrWhiteSpace(criteria) Then Return Nothing
            Return New CriteriaParser(criteria, parameters).ParseAll()
        End Function

        Public Shared Function GetCustomFunctions() As ICollection(Of ICustomFunctionOperator)
            Return CustomFunctions
        End Function

        Public Shared Sub RegisterCustomFunction(customFunction As ICustomFunctionOperator)
            If GetCustomFunction(customFunction.Name) IsNot Nothing Then Throw New ArgumentException("Function already registered: " & customFunction.Name)
            CustomFunctions.Add(customFunction)
        End Sub

        Public Shared Function UnregisterCustomFunction(customFunction As ICustomFunctionOperator) As Boolean
            Return CustomFunctions.Remove(customFunction)
        End Function

        Public Shared Function GetCustomFunction(functionName As String) As ICustomFunctionOperator
            For Each f In CustomFunctions
                If String.Equals(f.Name, functionName, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Text(Me, 0)
        End Function

        ''' <summary>Prints a node as criteria text; nodes binding looser than Parent are bracketed.</summary>
        Friend Shared Function Text(op As CriteriaOperator, parent As Integer) As String
            If op Is Nothing Then Return ""
            Dim s As String = op.Write()
            If op.Precedence < parent Then s = "(" & s & ")"
            Return s
        End Function

        Friend MustOverride Function Write() As String
        Friend Overridable ReadOnly Property Precedence As Integer
            Get
                Return 9
            End Get
        End Property

        ''' <summary>Evaluates the node against a row; Value hands out a property's value by name.</summary>
        Friend MustOverride Function Eval(value As Func(Of String, Object)) As Object

        Public Shared Function Evaluate(criteria As CriteriaOperator, value As Func(Of String, Object)) As Object
            If criteria Is Nothing Then Return True
            Return criteria.Eval(value)
        End Function

        Public Shared Function Fit(criteria As CriteriaOperator, value As Func(Of String, Object)) As Boolean
            Dim r = Evaluate(criteria, value)
            Return r IsNot Nothing AndAlso TypeOf r Is Boolean AndAlso CBool(r)
        End Function

        Friend Shared Function Operands(list As IEnumerable(Of CriteriaOperator), value As Func(Of String, Object)) As Object()
            Return list.Select(Function(o) If(o Is Nothing, Nothing, o.Eval(value))).ToArray()
        End Function

        Friend Shared Function Compare(a As Object, b As Object) As Integer
            If IsNumber(a) AndAlso IsNumber(b) Then Return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b))
            If TypeOf a Is String OrElse TypeOf b Is String Then Return String.Compare(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.CurrentCultureIgnoreCase)
            If TypeOf a Is IComparable AndAlso a.GetType() IsNot b.GetType() Then
                Try
                    b = Convert.ChangeType(b, a.GetType(), CultureInfo.InvariantCulture)
                Catch ex As Exception
                End Try
            End If
            Return DirectCast(a, IComparable).CompareTo(b)
        End Function

        Friend Shared Function IsNumber(a As Object) As Boolean
            Return TypeOf a Is Integer OrElse TypeOf a Is Long OrElse TypeOf a Is Short OrElse TypeOf a Is Byte OrElse TypeOf a Is Decimal OrElse TypeOf a Is Double OrElse TypeOf a Is Single
        End Function

        Public Shared Operator And(a As CriteriaOperator, b As CriteriaOperator) As CriteriaOperator
            Return GroupOperator.Combine(GroupOperatorType.And, a, b)
        End Operator

        Public Shared Operator Or(a As CriteriaOperator, b As CriteriaOperator) As CriteriaOperator
            Return GroupOperator.Combine(GroupOperatorType.Or, a, b)
        End Operator
    End Class

    Public Class OperandProperty
        Inherits CriteriaOperator
        Public Property PropertyName As String
        Public Sub New()
        End Sub
        Public Sub New(propertyName As String)
            Me.PropertyName = propertyName
        End Sub
        Friend Overrides Function Write() As String
            Return "[" & PropertyName & "]"
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim v = value(PropertyName)
            Return If(Convert.IsDBNull(v), Nothing, v)
        End Function
    End Class

    Public Class OperandValue
        Inherits CriteriaOperator
        Public Property Value As Object
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Friend Overrides Function Write() As String
            If Value Is Nothing AndAlso Not TypeOf Me Is ConstantValue Then Return "?"
            Return Literal(Value)
        End Function
        Friend Shared Function Literal(v As Object) As String
            If v Is Nothing OrElse Convert.IsDBNull(v) Then Return "null"
            If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
            If TypeOf v Is Char Then Return "'" & CStr(v).Replace("'", "''") & "'c"
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            If TypeOf v Is DateTime Then
                Dim d As DateTime = CDate(v)
                Return "#" & d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture) & "#"
            End If
            If TypeOf v Is Guid Then Return "{" & v.ToString() & "}"
            If TypeOf v Is Decimal Then Return CDec(v).ToString(CultureInfo.InvariantCulture) & "m"
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Single Then Return CSng(v).ToString("R", CultureInfo.InvariantCulture) & "f"
            If TypeOf v Is Long Then Return CLng(v).ToString(CultureInfo.InvariantCulture) & "L"
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v).ToString(CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Return Me.Value
        End Function
    End Class

    Public Class ConstantValue
        Inherits OperandValue
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            MyBase.New(value)
        End Sub
    End Class

    Public Class BinaryOperator
        Inherits CriteriaOperator
        Public Property LeftOperand As CriteriaOperator
        Public Property RightOperand As CriteriaOperator
        Public Property OperatorType As BinaryOperatorType
        Public Sub New()
        End Sub
        Public Sub New(left As CriteriaOperator, right As CriteriaOperator, type As BinaryOperatorType)
            LeftOperand = left : RightOperand = right : OperatorType = type
        End Sub
        Public Sub New(propertyName As String, value As Object, type As BinaryOperatorType)
            Me.New(New OperandProperty(propertyName), New OperandValue(value), type)
        End Sub
        Public Sub New(propertyName As String, value As Object)
            Me.New(propertyName, value, BinaryOperatorType.Equal)
        End Sub
        Friend Shared ReadOnly Symbols() As String = {"=", "<>", ">", "<", "<=", ">=", "Like", "&", "|", "^", "/", "%", "*", "+", "-"}
        Friend Overrides ReadOnly Property Precedence As Integer
            Get
                Select Case OperatorType
                    Case BinaryOperatorType.Multiply, BinaryOperatorType.Divide, BinaryOperatorType.Modulo : Return 7
                    Case BinaryOperatorType.Plus, BinaryOperatorType.Minus : Return 6
                    Case BinaryOperatorType.BitwiseAnd, BinaryOperatorType.BitwiseOr, BinaryOperatorType.BitwiseXor : Return 5
                    Case Else : Return 4
                End Select
            End Get
        End Property
        Friend Overrides Function Write() As String
            Return Text(LeftOperand, Precedence) & " " & Symbols(OperatorType) & " " & Text(RightOperand, Precedence + 1)
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim a = If(LeftOperand Is Nothing, Nothing, LeftOperand.Eval(value))
            Dim b = If(RightOperand Is Nothing, Nothing, RightOperand.Eval(value))
            Select Case OperatorType
                Case BinaryOperatorType.Equal
                    If a Is Nothing OrElse b Is Nothing Then Return a Is Nothing AndAlso b Is Nothing
                    Return Compare(a, b) = 0
                Case BinaryOperatorType.NotEqual
                    If a Is Nothing OrElse b Is Nothing Then Return Not (a Is Nothing AndAlso b Is Nothing)
                    Return Compare(a, b) <> 0
                Case BinaryOperatorType.Greater, BinaryOperatorType.Less, BinaryOperatorType.LessOrEqual, BinaryOperatorType.GreaterOrEqual
                    If a Is Nothing OrElse b Is Nothing Then Return False
                    Dim c = Compare(a, b)
                    Select Case OperatorType
                        Case BinaryOperatorType.Greater : Return c > 0
                        Case BinaryOperatorType.Less : Return c < 0
                        Case BinaryOperatorType.LessOrEqual : Return c <= 0
                        Case Else : Return c >= 0
                    End Select
                Case BinaryOperatorType.Like
                    If a Is Nothing OrElse b Is Nothing Then Return False
                    Dim pattern = "^" & RegularExpressions.Regex.Escape(CStr(b)).Replace("%", ".*").Replace("_", ".") & "$"
                    Return RegularExpressions.Regex.IsMatch(CStr(a), pattern, RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Singleline)
            End Select
            If a Is Nothing OrElse b Is Nothing Then Return Nothing
            Select Case OperatorType
                Case BinaryOperatorType.Plus
                    If TypeOf a Is String OrElse TypeOf b Is String Then Return CStr(a) & CStr(b)
                    If TypeOf a Is DateTime AndAlso TypeOf b Is TimeSpan Then Return CDate(a).Add(DirectCast(b, TimeSpan))
                    Return CDec(a) + CDec(b)
                Case BinaryOperatorType.Minus
                    If TypeOf a Is DateTime AndAlso TypeOf b Is DateTime Then Return CDate(a) - CDate(b)
                    Return CDec(a) - CDec(b)
                Case BinaryOperatorType.Multiply : Return CDec(a) * CDec(b)
                Case BinaryOperatorType.Divide : Return CDec(a) / CDec(b)
                Case BinaryOperatorType.Modulo : Return CDec(a) Mod CDec(b)
                Case BinaryOperatorType.BitwiseAnd : Return CLng(a) And CLng(b)
                Case BinaryOperatorType.BitwiseOr : Return CLng(a) Or CLng(b)
                Case Else : Return CLng(a) Xor CLng(b)
            End Select
        End Function
    End Class

    Public Class GroupOperator
        Inherits CriteriaOperator
        Public Property OperatorType As GroupOperatorType
        Public ReadOnly Property Operands As New CriteriaOperatorCollection()
        Public Sub New()
        End Sub
        Public Sub New(ParamArray operands() As CriteriaOperator)
            Me.New(GroupOperatorType.And, operands)
        End Sub
        Public Sub New(type As GroupOperatorType, ParamArray operands() As CriteriaOperator)
            Me.New(type, DirectCast(operands, IEnumerable(Of CriteriaOperator)))
        End Sub
        Public Sub New(type As GroupOperatorType, operands As IEnumerable(Of CriteriaOperator))
            OperatorType = type
            For Each o In operands
                If o IsNot Nothing Then Me.Operands.Add(o)
            Next
        End Sub
        Public Shared Function Combine(type As GroupOperatorType, ParamArray operands() As CriteriaOperator) As CriteriaOperator
            Dim list = operands.Where(Function(o) o IsNot Nothing).ToList()
            If list.Count = 0 Then Return Nothing
            If list.Count = 1 Then Return list(0)
            Return New GroupOperator(type, list)
        End Function
        Friend Overrides ReadOnly Property Precedence As Integer
            Get
                Return If(OperatorType = GroupOperatorType.And, 2, 1)
            End Get
        End Property
        Friend Overrides Function Write() As String
            Dim word = If(OperatorType = GroupOperatorType.And, " And ", " Or ")
            Return String.Join(word, Operands.Select(Function(o) If(TypeOf o Is GroupOperator, "(" & o.Write() & ")", Text(o, Precedence + 1))))
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim wantAnd = OperatorType = GroupOperatorType.And
            For Each o In Operands
                Dim r = o.Eval(value)
                Dim b = r IsNot Nothing AndAlso TypeOf r Is Boolean AndAlso CBool(r)
                If wantAnd AndAlso Not b Then Return False
                If Not wantAnd AndAlso b Then Return True
            Next
            Return wantAnd
        End Function
    End Class

    Public Class UnaryOperator
        Inherits CriteriaOperator
        Public Property Operand As CriteriaOperator
        Public Property OperatorType As UnaryOperatorType
        Public Sub New()
        End Sub
        Public Sub New(type As UnaryOperatorType, operand As CriteriaOperator)
            OperatorType = type : Me.Operand = operand
        End Sub
        Public Sub New(type As UnaryOperatorType, propertyName As String)
            Me.New(type, New OperandProperty(propertyName))
        End Sub
        Friend Overrides ReadOnly Property Precedence As Integer
            Get
                Select Case OperatorType
                    Case UnaryOperatorType.Not : Return 3
                    Case UnaryOperatorType.IsNull : Return 4
                    Case Else : Return 8
                End Select
            End Get
        End Property
        Friend Overrides Function Write() As String
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return "Not " & Text(Operand, Precedence)
                Case UnaryOperatorType.IsNull : Return Text(Operand, Precedence + 1) & " Is Null"
                Case UnaryOperatorType.Minus : Return "-" & Text(Operand, Precedence)
                Case UnaryOperatorType.Plus : Return "+" & Text(Operand, Precedence)
                Case Else : Return "~" & Text(Operand, Precedence)
            End Select
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim v = If(Operand Is Nothing, Nothing, Operand.Eval(value))
            Select Case OperatorType
                Case UnaryOperatorType.IsNull : Return v Is Nothing
                Case UnaryOperatorType.Not : Return Not (v IsNot Nothing AndAlso CBool(v))
                Case UnaryOperatorType.Minus : Return If(v Is Nothing, Nothing, -CDec(v))
                Case UnaryOperatorType.Plus : Return v
                Case Else : Return If(v Is Nothing, Nothing, Not CLng(v))
            End Select
        End Function
    End Class

    Public Class NotOperator
        Inherits UnaryOperator
        Public Sub New()
            OperatorType = UnaryOperatorType.Not
        End Sub
        Public Sub New(operand As CriteriaOperator)
            MyBase.New(UnaryOperatorType.Not, operand)
        End Sub
    End Class

    Public Class NullOperator
        Inherits UnaryOperator
        Public Sub New()
            OperatorType = UnaryOperatorType.IsNull
        End Sub
        Public Sub New(operand As CriteriaOperator)
            MyBase.New(UnaryOperatorType.IsNull, operand)
        End Sub
        Public Sub New(propertyName As String)
            MyBase.New(UnaryOperatorType.IsNull, propertyName)
        End Sub
    End Class

    Public Class InOperator
        Inherits CriteriaOperator
        Public Property LeftOperand As CriteriaOperator
        Public ReadOnly Property Operands As New CriteriaOperatorCollection()
        Public Sub New()
        End Sub
        Public Sub New(left As CriteriaOperator, operands As IEnumerable(Of CriteriaOperator))
            LeftOperand = left : Me.Operands.AddRange(operands)
        End Sub
        Public Sub New(propertyName As String, values As IEnumerable)
            LeftOperand = New OperandProperty(propertyName)
            For Each v In values
                Operands.Add(New OperandValue(v))
            Next
        End Sub
        Friend Overrides ReadOnly Property Precedence As Integer
            Get
                Return 4
            End Get
        End Property
        Friend Overrides Function Write() As String
            Return Text(LeftOperand, 5) & " In (" & String.Join(", ", Operands.Select(Function(o) Text(o, 0))) & ")"
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim a = LeftOperand.Eval(value)
            If a Is Nothing Then Return False
            Return Operands.Any(Function(o)
                                    Dim b = o.Eval(value)
                                    Return b IsNot Nothing AndAlso Compare(a, b) = 0
                                End Function)
        End Function
    End Class

    Public Class BetweenOperator
        Inherits CriteriaOperator
        Public Property TestExpression As CriteriaOperator
        Public Property BeginExpression As CriteriaOperator
        Public Property EndExpression As CriteriaOperator
        Public Sub New()
        End Sub
        Public Sub New(test As CriteriaOperator, begin As CriteriaOperator, [end] As CriteriaOperator)
            TestExpression = test : BeginExpression = begin : EndExpression = [end]
        End Sub
        Public Sub New(propertyName As String, begin As Object, [end] As Object)
            Me.New(New OperandProperty(propertyName), New OperandValue(begin), New OperandValue([end]))
        End Sub
        Friend Overrides ReadOnly Property Precedence As Integer
            Get
                Return 4
            End Get
        End Property
        Friend Overrides Function Write() As String
            Return Text(TestExpression, 5) & " Between(" & Text(BeginExpression, 0) & ", " & Text(EndExpression, 0) & ")"
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim t = TestExpression.Eval(value), b = BeginExpression.Eval(value), e = EndExpression.Eval(value)
            If t Is Nothing OrElse b Is Nothing OrElse e Is Nothing Then Return False
            Return Compare(t, b) >= 0 AndAlso Compare(t, e) <= 0
        End Function
    End Class

    Public Class FunctionOperator
        Inherits CriteriaOperator
        Public Property OperatorType As FunctionOperatorType
        Public ReadOnly Property Operands As New CriteriaOperatorCollection()
        Public Sub New()
        End Sub
        Public Sub New(type As FunctionOperatorType, ParamArray operands() As CriteriaOperator)
            Me.New(type, DirectCast(operands, IEnumerable(Of CriteriaOperator)))
        End Sub
        Public Sub New(type As FunctionOperatorType, operands As IEnumerable(Of CriteriaOperator))
            OperatorType = type : Me.Operands.AddRange(operands)
        End Sub
        ''' <summary>A custom function: its name goes first as a constant.</summary>
        Public Sub New(customFunctionName As String, operands As IEnumerable(Of CriteriaOperator))
            OperatorType = FunctionOperatorType.Custom
            Me.Operands.Add(New ConstantValue(customFunctionName))
            Me.Operands.AddRange(operands)
        End Sub
        Public Sub New(customFunctionName As String, ParamArray operands() As CriteriaOperator)
            Me.New(customFunctionName, DirectCast(operands, IEnumerable(Of CriteriaOperator)))
        End Sub
        Friend ReadOnly Property CustomName As String
            Get
                Return CStr(DirectCast(Operands(0), OperandValue).Value)
            End Get
        End Property
        Friend ReadOnly Property Arguments As IEnumerable(Of CriteriaOperator)
            Get
                Return If(IsCustom, Operands.Skip(1), Operands)
            End Get
        End Property
        Friend ReadOnly Property IsCustom As Boolean
            Get
                Return OperatorType = FunctionOperatorType.Custom OrElse OperatorType = FunctionOperatorType.CustomNonDeterministic
            End Get
        End Property
        Friend Overrides Function Write() As String
            Dim name = If(IsCustom, CustomName, OperatorType.ToString())
            Return name & "(" & String.Join(", ", Arguments.Select(Function(o) Text(o, 0))) & ")"
        End Function
        ''' <summary>The [from, to) dates of an IsOutlookInterval function, counted from today.</summary>
        Friend Shared Function OutlookRange(type As FunctionOperatorType) As Tuple(Of DateTime, DateTime)
            Dim t = DateTime.Today
            Dim week = t.AddDays(-CInt(t.DayOfWeek))
            Dim month = New DateTime(t.Year, t.Month, 1)
            Dim year = New DateTime(t.Year, 1, 1)
            Select Case type
                Case FunctionOperatorType.IsOutlookIntervalBeyondThisYear : Return Tuple.Create(year.AddYears(1), DateTime.MaxValue)
                Case FunctionOperatorType.IsOutlookIntervalLaterThisYear : Return Tuple.Create(month.AddMonths(1), year.AddYears(1))
                Case FunctionOperatorType.IsOutlookIntervalLaterThisMonth : Return Tuple.Create(week.AddDays(14), month.AddMonths(1))
                Case FunctionOperatorType.IsOutlookIntervalNextWeek : Return Tuple.Create(week.AddDays(7), week.AddDays(14))
                Case FunctionOperatorType.IsOutlookIntervalLaterThisWeek : Return Tuple.Create(t.AddDays(2), week.AddDays(7))
                Case FunctionOperatorType.IsOutlookIntervalTomorrow : Return Tuple.Create(t.AddDays(1), t.AddDays(2))
                Case FunctionOperatorType.IsOutlookIntervalToday : Return Tuple.Create(t, t.AddDays(1))
                Case FunctionOperatorType.IsOutlookIntervalYesterday : Return Tuple.Create(t.AddDays(-1), t)
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisWeek : Return Tuple.Create(week, t.AddDays(-1))
                Case FunctionOperatorType.IsOutlookIntervalLastWeek : Return Tuple.Create(week.AddDays(-7), week)
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisMonth : Return Tuple.Create(month, week.AddDays(-7))
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisYear : Return Tuple.Create(year, month)
                Case FunctionOperatorType.IsOutlookIntervalPriorThisYear : Return Tuple.Create(DateTime.MinValue, year)
            End Select
            Return Nothing
        End Function

        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            Dim args = CriteriaOperator.Operands(Arguments, value)
            If IsCustom Then
                Dim f = GetCustomFunction(CustomName)
                If f Is Nothing Then Throw New InvalidOperationException("Unknown function: " & CustomName)
                Return f.Evaluate(args)
            End If
            Dim s = If(args.Length > 0 AndAlso args(0) IsNot Nothing, Convert.ToString(args(0), CultureInfo.CurrentCulture), Nothing)
            Select Case OperatorType
                Case FunctionOperatorType.Iif
                    For i = 0 To args.Length - 2 Step 2
                        If args(i) IsNot Nothing AndAlso CBool(args(i)) Then Return args(i + 1)
                    Next
                    Return args(args.Length - 1)
                Case FunctionOperatorType.IsNull
                    If args.Length = 1 Then Return args(0) Is Nothing
                    Return If(args(0), args(1))
                Case FunctionOperatorType.IsNullOrEmpty : Return String.IsNullOrEmpty(s)
                Case FunctionOperatorType.Trim : Return s?.Trim()
                Case FunctionOperatorType.Len : Return s?.Length
                Case FunctionOperatorType.Upper : Return s?.ToUpper()
                Case FunctionOperatorType.Lower : Return s?.ToLower()
                Case FunctionOperatorType.ToStr : Return s
                Case FunctionOperatorType.Concat : Return String.Concat(args.Select(Function(a) Convert.ToString(a)))
                Case FunctionOperatorType.Substring
                    If s Is Nothing Then Return Nothing
                    Dim start = CInt(args(1))
                    Return If(args.Length > 2, s.Substring(start, Math.Min(CInt(args(2)), s.Length - start)), s.Substring(start))
                Case FunctionOperatorType.Contains, FunctionOperatorType.StartsWith, FunctionOperatorType.EndsWith
                    If s Is Nothing OrElse args(1) Is Nothing Then Return False
                    Dim t = CStr(args(1))
                    If OperatorType = FunctionOperatorType.Contains Then Return s.IndexOf(t, StringComparison.CurrentCultureIgnoreCase) >= 0
                    If OperatorType = FunctionOperatorType.StartsWith Then Return s.StartsWith(t, StringComparison.CurrentCultureIgnoreCase)
                    Return s.EndsWith(t, StringComparison.CurrentCultureIgnoreCase)
                Case FunctionOperatorType.Abs : Return If(args(0) Is Nothing, Nothing, Math.Abs(CDec(args(0))))
                Case FunctionOperatorType.Round : Return If(args(0) Is Nothing, Nothing, Math.Round(CDec(args(0)), If(args.Length > 1, CInt(args(1)), 0)))
                Case FunctionOperatorType.Now, FunctionOperatorType.GetDate : Return DateTime.Now
                Case FunctionOperatorType.Today : Return DateTime.Today
            End Select
            Dim range = OutlookRange(OperatorType)
            If range IsNot Nothing Then
                If Not TypeOf args(0) Is DateTime Then Return False
                Return CDate(args(0)) >= range.Item1 AndAlso CDate(args(0)) < range.Item2
            End If
            Return Nothing
        End Function
    End Class

    Public Class AggregateOperand
        Inherits CriteriaOperator
        Public Property CollectionProperty As OperandProperty
        Public Property AggregatedExpression As CriteriaOperator
        Public Property AggregateType As Aggregate
        Public Property Condition As CriteriaOperator
        Friend Overrides Function Write() As String
            Return Text(CollectionProperty, 9) & "[" & Text(Condition, 0) & "]." & AggregateType.ToString() & "(" & Text(AggregatedExpression, 0) & ")"
        End Function
        Friend Overrides Function Eval(value As Func(Of String, Object)) As Object
            ' Every aggregate, including Exists from ContainsOperator, throws
            ' NotSupportedException when evaluated in this stub, so Fit and Evaluate fail on any
            ' criteria holding one; the DevExpress evaluator computes aggregates over the rows of
            ' the collection property.
            Throw New NotSupportedException("Collection properties are not evaluated on flat rows.")
        End Function
    End Class

    Public Class ContainsOperator
        Inherits AggregateOperand
        Public Sub New()
            AggregateType = Aggregate.Exists
        End Sub
    End Class

    ''' <summary>Turns criteria into MS SQL WHERE text.</summary>
    Public NotInheritable Class CriteriaToWhereClauseHelper
        Private Sub New()
        End Sub

        Public Shared Function GetMsSqlWhere(op As CriteriaOperator) As String
            Return Sql(op)
        End Function

        Private Shared Function SqlValue(v As Object) As String
            If v Is Nothing OrElse Convert.IsDBNull(v) Then Return "null"
            If TypeOf v Is String OrElse TypeOf v Is Char Then Return "N'" & CStr(v).Replace("'", "''") & "'"
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            If TypeOf v Is DateTime Then Return "'" & CDate(v).ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
            If TypeOf v Is Guid Then Return "'" & v.ToString() & "'"
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v).ToString(CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function LikeText(op As CriteriaOperator, before As String, after As String) As String
            Dim c = TryCast(op, OperandValue)
            If c IsNot Nothing AndAlso TypeOf c.Value Is String Then
                Dim s = CStr(c.Value).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]").Replace("'", "''")
                Return "N'" & before & s & after & "'"
            End If
            Dim expr = Sql(op)
            If before <> "" Then expr = "N'" & before & "' + " & expr
            If after <> "" Then expr = expr & " + N'" & after & "'"
            Return expr
        End Function

        Private Shared Function Sql(op As CriteriaOperator) As String
            If op Is Nothing Then Return ""
            If TypeOf op Is OperandProperty Then Return "[" & DirectCast(op, OperandProperty).PropertyName & "]"
            If TypeOf op Is OperandValue Then Return SqlValue(DirectCast(op, OperandValue).Value)
            If TypeOf op Is GroupOperator Then
                Dim g = DirectCast(op, GroupOperator)
                Return "(" & String.Join(If(g.OperatorType = GroupOperatorType.And, " and ", " or "), g.Operands.Select(Function(o) Sql(o))) & ")"
            End If
            If TypeOf op Is BinaryOperator Then
                Dim b = DirectCast(op, BinaryOperator)
                Dim l = Sql(b.LeftOperand), r = Sql(b.RightOperand)
                Select Case b.OperatorType
                    Case BinaryOperatorType.Equal, BinaryOperatorType.NotEqual
                        If TypeOf b.RightOperand Is OperandValue AndAlso DirectCast(b.RightOperand, OperandValue).Value Is Nothing Then
                            Return "(" & l & If(b.OperatorType = BinaryOperatorType.Equal, " is null)", " is not null)")
                        End If
                        Return "(" & l & If(b.OperatorType = BinaryOperatorType.Equal, " = ", " <> ") & r & ")"
                    Case BinaryOperatorType.Like : Return "(" & l & " like " & r & ")"
                    Case BinaryOperatorType.Modulo : Return "(" & l & " % " & r & ")"
                    Case Else : Return "(" & l & " " & BinaryOperator.Symbols(b.OperatorType) & " " & r & ")"
                End Select
            End If
            If TypeOf op Is UnaryOperator Then
                Dim u = DirectCast(op, UnaryOperator)
                Select Case u.OperatorType
                    Case UnaryOperatorType.Not : Return "not (" & Sql(u.Operand) & ")"
                    Case UnaryOperatorType.IsNull : Return "(" & Sql(u.Operand) & " is null)"
                    Case UnaryOperatorType.Minus : Return "(-" & Sql(u.Operand) & ")"
                    Case UnaryOperatorType.BitwiseNot : Return "(~" & Sql(u.Operand) & ")"
                    Case Else : Return Sql(u.Operand)
                End Select
            End If
            If TypeOf op Is InOperator Then
                Dim i = DirectCast(op, InOperator)
                If i.Operands.Count = 0 Then Return "(1 = 0)"
                Return "(" & Sql(i.LeftOperand) & " in (" & String.Join(", ", i.Operands.Select(Function(o) Sql(o))) & "))"
            End If
            If TypeOf op Is BetweenOperator Then
                Dim b = DirectCast(op, BetweenOperator)
                Return "(" & Sql(b.TestExpression) & " between " & Sql(b.BeginExpression) & " and " & Sql(b.EndExpression) & ")"
            End If
            If TypeOf op Is FunctionOperator Then
                Dim f = DirectCast(op, FunctionOperator)
                Dim a = f.Arguments.ToList()
                Select Case f.OperatorType
                    Case FunctionOperatorType.Custom, FunctionOperatorType.CustomNonDeterministic
                        Dim fn = TryCast(CriteriaOperator.GetCustomFunction(f.CustomName), ICustomFunctionOperatorFormattable)
                        If fn Is Nothing Then Throw New NotSupportedException("The function " & f.CustomName & " has no SQL form.")
                        Return "(" & fn.Format(GetType(CriteriaToWhereClauseHelper), a.Select(Function(o) Sql(o)).ToArray()) & ")"
                    Case FunctionOperatorType.StartsWith : Return "(" & Sql(a(0)) & " like " & LikeText(a(1), "", "%") & ")"
                    Case FunctionOperatorType.EndsWith : Return "(" & Sql(a(0)) & " like " & LikeText(a(1), "%", "") & ")"
                    Case FunctionOperatorType.Contains : Return "(" & Sql(a(0)) & " like " & LikeText(a(1), "%", "%") & ")"
                    Case FunctionOperatorType.IsNull
                        If a.Count = 1 Then Return "(" & Sql(a(0)) & " is null)"
                        Return "isnull(" & Sql(a(0)) & ", " & Sql(a(1)) & ")"
                    Case FunctionOperatorType.IsNullOrEmpty : Return "((" & Sql(a(0)) & " is null) or (len(" & Sql(a(0)) & ") = 0))"
                    Case FunctionOperatorType.Iif
                        Dim sb As New StringBuilder("(case")
                        For i = 0 To a.Count - 2 Step 2
                            sb.Append(" when " & Sql(a(i)) & " then " & Sql(a(i + 1)))
                        Next
                        Return sb.Append(" else " & Sql(a(a.Count - 1)) & " end)").ToString()
                    Case FunctionOperatorType.Trim : Return "ltrim(rtrim(" & Sql(a(0)) & "))"
                    Case FunctionOperatorType.Len : Return "len(" & Sql(a(0)) & ")"
                    Case FunctionOperatorType.Upper : Return "upper(" & Sql(a(0)) & ")"
                    Case FunctionOperatorType.Lower : Return "lower(" & Sql(a(0)) & ")"
                    Case FunctionOperatorType.ToStr : Return "cast(" & Sql(a(0)) & " as nvarchar(max))"
                    Case FunctionOperatorType.Concat : Return "(" & String.Join(" + ", a.Select(Function(o) Sql(o))) & ")"
                    Case FunctionOperatorType.Substring
                        Return "substring(" & Sql(a(0)) & ", (" & Sql(a(1)) & ") + 1, " & If(a.Count > 2, Sql(a(2)), "len(" & Sql(a(0)) & ")") & ")"
                    Case FunctionOperatorType.Abs : Return "abs(" & Sql(a(0)) & ")"
                    Case FunctionOperatorType.Round : Return "round(" & Sql(a(0)) & ", " & If(a.Count > 1, Sql(a(1)), "0") & ")"
                    Case FunctionOperatorType.Now, FunctionOperatorType.GetDate : Return "getdate()"
                    Case FunctionOperatorType.Today : Return "cast(getdate() as date)"
                End Select
                Dim range = FunctionOperator.OutlookRange(f.OperatorType)
                If range IsNot Nothing Then
                    Dim parts As New List(Of String)
                    If range.Item1 > DateTime.MinValue Then parts.Add(Sql(a(0)) & " >= " & SqlValue(range.Item1))
                    If range.Item2 < DateTime.MaxValue Then parts.Add(Sql(a(0)) & " < " & SqlValue(range.Item2))
                    Return "(" & String.Join(" and ", parts) & ")"
                End If
            End If
            Throw New NotSupportedException("No SQL form for " & op.ToString())
        End Function
    End Class

    ''' <summary>Reads the criteria language into nodes (recursive descent).</summary>
    Friend Class CriteriaParser
        Private ReadOnly s As String
        Private p As Integer
        Private ReadOnly parameters() As Object
        Private paramIndex As Integer

        Public Sub New(text As String, parameters() As Object)
            s = text : Me.parameters = If(parameters, New Object() {})
        End Sub

        Public Function ParseAll() As CriteriaOperator
            Dim r = ParseOr()
            Skip()
            If p < s.Length Then Throw New FormatException("Unexpected text at " & p & ": " & s.Substring(p))
            Return r
        End Function

        Private Sub Skip()
            While p < s.Length AndAlso Char.IsWhiteSpace(s(p))
                p += 1
            End While
        End Sub

        Private Function Peek(token As String) As Boolean
            Skip()
            If String.Compare(s, p, token, 0, token.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
            If Char.IsLetter(token(token.Length - 1)) AndAlso p + token.Length < s.Length AndAlso (Char.IsLetterOrDigit(s(p + token.Length)) OrElse s(p + token.Length) = "_"c) Then Return False
            Return True
        End Function

        Private Function Accept(ParamArray tokens() As String) As Boolean
            For Each t In tokens
                If Peek(t) Then p += t.Length : Return True
            Next
            Return False
        End Function

        Private Sub Expect(token As String)
            If Not Accept(token) Then Throw New FormatException("Expected " & token & " at " & p)
        End Sub

        Private Function ParseOr() As CriteriaOperator
            Dim left = ParseAnd()
            Dim list As New List(Of CriteriaOperator) From {left}
            While Accept("||", "Or")
                list.Add(ParseAnd())
            End While
            Return If(list.Count = 1, left, New GroupOperator(GroupOperatorType.Or, list))
        End Function

        Private Function ParseAnd() As CriteriaOperator
            Dim left = ParseNot()
            Dim list As New List(Of CriteriaOperator) From {left}
            While Accept("&&", "And")
                list.Add(ParseNot())
            End While
            Return If(list.Count = 1, left, New GroupOperator(GroupOperatorType.And, list))
        End Function

        Private Function ParseNot() As CriteriaOperator
            If Peek("!=") Then Return ParseComparison()
            If Accept("Not", "!") Then Return New UnaryOperator(UnaryOperatorType.Not, ParseNot())
            Return ParseComparison()
        End Function

        Private Function ParseComparison() As CriteriaOperator
            Dim left = ParseAdditive()
            If Accept("Is") Then
                Dim negate = Accept("Not")
                Expect("Null")
                Dim r As CriteriaOperator = New UnaryOperator(UnaryOperatorType.IsNull, left)
                Return If(negate, New UnaryOperator(UnaryOperatorType.Not, r), r)
            End If
            Dim save = p
            Dim neg = Accept("Not")
            If Accept("In") Then
                Expect("(")
                Dim items As New List(Of CriteriaOperator)
                If Not Accept(")") Then
                    Do
                        items.Add(ParseOr())
                    Loop While Accept(",")
                    Expect(")")
                End If
                Dim r As CriteriaOperator = New InOperator(left, items)
                Return If(neg, New UnaryOperator(UnaryOperatorType.Not, r), r)
            ElseIf Accept("Between") Then
                Expect("(")
                Dim b = ParseOr()
                Expect(",")
                Dim e = ParseOr()
                Expect(")")
                Dim r As CriteriaOperator = New BetweenOperator(left, b, e)
                Return If(neg, New UnaryOperator(UnaryOperatorType.Not, r), r)
            ElseIf Accept("Like") Then
                Dim r As CriteriaOperator = New BinaryOperator(left, ParseAdditive(), BinaryOperatorType.Like)
                Return If(neg, New UnaryOperator(UnaryOperatorType.Not, r), r)
            End If
            p = save
            Dim ops() As String = {"==", "<>", "!=", "<=", ">=", "=", "<", ">"}
            Dim types() As BinaryOperatorType = {BinaryOperatorType.Equal, BinaryOperatorType.NotEqual, BinaryOperatorType.NotEqual, BinaryOperatorType.LessOrEqual, BinaryOperatorType.GreaterOrEqual, BinaryOperatorType.Equal, BinaryOperatorType.Less, BinaryOperatorType.Greater}
            For i = 0 To ops.Length - 1
                If Accept(ops(i)) Then Return New BinaryOperator(left, ParseAdditive(), types(i))
            Next
            Return left
        End Function

        Private Function ParseAdditive() As CriteriaOperator
            Dim left = ParseMultiplicative()
            Do
                If Accept("+") Then
                    left = New BinaryOperator(left, ParseMultiplicative(), BinaryOperatorType.Plus)
                ElseIf Accept("-") Then
                    left = New BinaryOperator(left, ParseMultiplicative(), BinaryOperatorType.Minus)
                ElseIf Accept("&") Then
                    left = New BinaryOperator(left, ParseMultiplicative(), BinaryOperatorType.BitwiseAnd)
                ElseIf Accept("|") Then
                    left = New BinaryOperator(left, ParseMultiplicative(), BinaryOperatorType.BitwiseOr)
                Else
                    Return left
                End If
            Loop
        End Function

        Private Function ParseMultiplicative() As CriteriaOperator
            Dim left = ParseUnary()
            Do
                If Accept("*") Then
                    left = New BinaryOperator(left, ParseUnary(), BinaryOperatorType.Multiply)
                ElseIf Accept("/") Then
                    left = New BinaryOperator(left, ParseUnary(), BinaryOperatorType.Divide)
                ElseIf Accept("%") Then
                    left = New BinaryOperator(left, ParseUnary(), BinaryOperatorType.Modulo)
                Else
                    Return left
                End If
            Loop
        End Function

        Private Function ParseUnary() As CriteriaOperator
            If Accept("-") Then
                Dim o = ParseUnary()
                Dim v = TryCast(o, OperandValue)
                If v IsNot Nothing AndAlso CriteriaOperator.IsNumber(v.Value) Then
                    v.Value = -CDec(v.Value)
                    Return v
                End If
                Return New UnaryOperator(UnaryOperatorType.Minus, o)
            End If
            If Accept("~") Then Return New UnaryOperator(UnaryOperatorType.BitwiseNot, ParseUnary())
            Return ParsePrimary()
        End Function

        Private Function ParsePrimary() As CriteriaOperator
            Skip()
            If p >= s.Length Then Throw New FormatException("Unexpected end of criteria")
            Dim c = s(p)
            If c = "("c Then
                p += 1
                Dim r = ParseOr()
                Expect(")")
                Return r
            End If
            ' A bracketed name always becomes a plain OperandProperty, and nothing here reads a
            ' following "[condition].Count()" or similar, so aggregate text such as
            ' "[Orders][[Amount] > 5].Count() > 2" ends in the FormatException from ParseAll; the
            ' DevExpress parser turns that syntax into an AggregateOperand.
            If c = "["c Then
                Dim e = s.IndexOf("]"c, p)
                Dim name = s.Substring(p + 1, e - p - 1)
                p = e + 1
                Return New OperandProperty(name)
            End If
            If c = "'"c Then
                Dim sb As New StringBuilder()
                p += 1
                Do
                    If p >= s.Length Then Throw New FormatException("Unclosed string")
                    If s(p) = "'"c Then
                        If p + 1 < s.Length AndAlso s(p + 1) = "'"c Then
                            sb.Append("'"c) : p += 2
                        Else
                            p += 1 : Exit Do
                        End If
                    Else
                        sb.Append(s(p)) : p += 1
                    End If
                Loop
                If p < s.Length AndAlso s(p) = "c"c AndAlso sb.Length = 1 AndAlso (p + 1 >= s.Length OrElse Not Char.IsLetterOrDigit(s(p + 1))) Then
                    p += 1
                    Return New ConstantValue(sb(0))
                End If
                Return New ConstantValue(sb.ToString())
            End If
            If c = "#"c Then
                Dim e = s.IndexOf("#"c, p + 1)
                Dim d = DateTime.Parse(s.Substring(p + 1, e - p - 1), CultureInfo.InvariantCulture)
                p = e + 1
                Return New ConstantValue(d)
            End If
            If c = "{"c Then
                Dim e = s.IndexOf("}"c, p)
                Dim g = Guid.Parse(s.Substring(p + 1, e - p - 1))
                p = e + 1
                Return New ConstantValue(g)
            End If
            If c = "?"c Then
                p += 1
                Dim v = If(paramIndex < parameters.Length, parameters(paramIndex), Nothing)
                paramIndex += 1
                Return New OperandValue(v)
            End If
            If Char.IsDigit(c) OrElse (c = "."c AndAlso p + 1 < s.Length AndAlso Char.IsDigit(s(p + 1))) Then Return ParseNumber()
            If Char.IsLetter(c) OrElse c = "_"c Then
                Dim st = p
                While p < s.Length AndAlso (Char.IsLetterOrDigit(s(p)) OrElse s(p) = "_"c OrElse s(p) = "."c)
                    p += 1
                End While
                Dim word = s.Substring(st, p - st)
                Select Case word.ToLowerInvariant()
                    Case "true" : Return New ConstantValue(True)
                    Case "false" : Return New ConstantValue(False)
                    Case "null" : Return New ConstantValue(Nothing)
                End Select
                If Accept("(") Then
                    Dim args As New List(Of CriteriaOperator)
                    If Not Accept(")") Then
                        Do
                            args.Add(ParseOr())
                        Loop While Accept(",")
                        Expect(")")
                    End If
                    Dim known As FunctionOperatorType
                    ' FunctionOperatorType holds only the names listed in this stub, so a built-in
                    ' DevExpress function outside that list, such as AddDays or GetYear, falls
                    ' through to a custom FunctionOperator here. Evaluating it then throws
                    ' InvalidOperationException unless a custom function of that name is
                    ' registered, while DevExpress handles these functions itself.
                    If [Enum].TryParse(word, True, known) AndAlso known <> FunctionOperatorType.Custom AndAlso known <> FunctionOperatorType.None AndAlso CriteriaOperator.GetCustomFunction(word) Is Nothing Then
                        Return New FunctionOperator(known, args)
                    End If
                    Return New FunctionOperator(word, args)
                End If
                Return New OperandProperty(word)
            End If
            Throw New FormatException("Unexpected character '" & c & "' at " & p)
        End Function

        Private Function ParseNumber() As CriteriaOperator
            Dim st = p
            While p < s.Length AndAlso (Char.IsDigit(s(p)) OrElse s(p) = "."c)
                p += 1
            End While
            Dim t = s.Substring(st, p - st)
            Dim suffix As Char = If(p < s.Length AndAlso Char.IsLetter(s(p)), Char.ToLowerInvariant(s(p)), ChrW(0))
            If suffix <> ChrW(0) Then p += 1
            Select Case suffix
                Case "m"c : Return New ConstantValue(Decimal.Parse(t, CultureInfo.InvariantCulture))
                Case "f"c : Return New ConstantValue(Single.Parse(t, CultureInfo.InvariantCulture))
                Case "l"c : Return New ConstantValue(Long.Parse(t, CultureInfo.InvariantCulture))
                Case "d"c : Return New ConstantValue(Double.Parse(t, CultureInfo.InvariantCulture))
            End Select
            If t.Contains(".") Then Return New ConstantValue(Double.Parse(t, CultureInfo.InvariantCulture))
            Dim i As Integer
            If Integer.TryParse(t, NumberStyles.None, CultureInfo.InvariantCulture, i) Then Return New ConstantValue(i)
            Return New ConstantValue(Long.Parse(t, CultureInfo.InvariantCulture))
        End Function
    End Class

End Namespace
