' Base class for document importers. The constructor reads the document's table list from
' tbImpExpDocumentTable and creates insert and update counters, each keyed by a table's
' description plus "(s)". Subclasses raise these counters through Increment, IncrementInsert,
' IncrementUpdate or AccumulateStatistics as they write records. By default ImportRows calls
' ImportRow and ImportRow calls ImportRows, so a subclass must override at least one of them or
' the two call each other without end. ImportTableRow finds a record by its key columns, fills it
' from the row's "Table|Column" entries and saves it only when WriteToDb is set and no error was
' recorded.
Imports System
Imports System.Data.SqlTypes
Imports System.Collections
Imports System.Web

Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import

    Public MustInherit Class Import
        Implements IImport

        ''' <summary>
        ''' Supplies the session, mapping, columns and error helpers used by the methods below; it
        ''' is set once in the constructor.
        ''' </summary>
        Protected ImportDocument As ImportDocument
        ''' <summary>
        ''' When False, records are still filled and checked, but ImportTableRow cancels them
        ''' instead of updating, so nothing is saved and no counter changes; the flag is also passed
        ''' on to coercion and field import.
        ''' </summary>
        Protected WriteToDb As Boolean
        Protected DefaultTransactionDate As Date

        ''' <summary>
        ''' Maps statistic name to count. Only tables whose AllowInsert flag is set get a key here,
        ''' and IncrementInsert never adds new keys.
        ''' </summary>
        Protected InsertStatistics As New Hashtable
        Protected UpdateStatistics As New Hashtable
        ''' <summary>
        ''' Maps the lower-cased table name to its statistic name, so lookups by table ignore case.
        ''' </summary>
        Protected TableNameToStatisticName As New Hashtable

        ' Document ID
        '
        Public MustOverride Function DocumentID() As String Implements IImport.DocumentID

        Protected ReadOnly Property Session() As Session
            Get
                Return ImportDocument.Session
            End Get
        End Property

        ' Constructor
        '
        Public Sub New(ByVal ImportDocument As ImportDocument,
                       ByVal WriteToDb As Boolean,
                       ByVal DefaultTransactionDate As Date)

            Me.ImportDocument = ImportDocument
            Me.WriteToDb = WriteToDb
            Me.DefaultTransactionDate = DefaultTransactionDate

            ' Build statistics hashtable
            '
            Dim SQLString As String = "SELECT [Table], [TableDescription], [AllowInsert], [AllowUpdate] FROM [tbImpExpDocumentTable] WHERE [DocumentID] = '" & Replace(Me.DocumentID, "'", "''") & "' ORDER BY [TableNumber]"
            Dim DataTable As DataTable = ImportDocument.Session.Connections.ReturnDataTable(SQLString, "tbImpExpDocumentTable", False)
            For Each DataRow As DataRow In DataTable.Rows
                If CType(DataRow("AllowInsert"), Boolean) Then
                    ' Example: a row with TableDescription "Customer" and AllowInsert True creates
                    ' key "Customer(s)" with value 0. A table that allows neither insert nor
                    ' update still gets a name mapping, but no counter.
                    InsertStatistics(DataRow("TableDescription") & "(s)") = 0
                End If
                If CType(DataRow("AllowUpdate"), Boolean) Then
                    UpdateStatistics(DataRow("TableDescription") & "(s)") = 0
                End If
                TableNameToStatisticName(LCase(DataRow("Table"))) = DataRow("TableDescription") & "(s)"
            Next
        End Sub

        ''' <summary>
        ''' Returns "" for a table the document does not list; the increment methods read that as
        ''' "do not count".
        ''' </summary>
        Private Function GetStatisticName(ByVal Table As String) As String
            If TableNameToStatisticName.Contains(LCase(Table)) Then
                Return CType(TableNameToStatisticName(LCase(Table)), String)
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Routes to the insert or update counter. ImportTableRow passes its EOF result here, so a
        ''' new record counts as an insert.
        ''' </summary>
        Protected Sub Increment(ByVal Table As String, ByVal Insert As Boolean, Optional ByVal Count As Integer = 1)
            If Insert Then
                IncrementInsert(Table, Count)
            Else
                IncrementUpdate(Table, Count)
            End If
        End Sub

        Protected Sub IncrementInsert(ByVal Table As String, Optional ByVal Count As Integer = 1)
            Dim StatisticName As String = GetStatisticName(LCase(Table))
            If StatisticName <> "" Then
                ' A table that is listed but does not allow inserts has a name but no counter, so
                ' it is skipped here rather than added. Example: with "Customer(s)" at 2 and Count
                ' 3, the counter becomes 5.
                If InsertStatistics.Contains(StatisticName) Then
                    InsertStatistics(StatisticName) = InsertStatistics(StatisticName) + Count
                End If
            End If
        End Sub

        Protected Sub IncrementUpdate(ByVal Table As String, Optional ByVal Count As Integer = 1)
            Dim StatisticName As String = GetStatisticName(LCase(Table))
            If StatisticName <> "" Then
                If UpdateStatistics.Contains(StatisticName) Then
                    UpdateStatistics(StatisticName) = UpdateStatistics(StatisticName) + Count
                End If
            End If
        End Sub

        ''' <summary>
        ''' Counts every table in the set; a set of Nothing is ignored.
        ''' </summary>
        Protected Sub AccumulateStatistics(ByVal Data As DataSet)
            If Data Is Nothing Then
                Exit Sub
            End If

            For Each Table As DataTable In Data.Tables
                AccumulateStatistics(Table)
            Next
        End Sub

        Protected Sub AccumulateStatistics(ByVal Table As DataTable)
            If Table Is Nothing Then
                Exit Sub
            End If

            For Each Row As DataRow In Table.Rows
                ' Rows are classed by RowState: Added counts as an insert, Modified as an update,
                ' and Unchanged or Deleted rows are not counted. AcceptChanges resets RowState to
                ' Unchanged, so this must be called before it.
                If (Row.RowState And DataRowState.Added) <> 0 Then
                    IncrementInsert(Table.TableName, 1)
                ElseIf (Row.RowState And DataRowState.Modified) <> 0 Then
                    IncrementUpdate(Table.TableName, 1)
                End If
            Next
        End Sub

        ' Import rows
        ' you can imagine a _begin event, but I didn't add one here.
        ' you can imaging cleanup as well.

        Public Overridable Sub ImportRows(ByVal Errors As ArrayList,
                                          ByVal OriginalRows As ArrayList,
                                          ByVal ConvertedRows As ArrayList,
                                          ByVal Rows As ArrayList)
            ' The three lists are read in parallel by index, so ConvertedRows and Rows need at
            ' least as many items as OriginalRows. Exactly one entry is added to Errors per row,
            ' which keeps Errors aligned with the inputs.
            For RowIndex As Integer = 0 To OriginalRows.Count - 1
                Dim RowErrors As ArrayList = Nothing
                ' An exception on one row is recorded against that row, and the loop goes on with
                ' the next row.
                Try
                    ImportRow(RowErrors, CType(OriginalRows.Item(RowIndex), Hashtable), CType(ConvertedRows.Item(RowIndex), Hashtable), CType(Rows.Item(RowIndex), Hashtable))
                Catch ex As Exception
                    ImportDocument.AddError(RowErrors, "", "", ex.Message)
                End Try
                Errors.Add(RowErrors)
            Next
        End Sub

        ''' <summary>
        ''' Wraps the single row in one-item lists, calls ImportRows, and passes that row's error
        ''' list back through the ByRef parameter.
        ''' </summary>
        Public Overridable Sub ImportRow(ByRef Errors As ArrayList,
                                         ByVal OriginalRow As Hashtable,
                                         ByVal ConvertedRow As Hashtable,
                                         ByVal Row As Hashtable)


            Dim OuterErrors As New ArrayList
            Dim OriginalRows As New ArrayList
            Dim ConvertedRows As New ArrayList
            Dim Rows As New ArrayList

            OriginalRows.Add(OriginalRow)
            ConvertedRows.Add(ConvertedRow)
            Rows.Add(Row)

            ImportRows(OuterErrors, OriginalRows, ConvertedRows, Rows)
            Errors = CType(OuterErrors.Item(0), ArrayList)
        End Sub

        ' Cancel import
        '
        Public Overridable Sub CancelImport()

        End Sub

        ' Finish import
        '
        Public Overridable Function FinishImport() As String Implements IImport.FinishImport
            ' Returns an empty string unless overridden.
            Return ""
        End Function

        ' Get insert statistics
        '
        Public Overridable Function GetInsertStatistics() As Hashtable Implements IImport.GetInsertStatistics
            ' Returns the field's own table rather than a new one, so later increments show up in
            ' it.
            Return InsertStatistics
        End Function

        ' Get update statistics
        '
        Public Overridable Function GetUpdateStatistics() As Hashtable Implements IImport.GetUpdateStatistics
            Return UpdateStatistics
        End Function

        ' Coerce
        '
        Protected Overridable Sub CoerceIfValueSupplied(ByVal ImportState As ImportState,
                                                        ByVal TableName As String,
                                                        ByVal ColumnName As String,
                                                        ByVal Record As DataRow,
                                                        ByVal Row As Hashtable)
            ' Opens template and column log sections so that messages from the coercion are tied
            ' to this template and column; the Using blocks close them even if the coercion
            ' throws.
            Using ImportState.Log.Context.OpenTemplateSection(ImportState.Template.TemplateID, ImportState.Template.DocumentID)
                Using ImportState.Log.Context.OpenColumnSection(TableName, ColumnName)
                    ImportDocument.CoerceIfValueSupplied(ImportState, TableName, ColumnName, Record, Row, WriteToDb)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Imports the row's "Table|Column" values of one table into the record found by the key
        ''' columns, or into a new record when none is found. The record is written only when
        ''' WriteToDb is set and the row has no errors.
        ''' </summary>
        Protected Sub ImportTableRow(ByRef Errors As ArrayList, ByVal Row As Hashtable, ByVal TableName As String, ByVal ParamArray KeyColumns() As String)
            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = Session.Connections.ConnectionADODB
            ' Builds a query such as SELECT * FROM [T] WHERE [A] = ? AND [B] = ?, with one
            ' placeholder per key column. Each parameter value comes from the row entry "T|Key",
            ' with Common.DefaultIfNull supplying "" for it.
            Cmd.CommandText = "SELECT * FROM [" & TableName & "] WHERE " & String.Join(" AND ", KeyColumns.Select(Function(Key) "[" & Key & "] = ?"))
            For Each Key As String In KeyColumns
                ' Every key is sent as a varchar of up to 4000 characters, whatever the column's
                ' own type.
                Cmd.Parameters.Append(Cmd.CreateParameter(Key, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 4000, CStr(Common.DefaultIfNull(Row(TableName & "|" & Key), ""))))
            Next
            Dim rs As ADODB.Recordset = Session.Connections.ReturnRS(Cmd, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            ' EOF means no record matched, so a new record is added and later counted as an
            ' insert; otherwise the first match is edited and counted as an update.
            Dim Insert As Boolean = rs.EOF
            If Insert Then rs.AddNew()
            Dim Records As New ImportRecords
            Records(TableName) = New ImportRecord With {.rs = rs}
            For Each ColumnID As String In Row.Keys
                ' Only entries whose key starts with the table name and "|" (ignoring case) belong
                ' to this record; the rest are left for other tables.
                If ColumnID.StartsWith(TableName & "|", StringComparison.OrdinalIgnoreCase) Then
                    ImportDocument.AddErrorObject(Errors, ImportDocument.ImportField(ImportDocument.Mapping, Records, CStr(Common.DefaultIfNull(Row(ColumnID), "")), ColumnID, WriteToDb))
                End If
            Next
            ' Errors stays Nothing only if no field added an error, so one failed field cancels
            ' the whole record and its statistic.
            If WriteToDb AndAlso Errors Is Nothing Then
                rs.Update()
                Increment(TableName, Insert)
            Else
                rs.CancelUpdate()
            End If
        End Sub

        Protected Function GetColumnDescription(ByVal SubdocumentID As String, ByVal InternalColumnName As String) As String
            Return ImportDocument.Columns.GetDisplayName(SubdocumentID, InternalColumnName)
        End Function
    End Class
End Namespace
