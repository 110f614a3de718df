' SQL Server stand-in: rewrites one T-SQL statement or expression into PostgreSQL, token by token:
' [names] and "names" -> plain (folded) names, dbo. dropped, N'' -> '', @variables -> $n parameters,
' @@IDENTITY/@@ROWCOUNT/@@SERVERNAME..., ISNULL -> COALESCE, LIKE -> ILIKE, table hints dropped,
' TOP n -> LIMIT n, CONVERT -> CAST/to_char, T-SQL type names in CAST, DATEADD(day,...) -> DATEADD('day',...),
' alias = expr -> expr AS alias, an int beside a date column in CASE -> a datetime. Functions such as GETDATE, NEWID, LEN, DATEADD, DATEDIFF and the
' string + operator are PostgreSQL functions and operators (Compat.sql), so they need no rewriting.
Imports System.Collections.Concurrent
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class TSqlRewriter

    ' Names as the T-SQL spells them, by their folded form: result columns keep the program's spelling.
    Private Shared ReadOnly Spellings As New ConcurrentDictionary(Of String, String)
    Private Shared ReadOnly PgReserved As New HashSet(Of String)(("all analyse analyze and any array as asc asymmetric both case check collate column constraint create " &
        "current_catalog current_date current_role current_time current_timestamp current_user default deferrable desc distinct do else end " &
        "except false fetch for foreign from grant group having in initially intersect into lateral leading limit localtime localtimestamp " &
        "not null offset on only or order placing primary references returning select session_user some symmetric table then to trailing " &
        "true union unique user using variadic when where window with").Split(" "c))
    Private Shared ReadOnly TableHints As New HashSet(Of String)("nolock rowlock updlock holdlock readpast xlock paglock tablock tablockx readuncommitted readcommitted repeatableread serializable nowait".Split(" "c), StringComparer.OrdinalIgnoreCase)

    Private ReadOnly m_Tokens As IList(Of TSqlParserToken)
    Private ReadOnly m_First As Integer, m_Last As Integer
    Private ReadOnly m_Runner As BatchRunner
    Private ReadOnly m_Fragment As TSqlFragment
    Private ReadOnly m_Replace As New Dictionary(Of Integer, String)
    Private ReadOnly m_After As New Dictionary(Of Integer, List(Of Object))
    Private ReadOnly m_Moved As New HashSet(Of Integer)
    Private ReadOnly m_ParamIndex As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Parameters As New List(Of Object)

    Public Sub New(Fragment As TSqlFragment, Runner As BatchRunner)
        m_Tokens = Fragment.ScriptTokenStream
        m_First = Fragment.FirstTokenIndex : m_Last = Fragment.LastTokenIndex
        m_Runner = Runner
        m_Fragment = Fragment
        TokenPass()
        Fragment.Accept(New Visitor(Me))
    End Sub

    Public Shared Function Spelling(Name As String) As String
        Dim Original As String = Nothing
        Return If(Spellings.TryGetValue(Name, Original), Original, Name)
    End Function

    ' Drops tokens, except those moved elsewhere.
    Public Sub Drop(First As Integer, Last As Integer)
        For I As Integer = First To Last
            If Not m_Moved.Contains(I) Then m_Replace(I) = ""
        Next
    End Sub

    ' Emits a fragment's tokens after token Target instead of where they stand.
    Public Sub Move(Target As Integer, F As TSqlFragment)
        For I As Integer = F.FirstTokenIndex To F.LastTokenIndex
            m_Moved.Add(I)
        Next
        Append(Target, Tuple.Create(F.FirstTokenIndex, F.LastTokenIndex))
    End Sub

    Public Sub Append(Index As Integer, Piece As Object)
        If Not m_After.ContainsKey(Index) Then m_After(Index) = New List(Of Object)
        m_After(Index).Add(Piece)
    End Sub

    Public Function NextToken(I As Integer) As Integer
        I += 1
        While I <= m_Last AndAlso (m_Tokens(I).TokenType = TSqlTokenType.WhiteSpace OrElse m_Tokens(I).TokenType = TSqlTokenType.SingleLineComment OrElse m_Tokens(I).TokenType = TSqlTokenType.MultilineComment)
            I += 1
        End While
        Return I
    End Function

    Public Function IsToken(I As Integer, Type As TSqlTokenType) As Boolean
        Return I <= m_Last AndAlso m_Tokens(I).TokenType = Type
    End Function

    Public Shared Function FoldedName(Text As String) As String
        Dim Folded As String = Text.ToLowerInvariant()
        ' #temp tables and @table variables: PostgreSQL temporary tables of that (folded) name
        If Text.StartsWith("#") OrElse Text.StartsWith("@") Then Return """" & Folded & """"
        If Regex.IsMatch(Text, "^[A-Za-z_][A-Za-z0-9_]*$") Then
            Spellings(Folded) = Text
            Return If(PgReserved.Contains(Folded), """" & Folded & """", Text)
        End If
        Return """" & Text.Replace("""", """""") & """"
    End Function

    Private Sub TokenPass()
        For I As Integer = m_First To m_Last
            Dim T As TSqlParserToken = m_Tokens(I)
            Select Case T.TokenType
                Case TSqlTokenType.QuotedIdentifier
                    Dim Inner As String = T.Text.Substring(1, T.Text.Length - 2)
                    If Inner.ToUpperInvariant() = "DBO" AndAlso IsToken(NextToken(I), TSqlTokenType.Dot) Then
                        Drop(I, NextToken(I))
                        Continue For
                    End If
                    m_Replace(I) = FoldedName(If(T.Text(0) = "["c, Inner.Replace("]]", "]"), Inner.Replace("""""", """")))
                    ' the brackets parted the name from a word beside it: [Reference]FROM
                    If I > m_First AndAlso Regex.IsMatch(m_Tokens(I - 1).Text, "\w$") Then m_Replace(I) = " " & m_Replace(I)
                    If I < m_Last AndAlso Regex.IsMatch(m_Tokens(I + 1).Text, "^\w") Then m_Replace(I) &= " "
                Case TSqlTokenType.Identifier
                    Dim Upper As String = T.Text.ToUpperInvariant()
                    Dim N As Integer = NextToken(I)
                    If Upper = "DBO" AndAlso IsToken(N, TSqlTokenType.Dot) Then
                        Drop(I, N)
                    ElseIf Upper = "ISNULL" AndAlso IsToken(N, TSqlTokenType.LeftParenthesis) Then
                        m_Replace(I) = "COALESCE"
                    ElseIf Not IsToken(N, TSqlTokenType.LeftParenthesis) OrElse T.Text.StartsWith("#") Then
                        m_Replace(I) = FoldedName(T.Text)
                    End If
                Case TSqlTokenType.UnicodeStringLiteral
                    m_Replace(I) = T.Text.Substring(1)
                ' Only literals made wholly of spaces change; 'a ' keeps its trailing space, which
                ' SQL Server ignores when comparing with =, so such comparisons can give other
                ' results here.
                Case TSqlTokenType.AsciiStringLiteral
                    ' SQL Server compares strings without their trailing spaces: ' ' is ''
                    If T.Text.Length > 2 AndAlso T.Text.Substring(1, T.Text.Length - 2).Trim(" "c) = "" Then m_Replace(I) = "''"
                ' ILIKE matches without regard to case whatever the collation, whereas SQL
                ' Server's LIKE follows the column or database collation, which may be
                ' case-sensitive.
                Case TSqlTokenType.Like
                    m_Replace(I) = "ILIKE"
                Case TSqlTokenType.Insert
                    If Not IsToken(NextToken(I), TSqlTokenType.Into) Then m_Replace(I) = T.Text & " INTO"
                Case TSqlTokenType.With, TSqlTokenType.LeftParenthesis
                    ' table hints: WITH (NOLOCK, ...) or (NOLOCK)
                    Dim Open As Integer = If(T.TokenType = TSqlTokenType.With, NextToken(I), I)
                    Dim Hint As Integer = NextToken(Open)
                    ' The hints are only removed: the locking or isolation that SQL Server applies
                    ' for NOLOCK, UPDLOCK, HOLDLOCK and the rest is not reproduced.
                    If IsToken(Open, TSqlTokenType.LeftParenthesis) AndAlso Hint <= m_Last AndAlso TableHints.Contains(m_Tokens(Hint).Text) Then
                        Dim Close As Integer = Hint
                        While Close < m_Last AndAlso m_Tokens(Close).TokenType <> TSqlTokenType.RightParenthesis
                            Close += 1
                        End While
                        Drop(I, Close)
                        I = Close
                    End If
            End Select
        Next
    End Sub

    ' The rewritten text; variables become $n parameters as they are emitted.
    Public Function Text() As String
        Dim Sb As New StringBuilder
        Emit(Sb, m_First, m_Last, False)
        Return Sb.ToString()
    End Function

    Private Sub Emit(Sb As StringBuilder, First As Integer, Last As Integer, Moving As Boolean)
        For I As Integer = First To Last
            If Not m_Moved.Contains(I) OrElse Moving Then
                Dim R As String = Nothing
                If m_Replace.TryGetValue(I, R) AndAlso R IsNot Nothing Then
                    Sb.Append(R)
                ElseIf m_Tokens(I).TokenType = TSqlTokenType.Variable Then
                    Sb.Append(VariableText(m_Tokens(I).Text))
                Else
                    Sb.Append(m_Tokens(I).Text)
                End If
            End If
            Dim Pieces As List(Of Object) = Nothing
            If m_After.TryGetValue(I, Pieces) Then
                For Each P As Object In Pieces
                    If TypeOf P Is String Then
                        Sb.Append(CStr(P))
                    Else
                        Dim Range As Tuple(Of Integer, Integer) = DirectCast(P, Tuple(Of Integer, Integer))
                        Emit(Sb, Range.Item1, Range.Item2, True)
                    End If
                Next
            End If
        Next
    End Sub

    Private Function VariableText(Name As String) As String
        Select Case Name.ToUpperInvariant()
            Case "@@IDENTITY" : Return "scope_identity()"
            Case "@@ROWCOUNT" : Return m_Runner.RowCount.ToString()
            ' @@TRANCOUNT is only ever 1 or 0 here, while SQL Server counts nested BEGIN
            ' TRANSACTION levels and can give 2 or more.
            Case "@@TRANCOUNT" : Return If(m_Runner.InTransaction, "1", "0")
            ' @@ERROR is fixed at 0, while SQL Server gives the error number of the previous
            ' statement.
            Case "@@ERROR" : Return "0"
            Case "@@SPID" : Return "pg_backend_pid()"
            Case "@@VERSION" : Return "version()"
            Case "@@SERVERNAME" : Return "'" & Net.Dns.GetHostName().ToUpperInvariant().Replace("'", "''") & "'"
        End Select
        If m_Runner.IsTableVariable(Name) Then Return FoldedName(Name)
        ' a NULL value goes as the literal: a parameter that is only tested with IS NULL has no type PostgreSQL can infer
        If IsDBNull(m_Runner.Variable(Name)) Then Return "NULL"
        Dim Index As Integer
        If Not m_ParamIndex.TryGetValue(Name, Index) Then
            Parameters.Add(m_Runner.Variable(Name))
            Index = Parameters.Count
            m_ParamIndex(Name) = Index
        End If
        Return "$" & Index
    End Function

    ' The PostgreSQL type for a T-SQL type.
    Private Shared Function PgType(T As DataTypeReference) As String
        Dim S As SqlDataTypeReference = TryCast(T, SqlDataTypeReference)
        If S Is Nothing Then Return T.Name.BaseIdentifier.Value
        Dim Args As String = If(S.Parameters.Count > 0 AndAlso Not TypeOf S.Parameters(0) Is MaxLiteral, "(" & String.Join(",", S.Parameters.Select(Function(P) P.Value)) & ")", "")
        Select Case S.SqlDataTypeOption
            Case SqlDataTypeOption.Int : Return "integer"
            Case SqlDataTypeOption.BigInt : Return "bigint"
            ' SMALLINT and TINYINT both widen to integer, so values that SQL Server refuses are
            ' stored here, such as 300 or -1 in a tinyint (range 0 to 255).
            Case SqlDataTypeOption.SmallInt, SqlDataTypeOption.TinyInt : Return "integer"
            ' BIT becomes smallint, which stores 5 as 5, whereas SQL Server turns any nonzero
            ' value into 1.
            Case SqlDataTypeOption.Bit : Return "smallint"
            Case SqlDataTypeOption.Decimal, SqlDataTypeOption.Numeric : Return "numeric" & Args
            Case SqlDataTypeOption.Money : Return "numeric(19,4)"
            Case SqlDataTypeOption.SmallMoney : Return "numeric(10,4)"
            Case SqlDataTypeOption.Float : Return "double precision"
            Case SqlDataTypeOption.Real : Return "real"
            ' All three become timestamp with microseconds, whereas SQL Server rounds datetime to
            ' 1/300-second steps and smalldatetime to the minute.
            Case SqlDataTypeOption.DateTime, SqlDataTypeOption.SmallDateTime, SqlDataTypeOption.DateTime2 : Return "timestamp"
            Case SqlDataTypeOption.Date : Return "date"
            Case SqlDataTypeOption.Time : Return "time"
            Case SqlDataTypeOption.VarChar, SqlDataTypeOption.NVarChar : Return "varchar" & Args
            Case SqlDataTypeOption.Char, SqlDataTypeOption.NChar : Return "char" & Args
            Case SqlDataTypeOption.Text, SqlDataTypeOption.NText : Return "text"
            Case SqlDataTypeOption.UniqueIdentifier : Return "uuid"
            Case SqlDataTypeOption.VarBinary, SqlDataTypeOption.Binary, SqlDataTypeOption.Image : Return "bytea"
        End Select
        Return S.SqlDataTypeOption.ToString().ToLowerInvariant() & Args
    End Function

    ' CONVERT date styles as to_char formats.
    Private Shared Function StyleFormat(Style As Integer) As String
        Select Case Style
            Case 1 : Return "MM/DD/YY"
            Case 101 : Return "MM/DD/YYYY"
            Case 103 : Return "DD/MM/YYYY"
            Case 108 : Return "HH24:MI:SS"
            Case 110 : Return "MM-DD-YYYY"
            Case 112 : Return "YYYYMMDD"
            Case 120 : Return "YYYY-MM-DD HH24:MI:SS"
            Case 121 : Return "YYYY-MM-DD HH24:MI:SS.MS"
            Case 23 : Return "YYYY-MM-DD"
        End Select
        ' An unlisted style gives Nothing, so ConvertCall falls back to a plain CAST and ignores
        ' the style, whereas SQL Server formats by every style it supports.
        Return Nothing
    End Function

    Private Class Visitor
        Inherits TSqlFragmentVisitor
        Private ReadOnly R As TSqlRewriter

        Public Sub New(Rewriter As TSqlRewriter)
            R = Rewriter
        End Sub

        Public Overrides Sub Visit(Node As QuerySpecification)
            ' TOP n PERCENT is left as it stands, and WITH TIES is not honoured: LIMIT n cuts off
            ' rows tied with the last one, which SQL Server would return.
            If Node.TopRowFilter IsNot Nothing AndAlso Not Node.TopRowFilter.Percent Then
                R.Append(Node.LastTokenIndex, " LIMIT ")
                R.Move(Node.LastTokenIndex, Node.TopRowFilter.Expression)
                R.Drop(Node.TopRowFilter.FirstTokenIndex, Node.TopRowFilter.LastTokenIndex)
            End If
        End Sub

        Public Overrides Sub Visit(Node As ConvertCall)
            Dim Open As Integer = R.NextToken(Node.FirstTokenIndex)
            Dim Format As String = If(TypeOf Node.Style Is IntegerLiteral, StyleFormat(CInt(DirectCast(Node.Style, IntegerLiteral).Value)), Nothing)
            Dim IsText As Boolean = PgType(Node.DataType).StartsWith("varchar") OrElse PgType(Node.DataType).StartsWith("char")
            R.Drop(Open + 1, Node.Parameter.FirstTokenIndex - 1)
            If Node.Style IsNot Nothing Then R.Drop(Node.Parameter.LastTokenIndex + 1, Node.LastTokenIndex - 1)
            If Format IsNot Nothing AndAlso IsText Then
                R.m_Replace(Node.FirstTokenIndex) = "to_char"
                R.Append(Node.Parameter.LastTokenIndex, ", '" & Format & "'")
            Else
                R.m_Replace(Node.FirstTokenIndex) = "CAST"
                R.Append(Node.Parameter.LastTokenIndex, " AS " & PgType(Node.DataType))
            End If
        End Sub

        ' CREATE TABLE #t -> CREATE TEMP TABLE "#t"; column types and IDENTITY of any table definition
        Public Overrides Sub Visit(Node As CreateTableStatement)
            ' A ##name also becomes a TEMP TABLE here, seen only by its own PostgreSQL session,
            ' whereas SQL Server makes ## tables global and visible to every session.
            If Node.SchemaObjectName.BaseIdentifier.Value.StartsWith("#") Then R.m_Replace(R.NextToken(Node.FirstTokenIndex)) = "TEMP TABLE"
        End Sub

        Public Overrides Sub Visit(Node As ColumnDefinition)
            If Node.DataType IsNot Nothing Then
                R.Drop(Node.DataType.FirstTokenIndex, Node.DataType.LastTokenIndex)
                R.m_Replace(Node.DataType.FirstTokenIndex) = PgType(Node.DataType)
            End If
            If Node.IdentityOptions IsNot Nothing Then
                R.Drop(Node.IdentityOptions.FirstTokenIndex, Node.IdentityOptions.LastTokenIndex)
                ' The whole IDENTITY(seed, increment) is replaced, so numbering starts at
                ' PostgreSQL's default of 1 and steps by 1, whereas SQL Server starts at the seed
                ' and steps by the increment.
                R.m_Replace(Node.IdentityOptions.FirstTokenIndex) = "GENERATED BY DEFAULT AS IDENTITY"
            End If
        End Sub

        ' SELECT ... INTO #t -> SELECT ... INTO TEMP "#t"
        Public Overrides Sub Visit(Node As SelectStatement)
            If Node.Into IsNot Nothing AndAlso Node.Into.BaseIdentifier.Value.StartsWith("#") Then
                Dim Into As Integer = Node.Into.FirstTokenIndex - 1
                While Not R.IsToken(Into, TSqlTokenType.Into)
                    Into -= 1
                End While
                R.m_Replace(Into) = "INTO TEMP"
            End If
        End Sub

        Public Overrides Sub Visit(Node As CastCall)
            R.Drop(Node.DataType.FirstTokenIndex, Node.DataType.LastTokenIndex)
            R.m_Replace(Node.DataType.FirstTokenIndex) = PgType(Node.DataType)
        End Sub

        Public Overrides Sub Visit(Node As FunctionCall)
            Select Case Node.FunctionName.Value.ToUpperInvariant()
                Case "COUNT"
                    ' COUNT is int under SQL Server, bigint under PostgreSQL
                    R.m_Replace(Node.FirstTokenIndex) = "CAST(" & R.m_Tokens(Node.FirstTokenIndex).Text
                    R.Append(Node.LastTokenIndex, " AS integer)")
                Case "DATEADD", "DATEDIFF", "DATEPART", "DATENAME"
                    Dim Part As ScalarExpression = Node.Parameters(0)
                    R.Drop(Part.FirstTokenIndex, Part.LastTokenIndex)
                    R.m_Replace(Part.FirstTokenIndex) = "'" & R.m_Tokens(Part.FirstTokenIndex).Text.ToLowerInvariant() & "'"
            End Select
        End Sub

        ' COALESCE(uniqueidentifier column, ''): SQL Server gives the uniqueidentifier and converts the ''
        ' only when it is reached; PostgreSQL converts it at once and fails, so a NULL of the column's type stands for it
        Public Overrides Sub Visit(Node As CoalesceExpression)
            IntCoalesce(Node)
            ' A column counts as uniqueidentifier by its last name part alone, whatever its table,
            ' whereas SQL Server goes by the column's actual type.
            If Not Node.Expressions.OfType(Of ColumnReferenceExpression).Any(Function(C) C.MultiPartIdentifier IsNot Nothing AndAlso SchemaFromIni.UuidColumns.Contains(C.MultiPartIdentifier.Identifiers.Last().Value)) Then Return
            For Each S As StringLiteral In Node.Expressions.OfType(Of StringLiteral).Where(Function(L) L.Value = "")
                R.m_Replace(S.FirstTokenIndex) = "NULL"
            Next
        End Sub

        ' COALESCE(varchar column, int column): SQL Server gives the int, the higher type, and converts the
        ' string; PostgreSQL matches no string with an int, so the string columns are cast to integer
        Private Sub IntCoalesce(Node As CoalesceExpression)
            Dim Types = Node.Expressions.Select(Function(E) ColumnType(TryCast(E, ColumnReferenceExpression))).ToList()
            If Not Types.Contains("integer") Then Return
            For I As Integer = 0 To Types.Count - 1
                If Types(I) = "citext" Then
                    R.Append(Node.Expressions(I).FirstTokenIndex - 1, "CAST(")
                    R.Append(Node.Expressions(I).LastTokenIndex, " AS integer)")
                End If
            Next
        End Sub

        ' the type of a column of a table that the statement names (by the table's name or alias)
        Private Function ColumnType(C As ColumnReferenceExpression) As String
            If C Is Nothing OrElse C.MultiPartIdentifier Is Nothing Then Return Nothing
            Dim Ids = C.MultiPartIdentifier.Identifiers, Type As String = Nothing
            For Each T As NamedTableReference In BatchRunner.NamedTables(R.m_Fragment)
                If Ids.Count = 1 OrElse Ids(Ids.Count - 2).Value.Equals(If(T.Alias, T.SchemaObject.BaseIdentifier).Value, StringComparison.OrdinalIgnoreCase) Then
                    If SchemaFromIni.ColumnTypes.TryGetValue(T.SchemaObject.BaseIdentifier.Value & "." & Ids.Last().Value, Type) Then Return Type
                End If
            Next
            Return Nothing
        End Function

        ' CROSS APPLY -> CROSS JOIN LATERAL, OUTER APPLY -> LEFT JOIN LATERAL ... ON true
        Public Overrides Sub Visit(Node As UnqualifiedJoin)
            If Node.UnqualifiedJoinType = UnqualifiedJoinType.CrossApply OrElse Node.UnqualifiedJoinType = UnqualifiedJoinType.OuterApply Then
                Dim Outer As Boolean = Node.UnqualifiedJoinType = UnqualifiedJoinType.OuterApply
                Dim First As Integer = R.NextToken(Node.FirstTableReference.LastTokenIndex)
                R.Drop(First, Node.SecondTableReference.FirstTokenIndex - 1)
                R.m_Replace(First) = If(Outer, "LEFT JOIN LATERAL ", "CROSS JOIN LATERAL ")
                If Outer Then R.Append(Node.SecondTableReference.LastTokenIndex, " ON true")
            End If
        End Sub

        ' CASE ... THEN SomeDate ELSE 0 END: SQL Server turns the int into a datetime (days from 1900-01-01)
        Public Overrides Sub Visit(Node As SimpleCaseExpression)
            DateCase(Node.WhenClauses.Select(Function(W) W.ThenExpression).Concat({Node.ElseExpression}))
        End Sub

        Public Overrides Sub Visit(Node As SearchedCaseExpression)
            DateCase(Node.WhenClauses.Select(Function(W) W.ThenExpression).Concat({Node.ElseExpression}))
        End Sub

        Private Sub DateCase(Results As IEnumerable(Of ScalarExpression))
            ' A result counts as a date when its column name ends in Date, whereas SQL Server
            ' decides by the expression's type; only bare integer literals are turned into
            ' datetimes.
            If Not Results.Any(Function(E) TypeOf E Is ColumnReferenceExpression AndAlso DirectCast(E, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value.EndsWith("Date", StringComparison.OrdinalIgnoreCase)) Then Return
            For Each Literal In Results.OfType(Of IntegerLiteral)()
                R.m_Replace(Literal.FirstTokenIndex) = "(TIMESTAMP '1900-01-01' + INTERVAL '" & Literal.Value & " days')"
            Next
        End Sub


        ' UNION: PostgreSQL types a column pairwise from the left, so NULL in the first two branches
        ' becomes text and then clashes with a typed branch. A second branch that reads no row
        ' (WHERE false) takes each column from the first later branch that does not select NULL.
        Private ReadOnly Handled As New HashSet(Of TSqlFragment)

        Public Overrides Sub Visit(Node As BinaryQueryExpression)
            Dim Specs As New List(Of QuerySpecification)
            If Handled.Contains(Node) OrElse Not Flatten(Node, Specs) OrElse Specs.Count < 3 Then Return
            Dim N As Integer = Specs(0).SelectElements.Count
            If Specs.Any(Function(S) S.SelectElements.Count <> N OrElse S.SelectElements.Any(Function(E) Not TypeOf E Is SelectScalarExpression)) Then Return
            Dim IsNull = Function(S As QuerySpecification, J As Integer) TypeOf DirectCast(S.SelectElements(J), SelectScalarExpression).Expression Is NullLiteral
            If Not Enumerable.Range(0, N).Any(Function(J) IsNull(Specs(0), J) AndAlso IsNull(Specs(1), J) AndAlso Specs.Any(Function(S) Not IsNull(S, J))) Then Return
            Dim Cols As New List(Of String), Used As New SortedSet(Of Integer)
            For J As Integer = 0 To N - 1
                Dim K As Integer = Specs.FindIndex(1, Function(S) Not IsNull(S, J))
                Dim E As SelectScalarExpression = If(K < 0, Nothing, DirectCast(Specs(K).SelectElements(J), SelectScalarExpression))
                Dim Name As String = If(E?.ColumnName?.Value, TryCast(E?.Expression, ColumnReferenceExpression)?.MultiPartIdentifier.Identifiers.Last().Value)
                If Name Is Nothing Then Cols.Add("NULL") Else Cols.Add("u" & K & "." & FoldedName(Name)) : Used.Add(K)
            Next
            Dim At As Integer = Specs(0).LastTokenIndex
            R.Append(At, " UNION ALL SELECT " & String.Join(",", Cols) & " FROM ")
            For Each K As Integer In Used
                R.Append(At, If(K = Used.Min, "(", ",("))
                R.Append(At, Tuple.Create(Specs(K).FirstTokenIndex, Specs(K).LastTokenIndex))
                R.Append(At, ") AS u" & K)
            Next
            R.Append(At, " WHERE false")
        End Sub

        Private Function Flatten(Q As QueryExpression, Specs As List(Of QuerySpecification)) As Boolean
            Dim B As BinaryQueryExpression = TryCast(Q, BinaryQueryExpression)
            If B Is Nothing Then
                If TypeOf Q Is QuerySpecification Then Specs.Add(DirectCast(Q, QuerySpecification))
                Return TypeOf Q Is QuerySpecification
            End If
            Handled.Add(B)
            Return B.BinaryQueryExpressionType = BinaryQueryExpressionType.Union AndAlso Flatten(B.FirstQueryExpression, Specs) AndAlso Flatten(B.SecondQueryExpression, Specs)
        End Function

        ' alias = expr, and 'alias' as a string; after the expression's own rewriting, so that what
        ' closes it at its last token (COUNT's cast) comes before the alias; a space follows it: [x]=(...)FROM
        Public Overrides Sub ExplicitVisit(Node As SelectScalarExpression)
            MyBase.ExplicitVisit(Node)
            If Node.ColumnName Is Nothing Then Return
            ' NULL AS GUIDx is a uuid, as the schema's GUID columns are (a bare NULL in a derived table is text, which a UNION with them refuses)
            If TypeOf Node.Expression Is NullLiteral AndAlso Node.ColumnName.Value.StartsWith("GUID", StringComparison.OrdinalIgnoreCase) Then R.Append(Node.Expression.LastTokenIndex, "::uuid")
            Dim AliasText As String = FoldedName(Node.ColumnName.Value)
            If Node.ColumnName.FirstTokenIndex < Node.Expression.FirstTokenIndex Then
                R.Drop(Node.ColumnName.FirstTokenIndex, Node.Expression.FirstTokenIndex - 1)
                R.Append(Node.Expression.LastTokenIndex, " AS " & AliasText & " ")
            Else
                R.Drop(Node.ColumnName.FirstTokenIndex, Node.ColumnName.LastTokenIndex)
                R.m_Replace(Node.ColumnName.FirstTokenIndex) = AliasText
            End If
        End Sub
    End Class

End Class
