' SQL Server stand-in: runs T-SQL batches on one PostgreSQL connection. ScriptDom parses the batch;
' variables, IF/WHILE/BEGIN..END, TRY/CATCH, EXEC, SET and transactions are carried out here, and every other
' statement is rewritten token by token (TSqlRewriter) and run on PostgreSQL, its results sent as TDS.
Imports System.Globalization
Imports System.IO
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Npgsql
Imports NpgsqlTypes

Public Class BatchRunner
    Implements IDisposable

    Private ReadOnly m_Out As TdsWriter
    ' The PostgreSQL connection and its transaction; sp_bindsession shares another session's.
    Private Class PgSession
        Public Pg As NpgsqlConnection
        Public Tx As NpgsqlTransaction
    End Class
    Private m_S As New PgSession
    Private ReadOnly m_Own As PgSession = m_S
    Private Shared ReadOnly BindTokens As New Concurrent.ConcurrentDictionary(Of String, PgSession)
    ''' <summary>
    ''' Every ENVCHANGE sends the same fixed descriptor, 1, whereas SQL Server gives each
    ''' transaction its own descriptor.
    ''' </summary>
    Private ReadOnly m_TxId As Byte() = BitConverter.GetBytes(1L)
    Private m_NoCount As Boolean
    Private m_InProc As Boolean
    Private m_Vars As Dictionary(Of String, Object)
    Private m_RowCount As Long
    Private m_Browse As Boolean
    Private m_FmtOnly As Boolean
    Private ReadOnly m_Prepared As New List(Of String)

    Private Class ReturnSignal
        Inherits Exception
    End Class

    Public Sub New(Out As TdsWriter, Database As String)
        m_Out = Out
        m_S.Pg = New NpgsqlConnection(Program.PgConnectionString & ";Include Error Detail=true;Database=" & Database)
        m_S.Pg.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Own.Pg.Dispose()
    End Sub

#Region "Transactions"

    Public Sub BeginTransaction()
        ' A second BEGIN TRANSACTION keeps the open transaction and adds no nesting level, so the
        ' next COMMIT or ROLLBACK ends it at once. In SQL Server, nested BEGINs raise @@TRANCOUNT
        ' and only the outermost COMMIT commits.
        If m_S.Tx Is Nothing Then m_S.Tx = m_S.Pg.BeginTransaction()
        m_Out.EnvChangeBytes(8, m_TxId, {})
    End Sub

    Public Sub CommitTransaction()
        ' With no open transaction this still reports a commit, whereas SQL Server raises an error
        ' when COMMIT has no matching BEGIN TRANSACTION.
        If m_S.Tx IsNot Nothing Then m_S.Tx.Commit() : m_S.Tx = Nothing
        m_Out.EnvChangeBytes(9, {}, m_TxId)
    End Sub

    Public Sub RollbackTransaction()
        ' As with commit, a ROLLBACK without an open transaction reports success here instead of
        ' raising the error SQL Server gives.
        If m_S.Tx IsNot Nothing Then m_S.Tx.Rollback() : m_S.Tx = Nothing
        m_Out.EnvChangeBytes(10, {}, m_TxId)
    End Sub

    Public Sub Save(Name As String)
        m_S.Tx.Save(Name)
    End Sub

    Public Sub RollbackTo(Name As String)
        m_S.Tx.Rollback(Name)
    End Sub

