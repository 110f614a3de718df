' Maps one row of tbINVLotSerialTraceDetail onto typed properties and builds the SQL to fetch and
' save such rows. Each instance keeps a single DataRow in the inherited m__Row field. The row is
' made fresh from the NewTable schema, added to a caller's table, or wrapped from a row that the
' Open... methods load through Connections. Setters write straight into that row: RecordType is
' cut to its column width and LineNumber passes through NumericOrEmpty. Save statements use
' GUIDINVLotSerialTraceDetail as the sole key, and rows can also be listed by their parent
' GUIDINVLotSerialTrace.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbINVLotSerialTraceDetailDataRow

        Inherits TableRow

        ''' <summary>
        ''' Leaves out Note; passing this as Columns to the query builders selects every other
        ''' column.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDINVLotSerialTraceDetail], [GUIDINVLotSerialTrace], [LineNumber], [RecordType], [GUIDRecord]"

#Region "  Definitions  "
        Private Const TABLE_NAME As String = "tbINVLotSerialTraceDetail"
#End Region

#Region "  Table  "
        Public Shared Function NewTable() As DataTable

            Dim Table As New DataTable(TABLE_NAME)

            ' LineNumber, RecordType and Note get no default, so a new row holds DBNull in them
            ' until they are set.
            With Table.Columns
                .Add("GUIDINVLotSerialTraceDetail", GetType(Guid))
                .Item("GUIDINVLotSerialTraceDetail").DefaultValue = Guid.Empty
                .Add("GUIDINVLotSerialTrace", GetType(Guid))
                .Item("GUIDINVLotSerialTrace").DefaultValue = Guid.Empty
                .Add("LineNumber", GetType(Integer))
                .Add("RecordType", GetType(String))
                .Add("GUIDRecord", GetType(Guid))
                .Item("GUIDRecord").DefaultValue = Guid.Empty
                .Add("Note", GetType(String))
            End With

            Return Table

        End Function

        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            ' Matches no rows on purpose, returning only the database's column layout for this
            ' table.
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbINVLotSerialTraceDetail] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Adding the new row to its table marks it Added instead of leaving it detached.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The row joins the caller's table, which must carry the column names the properties use.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row without copying it; edits go straight into the caller's table.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            ' The key is the single GUIDINVLotSerialTraceDetail value, read from the row through
            ' GetDataRowValue.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDINVLotSerialTraceDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerialTraceDetail")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Shared counterpart for a bare DataRow, used by GenerateUpdateStatementsForTable; the
        ''' parameter m__Row is what is read here.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDINVLotSerialTraceDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerialTraceDetail")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Statements are added in the table's row order, and Nothing results are dropped.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each r As DataRow In Table.Rows
                Dim s As SqlCommand = GenerateUpdateStatementForRow(r, AcceptChanges)
                If s IsNot Nothing Then Statements.Add(s)
            Next
        End Sub

        ''' <summary>
        ''' The wrappers share their rows with Table, so edits through them show up in Table.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbINVLotSerialTraceDetailDataRow)
            Dim Collection As New ObservableCollection(Of tbINVLotSerialTraceDetailDataRow)
            For Each r As DataRow In Table.Rows
                Collection.Add(New tbINVLotSerialTraceDetailDataRow(r))
            Next
            Return Collection
        End Function

        Public Shared Function FromDataRow(Row As DataRow) As tbINVLotSerialTraceDetailDataRow
            If Row Is Nothing Then Return Nothing
            Return New tbINVLotSerialTraceDetailDataRow(Row)
        End Function

        ''' <summary>
        ''' Starts from the blank row of New() and sets only the key; LineNumber, RecordType and
        ''' Note stay DBNull.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections,
                       ByVal GUIDINVLotSerialTraceDetail As String)
            Me.New()
            Me.GUIDINVLotSerialTraceDetail = GUIDINVLotSerialTraceDetail
        End Sub
#End Region

#Region "  Opens  "
        Public Shared Function OpenByGUIDINVLotSerialTraceDetail(Connections As Connections, GUIDINVLotSerialTraceDetail As String) As tbINVLotSerialTraceDetailDataRow
            Return FromDataRow(OpenDataRowByGUIDINVLotSerialTraceDetail(Connections, "*", GUIDINVLotSerialTraceDetail))
        End Function

        Public Shared Function OpenDataRowByGUIDINVLotSerialTraceDetail(Connections As Connections, Columns As String, ByVal GUIDINVLotSerialTraceDetail As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDINVLotSerialTraceDetailQuery(Connections, Columns, GUIDINVLotSerialTraceDetail), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDINVLotSerialTraceDetail(Connections As Connections, Columns As String, ByVal GUIDINVLotSerialTraceDetail As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialTraceDetailQuery(Connections, Columns, GUIDINVLotSerialTraceDetail), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDINVLotSerialTraceDetailQuery(Connections As Connections, Columns As String, ByVal GUIDINVLotSerialTraceDetail As String) As String
            ' Columns is inserted verbatim, so it must be "*", SmallColumns or another valid
            ' bracketed list.
            Return "Select " & Columns & " From [tbINVLotSerialTraceDetail] Where [GUIDINVLotSerialTraceDetail]" & SQLIsEqualTo(GUIDINVLotSerialTraceDetail) & ""
        End Function

        ''' <summary>
        ''' Can return many rows: all detail lines that share one parent trace GUID, unlike the
        ''' single-row lookup above by the detail's own GUID.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDINVLotSerialTrace(Connections As Connections, Columns As String, ByVal GUIDINVLotSerialTrace As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialTraceQuery(Connections, Columns, GUIDINVLotSerialTrace), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDINVLotSerialTraceQuery(Connections As Connections, Columns As String, ByVal GUIDINVLotSerialTrace As String) As String
            ' Same query shape as above but filtered on the parent key column.
            Return "Select " & Columns & " From [tbINVLotSerialTraceDetail] Where [GUIDINVLotSerialTrace]" & SQLIsEqualTo(GUIDINVLotSerialTrace) & ""
        End Function

#End Region

#Region "  Properties  "

        Public Overridable Property GUIDINVLotSerialTraceDetail As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDINVLotSerialTraceDetail"))
            End Get
            Set(value As String)
                m__Row("GUIDINVLotSerialTraceDetail") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property GUIDINVLotSerialTrace As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDINVLotSerialTrace"))
            End Get
            Set(value As String)
                m__Row("GUIDINVLotSerialTrace") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property LineNumber As Object
            Get
                ' Returned as Object with no conversion, so callers receive whatever NothingIfNull
                ' yields for an empty cell rather than a number.
                Return NothingIfNull(m__Row("LineNumber"))
            End Get
            Set(value As Object)
                ' NumericOrEmpty receives the table and column names along with the value, and its
                ' result is what lands in the row.
                m__Row("LineNumber") = NumericOrEmpty(value, TABLE_NAME, "LineNumber")
            End Set
        End Property

        Public Overridable Property RecordType As String
            Get
                Return "" & m__Row("RecordType")
            End Get
            Set(value As String)
                ' Kept to 3 characters: "ABCD" becomes "ABC", and Nothing becomes an empty string.
                m__Row("RecordType") = Left(value, 3)
            End Set
        End Property

        Public Overridable Property GUIDRecord As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDRecord"))
            End Get
            Set(value As String)
                m__Row("GUIDRecord") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property Note As String
            Get
                Return "" & m__Row("Note")
            End Get
            Set(value As String)
                ' No length cut here, unlike RecordType; the value is stored as given.
                m__Row("Note") = value
            End Set
        End Property

#End Region

    End Class
End Namespace
