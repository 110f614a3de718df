Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' Merges a table read from the other system into the local table of the same rows, matched on a key
''' column. It holds a connection of its own, on which the #ACCTIDs and #OtherIDs tables of a partial
''' sync live.
''' </summary>
Public Class SyncDT
    Implements IDisposable

    Public Enum SyncDirection
        FromOther
        ToOther
        Both
    End Enum

    <Flags()>
    Public Enum SyncOptions
        None = 0
    End Enum

    ''' <summary>Called for each local row added from the other side, with that row and its source.</summary>
    Public Delegate Sub RowHandler(rowACCT As DataRowView, rowOther As DataRowView)

    Private m_Connection As SqlConnection

    Public Sub New(Session As Session)
        m_Connection = Session.User.OpenDBConnectionADODotNet
    End Sub

    Public ReadOnly Property Connection As SqlConnection
        Get
            Return m_Connection
        End Get
    End Property

    ''' <summary>#ACCTIDs: the local rows changed since the cutoff.</summary>
    Public Sub CreateACCTIDTable(Table As String, GUIDColumn As String, IDColumn As String, Filter As String, TimeColumn As String, CutoffDate As Date, IDLength As Integer)
        Using cmd As New SqlCommand("SELECT " & GUIDColumn & " AS GUID," & IDColumn & " AS ID INTO #ACCTIDs FROM " & Table & " WHERE " & TimeColumn & ">=@Cutoff" & If(Filter <> "", " AND " & Filter, ""), m_Connection)
            cmd.Parameters.Add("@Cutoff", SqlDbType.DateTime).Value = CutoffDate
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>#OtherIDs: the keys of the rows read from the other side.</summary>
    Public Sub CreateOtherIDTable(dtOther As DataTable, Filter As String, IDColumn As String)
        Using cmd As New SqlCommand("CREATE TABLE #OtherIDs (OtherID varchar(100))", m_Connection)
            cmd.ExecuteNonQuery()
        End Using
        Using cmd As New SqlCommand("INSERT INTO #OtherIDs (OtherID) VALUES(@ID)", m_Connection)
            cmd.Parameters.Add("@ID", SqlDbType.VarChar, 100)
            For Each Row As DataRowView In New DataView(dtOther, Filter, "", DataViewRowState.CurrentRows)
                cmd.Parameters("@ID").Value = CStr(Row(IDColumn))
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Each row of dtOther is found in dtACCT by KeyColumn: a missing one is added with a new GUID, a found
    ''' one takes the other side's values when that side is newer by TimeColumn (or always, without one).
    ''' The other side's row gets _Status (0 same, 1 added, 2 changed) and _GUIDColumn.
    ''' </summary>
    Public Sub SyncTable(Of TKey)(dtACCT As DataTable, dtOther As DataTable, TableName As String, DBTable As String, GUIDColumn As String, KeyColumn As String, Filter As String, TimeColumn As String, Direction As SyncDirection, UpdateExisting As Boolean, OtherFilter As String, Options As SyncOptions, InsertHandler As RowHandler, UpdateHandler As RowHandler)
        Dim Shared_ = (From c As DataColumn In dtOther.Columns Where Not c.ColumnName.StartsWith("_") AndAlso dtACCT.Columns.Contains(c.ColumnName) Select c.ColumnName).ToList
        Dim Local As New DataView(dtACCT, Filter, KeyColumn, DataViewRowState.CurrentRows)
        For Each Other As DataRowView In New DataView(dtOther, OtherFilter, "", DataViewRowState.CurrentRows)
            Dim Key = Other(KeyColumn)
            Dim i = Local.Find(Key)
            Dim Status As Integer = 0
            Dim Row As DataRow
            If i < 0 Then
                Row = dtACCT.NewRow
                Row(GUIDColumn) = Guid.NewGuid
                For Each c In Shared_
                    Row(c) = Other(c)
                Next
                dtACCT.Rows.Add(Row)
                Status = 1
            Else
                Row = Local(i).Row
                Dim Newer = TimeColumn = "" OrElse IsDBNull(Row(TimeColumn)) OrElse (Not IsDBNull(Other(TimeColumn)) AndAlso CDate(Other(TimeColumn)) > CDate(Row(TimeColumn)))
                If UpdateExisting AndAlso Newer AndAlso Shared_.Any(Function(c) Not Row(c).Equals(Other(c))) Then
                    For Each c In Shared_
                        Row(c) = Other(c)
                    Next
                    Status = 2
                End If
            End If
            If dtOther.Columns.Contains("_Status") Then Other("_Status") = Status
            If dtOther.Columns.Contains("_" & GUIDColumn) Then Other("_" & GUIDColumn) = Row(GUIDColumn)
            Dim Handler = If(Status = 1, InsertHandler, If(Status = 2, UpdateHandler, Nothing))
            If Handler IsNot Nothing Then Handler(Local(Local.Find(Key)), Other)
        Next
    End Sub

    Public Sub Sync(Of TKey)(dtACCT As DataTable, dtOther As DataTable, TableName As String, DBTable As String, GUIDColumn As String, KeyColumn As String, Filter As String, TimeColumn As String, Direction As SyncDirection, UpdateExisting As Boolean, OtherFilter As String, Options As SyncOptions, InsertHandler As RowHandler, UpdateHandler As RowHandler)
        SyncTable(Of TKey)(dtACCT, dtOther, TableName, DBTable, GUIDColumn, KeyColumn, Filter, TimeColumn, Direction, UpdateExisting, OtherFilter, Options, InsertHandler, UpdateHandler)
    End Sub

    Public Sub nn(Of TKey)(dtACCT As DataTable, dtOther As DataTable, TableName As String, DBTable As String, GUIDColumn As String, KeyColumn As String, Filter As String, TimeColumn As String, Direction As SyncDirection, UpdateExisting As Boolean, OtherFilter As String, Options As SyncOptions, InsertHandler As RowHandler, UpdateHandler As RowHandler)
        SyncTable(Of TKey)(dtACCT, dtOther, TableName, DBTable, GUIDColumn, KeyColumn, Filter, TimeColumn, Direction, UpdateExisting, OtherFilter, Options, InsertHandler, UpdateHandler)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Connection.Dispose()
    End Sub
End Class

End Namespace
