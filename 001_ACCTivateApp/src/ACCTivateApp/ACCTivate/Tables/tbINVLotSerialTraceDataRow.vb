' Wraps one row of the tbINVLotSerialTrace table in typed properties and builds the SQL that reads
' and writes it. Each instance holds one DataRow in m__Row, inherited from TableRow. That row is
' built from the local schema, added to a caller's table, or an existing row. Lookups run by the
' GUIDINVLotSerialTrace key or by TraceNumber: a query builder produces the text, Connections runs
' it, and FromDataRow wraps the row it returns. Updates are generated by SQLModifyGenerator, with
' the GUIDINVLotSerialTrace value as the key. The row also holds GUIDINVLotSerial and GUIDProduct
' columns, with the same names and Guid type that tbINVLotSerial uses.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbINVLotSerialTraceDataRow
Inherits TableRow

    ''' <summary>
    ''' Lists sixteen columns for use as the Columns argument. It omits Note, which NewTable adds,
    ''' so rows fetched with this list have no Note column. Starting from Nothing only lets each
    ''' name sit on its own line.
    ''' </summary>
    Public Const SmallColumns As String = Nothing _
        & "[GUIDINVLotSerialTrace], " _
        & "[TraceNumber], " _
        & "[DocumentDate], " _
        & "[GUIDINVLotSerial], " _
        & "[GUIDProduct], " _
        & "[GUIDWarehouse], " _
        & "[StartDate], " _
        & "[EndDate], " _
        & "[Track], " _
        & "[Trace], " _
        & "[Document], " _
        & "[Reference], " _
        & "[CreatedBy], " _
        & "[CreatedDate], " _
        & "[UpdatedBy], " _
        & "[UpdatedDate]"

    Private Const TABLE_NAME As String = "tbINVLotSerialTrace"

    ''' <summary>
    ''' Only the key and TraceNumber get defaults here. A fresh row holds Guid.Empty and "" for
    ''' those two, and DBNull in every other column, including the lot, product and warehouse
    ''' references and both Boolean flags.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim t As New DataTable(TABLE_NAME)
        t.Columns.Add("GUIDINVLotSerialTrace", GetType(System.Guid))
        t.Columns("GUIDINVLotSerialTrace").DefaultValue = Guid.Empty
        t.Columns.Add("TraceNumber", GetType(String))
        t.Columns("TraceNumber").DefaultValue = ""
        t.Columns.Add("DocumentDate", GetType(Date))
        t.Columns.Add("GUIDINVLotSerial", GetType(System.Guid))
        t.Columns.Add("GUIDProduct", GetType(System.Guid))
        t.Columns.Add("GUIDWarehouse", GetType(System.Guid))
        t.Columns.Add("StartDate", GetType(Date))
        t.Columns.Add("EndDate", GetType(Date))
        t.Columns.Add("Track", GetType(Boolean))
        t.Columns.Add("Trace", GetType(Boolean))
        t.Columns.Add("Document", GetType(String))
        t.Columns.Add("Reference", GetType(String))
        t.Columns.Add("Note", GetType(String))
        t.Columns.Add("CreatedBy", GetType(String))
        t.Columns.Add("CreatedDate", GetType(Date))
        t.Columns.Add("UpdatedBy", GetType(String))
        t.Columns.Add("UpdatedDate", GetType(Date))
        NewTable = t
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 returns the database's columns with no rows, giving an empty table shaped like
    ''' the live one.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbINVLotSerialTrace] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' The new row is added to a private one-row table, so it starts in the Added state.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim t As DataTable = NewTable()
        m__Row = t.NewRow()
        t.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Every column the properties use must already exist in the supplied table, or indexing m__Row
    ''' by name fails.
    ''' </summary>
    Public Sub New(Table As DataTable)
        MyBase.New()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Keeps a reference to the caller's row, so edits made through this wrapper show up in that
    ''' row's table.
    ''' </summary>
    Public Sub New(Row As DataRow)
        MyBase.New()
        m__Row = Row
    End Sub

    ''' <summary>
    ''' The key condition comes from the row's own GUIDINVLotSerialTrace value. The rest of the
    ''' statement, including whether AcceptChanges is applied, is left to SQLModifyGenerator.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDINVLotSerialTrace]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerialTrace")), AcceptChanges)
    End Function

    Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDINVLotSerialTrace]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerialTrace")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Only non-Nothing commands are appended, so an empty table or rows that yield no command add
    ''' nothing to Statements.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
        For Each r As DataRow In Table.Rows
            Dim cm As SqlCommand = GenerateUpdateStatementForRow(r, AcceptChanges)
            If cm IsNot Nothing Then
                Statements.Add(cm)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wraps each row in table order. No rows are copied, so the collection and the table share
    ''' their data.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbINVLotSerialTraceDataRow)
        Dim c As New ObservableCollection(Of tbINVLotSerialTraceDataRow)
        For Each r As DataRow In Table.Rows
            c.Add(New tbINVLotSerialTraceDataRow(r))
        Next
        CollectionFromTable = c
    End Function

    ''' <summary>
    ''' A Nothing row yields Nothing, so OpenByGUIDINVLotSerialTrace and OpenByTraceNumber return
    ''' Nothing whenever ReturnDataRow does.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbINVLotSerialTraceDataRow
        If Row Is Nothing Then
            Return Nothing
        Else
            FromDataRow = New tbINVLotSerialTraceDataRow(Row)
        End If
    End Function

    ''' <summary>
    ''' Makes a new in-memory row, adds it to its own table and sets the key. No database query is
    ''' made.
    ''' </summary>
    Public Sub New(Connections As Connections, GUIDINVLotSerialTrace As String)
        Me.New()
        Me.GUIDINVLotSerialTrace = GUIDINVLotSerialTrace
    End Sub

    Public Shared Function OpenByGUIDINVLotSerialTrace(Connections As Connections, GUIDINVLotSerialTrace As String) As tbINVLotSerialTraceDataRow
        Return FromDataRow(OpenDataRowByGUIDINVLotSerialTrace(Connections, "*", GUIDINVLotSerialTrace))
    End Function

    Public Shared Function OpenDataRowByGUIDINVLotSerialTrace(Connections As Connections, Columns As String, GUIDINVLotSerialTrace As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDINVLotSerialTraceQuery(Connections, Columns, GUIDINVLotSerialTrace), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDINVLotSerialTrace(Connections As Connections, Columns As String, GUIDINVLotSerialTrace As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialTraceQuery(Connections, Columns, GUIDINVLotSerialTrace), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns is pasted in as given and the key goes through SQLIsEqualTo. For example, Columns
    ''' "*" gives "Select * From [tbINVLotSerialTrace] Where [GUIDINVLotSerialTrace]" plus that
    ''' comparison.
    ''' </summary>
    Public Shared Function GetOpenByGUIDINVLotSerialTraceQuery(Connections As Connections, Columns As String, GUIDINVLotSerialTrace As String) As String
        Dim sqlQuery As String = ""
        sqlQuery = "Select " & Columns & " From [tbINVLotSerialTrace]"
        sqlQuery &= " Where [GUIDINVLotSerialTrace]" & SQLIsEqualTo(GUIDINVLotSerialTrace)
        GetOpenByGUIDINVLotSerialTraceQuery = sqlQuery
    End Function

    ''' <summary>
    ''' TraceNumber has no uniqueness rule in this code. The DataRow variants yield a single row,
    ''' while OpenDataTableByTraceNumber returns every row with that number.
    ''' </summary>
    Public Shared Function OpenByTraceNumber(Connections As Connections, TraceNumber As String) As tbINVLotSerialTraceDataRow
        Return FromDataRow(OpenDataRowByTraceNumber(Connections, "*", TraceNumber))
    End Function

    Public Shared Function OpenDataRowByTraceNumber(Connections As Connections, Columns As String, TraceNumber As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByTraceNumberQuery(Connections, Columns, TraceNumber), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByTraceNumber(Connections As Connections, Columns As String, TraceNumber As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTraceNumberQuery(Connections, Columns, TraceNumber), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Builds the same query shape as the key lookup, filtering on TraceNumber instead.
    ''' </summary>
    Public Shared Function GetOpenByTraceNumberQuery(Connections As Connections, Columns As String, TraceNumber As String) As String
        Dim sqlQuery As String = ""
        sqlQuery = "Select " & Columns & " From [tbINVLotSerialTrace]"
        sqlQuery &= " Where [TraceNumber]" & SQLIsEqualTo(TraceNumber)
        GetOpenByTraceNumberQuery = sqlQuery
    End Function

    ''' <summary>
    ''' "" &amp; makes the getter return a String even when the conversion yields Nothing.
    ''' </summary>
    Public Overridable Property GUIDINVLotSerialTrace As String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDINVLotSerialTrace"))
        End Get
        Set(value As String)
            m__Row("GUIDINVLotSerialTrace") = ToAdoDotNetGuid(value)
        End Set
    End Property

    ''' <summary>
    ''' Left keeps at most 40 characters and turns Nothing into "". For example, a 50-character
    ''' trace number is stored as its first 40.
    ''' </summary>
    Public Overridable Property TraceNumber As String
        Get
            Return "" & m__Row("TraceNumber")
        End Get
        Set(value As String)
            m__Row("TraceNumber") = Left(value, 40)
        End Set
    End Property

    ''' <summary>
    ''' Object lets the property return no value as well as a Date. Writes go through DateOrEmpty
    ''' with this table and column name, like the other date properties.
    ''' </summary>
    Public Overridable Property DocumentDate As Object
        Get
            Return NothingIfNull(m__Row("DocumentDate"))
        End Get
        Set(value As Object)
            m__Row("DocumentDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "DocumentDate")
        End Set
    End Property

    ''' <summary>
    ''' Both this column and GUIDProduct below have no default in NewTable, so on a fresh row they
    ''' hold DBNull until set.
    ''' </summary>
    Public Overridable Property GUIDINVLotSerial As String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDINVLotSerial"))
        End Get
        Set(value As String)
            m__Row("GUIDINVLotSerial") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property GUIDProduct As String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDProduct"))
        End Get
        Set(value As String)
            m__Row("GUIDProduct") = ToAdoDotNetGuid(value)
        End Set
    End Property

    ''' <summary>
    ''' The warehouse reference is stored and converted the same way as the other Guid columns.
    ''' </summary>
    Public Overridable Property GUIDWarehouse As String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDWarehouse"))
        End Get
        Set(value As String)
            m__Row("GUIDWarehouse") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property StartDate As Object
        Get
            Return NothingIfNull(m__Row("StartDate"))
        End Get
        Set(value As Object)
            m__Row("StartDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "StartDate")
        End Set
    End Property

    Public Overridable Property EndDate As Object
        Get
            Return NothingIfNull(m__Row("EndDate"))
        End Get
        Set(value As Object)
            m__Row("EndDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "EndDate")
        End Set
    End Property

    ''' <summary>
    ''' The row column is Boolean, but the property is Object so it can carry no value; NewTable
    ''' leaves both flags without a default. Writes pass through BooleanOrEmpty.
    ''' </summary>
    Public Overridable Property Track As Object
        Get
            Return NothingIfNull(m__Row("Track"))
        End Get
        Set(value As Object)
            m__Row("Track") = TableRow.BooleanOrEmpty(value, TABLE_NAME, "Track")
        End Set
    End Property

    Public Overridable Property Trace As Object
        Get
            Return NothingIfNull(m__Row("Trace"))
        End Get
        Set(value As Object)
            m__Row("Trace") = TableRow.BooleanOrEmpty(value, TABLE_NAME, "Trace")
        End Set
    End Property

    ''' <summary>
    ''' Document keeps up to 20 characters.
    ''' </summary>
    Public Overridable Property Document As String
        Get
            Return "" & m__Row("Document")
        End Get
        Set(value As String)
            m__Row("Document") = Left(value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Reference is capped at 20 characters here, while the same-named property on
    ''' tbINVLotSerialDataRow keeps 50. A 30-character value fits there but is cut to 20 here.
    ''' </summary>
    Public Overridable Property Reference As String
        Get
            Return "" & m__Row("Reference")
        End Get
        Set(value As String)
            m__Row("Reference") = Left(value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Note is stored without truncation and is missing from SmallColumns, so it is present only
    ''' when "*" or an explicit list that names it is used.
    ''' </summary>
    Public Overridable Property Note As String
        Get
            Return "" & m__Row("Note")
        End Get
        Set(value As String)
            m__Row("Note") = value
        End Set
    End Property

    ''' <summary>
    ''' CreatedBy keeps at most 3 characters, so "ABCD" is stored as "ABC"; UpdatedBy below is cut
    ''' the same way.
    ''' </summary>
    Public Overridable Property CreatedBy As String
        Get
            Return "" & m__Row("CreatedBy")
        End Get
        Set(value As String)
            m__Row("CreatedBy") = Left(value, 3)
        End Set
    End Property

    ''' <summary>
    ''' The audit dates are not filled in by this class and stay DBNull on a new row until a caller
    ''' sets them.
    ''' </summary>
    Public Overridable Property CreatedDate As Object
        Get
            Return NothingIfNull(m__Row("CreatedDate"))
        End Get
        Set(value As Object)
            m__Row("CreatedDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "CreatedDate")
        End Set
    End Property

    Public Overridable Property UpdatedBy As String
        Get
            Return "" & m__Row("UpdatedBy")
        End Get
        Set(value As String)
            m__Row("UpdatedBy") = Left(value, 3)
        End Set
    End Property

    Public Overridable Property UpdatedDate As Object
        Get
            Return NothingIfNull(m__Row("UpdatedDate"))
        End Get
        Set(value As Object)
            m__Row("UpdatedDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property

End Class
End Namespace