#End Region

    ' Attention: cancels the statement that runs (called from the session's reading thread).
    Public Sub Cancel()
        Using C As New NpgsqlConnection(m_S.Pg.ConnectionString)
            C.Open()
            Using Cmd As New NpgsqlCommand("SELECT pg_cancel_backend(" & m_S.Pg.ProcessID & ")", C)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' A pooled connection opened again starts without a transaction, its temporary tables and with the default settings.
    Public Sub Reset()
        m_S = m_Own
        If m_S.Tx IsNot Nothing Then m_S.Tx.Rollback() : m_S.Tx = Nothing
        Using Cmd As New NpgsqlCommand("DISCARD TEMP", m_S.Pg)
            Cmd.ExecuteNonQuery()
        End Using
        m_NoCount = False : m_Browse = False : m_FmtOnly = False
    End Sub

    Public Function Prepare(Sql As String) As Integer
        m_Prepared.Add(Sql)
        Return m_Prepared.Count
    End Function

    Public Function Prepared(Handle As Integer) As String
        Return m_Prepared(Handle - 1)
    End Function

    ' Runs a batch; Params are sp_executesql's parameters, their output values are set afterwards.
    Public Sub Run(Sql As String, Params As List(Of RpcParam), InProc As Boolean)
        m_InProc = InProc
        If Environment.GetEnvironmentVariable("SQLSERVER_TRACE") = "1" Then Console.WriteLine(Sql)
        m_Vars = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each P As RpcParam In Params
            m_Vars(P.Name) = P.Value
        Next
        Dim Errors As IList(Of ParseError) = Nothing
        Dim Script As TSqlScript = CType(New TSql160Parser(True).Parse(New StringReader(Sql), Errors), TSqlScript)
        If Errors.Count > 0 Then
            ' Only the first parse error is sent, always as error 102 with severity 15, whereas
            ' SQL Server reports each syntax error with its own number.
            m_Out.ErrorToken(102, 1, 15, Errors(0).Message)
            Done(0, 0, False)
            Return
        End If
        ' SET options that sp_executesql's batch changes revert when it ends, as in a module.
        Dim Saved = (m_NoCount, m_Browse, m_FmtOnly)
        Guarded(Sub()
                    For Each B As TSqlBatch In Script.Batches
                        RunStatements(B.Statements)
                    Next
                End Sub)
        If InProc Then m_NoCount = Saved.Item1 : m_Browse = Saved.Item2 : m_FmtOnly = Saved.Item3
        For Each Name As String In m_TableVars
            NonQuery("DROP TABLE IF EXISTS " & TSqlRewriter.FoldedName(Name), New List(Of Object))
        Next
        m_TableVars.Clear()
        For Each P As RpcParam In Params
            If P.IsOutput Then P.Value = m_Vars(P.Name)
        Next
    End Sub

    ' A plain RPC call of a stored procedure by name.
    Public Sub RunProcedure(Name As String, Params As List(Of RpcParam))
        m_InProc = True
        m_Vars = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim Args As New List(Of (Name As String, Value As Object, OutVar As String))
        For Each P As RpcParam In Params
            m_Vars(P.Name) = P.Value
            Args.Add((P.Name, P.Value, If(P.IsOutput, P.Name, Nothing)))
        Next
        Guarded(Sub() CallProcedure(Name.Split("."c).Last().Trim("["c, "]"c), Args))
        For Each P As RpcParam In Params
            If P.IsOutput Then P.Value = m_Vars(P.Name)
        Next
        ' The return status is always 0, whatever the procedure returns, whereas SQL Server sends
        ' the value of the procedure's RETURN.
        m_Out.ReturnStatus(0)
    End Sub

    ' Inside a transaction a failed batch rolls back to where it began, and the transaction stays usable.
    Private Sub Guarded(Work As Action)
        Dim SavePoint As Boolean = m_S.Tx IsNot Nothing
        ' The first failing statement ends all remaining statements and batches of the request.
        ' Inside a transaction it also undoes the statements of the batch that already succeeded.
        ' SQL Server by default goes on with the next statement after most errors and keeps
        ' earlier work.
        If SavePoint Then m_S.Tx.Save("tds_batch")
        Try
            Work()
            If SavePoint AndAlso m_S.Tx IsNot Nothing Then m_S.Tx.Release("tds_batch")
        Catch ex As ReturnSignal
        Catch ex As PostgresException
            If SavePoint AndAlso m_S.Tx IsNot Nothing Then m_S.Tx.Rollback("tds_batch")
            m_Out.PgError(ex)
            ' The DONE token after an error carries only the more-results bit, not the error bit
            ' that SQL Server sets.
            Done(0, 0, False)
        Catch ex As Exception When IsSqlError(ex)
            If SavePoint AndAlso m_S.Tx IsNot Nothing Then m_S.Tx.Rollback("tds_batch")
            ' Errors that don't come from PostgreSQL all become message 50000 at severity 16, the
            ' number SQL Server uses for RAISERROR with a text message.
            m_Out.ErrorToken(50000, 1, 16, ex.Message)
            Done(0, 0, False)
        End Try
    End Sub

    ' An error that the statement raised (not a fault of the stand-in).
    Private Shared Function IsSqlError(ex As Exception) As Boolean
        Return TypeOf ex Is NpgsqlException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
    End Function

    Private Sub Done(Command As Integer, Count As Long, HasCount As Boolean)
        m_Out.Done(CByte(If(m_InProc, &HFF, &HFD)), 1 Or If(HasCount AndAlso Not m_NoCount, &H10, 0), Command, Count)
    End Sub

    Private Sub RunStatements(Statements As IEnumerable(Of TSqlStatement))
        For Each S As TSqlStatement In Statements
            RunStatement(S)
        Next
    End Sub

    Private Sub RunStatement(S As TSqlStatement)
        If TypeOf S Is BeginEndBlockStatement Then
            RunStatements(DirectCast(S, BeginEndBlockStatement).StatementList.Statements)
        ElseIf TypeOf S Is IfStatement Then
            Dim I As IfStatement = DirectCast(S, IfStatement)
            If IsTrue(I.Predicate) Then
                RunStatement(I.ThenStatement)
            ElseIf I.ElseStatement IsNot Nothing Then
                RunStatement(I.ElseStatement)
            End If
        ElseIf TypeOf S Is WhileStatement Then
            Dim W As WhileStatement = DirectCast(S, WhileStatement)
            While IsTrue(W.Predicate)
                RunStatement(W.Statement)
            End While
        ElseIf TypeOf S Is TryCatchStatement Then
            ' an error in the TRY block runs the CATCH block; in a transaction the TRY block first rolls back to its savepoint, after which PostgreSQL goes on
            Dim T As TryCatchStatement = DirectCast(S, TryCatchStatement)
            Dim SavePoint As Boolean = m_S.Tx IsNot Nothing
            If SavePoint Then m_S.Tx.Save("tds_try")
            Try
                RunStatements(T.TryStatements.Statements)
                If SavePoint AndAlso m_S.Tx IsNot Nothing Then m_S.Tx.Release("tds_try")
            Catch ex As Exception When IsSqlError(ex)
                If SavePoint AndAlso m_S.Tx IsNot Nothing Then m_S.Tx.Rollback("tds_try")
                RunStatements(T.CatchStatements.Statements)
            End Try
        ElseIf TypeOf S Is DeclareTableVariableStatement Then
            ' a table variable is a temporary table for the rest of the batch
            Dim Body As DeclareTableVariableBody = DirectCast(S, DeclareTableVariableStatement).Body
            ' The temporary table takes part in any open transaction, so a rollback undoes changes
            ' to it, whereas SQL Server table variables keep their contents through a rollback.
            Dim R As New TSqlRewriter(S, Me)
            R.Drop(S.FirstTokenIndex, Body.Definition.FirstTokenIndex - 1)
            R.Append(S.FirstTokenIndex, "CREATE TEMP TABLE " & TSqlRewriter.FoldedName(Body.VariableName.Value) & " (")
            NonQuery(R.Text(), R.Parameters)
            m_TableVars.Add(Body.VariableName.Value)
        ElseIf TypeOf S Is DeclareVariableStatement Then
            For Each D As DeclareVariableElement In DirectCast(S, DeclareVariableStatement).Declarations
                ' Declaring a name again just overwrites it, whereas SQL Server rejects a variable
                ' declared twice in one batch.
                m_Vars(D.VariableName.Value) = If(D.Value Is Nothing, DBNull.Value, Evaluate(D.Value))
            Next
        ElseIf TypeOf S Is SetVariableStatement Then
            Dim V As SetVariableStatement = DirectCast(S, SetVariableStatement)
            m_Vars(V.Variable.Name) = Evaluate(V.Expression)
        ElseIf TypeOf S Is PredicateSetStatement Then
            Dim P As PredicateSetStatement = DirectCast(S, PredicateSetStatement)
            ' Of the ON/OFF options, only NOCOUNT, NO_BROWSETABLE and FMTONLY have any effect. The
            ' rest do nothing here, as do the SET, isolation-level, IDENTITY_INSERT and PRINT
            ' statements of the next branch, whereas SQL Server applies them and sends PRINT text
            ' to the client.
            If (P.Options And SetOptions.NoCount) <> 0 Then m_NoCount = P.IsOn
            If (P.Options And SetOptions.NoBrowsetable) <> 0 Then m_Browse = P.IsOn
            If (P.Options And SetOptions.FmtOnly) <> 0 Then m_FmtOnly = P.IsOn
        ElseIf TypeOf S Is SetCommandStatement OrElse TypeOf S Is SetTransactionIsolationLevelStatement OrElse TypeOf S Is PrintStatement OrElse TypeOf S Is SetIdentityInsertStatement Then
        ElseIf TypeOf S Is BeginTransactionStatement Then
            BeginTransaction()
        ElseIf TypeOf S Is CommitTransactionStatement Then
            CommitTransaction()
        ElseIf TypeOf S Is RollbackTransactionStatement Then
            RollbackTransaction()
        ElseIf TypeOf S Is ReturnStatement Then
            ' RETURN ends every remaining batch of the request, not just the current one as in SQL
            ' Server, and any return value it gives is ignored.
            Throw New ReturnSignal
        ElseIf TypeOf S Is ExecuteStatement Then
            Execute(DirectCast(S, ExecuteStatement))
        ElseIf TypeOf S Is UpdateStatement AndAlso DirectCast(S, UpdateStatement).UpdateSpecification.SetClauses.OfType(Of AssignmentSetClause).Any(Function(A) A.Variable IsNot Nothing) Then
            UpdateWithVariables(DirectCast(S, UpdateStatement))
        ElseIf TypeOf S Is UpdateStatement AndAlso DirectCast(S, UpdateStatement).UpdateSpecification.FromClause IsNot Nothing Then
            Dim R As New TSqlRewriter(S, Me)
            UpdateFrom(DirectCast(S, UpdateStatement), R)
            m_RowCount = NonQuery(R.Text(), R.Parameters)
            Done(&HC5, m_RowCount, True)
        ElseIf TypeOf S Is SelectStatement AndAlso AssignsVariables(DirectCast(S, SelectStatement)) Then
            SelectIntoVariables(DirectCast(S, SelectStatement))
        Else
            Dim R As New TSqlRewriter(S, Me)
            Dim Command As Integer = If(TypeOf S Is SelectStatement, &HC1, If(TypeOf S Is InsertStatement, &HC3, If(TypeOf S Is UpdateStatement, &HC5, If(TypeOf S Is DeleteStatement, &HC4, 0))))
            If TypeOf S Is SelectStatement Then
                SendResults(R.Text(), R.Parameters)
            Else
                m_RowCount = NonQuery(R.Text(), R.Parameters)
                Done(Command, m_RowCount, Command <> 0)
            End If
        End If
    End Sub

    ' Values are passed as $n parameters of unknown type, so PostgreSQL infers their types as it does
    ' for literals; numbers, dates and GUIDs go with their own type, binary values as bytea. An indeterminate type (a bare "$1 IS NULL") is retried as text.
    Private Function NewCommand(Sql As String, Values As List(Of Object), Optional AsText As Boolean = False) As NpgsqlCommand
        If Environment.GetEnvironmentVariable("SQLSERVER_TRACE") = "1" Then Console.WriteLine(DateTime.Now.ToString("ss.fff") & "  -> " & Sql)
        Dim Cmd As New NpgsqlCommand(Sql, m_S.Pg, m_S.Tx)
        For Each Value As Object In Values
            If TypeOf Value Is Byte() Then
                Cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlDbType.Bytea, .Value = Value})
            ElseIf TypeOf Value Is Integer OrElse TypeOf Value Is Long OrElse TypeOf Value Is Decimal OrElse TypeOf Value Is Double Then
                Cmd.Parameters.Add(New NpgsqlParameter With {.Value = Value})
            ElseIf TypeOf Value Is Guid Then
                Cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlDbType.Uuid, .Value = Value})
            ElseIf TypeOf Value Is DateTime Then
                Cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlDbType.Timestamp, .Value = DateTime.SpecifyKind(CDate(Value), DateTimeKind.Unspecified)})
            Else
                Cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = If(AsText, NpgsqlDbType.Text, NpgsqlDbType.Unknown), .Value = If(TypeOf Value Is DBNull, Value, TextOf(Value))})
            End If
        Next
        Return Cmd
    End Function

    Private Shared Function TextOf(Value As Object) As String
        If TypeOf Value Is Boolean Then Return If(CBool(Value), "1", "0")
        If TypeOf Value Is DateTime Then Return CDate(Value).ToString("yyyy-MM-dd HH:mm:ss.fffffff", CultureInfo.InvariantCulture)
        If TypeOf Value Is Double Then Return CDbl(Value).ToString("R", CultureInfo.InvariantCulture)
        Return Convert.ToString(Value, CultureInfo.InvariantCulture)
    End Function

    Private ReadOnly m_TableVars As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Function IsTableVariable(Name As String) As Boolean
        Return m_TableVars.Contains(Name)
    End Function

    Public Function Variable(Name As String) As Object
        Dim Value As Object = Nothing
        If Not m_Vars.TryGetValue(Name, Value) Then Throw New PostgresException("Must declare the scalar variable """ & Name & """.", "ERROR", "ERROR", "42703")
        Return Value
    End Function

    Public ReadOnly Property RowCount As Long
        Get
            Return m_RowCount
        End Get
    End Property

    Public ReadOnly Property InTransaction As Boolean
        Get
            Return m_S.Tx IsNot Nothing
        End Get
    End Property

    ' Reads all rows of a query.
    Private Function Query(Sql As String, Values As List(Of Object), Optional AsText As Boolean = False) As QueryResult
        Dim Result As New QueryResult
        Try
            Using Cmd As NpgsqlCommand = NewCommand(Sql, Values, AsText), R As NpgsqlDataReader = Cmd.ExecuteReader(If(m_Browse, Data.CommandBehavior.KeyInfo, Data.CommandBehavior.Default))
                For I As Integer = 0 To R.FieldCount - 1
                    Result.Names.Add(R.GetName(I))
                    Result.Types.Add(R.GetDataTypeName(I))
                Next
                ' browse mode (CommandBehavior.KeyInfo): each column's table, base name and key flag
                If m_Browse Then Result.Schema = R.GetColumnSchema()
                While R.Read()
                    Dim Row(R.FieldCount - 1) As Object
                    For I As Integer = 0 To R.FieldCount - 1
                        Row(I) = If(R.IsDBNull(I), DBNull.Value, ReadValue(R, I))
                    Next
                    Result.Rows.Add(Row)
                End While
            End Using
        Catch ex As PostgresException When (ex.SqlState = "42P18" OrElse ex.SqlState = "42P08") AndAlso Not AsText
            Dim Tested As String = NullTestsOfValues(Sql, Values)
            Return If(Tested <> Sql, Query(Tested, Values), Query(Sql, Values, True))
        End Try
        Return Result
    End Function

    Private Function NonQuery(Sql As String, Values As List(Of Object), Optional AsText As Boolean = False) As Long
        Try
            Using Cmd As NpgsqlCommand = NewCommand(Sql, Values, AsText)
                Return Math.Max(Cmd.ExecuteNonQuery(), 0)
            End Using
        Catch ex As PostgresException When (ex.SqlState = "42P18" OrElse ex.SqlState = "42P08") AndAlso Not AsText
            Dim Tested As String = NullTestsOfValues(Sql, Values)
            Return If(Tested <> Sql, NonQuery(Tested, Values), NonQuery(Sql, Values, True))
        End Try
    End Function

    ' "(@p IS NULL OR col = @p)": PostgreSQL cannot type a parameter whose first use is a bare null
    ' test, so such a test becomes the constant it has for the value passed.
    Private Shared Function NullTestsOfValues(Sql As String, Values As List(Of Object)) As String
        Return Text.RegularExpressions.Regex.Replace(Sql, "(?<=(\(|\b(WHERE|AND|OR|WHEN|ON))\s*)\$(\d+)\s+IS\s+(NOT\s+)?NULL\b",
            Function(M) If(IsDBNull(Values(CInt(M.Groups(3).Value) - 1)) Xor M.Groups(4).Success, "TRUE", "FALSE"), Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Public Class QueryResult
        Public Names As New List(Of String), Types As New List(Of String), Rows As New List(Of Object())
        Public Schema As ObjectModel.ReadOnlyCollection(Of Schema.NpgsqlDbColumn)
    End Class

    Private Shared Function ReadValue(R As NpgsqlDataReader, I As Integer) As Object
        Dim T As Type = R.GetFieldType(I)
        If T Is GetType(String) OrElse T Is GetType(Integer) OrElse T Is GetType(Long) OrElse T Is GetType(Short) OrElse T Is GetType(Boolean) OrElse
           T Is GetType(Decimal) OrElse T Is GetType(Double) OrElse T Is GetType(Single) OrElse T Is GetType(DateTime) OrElse T Is GetType(Guid) OrElse T Is GetType(Byte()) Then
            Return R.GetValue(I)
        End If
        Return Convert.ToString(R.GetValue(I), CultureInfo.InvariantCulture)
    End Function

    Private Sub SendResults(Sql As String, Values As List(Of Object))
        SendResults(Query(Sql, Values))
    End Sub

    Private Sub SendResults(Result As QueryResult)
        Dim Types As New List(Of ColumnType)
        For I As Integer = 0 To Result.Names.Count - 1
            Types.Add(TdsTypeOf(Result.Types(I), Result.Rows, I))
        Next
        m_Out.ColMetadata(Result.Names.Select(Function(N) If(N = "?column?", "", TSqlRewriter.Spelling(N))).ToList(), Types, Result.Schema)
        ' Under FMTONLY the query has already run, side effects included, and only its rows are
        ' dropped, whereas SQL Server returns the metadata without running the statement.
        If m_FmtOnly Then Result.Rows.Clear()
        For Each Row As Object() In Result.Rows
            m_Out.Row(Types, Row)
        Next
        m_RowCount = Result.Rows.Count
        Done(&HC1, m_RowCount, True)
    End Sub

    ' The TDS type for a PostgreSQL type name such as "numeric(19,4)" or "character varying(50)".
    Private Shared Function TdsTypeOf(PgType As String, Rows As List(Of Object()), Column As Integer) As ColumnType
        Dim Base As String = PgType.Split("("c)(0).Trim()
        Dim Facets As String() = If(PgType.Contains("("), PgType.Split("("c)(1).TrimEnd(")"c).Split(","c), New String() {})
        Select Case Base
            Case "integer" : Return New ColumnType(&H26, 4)
            Case "smallint" : Return New ColumnType(&H68, 1) ' bit columns are smallint (SchemaFromIni)
            Case "bigint" : Return New ColumnType(&H26, 8)
            Case "boolean" : Return New ColumnType(&H68, 1)
            Case "double precision" : Return New ColumnType(&H6D, 8)
            Case "real" : Return New ColumnType(&H6D, 4)
            Case "uuid" : Return New ColumnType(&H24, 16)
            Case "bytea" : Return New ColumnType(&HA5, &HFFFF)
            Case "timestamp without time zone", "timestamp with time zone", "date" : Return New ColumnType(&H6F, 8)
            Case "numeric"
                Dim Scale As Integer = 0
                If Facets.Length = 2 Then
                    Scale = CInt(Facets(1))
                Else
                    For Each Row As Object() In Rows
                        If TypeOf Row(Column) Is Decimal Then Scale = Math.Max(Scale, (Decimal.GetBits(CDec(Row(Column)))(3) >> 16) And 255)
                    Next
                End If
                Return New ColumnType(&H6A, 17, Scale)
            Case Else
                If (Base = "character varying" OrElse Base = "character") AndAlso Facets.Length = 1 AndAlso CInt(Facets(0)) <= 4000 Then
                    Return New ColumnType(&HE7, CInt(Facets(0)) * 2)
                End If
                Return New ColumnType(&HE7, &HFFFF)
        End Select
    End Function

    ' The value of one expression, computed by PostgreSQL.
    Private Function Evaluate(E As ScalarExpression) As Object
        Dim R As New TSqlRewriter(E, Me)
        Dim Result = Query("SELECT " & R.Text(), R.Parameters)
        Return Result.Rows(0)(0)
    End Function

    Private Function IsTrue(P As BooleanExpression) As Boolean
        Dim R As New TSqlRewriter(P, Me)
        Dim Text As String = R.Text()
        ' ScriptDom starts an EXISTS predicate at its parenthesis
        If TypeOf P Is ExistsPredicate AndAlso Not Text.TrimStart().StartsWith("EXISTS", StringComparison.OrdinalIgnoreCase) Then Text = "EXISTS " & Text
        Dim Result = Query("SELECT CASE WHEN " & Text & " THEN 1 ELSE 0 END", R.Parameters)
        Return CInt(Result.Rows(0)(0)) = 1
    End Function

    Private Shared Function AssignsVariables(S As SelectStatement) As Boolean
        Dim Q As QuerySpecification = TryCast(S.QueryExpression, QuerySpecification)
        Return Q IsNot Nothing AndAlso Q.SelectElements.Count > 0 AndAlso TypeOf Q.SelectElements(0) Is SelectSetVariable
    End Function

    ' SELECT @a = x, @b = y FROM ...: the last row's values go into the variables.
    Private Sub SelectIntoVariables(S As SelectStatement)
        Dim Q As QuerySpecification = DirectCast(S.QueryExpression, QuerySpecification)
        Dim R As New TSqlRewriter(S, Me)
        Dim Targets As New List(Of String)
        For Each E As SelectSetVariable In Q.SelectElements
            R.Drop(E.FirstTokenIndex, E.Expression.FirstTokenIndex - 1)
            Targets.Add(E.Variable.Name)
        Next
        Dim Result = Query(R.Text(), R.Parameters)
        If Result.Rows.Count > 0 Then
            For I As Integer = 0 To Targets.Count - 1
                m_Vars(Targets(I)) = Result.Rows.Last()(I)
            Next
        End If
        m_RowCount = Result.Rows.Count
        Done(&HC1, m_RowCount, True)
    End Sub

    ' UPDATE ... SET @v = Column = expr, @w = expr: "@v = Column = expr" takes the new value
    ' (RETURNING); "@w = expr" takes the value before the update, read first with FOR UPDATE.
    Private Sub UpdateWithVariables(S As UpdateStatement)
        Dim U As UpdateSpecification = S.UpdateSpecification
        Dim Before As New TSqlRewriter(S, Me), Main As New TSqlRewriter(S, Me)
        Dim BeforeVars As New List(Of String), AfterVars As New List(Of String), Returning As New List(Of String)
        Before.Append(S.FirstTokenIndex, " SELECT ")
        For Each A As AssignmentSetClause In U.SetClauses.OfType(Of AssignmentSetClause)
            If A.Variable Is Nothing Then Continue For
            If A.Column IsNot Nothing Then
                Main.Drop(A.Variable.FirstTokenIndex, A.Column.FirstTokenIndex - 1)
                AfterVars.Add(A.Variable.Name)
                Returning.Add(String.Join(".", A.Column.MultiPartIdentifier.Identifiers.Select(Function(I) TSqlRewriter.FoldedName(I.Value))))
            Else
                If BeforeVars.Count > 0 Then Before.Append(S.FirstTokenIndex, ", ")
                Before.Move(S.FirstTokenIndex, A.NewValue)
                BeforeVars.Add(A.Variable.Name)
                ' the clause goes with the comma after it, or else the one before it
                Dim After As Integer = Main.NextToken(A.LastTokenIndex)
                If Main.IsToken(After, TSqlTokenType.Comma) Then
                    Main.Drop(A.FirstTokenIndex, After)
                Else
                    Dim Comma As Integer = A.FirstTokenIndex - 1
                    While Not Main.IsToken(Comma, TSqlTokenType.Comma)
                        Comma -= 1
                    End While
                    Main.Drop(Comma, A.LastTokenIndex)
                End If
            End If
        Next
        If BeforeVars.Count > 0 Then
            Before.Append(S.FirstTokenIndex, " FROM ")
            Before.Move(S.FirstTokenIndex, U.Target)
            Before.Append(S.FirstTokenIndex, " ")
            Before.Drop(S.FirstTokenIndex, If(U.WhereClause Is Nothing, S.LastTokenIndex, U.WhereClause.FirstTokenIndex - 1))
            Before.Append(S.LastTokenIndex, " FOR UPDATE")
            Dim Old = Query(Before.Text(), Before.Parameters)
            For I As Integer = 0 To BeforeVars.Count - 1
                If Old.Rows.Count > 0 Then m_Vars(BeforeVars(I)) = Old.Rows.Last()(I)
            Next
        End If
        If U.SetClauses.OfType(Of AssignmentSetClause).All(Function(A) A.Column Is Nothing) Then
            m_RowCount = 0 ' nothing but variables: no column changes
        ElseIf Returning.Count > 0 Then
            Main.Append(S.LastTokenIndex, " RETURNING " & String.Join(", ", Returning))
            Dim Result = Query(Main.Text(), Main.Parameters)
            For I As Integer = 0 To AfterVars.Count - 1
                If Result.Rows.Count > 0 Then m_Vars(AfterVars(I)) = Result.Rows.Last()(I)
            Next
            m_RowCount = Result.Rows.Count
        Else
            m_RowCount = NonQuery(Main.Text(), Main.Parameters)
        End If
        Done(&HC5, m_RowCount, True)
    End Sub

    ' UPDATE t SET c = e FROM tbX t JOIN ... WHERE w becomes
    ' UPDATE tbX SET c = __u.__v1 FROM (SELECT t.ctid AS __ctid, e AS __v1 FROM tbX t JOIN ... WHERE w) __u WHERE tbX.ctid = __u.__ctid.
    Private Sub UpdateFrom(S As UpdateStatement, R As TSqlRewriter)
        Dim U As UpdateSpecification = S.UpdateSpecification
        Dim TargetName As String = DirectCast(U.Target, NamedTableReference).SchemaObject.BaseIdentifier.Value
        Dim Table As String = TargetName
        Dim Source As String = TargetName
        For Each T As NamedTableReference In NamedTables(U.FromClause)
            If T.Alias IsNot Nothing AndAlso String.Equals(T.Alias.Value, TargetName, StringComparison.OrdinalIgnoreCase) Then Table = T.SchemaObject.BaseIdentifier.Value
            ' UPDATE tbX SET ... FROM tbX x: the target is the one tbX of the FROM, under its alias
            If T.Alias IsNot Nothing AndAlso String.Equals(T.SchemaObject.BaseIdentifier.Value, TargetName, StringComparison.OrdinalIgnoreCase) Then Source = T.Alias.Value
        Next
        R.Drop(U.Target.FirstTokenIndex, U.Target.LastTokenIndex)
        R.Append(U.Target.FirstTokenIndex, TSqlRewriter.FoldedName(Table))
        Dim At As Integer = U.FromClause.FirstTokenIndex - 1
        R.Append(At, " FROM (SELECT " & TSqlRewriter.FoldedName(Source) & ".ctid AS __ctid")
        Dim K As Integer = 0
        For Each A As AssignmentSetClause In U.SetClauses.OfType(Of AssignmentSetClause)
            K += 1
            R.Append(A.NewValue.FirstTokenIndex - 1, " __u.__v" & K)
            R.Append(At, ", ")
            R.Move(At, A.NewValue)
            R.Append(At, " AS __v" & K)
        Next
        R.Append(At, " ")
        ' before the statement's closing semicolon, where it has one
        R.Append(If(R.IsToken(S.LastTokenIndex, TSqlTokenType.Semicolon), S.LastTokenIndex - 1, S.LastTokenIndex), ") __u WHERE " & TSqlRewriter.FoldedName(Table) & ".ctid = __u.__ctid")
    End Sub

    Friend Shared Function NamedTables(F As TSqlFragment) As List(Of NamedTableReference)
        Dim V As New NamedTableCollector
        F.Accept(V)
        Return V.Tables
    End Function

    Private Class NamedTableCollector
        Inherits TSqlFragmentVisitor
        Public Tables As New List(Of NamedTableReference)
        Public Overrides Sub Visit(Node As NamedTableReference)
            Tables.Add(Node)
        End Sub
    End Class

    ' EXEC proc args: the procedure is a PostgreSQL function with the same parameters in the same order;
    ' its OUT parameters come back as the columns of its one row.
    Private Sub Execute(S As ExecuteStatement)
        Dim P As ExecutableProcedureReference = TryCast(S.ExecuteSpecification.ExecutableEntity, ExecutableProcedureReference)
        If P Is Nothing OrElse P.ProcedureReference.ProcedureReference Is Nothing Then Throw New PostgresException("Only EXEC of a named procedure is supported", "ERROR", "ERROR", "0A000")
        Dim Args As New List(Of (Name As String, Value As Object, OutVar As String))
        For Each A As ExecuteParameter In P.Parameters
            Dim Value As Object = If(TypeOf A.ParameterValue Is VariableReference, Variable(DirectCast(A.ParameterValue, VariableReference).Name), Evaluate(A.ParameterValue))
            Args.Add((If(A.Variable Is Nothing, Nothing, A.Variable.Name), Value, If(A.IsOutput, DirectCast(A.ParameterValue, VariableReference).Name, Nothing)))
        Next
        CallProcedure(P.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value, Args)
    End Sub

    Private Sub CallProcedure(Name As String, Args As List(Of (Name As String, Value As Object, OutVar As String)))
        Select Case Name.ToLowerInvariant()
            Case "sp_getbindtoken"
                Dim Token As String = Guid.NewGuid().ToString("N")
                BindTokens(Token) = m_S
                m_Vars(Args(0).OutVar) = Token
                Done(0, 0, False)
                Return
            Case "sp_bindsession"
                m_S = If(IsDBNull(Args(0).Value) OrElse CStr(Args(0).Value) = "", m_Own, BindTokens(CStr(Args(0).Value)))
                Done(0, 0, False)
                Return
        End Select
        Dim Info = Query("SELECT COALESCE(array_to_string(proargnames, ','), ''), COALESCE(array_to_string(proargmodes, ','), '') FROM pg_proc WHERE proname = lower($1)", New List(Of Object) From {Name})
        If Info.Rows.Count = 0 Then Throw New PostgresException("Could not find stored procedure '" & Name & "'.", "ERROR", "ERROR", "42883")
        Dim ArgNames As String() = CStr(Info.Rows(0)(0)).Split(","c)
        Dim Modes As String() = CStr(Info.Rows(0)(1)).Split(","c)
        Dim ModeOf = Function(I As Integer) If(Modes(0) = "", "i", Modes(I))
        Dim Sql As New Text.StringBuilder("SELECT * FROM " & Name & "(")
        Dim Values As New List(Of Object)
        Dim Outputs As New List(Of (Column As String, OutVar As String))
        For K As Integer = 0 To Args.Count - 1
            Dim ArgName As String = Args(K).Name
            Dim Index As Integer = If(ArgName Is Nothing, K, Array.FindIndex(ArgNames, Function(N) String.Equals(N, ArgName.TrimStart("@"c), StringComparison.OrdinalIgnoreCase)))
            If Index < 0 Then Throw New PostgresException("Procedure " & Name & " has no parameter named " & ArgName & ".", "ERROR", "ERROR", "42883")
            If ModeOf(Index) = "i" OrElse ModeOf(Index) = "b" Then
                Values.Add(Args(K).Value)
                Sql.Append(If(Values.Count > 1, ", ", "") & ArgNames(Index) & " => $" & Values.Count)
            End If
            If Args(K).OutVar IsNot Nothing AndAlso (ModeOf(Index) = "o" OrElse ModeOf(Index) = "b") Then Outputs.Add((ArgNames(Index), Args(K).OutVar))
        Next
        Dim Result = Query(Sql.Append(")").ToString(), Values)
        If Modes.Contains("o") OrElse Modes.Contains("b") Then
            For Each O In Outputs
                m_Vars(O.OutVar) = Result.Rows(0)(Result.Names.IndexOf(O.Column))
            Next
            Done(0, 0, False)
        ElseIf Result.Types.Count = 1 AndAlso Result.Types(0) = "void" Then
            Done(0, 0, False)
        Else
            SendResults(Result)
        End If
    End Sub

End Class
