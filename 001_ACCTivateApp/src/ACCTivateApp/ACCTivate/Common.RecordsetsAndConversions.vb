' Moves data between ADO.NET rows and tables and classic ADODB recordsets and connections, and
' supplies the lenient type conversions both sides use. Row access through the interface methods
' converts GUIDs at the boundary. GetValue turns a Guid cell into an uppercase braced string
' through ToAdodbGuid, and SetValue turns a string back into a Guid through ToAdoDotNetGuid, so
' callers only ever handle the ADO string form. The two CopyChanges overloads replay inserts,
' deletes and edits from one table or recordset onto another by primary key. The C*2 and To*
' converters return a default or null instead of throwing on bad input, and the SQL and ADO
' helpers build on them.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlTypes
Imports System.Text

Namespace ACCTivateApp.ACCTivate

    Partial Public Class Common
        Implements ACCTivateAppInterfaces.ICommon

#Region " Table and Row-related Procedures "

        ''' <summary>
        ''' Reads one cell by name or ordinal. A String index is used as a column name, and anything
        ''' else is converted with CInt to an ordinal. The return is Object because a Guid cell is
        ''' replaced by its ADO string form, and a null cell comes back as DBNull.
        ''' </summary>
        Private Function GetValue(ByVal DataRow As Object, ByVal ColumnIndex As Object, Optional ByVal OriginalValue As Boolean = False) As Object Implements ACCTivateAppInterfaces.ICommon.GetValue

            Dim Value As Object
            Dim Row As System.Data.DataRow = CType(DataRow, System.Data.DataRow)
            ' The Original version is read for Modified and Deleted rows (a deleted row has no
            ' Current one). Added or unchanged rows always return Current, even when OriginalValue
            ' is True.
            Dim Version As DataRowVersion = If(OriginalValue AndAlso (Row.RowState = DataRowState.Modified OrElse Row.RowState = DataRowState.Deleted), DataRowVersion.Original, DataRowVersion.Current)
            If TypeOf ColumnIndex Is String Then
                Value = Row(CStr(ColumnIndex), Version)
            Else
                Value = Row(CInt(ColumnIndex), Version)
            End If
            ' Keeps every Guid that leaves this class in the uppercase braced string form that
            ' SetValue accepts back.
            If TypeOf Value Is Guid Then Value = ToAdodbGuid(Value)
            Return Value

        End Function

        ''' <summary>
        ''' Builds one array slot per column, in column order, by calling GetValue on the Current
        ''' version. The values therefore get the same Guid-to-string conversion as single reads. A
        ''' table with no columns yields an empty array.
        ''' </summary>
        Private Function GetValues(ByVal DataRow As Object) As Object() Implements ACCTivateAppInterfaces.ICommon.GetValues

            Dim Row As System.Data.DataRow = CType(DataRow, System.Data.DataRow)
            Dim Values() As Object
            ' ReDim Preserve on an unassigned array simply allocates it, sized to the column
            ' count.
            ReDim Preserve Values(Row.Table.Columns.Count - 1)
            Dim i As Integer = 0
            For Each Column As DataColumn In Row.Table.Columns
                Values(i) = GetValue(Row, i, False)
                i += 1
            Next
            Return Values

        End Function

        ''' <summary>
        ''' Accepts either a DataRow, whose parent table is checked, or a DataTable. Any other type
        ''' fails the CType cast with an InvalidCastException.
        ''' </summary>
        Private Function ContainsColumn(ByVal DataTableOrRow As Object, ByVal ColumnName As String) As Boolean Implements ACCTivateAppInterfaces.ICommon.ContainsColumn

            If TypeOf DataTableOrRow Is DataRow Then
                Return CType(DataTableOrRow, DataRow).Table.Columns.Contains(ColumnName)
            Else
                Return CType(DataTableOrRow, DataTable).Columns.Contains(ColumnName)
            End If

        End Function

        ''' <summary>
        ''' Writes one cell by column name. For a Guid column the value first goes through
        ''' ToAdoDotNetGuid, so a GUID string, a Guid, Nothing or an empty string are all accepted,
        ''' while malformed text throws from the Guid constructor.
        ''' </summary>
        Private Sub SetValue(ByVal DataRow As Object, ByVal ColumnName As String, ByVal Value As Object) Implements ACCTivateAppInterfaces.ICommon.SetValue

            If CType(DataRow, System.Data.DataRow).Table.Columns(ColumnName).DataType Is GetType(Guid) Then Value = ToAdoDotNetGuid(Value)
            CType(DataRow, System.Data.DataRow)(ColumnName) = IfNull(Value, DBNull.Value, Nothing)

        End Sub

        ''' <summary>
        ''' Replays pending changes of FromTable onto ToTable, matching rows by the PK column.
        ''' Deleted rows delete their match. Added rows, and rows with no match in ToTable, copy
        ''' every shared column into a new or existing row. Modified rows copy only the columns
        ''' flagged as modified. Columns are matched by name, and those absent from ToTable are
        ''' skipped.
        ''' </summary>
        Public Shared Sub CopyChanges(ByVal FromTable As DataTable, ByVal ToTable As DataTable, ByVal PK As String)

            ' Only rows with pending changes are visited: added, deleted, and the current version
            ' of modified rows. Unchanged rows are never copied.
            Dim FromView As New DataView(FromTable, "", "", DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            ' The view is sorted on PK for the key lookup and shows only current rows, so a row
            ' already deleted in ToTable is treated as not found.
            Dim ToView As New DataView(ToTable, "", PK, DataViewRowState.CurrentRows)

            For Each FromRowView As DataRowView In FromView
                Dim FromRow As DataRow = FromRowView.Row
                ' A deleted row has no current value, so its key comes from the Original version.
                Dim ToRow As DataRow = ToView.FindRow(FromRow(PK, If(FromRow.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)))
                Dim IsNew As Boolean = False

                If FromRow.MarkedAsDeleted Then
                    If ToRow IsNot Nothing Then ToRow.Delete()

                ElseIf (FromRow.RowState And DataRowState.Added) <> 0 OrElse ToRow Is Nothing Then
                    If ToRow Is Nothing Then
                        IsNew = True
                        ToRow = ToTable.NewRow
                    End If
                    For Each Column As DataColumn In FromTable.Columns
                        If ToTable.Columns.Contains(Column.ColumnName) Then ToRow(Column.ColumnName) = FromRow(Column)
                    Next
                    ' The new row is attached only after all its columns are filled, so ToTable
                    ' never holds a half-filled row.
                    If IsNew Then ToTable.Rows.Add(ToRow)

                ElseIf (FromRow.RowState And DataRowState.Modified) <> 0 Then
                    For Each Column As DataColumn In FromTable.Columns
                        If FromRow.Modified(Column) AndAlso ToTable.Columns.Contains(Column.ColumnName) Then ToRow(Column.ColumnName) = FromRow(Column)
                    Next
                End If
            Next

        End Sub

        '##################################################################################################################
        ' TableHasRecords
        '##################################################################################################################
        Public Shared Function TableHasRecords(ByVal [Session] As Session, ByVal TableName As String, ByVal WhereClause As String) As Boolean

            ' EXISTS stops at the first matching row, and the CAST gives a single BIT column that
            ' CStr2 and CBoolean turn into a Boolean.
            Dim SQL As String = "SELECT [HasRecords]=CAST(CASE WHEN EXISTS(SELECT * FROM [dbo].{0} {1}) THEN 1 ELSE 0 END AS BIT)"
            ' WhereClause is inserted exactly as given, so it must carry its own WHERE keyword or
            ' be empty; an empty clause tests whether the table has any row at all.
            SQL = SQL.FormatWith(TableName.Wrap("[]"), WhereClause)
            Return CBoolean(CStr2(ReturnValue([Session], SQL)))

        End Function

#End Region

#Region " ADO Procedures "

        '#################################################################################################################
        ' CloseRecordset
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Sub CloseRecordset(ByVal RS As ADODB.Recordset)

            ' A Nothing or already closed recordset is left alone, so the call can be repeated
            ' during cleanup.
            If RS IsNot Nothing Then
                If (RS.State And ADODB.ObjectStateEnum.adStateOpen) = ADODB.ObjectStateEnum.adStateOpen Then
                    If Not RS.EOF Then
                        ' A pending AddNew or edit is cancelled before Close, because ADO raises
                        ' an error when an open edit is being closed. The change is discarded, not
                        ' saved.
                        If RS.EditMode = ADODB.EditModeEnum.adEditInProgress Then RS.CancelUpdate()
                    End If
                    RS.Close()
                End If
            End If

        End Sub

        '#################################################################################################################
        ' ResetRS
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Sub ResetRS(ByRef Data As ADODB.Recordset)

            ' Same cleanup as CloseRecordset, but the recordset is taken ByRef so the caller's
            ' variable is also cleared afterwards.
            If Data IsNot Nothing Then
                With Data
                    If (.State And ADODB.ObjectStateEnum.adStateOpen) = ADODB.ObjectStateEnum.adStateOpen Then
                        If Not .EOF Then
                            If .EditMode = ADODB.EditModeEnum.adEditInProgress Then .CancelUpdate()
                        End If
                        .Close()
                    End If
                End With
                ' Clearing the caller's reference makes any later use fail as a null reference
                ' instead of touching a closed recordset.
                Data = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Opens an ADODB connection and retries once after a forced garbage collection. A plain
        ''' string is first tried with a 1-second connection timeout, then with 15 seconds. A string
        ''' containing ";OLE DB Services=-2" is tried twice unchanged, with no timeout appended. The
        ''' second failure propagates to the caller.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function OpenConnectionADODB(ByVal ConnectionString As String) As ADODB.Connection

            '-------------------------------------------------------------------------------------------------------------
            ' SF.812240
            ' There are apparently client computers where ADO can't seem to open connections to SL 8.5 databases.  No
            ' EventLog muss.  In the case of one client in UT, the actual impact is that ACCTivateApp.exe freezes.
            '-------------------------------------------------------------------------------------------------------------

            Dim Connection As ADODB.Connection = New ADODB.ConnectionClass()
                If InStr(1, ConnectionString, ";OLE DB Services=-2") > 0 Then
                    Try
                        Connection.Open(ConnectionString)
                    Catch Ex As Exception
                        GC.Collect()
                        Try
                            Connection.Open(ConnectionString)
                        Catch ex2 As Exception
                            Throw
                        End Try
                    End Try
                Else
                    Try
                        ' Appending the timeout after the caller's text makes it the last value in
                        ' the string, so the short first attempt fails fast before the longer
                        ' retry.
                        Connection.Open(ConnectionString & ";Connection Timeout=1")
                    Catch Ex As Exception
                        GC.Collect()
                        Try
                            Connection.Open(ConnectionString & ";Connection Timeout=15")
                        Catch ex2 As Exception
                            Throw
                        End Try
                    End Try
                End If
            Return Connection

        End Function

        '#################################################################################################################
        ' ObjectExtensions.HasRecords
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Function HasRecords(ByVal Data As ADODB.Recordset, Optional ByVal MoveFirst As Boolean = False _
                                                                       , Optional ByVal RemoveFilter As Boolean = False) As Boolean

            ' Thin shared wrapper over the recordset extension method of the same name, for
            ' callers that do not import the extensions.
            Return Data.HasRecords([MoveFirst], RemoveFilter)

        End Function

        '#################################################################################################################
        ' ObjectExtensions.FilterRS
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Function FilterRS(ByVal Data As ADODB.Recordset, ByVal Filter As String _
                                                                     , Optional ByVal MoveFirst As Boolean = False _
                                                                     , Optional ByVal RemoveFilter As Boolean = False) As Boolean

            ' Shared wrapper over the FilterRS extension method, with the same arguments passed
            ' straight through.
            Return Data.FilterRS(Filter, [MoveFirst], RemoveFilter)

        End Function

#End Region

#Region " SQL Server & ADO "

        ''' <summary>
        ''' Enlists an ADODB connection in a SqlClient transaction by binding both SQL Server
        ''' sessions. The SqlClient side reads a bind token with sp_getbindtoken, and the ADO side
        ''' then runs sp_bindsession with that token. Does nothing unless both Source and
        ''' SourceTransaction are given.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub CopyTransaction(ByVal Source As SqlConnection, ByVal SourceTransaction As SqlTransaction _
                                        , ByVal Destination As ADODB.Connection)

            If Source IsNot Nothing AndAlso SourceTransaction IsNot Nothing Then
                '-------------------------------------------------------------------------------------------------------------
                ' Technique demonstrated here is workaround when ADO & SQL client can't be used together on the same
                ' transaction:
                ' http://msdn.microsoft.com/en-us/library/aa178463.aspx
                '-------------------------------------------------------------------------------------------------------------
                Using Command As New SqlCommand("DECLARE @bind_token AS VARCHAR(255) exec sp_getbindtoken @bind_token OUTPUT SELECT @bind_token AS bind_token", Source, SourceTransaction)
                    Using Reader As SqlDataReader = Command.ExecuteReader
                        If Reader.Read Then
                            Dim ex As Exception = Nothing
                            Dim i As Integer = 0
                            ' Up to 10 attempts are made. Only a "Connection is busy" error is
                            ' retried, and any other error ends the loop at once. Setting i to 10
                            ' on success is what exits the loop.
                            Do While i < 10
                                Try
                                    ' ex is cleared on every attempt, so after the loop it is
                                    ' non-Nothing only when the last attempt failed.
                                    ex = Nothing
                                    Destination.Execute("exec sp_bindsession '" & PrepLIKEString(CStr(Reader(0))) & "'", , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                                    i = 10
                                Catch Ex2 As Exception
                                    ex = Ex2
                                    If ex.Message.ContainsThis("Connection is busy", True) Then
                                        i += 1
                                        ErrorLog.MsgLog("Retry {0} of Common.CopyTransaction: {1}".FormatWith(i, Ex2.SimpleStack), Nothing, "")
                                        ' A pause of 250 ms follows every third retry (after
                                        ' retries 3, 6 and 9), giving the busy connection time to
                                        ' free up without slowing every retry.
                                        If i Mod 3 = 0 Then Threading.Thread.Sleep(250)
                                    Else
                                        Exit Do
                                    End If
                                End Try
                            Loop
                            ' The final error is rethrown with the token query's SQL text
                            ' appended, and the original exception is kept as InnerException.
                            If ex IsNot Nothing Then Throw New Exception(ex.Message.ConcatThis(" SQL: {0}".FormatWith(Command.CommandText)), ex)
                        End If
                    End Using
                End Using
            End If

        End Sub

        '#################################################################################################################
        ' ObjectExtensions.AppendParameter
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Sub ParameterAppend(ByVal Cmd As ADODB.Command _
                                        , ByVal ParamName As String _
                                        , Optional ByVal ParamType As ADODB.DataTypeEnum = Nothing _
                                        , Optional ByVal Direction As ADODB.ParameterDirectionEnum = ADODB.ParameterDirectionEnum.adParamInput _
                                        , Optional ByVal Size As Integer = Nothing _
                                        , Optional ByVal Value As Object = Nothing _
                                        , Optional ByVal Precision As Object = Nothing _
                                        , Optional ByVal NumericScale As Object = Nothing)

            ' Forwards every argument unchanged to the AppendParameter extension on ADODB.Command.
            ' The Nothing defaults reach that method as zero or null values.
            Cmd.AppendParameter(ParamName, ParamType, Direction, Size, Value, Precision, NumericScale)

        End Sub

        '#################################################################################################################
        ' Summarize any errors that accumulate in the ADO Connection.Errors collection
        '#################################################################################################################
        <CLSCompliant(False)>
        Public Shared Function SummarizeADOErrors(ByVal ErrCollection As ADODB.Errors) As String

            ' Keeps the first three and last three error descriptions and collapses the middle
            ' into one count line. With 10 errors, entries 0–2 are listed, Omit = 10 − 6 = 4 is
            ' reported, i jumps from 3 to 7, and entries 7–9 follow. With 5 errors Omit is −1, so
            ' nothing is skipped and all five appear.
            Dim s As New StringBuilder()
            Dim i = 0
            Dim Count = ErrCollection.Count
            While i < Math.Min(3, Count)
                s.AppendLine(ErrCollection(i).Description)
                i += 1
            End While
            Dim Omit = Count - 3 - 3
            If Omit > 0 Then
                s.AppendFormat("[{0} errors omitted]", Omit)
                s.AppendLine()
                i += Omit
            End If
            While i < Count
                s.AppendLine(ErrCollection(i).Description)
                i += 1
            End While
            Return s.ToString

        End Function

#End Region

#Region " Recordset & DataTable Procedures "

        ''' <summary>
        ''' Replays changes from FromRS onto ToRS by the PK field. Deleted source records delete
        ''' their match. New records, or records missing from ToRS, have every field copied. Other
        ''' records copy only fields whose value differs from the original. Fields are copied by
        ''' ordinal, so ToRS must have at least as many fields as FromRS and in the same order.
        ''' Quoted tells whether the key is text and needs quoting in the filter.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub CopyChanges(ByVal FromRS As ADODB.Recordset, ByVal ToRS As ADODB.Recordset, ByVal PK As String, ByVal Quoted As Boolean)

            '-----------------------------------------------------------------------------------------
            ' Clone the input so as not to modify it
            '-----------------------------------------------------------------------------------------
            FromRS = FromRS.Clone(LockTypeEnum.adLockUnspecified)
            ' ADO clones keep their own Filter and current position, so filtering and moving below
            ' leave the caller's cursors alone. Writes through the ToRS clone still land in the
            ' shared destination data.
            ToRS = ToRS.Clone(LockTypeEnum.adLockUnspecified)

            ' The affected-records filter restricts the walk to changed records. The True passed
            ' to HasRecords is its MoveFirst option, so the loop starts at the first filtered
            ' record.
            FromRS.Filter = FilterGroupEnum.adFilterAffectedRecords
            HasRecords(FromRS, True)
            Do Until FromRS.EOF
                Dim ID As Object
                If FromRS.Status = RecordStatusEnum.adRecDeleted Then
                    ' A deleted record no longer has a current value, so its key is taken from
                    ' OriginalValue.
                    ID = FromRS.Fields(PK).OriginalValue
                Else
                    ID = FromRS.Fields(PK).Value
                End If

                ' Narrows ToRS to the matching record. For example, PK "CustID" with ID 42 and
                ' Quoted False gives "CustID = 42", and Quoted True wraps the text through
                ' DBQuote.
                ToRS.Filter = PK & " = " & If(Quoted, DBQuote(CStr2(ID), True), CStr(ID))

                '-------------------------------------------------------------------------------------
                ' If the row was deleted in FromRS (source), then delete it in ToRS (destination)
                '-------------------------------------------------------------------------------------
                If FromRS.Status = RecordStatusEnum.adRecDeleted Then
                    ' With the filter applied, the current ToRS record is the match, and it is
                    ' deleted only if one was found.
                    If ToRS.RecordCount > 0 Then ToRS.Delete()

                    '---------------------------------------------------------------------------------
                    ' If record is new or it just doesn't exist in ToRS (destination), then ADD it
                    '---------------------------------------------------------------------------------
                ElseIf FromRS.Status = RecordStatusEnum.adRecNew Or ToRS.RecordCount = 0 Then
                    ' AddNew is called only when no match exists. A new source record whose key is
                    ' already present overwrites the found record instead of adding a duplicate.
                    If ToRS.RecordCount = 0 Then ToRS.AddNew()
                    For i = 0 To FromRS.Fields.Count - 1
                        ToRS.Fields(i).Value = FromRS.Fields(i).Value
                    Next

                Else
                    '---------------------------------------------------------------------------------
                    ' Otherwise, check each field for a modification and copy the entire record
                    ' if a modification is found
                    '---------------------------------------------------------------------------------
                    For i = 0 To FromRS.Fields.Count - 1
                        ' Only fields whose value changed are written. SQL_Equals is used because
                        ' ADO returns DBNull for nulls, and calling Equals on DBNull would not
                        ' compare two nulls the way SQL sees them.
                        If Not SQL_Equals(FromRS.Fields(i).OriginalValue, FromRS.Fields(i).Value) Then
                            ToRS.Fields(i).Value = FromRS.Fields(i).Value
                        End If
                    Next

                End If

                FromRS.MoveNext()
            Loop

        End Sub

        ''' <summary>
        ''' Treats two DBNulls as equal and DBNull against any value as unequal. Otherwise it uses
        ''' Object.Equals, so boxed values of different types, such as Integer 1 and Long 1, count
        ''' as unequal.
        ''' </summary>
        Private Shared Function SQL_Equals(ByVal Value1 As Object, ByVal Value2 As Object) As Boolean

            If IsDBNull(Value1) Then
                If IsDBNull(Value2) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf IsDBNull(Value2) Then
                Return False
            Else
                Return Value1.Equals(Value2)
            End If

        End Function

#End Region

#Region " Parser "

        '#################################################################################################################
        ' RecordsetFilterParser.ToOrsOfAnds
        '#################################################################################################################
        Public Function RecordsetFilterParser_ToOrsOfAnds(ByVal FilterExpression As String) As String Implements ACCTivateAppInterfaces.ICommon.RecordsetFilterParser_ToOrsOfAnds

            ' Instance wrapper so that callers holding only the ICommon interface can reach the
            ' shared filter parser.
            Return ACCTivate.RecordsetFilterParser.ToOrsOfAnds(FilterExpression)

        End Function

#End Region

#Region " Data Type Conversions "

        Public Shared Function CBoolean(ByVal Value As String, Optional ByVal DefaultValue As Boolean = Nothing,
                               Optional ByVal ThrowException As Boolean = Nothing) As Boolean
            ' Both optional arguments default to False when omitted, because Nothing for a Boolean
            ' is False.
            Return ObjectExtensions.AsBoolean(Value, DefaultValue, ThrowException)
        End Function

        Public Shared Function IsBoolean(ByVal Value As String) As Boolean

            ' The value is parsed twice with opposite defaults. If both results agree, the default
            ' played no part and True is returned. Otherwise b, which is never assigned and so
            ' holds False, is returned.
            Dim b As Boolean
            Dim b1 = CBoolean(Value, True)
            Dim b2 = CBoolean(Value, False)
            If b1 = b2 Then
                Return True
            Else
                Return b
            End If


        End Function

        ''' <summary>
        ''' Strings go through Integer.TryParse, so "12.5" or "abc" yields DefaultValue. Other
        ''' non-null values go through CInt, which rounds halves to even (2.5 gives 2, 3.5 gives 4).
        ''' Nothing, DBNull and failed conversions all return DefaultValue, which may itself be
        ''' null.
        ''' </summary>
        Public Shared Function CInt2(ByVal Value As Object, ByVal DefaultValue As Integer?) As Integer?
            Try
                Dim out As Integer
                If TypeOf Value Is String Then
                    If Integer.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    ' An overflow or invalid cast here is caught below and falls through to
                    ' DefaultValue.
                    Return CInt(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

            Return DefaultValue

        End Function

        ''' <summary>
        ''' Same rules as the overload above but without a default. A path that does not return
        ''' leaves the function's implicit value, so unparsable, null or failed input gives 0.
        ''' </summary>
        Public Shared Function CInt2(ByVal Value As Object) As Integer

            Try
                Dim out As Integer
                If TypeOf Value Is String Then
                    If Integer.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CInt(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

        End Function

        ''' <summary>
        ''' Text is parsed with Decimal.TryParse under the current culture, and other values are
        ''' converted with CDec. Nothing, DBNull, unparsable text and conversion errors all return
        ''' DefaultValue.
        ''' </summary>
        Public Shared Function CDec2(ByVal Value As Object, ByVal DefaultValue As Decimal) As Decimal
            Try
                Dim out As Decimal
                If TypeOf Value Is String Then
                    If Decimal.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CDec(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

            Return DefaultValue
        End Function

        ''' <summary>
        ''' Double counterpart of the converters. Any input that is not converted (null, DBNull, bad
        ''' text or a caught exception) reaches End Function and returns 0.
        ''' </summary>
        Public Shared Function CDbl2(ByVal Value As Object) As Double
            Try
                Dim out As Double
                If TypeOf Value Is String Then
                    If Double.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CDbl(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try
        End Function

        ''' <summary>
        ''' Accepts only the listed numeric types. Nothing and DBNull give null, and any other type,
        ''' including a numeric String, reaches End Function and also returns null.
        ''' </summary>
        Public Shared Function ToNullableDec(ByVal Value As Object) As Decimal?
            If Value Is Nothing OrElse IsDBNull(Value) Then
                Return Nothing
            ElseIf TypeOf Value Is Decimal OrElse TypeOf Value Is Integer OrElse TypeOf Value Is Short OrElse
                    TypeOf Value Is Int64 OrElse TypeOf Value Is Single OrElse TypeOf Value Is Double Then
                Return CDec(Value)
            End If
        End Function

        ''' <summary>
        ''' Accepts a Date or one of the listed numeric types. Nothing, DBNull and any other type,
        ''' including a String, return null.
        ''' </summary>
        Public Shared Function ToNullableDate(ByVal Value As Object) As Date?
            If Value Is Nothing OrElse IsDBNull(Value) Then
                Return Nothing
            ElseIf TypeOf Value Is Date OrElse TypeOf Value Is Decimal OrElse TypeOf Value Is Integer OrElse TypeOf Value Is Short OrElse
                    TypeOf Value Is Int64 OrElse TypeOf Value Is Single OrElse TypeOf Value Is Double Then
                ' CDate takes no number, so a number is read as an OLE Automation date.
                Return If(TypeOf Value Is Date, CDate(Value), Date.FromOADate(CDbl(Value)))
            End If
        End Function

        ''' <summary>
        ''' Decimal counterpart without a default. Unconverted input returns the implicit 0D.
        ''' </summary>
        Public Shared Function CDec2(ByVal Value As Object) As Decimal
            Try
                Dim out As Decimal
                If TypeOf Value Is String Then
                    If Decimal.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CDec(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

        End Function

        ''' <summary>
        ''' Long counterpart with a default. Text outside the Long range fails TryParse, and an
        ''' out-of-range non-string value throws in CLng, which is caught; both return DefaultValue.
        ''' </summary>
        Public Shared Function CLng2(ByVal Value As Object, ByVal DefaultValue As Long) As Long
            Try
                Dim out As Long
                If TypeOf Value Is String Then
                    If Long.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CLng(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

            Return DefaultValue
        End Function

        ''' <summary>
        ''' Long counterpart without a default. Every path that does not convert returns the
        ''' implicit 0.
        ''' </summary>
        Public Shared Function CLng2(ByVal Value As Object) As Long
            Try
                Dim out As Long
                If TypeOf Value Is String Then
                    If Long.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CLng(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

        End Function

        ''' <summary>
        ''' Short counterpart with a nullable default. For example, "40000" fails Short.TryParse and
        ''' 40000 as a number overflows CShort; both return DefaultValue.
        ''' </summary>
        Public Shared Function CShort2(ByVal Value As Object, ByVal DefaultValue As Short?) As Short?
            Try
                Dim out As Short
                If TypeOf Value Is String Then
                    If Short.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CShort(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

            Return DefaultValue
        End Function

        ''' <summary>
        ''' Short counterpart without a default. Unconverted input returns the implicit 0.
        ''' </summary>
        Public Shared Function CShort2(ByVal Value As Object) As Short
            Try
                Dim out As Short
                If TypeOf Value Is String Then
                    If Short.TryParse(CStr(Value), out) Then Return out
                ElseIf Value IsNot Nothing AndAlso Not IsDBNull(Value) Then
                    Return CShort(Value)
                End If
            Catch ex As Exception
                '-----------------------------------------------------------------------------------------------------------
                ' This should never happen.  
                '-----------------------------------------------------------------------------------------------------------
            End Try

        End Function

        Public Shared Function FromAdo(ByVal Value As Object) As Object
            ' Maps ADO's DBNull to Nothing and returns every other value unchanged.
            Return If(IsDBNull(Value), Nothing, Value)
        End Function

        Public Shared Function CStr2(ByVal Value As Object) As String
            ' Or evaluates both tests, and that is harmless here because neither test can throw.
            ' Null-like input becomes "" instead of throwing in CStr.
            If IsDBNull(Value) Or Value Is Nothing Then
                Return ""
            ElseIf TypeOf Value Is Decimal Then
                ' Decimals use the shared DecimalFormat, so the result does not depend on the
                ' scale the value happens to carry.
                Return CDec(Value).ToString(DecimalFormat)
            ElseIf TypeOf Value Is Guid Then
                ' Guids are rendered in the ADO uppercase braced form, the same form GetValue
                ' returns.
                Return ToStringGuid(Value)
            Else
                Return CStr(Value)
            End If
        End Function

        ''' <summary>
        ''' Sorts the ParamArray in place and returns the last element. An array passed directly by
        ''' the caller is therefore left reordered, and an empty call throws on CheckList(0).
        ''' Strings compare case-insensitively, so Max("b", "A", "c") is "c". Other types need a
        ''' default comparer, or Array.Sort throws.
        ''' </summary>
        Public Shared Function Max(Of T)(ByVal ParamArray CheckList() As T) As T
            If TypeOf CheckList(0) Is String Then
                Array.Sort(CheckList, StringComparer.InvariantCultureIgnoreCase)
            Else
                Array.Sort(CheckList)
            End If

            Return CheckList(CheckList.GetUpperBound(0))
        End Function

        ''' <summary>
        ''' Sorts the same way as Max and returns the first element. Min(3, 1, 2) gives 1, and the
        ''' caller's array, if one was passed, is left sorted.
        ''' </summary>
        Public Shared Function Min(Of T)(ByVal ParamArray CheckList() As T) As T
            If TypeOf CheckList(0) Is String Then
                Array.Sort(CheckList, StringComparer.InvariantCultureIgnoreCase)
            Else
                Array.Sort(CheckList)
            End If

            Return CheckList(0)
        End Function

        ''' <summary>
        ''' Rounds half away from zero by scaling, adding ±0.5 and truncating. For 2.345 with 2
        ''' places: 234.5 + 0.5 = 235, and 235 / 100 = 2.35. For −2.345: −234.5 − 0.5 = −235, giving
        ''' −2.35.
        ''' </summary>
        Public Shared Function SymArithRound(ByVal X As Decimal, ByVal Places As Integer) As Decimal
            Dim Factor As Long = CLng(10 ^ Places)
            Return (Math.Truncate((X * Factor) + (0.5D * Math.Sign(X)))) / Factor
        End Function

        ''' <summary>
        ''' X times Y (Y may be a database value; null counts as 0), in Decimal so that no
        ''' significant digit is lost to floating point.
        ''' </summary>
        Public Shared Function MultiplySignificant(ByVal X As Decimal, ByVal Y As Object) As Decimal
            ' A string that does not parse as a Decimal also counts as 0, because CDec2 falls back
            ' to its default.
            Return X * CDec2(Y, 0D)
        End Function

        ''' <summary>
        ''' Null passes through as null, and any other value is rounded by the Decimal overload.
        ''' </summary>
        Public Shared Function SymArithRound(ByVal X As Decimal?, ByVal Places As Integer) As Decimal?
            If Not X.HasValue Then
                Return Nothing
            Else
                Return SymArithRound(X.Value, Places)
            End If
        End Function

        ''' <summary>
        ''' On failure Result is left as it was, not reset to null, so callers should test the
        ''' return value instead of Result.
        ''' </summary>
        Public Shared Function GuidTryParse(ByVal Value As String, ByRef Result As Guid?) As Boolean
            Dim G As Guid
            If Guid.TryParse(Value, G) Then
                Result = G
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Converts to the ADO GUID text form. A Guid becomes uppercase "B" format (braces around
        ''' hyphenated hex). Nothing, DBNull and "" become DBNull. Any other string is returned as
        ''' given, without checking or changing its case.
        ''' </summary>
        Public Shared Function ToAdodbGuid(ByVal g As Object) As Object
            If g Is Nothing OrElse IsDBNull(g) Then
                Return DBNull.Value
            ElseIf TypeOf g Is Guid Then
                Dim g1 As Guid = CType(g, Guid)
                Return UCase(g1.ToString("B"))
            ElseIf TypeOf g Is String AndAlso CStr(g) = "" Then
                Return DBNull.Value
            Else
                Return CStr(g)
            End If
        End Function

        ''' <summary>
        ''' Return the ADO.NET Guid as a string, even when the value arrives as DBNull.
        ''' </summary>
        Public Shared Function ToStringGuid(ByVal g As Object) As String
            ' Because CStr2 turns DBNull into "", Nothing, DBNull and an empty string all give ""
            ' here.
            Return CStr2(ToAdodbGuid(g))
        End Function

        Public Shared Function ToGuid(ByVal g As Object) As Guid
            ' Null-like input gives Guid.Empty, so callers cannot tell a missing value from an
            ' all-zero GUID.
            Return If(ToNullableGuid(g), System.Guid.Empty)
        End Function

        ''' <summary>
        ''' Accepts a Guid, a GUID string in any format the Guid constructor parses, or a null-like
        ''' value (Nothing, DBNull, ""), which gives null. Malformed text throws FormatException
        ''' from the constructor.
        ''' </summary>
        Public Shared Function ToNullableGuid(ByVal g As Object) As Guid?
            If g Is Nothing OrElse IsDBNull(g) Then
                Return Nothing
            ElseIf TypeOf g Is Guid Then
                Return CType(g, Guid)
            ElseIf TypeOf g Is String AndAlso CStr(g) = "" Then
                Return Nothing
            Else
                Return New Guid(CStr(g))
            End If
        End Function

        Public Shared Function ToAdoDotNetGuid(ByVal g As Object) As Object
            ' CObj gives both branches of If the common type Object, so a Guid? result is boxed as
            ' a Guid and null becomes DBNull.Value for ADO.NET.
            Return If(ToNullableGuid(g), CObj(DBNull.Value))
        End Function

#End Region

    End Class

End Namespace
