' Keeps an ADODB recordset and an ADO.NET DataTable in step, so a grid can edit the DataTable
' while the recordset receives the same changes. The constructor clones the recordset, builds the
' table from it, and fills two dictionaries that map recordset bookmarks to DataRows and back.
' DataTable event handlers push column edits, new rows and deletions into a cloned cursor over the
' same recordset. SyncRecord and Compare copy data the other way, from recordset to table. During
' those copies the IgnoreAdoDotNetEvents flag is set so the handlers do not echo the changes back.
Option Explicit On
Option Infer On

Imports System


Namespace ACCTivateApp.ACCTivate
    Public Class AdoBridge

        ''' <summary>
        ''' Optional helper handed to every Common copy routine; it may be Nothing.
        ''' </summary>
        Private m_RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities
        ''' <summary>
        ''' Events are wired through AddHandler in SetSyncDirection rather than Handles clauses, so
        ''' they can be switched on and off.
        ''' </summary>
        Private WithEvents m_Recordset As ADODB.Recordset
        Private WithEvents m_DataTable As DataTable
        ''' <summary>
        ''' This dictionary and the next are inverse maps and must be updated together; every add or
        ''' remove below touches both.
        ''' </summary>
        Private BookmarkToDataRow As Dictionary(Of Object, DataRow)
        Private DataRowToBookmark As Dictionary(Of DataRow, Object)
        ''' <summary>
        ''' Set True while a handler writes into the recordset, and reset in Finally even when the
        ''' handler exits early.
        ''' </summary>
        Private IgnoreAdodbEvents As Boolean
        ''' <summary>
        ''' While True, the DataTable handlers do nothing, so bulk loads from the recordset are not
        ''' written back into it.
        ''' </summary>
        Private IgnoreAdoDotNetEvents As Boolean
        ''' <summary>
        ''' Built once from the table's columns and the recordset's fields, then reused by
        ''' SyncRecord for single-record copies.
        ''' </summary>
        Private RSFields As Common.FieldMap

        <CLSCompliant(False)> Public Sub New(ByVal Recordset As ADODB.Recordset, Optional ByVal RecordsetUtilities As ACCTivateAppInterfaces.IRecordsetUtilities = Nothing)

            Const METHODNAME As String = "New"

            Dim Col As DataColumn

            BookmarkToDataRow = New Dictionary(Of Object, DataRow)
            DataRowToBookmark = New Dictionary(Of DataRow, Object)

            m_RecordsetUtilities = RecordsetUtilities

            ' The -1 lock type keeps the lock type of the source recordset; bookmarks stay valid
            ' across ADO clones of the same data.
            m_Recordset = Recordset.Clone(-1)
            m_DataTable = Common.RecordsetToDataTable(m_Recordset, BookmarkToDataRow, DataRowToBookmark, False, RecordsetUtilities)


            'we completely clone the recordset because we are going to 
            'assume control of it and be able to play with the fields 
            'as we please. We preserve the bookmarks 
            'so that the BookmarkToDataRow and DataRowToBookmark 
            'dictionaries work!

            'allow nulls for all the columns in the DataTable
            For Each Col In m_DataTable.Columns
                ' The table accepts nulls even for fields the recordset rejects; ColumnChanging
                ' then skips the write, so the null lives only in the DataTable.
                Col.AllowDBNull = True
            Next

            RSFields = New Common.FieldMap(m_DataTable, m_Recordset)

            ' Must come after the table exists, since it attaches the handlers to m_DataTable.
            Me.SetSyncDirection(True, True)

        End Sub

        <CLSCompliant(False)> Public ReadOnly Property Recordset() As ADODB.Recordset
            Get
                Return m_Recordset

            End Get

        End Property

        Public ReadOnly Property DataTable() As DataTable
            Get
                Return m_DataTable

            End Get

        End Property

        Public Sub SetSyncDirection(ByVal AdodbToAdoDotNet As Boolean, ByVal AdoDotNetToAdodb As Boolean)

            Const METHODNAME As String = "SetSyncDirection"

            'remove events
            RemoveHandler m_DataTable.ColumnChanging, AddressOf m_DataTable_ColumnChanging
            ' Removing the handlers first means repeated calls never attach a handler twice;
            ' RemoveHandler on a handler that is not attached does nothing.
            RemoveHandler m_DataTable.RowChanged, AddressOf m_DataTable_RowChanged
            RemoveHandler m_DataTable.RowDeleted, AddressOf m_DataTable_RowDeleted

            ' When AdoDotNetToAdodb is False, the handlers are not added again, so grid
            ' edits stay in the DataTable only.
            If AdoDotNetToAdodb Then
                'add events
                AddHandler m_DataTable.ColumnChanging, AddressOf m_DataTable_ColumnChanging
                AddHandler m_DataTable.RowChanged, AddressOf m_DataTable_RowChanged
                AddHandler m_DataTable.RowDeleted, AddressOf m_DataTable_RowDeleted

            End If

        End Sub

        Private Function CompareData() As Boolean
            Dim Table As DataTable
            Dim Rs As ADODB.Recordset
            Dim Row As DataRow
            Dim bm As Object

            Table = Me.DataTable
            ' Works on a clone so moving its bookmark leaves the position of m_Recordset
            ' unchanged.
            Rs = Me.Recordset.Clone(-1)

            'First, check record counts
            If Table.DefaultView.Count <> Rs.RecordCount Then Return False

            'For every row in the database
            For Each Rowview As DataRowView In Table.DefaultView
                Row = Rowview.Row
                bm = Me.FindBookmark(Row)
                If bm Is Nothing Then
                    ' A visible row without a bookmark means the two maps are out of step; this is
                    ' raised rather than reported as a mismatch.
                    Throw New ACCTivateException("Rows in Recordset and DataTable differ")

                Else
                    Rs.Bookmark = bm
                    For Each Column As DataColumn In Row.Table.Columns
                        Dim RecordsetValue As Object = Rs.Fields(Column.ColumnName).Value
                        If Column.DataType Is GetType(Guid) Then
                            'if that column is a UUID/GUID
                            'convert the value in the recordset into a .NET Guid
                            RecordsetValue = Common.ToAdoDotNetGuid(Rs.Fields(Column.ColumnName).Value)
                        End If

                        ' A missing recordset value counts as DBNull, so it matches a null cell.
                        If RecordsetValue Is Nothing Then RecordsetValue = DBNull.Value
                        If Not TableRow.SQLEquals(Row(Column), RecordsetValue) Then Return False

                    Next
                End If
            Next

            Return True
        End Function

        Public Function Compare() As Boolean

            Const METHODNAME As String = "Compare"

            If Not Me.CompareData Then

                'sync datatable from recordset
                Me.IgnoreAdoDotNetEvents = True
                Try
                    DataTable.BeginLoadData()
                    ' Clearing rows and both maps together keeps them consistent before the full
                    ' reload below.
                    DataTable.Rows.Clear()
                    Me.BookmarkToDataRow.Clear()
                    Me.DataRowToBookmark.Clear()
                    DataTable.EndLoadData()

                    Common.CopyRecordsetToDataTable(Me.Recordset, Me.DataTable, True, BookmarkToDataRow, DataRowToBookmark, m_RecordsetUtilities)

                    ' False tells the caller the table differed and has been rebuilt from the
                    ' recordset; the flag is then reset to False rather than to its earlier value.
                    Return False

                Finally
                    Me.IgnoreAdoDotNetEvents = False
                End Try

            Else
                Return True
            End If

        End Function

        <CLSCompliant(False)> Public Sub SyncRecord(ByVal rs As ADODB.Recordset, ByVal Row As DataRow)

            Const METHODNAME As String = "SyncRecord"

            If rs.EOF Or rs.BOF Then
                'if RS is at invalid position then delete row from dataset
                If Not Row Is Nothing Then
                    ' The flag is not raised here, so if the handlers are attached, RowDeleted may
                    ' already delete the record and clear the maps; the ContainsKey check stops
                    ' the indexer from throwing a KeyNotFoundException.
                    Row.Delete()

                    'remove row from bookmark dictionaries
                    If DataRowToBookmark.ContainsKey(Row) Then
                        BookmarkToDataRow.Remove(Me.DataRowToBookmark(Row))
                        DataRowToBookmark.Remove(Row)
                    End If

                End If
            Else
                Dim OldIgnoreAdoDotNetEvents As Boolean
                ' The earlier value is saved and restored, so a caller that already suppressed
                ' events stays suppressed after this call.
                OldIgnoreAdoDotNetEvents = IgnoreAdoDotNetEvents

                Try
                    IgnoreAdoDotNetEvents = True

                    If Not Row Is Nothing Then
                        Common.CopyRecordToDataRow(RSFields, rs, Row, False, m_RecordsetUtilities)
                    Else
                        ' No row was given, so a new row is added to the table, and the maps are
                        ' passed along with it.
                        Common.CopyRecordToDataTable(RSFields, rs, m_DataTable, BookmarkToDataRow, DataRowToBookmark, m_RecordsetUtilities)
                    End If

                Finally
                    IgnoreAdoDotNetEvents = OldIgnoreAdoDotNetEvents

                End Try
            End If


        End Sub
        ''' <summary>
        ''' Returns Nothing for unmapped rows, such as rows never tied to a record or rows already
        ''' removed.
        ''' </summary>
        Public Function FindBookmark(ByVal Row As DataRow) As Object

            Const METHODNAME As String = "FindBookmark"

            If DataRowToBookmark.ContainsKey(Row) Then
                Return DataRowToBookmark(Row)
            Else
                Return Nothing
            End If

        End Function

        Public Function FindDataRow(ByVal Bookmark As Object) As DataRow

            Const METHODNAME As String = "FindDataRow"

            If BookmarkToDataRow.ContainsKey(Bookmark) Then
                Return BookmarkToDataRow(Bookmark)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Only Decimal–Decimal, String–String and Integer–Integer pairs are compared by value; any
        ''' other pair counts as different. For example, (5D, 5D) gives False, while (5, 5D) or two
        ''' DBNull values give True.
        ''' </summary>
        Private Shared Function Different(ByVal Value1 As Object, ByVal Value2 As Object) As Boolean
            'decimal
            If TypeOf Value1 Is Decimal AndAlso TypeOf Value2 Is Decimal Then
                Return Decimal.Compare(CDec(Value1), CDec(Value2)) <> 0 'compare the value

            ElseIf TypeOf Value1 Is String AndAlso TypeOf Value2 Is String Then
                Return CStr(Value1) <> CStr(Value2) 'compare the string

            ElseIf TypeOf Value1 Is Integer AndAlso TypeOf Value2 Is Integer Then
                Return CInt(Value1) <> CInt(Value2) 'compare the value

            Else 'value type are different
                Return True

            End If

        End Function


        Private Sub m_DataTable_ColumnChanging(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)

            Const METHODNAME As String = "m_DataTable_ColumnChanging"

            If Not IgnoreAdoDotNetEvents Then
                'add a new record to the recordset if needed
                ' and set the value of the field in the record

                Dim NewValue As Object
                Dim DTRS As ADODB.Recordset

                Try
                    IgnoreAdodbEvents = True

                    NewValue = e.ProposedValue
                    If NewValue Is Nothing Then NewValue = DBNull.Value

                    ' Unchanged values return early; the Finally block still resets
                    ' IgnoreAdodbEvents.
                    If Not Different(e.Row(e.Column), NewValue) Then
                        Exit Sub
                    End If

                    ' A separate clone moves to the target record without disturbing the position
                    ' of m_Recordset.
                    DTRS = m_Recordset.Clone(-1)

                    If DataRowToBookmark.ContainsKey(e.Row) Then
                        'must go to the right record...
                        DTRS.Bookmark = DataRowToBookmark(e.Row)

                    Else
                        'need to add a new record...
                        DTRS.AddNew()

                        ' The new record's bookmark is mapped straight away, so later column edits
                        ' on this row move to the same record instead of adding another.
                        DataRowToBookmark.Add(e.Row, DTRS.Bookmark)
                        BookmarkToDataRow.Add(DTRS.Bookmark, e.Row)

                    End If

                    If e.Column.DataType Is GetType(Guid) AndAlso Not IsDBNull(NewValue) Then
                        'guids must be handled as binary internally in Q so that they
                        'can be used on multiple SQL Servers. We don't want to trigger
                        'the conversion routine in the OLE DB provider, so we pass it
                        'a binary array (byte[]).
                        NewValue = Common.ToAdodbGuid(NewValue)

                    End If

                    ' The value is written only when the cursor is on a record and the value is
                    ' either non-null or the field is nullable. For example, a DBNull proposed for
                    ' a non-nullable field is left in the DataTable only.
                    If Not DTRS.EOF And Not DTRS.BOF And (Not IsDBNull(NewValue) OrElse (DTRS.Fields(e.Column.ColumnName).Attributes And ADODB.FieldAttributeEnum.adFldIsNullable) <> 0) Then
                        DTRS.Fields(e.Column.ColumnName).Value = NewValue
                    End If

                Finally
                    IgnoreAdodbEvents = False

                End Try

            End If

        End Sub

        Private Sub m_DataTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)

            Const METHODNAME As String = "m_DataTable_RowChanged"

            If Not Me.IgnoreAdoDotNetEvents Then
                Dim DTRS As ADODB.Recordset

                Try
                    Me.IgnoreAdodbEvents = True

                    ' This covers rows whose change did not pass a differing value through
                    ' ColumnChanging. Each such row gets an empty record, so every changed row
                    ' ends up mapped.
                    If Not Me.DataRowToBookmark.ContainsKey(e.Row) Then

                        DTRS = m_Recordset.Clone(-1)
                        DTRS.AddNew()

                        Me.DataRowToBookmark.Add(e.Row, DTRS.Bookmark)
                        Me.BookmarkToDataRow.Add(DTRS.Bookmark, e.Row)

                    End If
                Finally
                    Me.IgnoreAdodbEvents = False
                End Try

            End If

        End Sub

        Private Sub m_DataTable_RowDeleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
            If Not Me.IgnoreAdoDotNetEvents Then
                Dim DTRS As ADODB.Recordset

                Try
                    Me.IgnoreAdodbEvents = True

                    DTRS = m_Recordset.Clone(-1)
                    ' An empty recordset or an unmapped row leaves both the recordset and the maps
                    ' untouched.
                    If DTRS.RecordCount > 0 AndAlso Me.DataRowToBookmark.ContainsKey(e.Row) Then
                        'go to the deleted row's record
                        DTRS.Bookmark = Me.DataRowToBookmark(e.Row)

                        ' The record is deleted only if the clone really landed on the mapped
                        ' bookmark and sits on a valid position.
                        If Not DTRS.BOF AndAlso Not DTRS.EOF AndAlso DTRS.Bookmark = Me.DataRowToBookmark(e.Row) Then
                            DTRS.Delete()
                        End If

                        'get rid of deleted row from bookmark Dictionary
                        Me.BookmarkToDataRow.Remove(Me.DataRowToBookmark(e.Row))
                        Me.DataRowToBookmark.Remove(e.Row)

                    End If
                Finally
                    Me.IgnoreAdodbEvents = False
                End Try

            End If

        End Sub
    End Class

End Namespace
