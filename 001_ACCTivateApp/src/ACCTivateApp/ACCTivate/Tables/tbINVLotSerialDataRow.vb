' Wraps one row of the tbINVLotSerial table in typed properties and builds the SQL that reads and
' writes it. Each instance holds a single DataRow in m__Row, inherited from TableRow. That row
' comes from the local schema in NewTable, is added to a table the caller supplies, or is an
' existing row. The properties read and write that row directly and cut strings to fixed widths.
' The shared query builders produce SELECT text by key, or by product plus Number, and the Open
' methods pass it to Connections and wrap the result through FromDataRow. Changes go back through
' SQLModifyGenerator, with the GUIDINVLotSerial value as the row's key.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbINVLotSerialDataRow
Inherits TableRow

    ''' <summary>
    ''' Callers can pass this list as the Columns argument in place of "*". It names six columns and
    ''' leaves out Specification, which NewTable does add. Starting from Nothing lets each name sit
    ''' on its own line, because string concatenation treats Nothing as empty.
    ''' </summary>
    Public Const SmallColumns As String = Nothing _
        & "[GUIDINVLotSerial], " _
        & "[GUIDProduct], " _
        & "[Number], " _
        & "[ExpirationDate], " _
        & "[Reference], " _
        & "[Location]"

    Private Const TABLE_NAME As String = "tbINVLotSerial"

    ''' <summary>
    ''' Builds the schema locally, with no database call. Only the key, the product and Number get
    ''' defaults, so a fresh row reads Guid.Empty, Guid.Empty and "". ExpirationDate, Reference,
    ''' Location and Specification stay DBNull until they are set.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim t As New DataTable(TABLE_NAME)
        t.Columns.Add("GUIDINVLotSerial", GetType(System.Guid))
        t.Columns("GUIDINVLotSerial").DefaultValue = Guid.Empty
        t.Columns.Add("GUIDProduct", GetType(System.Guid))
        t.Columns("GUIDProduct").DefaultValue = Guid.Empty
        t.Columns.Add("Number", GetType(String))
        t.Columns("Number").DefaultValue = ""
        t.Columns.Add("ExpirationDate", GetType(Date))
        t.Columns.Add("Reference", GetType(String))
        t.Columns.Add("Location", GetType(String))
        t.Columns.Add("Specification", GetType(String))
        NewTable = t
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 matches no row, so the result carries the database's own column set with zero
    ''' rows.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbINVLotSerial] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Each parameterless instance gets its own one-row table, so the row is attached to a table
    ''' and in the Added state rather than detached.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim t As DataTable = NewTable()
        m__Row = t.NewRow()
        t.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The supplied table must already hold every column the properties use, because they index
    ''' m__Row by column name.
    ''' </summary>
    Public Sub New(Table As DataTable)
        MyBase.New()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps the given row without copying it, so property sets change that row and any table it
    ''' belongs to.
    ''' </summary>
    Public Sub New(Row As DataRow)
        MyBase.New()
        m__Row = Row
    End Sub

    ''' <summary>
    ''' Builds the key condition from the row's GUIDINVLotSerial value, read through
    ''' GetDataRowValue, and leaves the rest of the statement to SQLModifyGenerator. The shared
    ''' method below does the same for a bare DataRow.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDINVLotSerial]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerial")), AcceptChanges)
    End Function

    Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDINVLotSerial]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVLotSerial")), AcceptChanges)
    End Function

    ''' <summary>
    ''' A row for which the generator returns Nothing adds no command. Statements can therefore gain
    ''' fewer entries than the table has rows, and none for an empty table.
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
    ''' Creates one wrapper per row, in table order. The wrappers share the rows, so editing an item
    ''' edits the table.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbINVLotSerialDataRow)
        Dim c As New ObservableCollection(Of tbINVLotSerialDataRow)
        For Each r As DataRow In Table.Rows
            c.Add(New tbINVLotSerialDataRow(r))
        Next
        CollectionFromTable = c
    End Function

    ''' <summary>
    ''' Passing Nothing through lets the Open methods return Nothing when ReturnDataRow yields
    ''' Nothing, instead of wrapping a missing row.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbINVLotSerialDataRow
        If Row Is Nothing Then
            Return Nothing
        Else
            FromDataRow = New tbINVLotSerialDataRow(Row)
        End If
    End Function

    ''' <summary>
    ''' Creates a new in-memory row with only the key set. Nothing is read from the database.
    ''' </summary>
    Public Sub New(Connections As Connections, GUIDINVLotSerial As String)
        Me.New()
        Me.GUIDINVLotSerial = GUIDINVLotSerial
    End Sub

    Public Shared Function OpenByGUIDINVLotSerial(Connections As Connections, GUIDINVLotSerial As String) As tbINVLotSerialDataRow
        Return FromDataRow(OpenDataRowByGUIDINVLotSerial(Connections, "*", GUIDINVLotSerial))
    End Function

    Public Shared Function OpenDataRowByGUIDINVLotSerial(Connections As Connections, Columns As String, GUIDINVLotSerial As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDINVLotSerialQuery(Connections, Columns, GUIDINVLotSerial), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDINVLotSerial(Connections As Connections, Columns As String, GUIDINVLotSerial As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialQuery(Connections, Columns, GUIDINVLotSerial), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns goes into the text exactly as given. For example, Columns "[Number]" gives "Select
    ''' [Number] From [tbINVLotSerial] Where [GUIDINVLotSerial]" followed by SQLIsEqualTo's output
    ''' for the key.
    ''' </summary>
    Public Shared Function GetOpenByGUIDINVLotSerialQuery(Connections As Connections, Columns As String, GUIDINVLotSerial As String) As String
        Dim sqlQuery As String = ""
        sqlQuery = "Select " & Columns & " From [tbINVLotSerial]"
        sqlQuery &= " Where [GUIDINVLotSerial]" & SQLIsEqualTo(GUIDINVLotSerial)
        GetOpenByGUIDINVLotSerialQuery = sqlQuery
    End Function

    ''' <summary>
    ''' Looks up by the product and Number pair. The DataRow variant yields one row, while the
    ''' DataTable variant returns every row that matches.
    ''' </summary>
    Public Shared Function OpenByGUIDProductNumber(Connections As Connections, GUIDProduct As String, Number As String) As tbINVLotSerialDataRow
        Return FromDataRow(OpenDataRowByGUIDProductNumber(Connections, "*", GUIDProduct, Number))
    End Function

    Public Shared Function OpenDataRowByGUIDProductNumber(Connections As Connections, Columns As String, GUIDProduct As String, Number As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDProductNumberQuery(Connections, Columns, GUIDProduct, Number), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDProductNumber(Connections As Connections, Columns As String, GUIDProduct As String, Number As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductNumberQuery(Connections, Columns, GUIDProduct, Number), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDProductNumberQuery(Connections As Connections, Columns As String, GUIDProduct As String, Number As String) As String
        Dim sqlQuery As String = ""
        sqlQuery = "Select " & Columns & " From [tbINVLotSerial]"
        sqlQuery &= " Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [Number]" & SQLIsEqualTo(Number)
        GetOpenByGUIDProductNumberQuery = sqlQuery
    End Function

    ''' <summary>
    ''' The leading "" &amp; makes the getter return a String even when the conversion gives
    ''' Nothing.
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
    ''' Left cuts the value to 40 characters, so a 45-character number keeps its first 40. Left of
    ''' Nothing gives "", so the column never receives Nothing.
    ''' </summary>
    Public Overridable Property Number As String
        Get
            Return "" & m__Row("Number")
        End Get
        Set(value As String)
            m__Row("Number") = Left(value, 40)
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so the property can return no value as well as a Date. The setter goes
    ''' through DateOrEmpty, passing the table and column names.
    ''' </summary>
    Public Overridable Property ExpirationDate As Object
        Get
            Return NothingIfNull(m__Row("ExpirationDate"))
        End Get
        Set(value As Object)
            m__Row("ExpirationDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "ExpirationDate")
        End Set
    End Property

    ''' <summary>
    ''' Reference keeps up to 50 characters and Location below keeps up to 80, using the same Left
    ''' truncation as Number.
    ''' </summary>
    Public Overridable Property Reference As String
        Get
            Return "" & m__Row("Reference")
        End Get
        Set(value As String)
            m__Row("Reference") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Location As String
        Get
            Return "" & m__Row("Location")
        End Get
        Set(value As String)
            m__Row("Location") = Left(value, 80)
        End Set
    End Property

    ''' <summary>
    ''' Specification is stored without truncation and is not in SmallColumns, so rows fetched with
    ''' SmallColumns do not have this column.
    ''' </summary>
    Public Overridable Property Specification As String
        Get
            Return "" & m__Row("Specification")
        End Get
        Set(value As String)
            m__Row("Specification") = value
        End Set
    End Property

End Class
End Namespace
