' Maps one row of the tbINVRegister table onto a typed object that keeps its data in the inherited
' m__Row. Static methods build SELECT text, fetch a DataRow or DataTable through Connections, and
' wrap the results with FromDataRow or CollectionFromTable. Properties then read and write m__Row,
' trimming strings, converting GUIDs and sending numbers and dates through helper converters.
' SQLModifyGenerator builds update commands whose WHERE condition comes from the row's
' PKIDINVRegister value, so that key must be in the row before an update statement is built.
Imports System.Collections.ObjectModel
Namespace ACCTivateApp.ACCTivate.Tables
  Public Class tbINVRegisterDataRow
    Inherits TableRow

    ''' <summary>
    ''' Column list callers can pass as the Columns argument of the Open methods instead of "*". It
    ''' names every column built by NewTable except Note.
    ''' </summary>
    Public Const SmallColumns As String = "[PKIDINVRegister], [GUIDINVRegister], [RegNumber], [RegDate], [TransactionDate], [Source], [OpenedBy], [Description], [Amount], [PostedToINV], [PostedToINVBy], [DatePostedToINV], [PostedToGL], [PostedToGLBy], [DatePostedToGL], [PostedToAP], [PostedToAPBy], [DatePostedToAP], [GLTransactionBatch], [TransactionPeriod], [TransactionYear], [ParentRegNumber], [GUIDLandedCostPODetail], [VoidedDate], [VoidedBy], [GUIDOrder]"
    ''' <summary>
    ''' Used both as the DataTable name and as the table that SQLModifyGenerator and the converters
    ''' are told about, so tables built here and tables loaded from the database share one name.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbINVRegister"

    ''' <summary>
    ''' Builds the schema in memory with no database round trip, in the same column order as the
    ''' SELECT list, plus Note. The parameterless constructor uses it so that a standalone row has
    ''' every column its properties touch.
    ''' </summary>
    Public Shared Function NewTable() As Data.DataTable
      Dim Table As New Data.DataTable(TABLE_NAME)
      Table.Columns.Add("PKIDINVRegister", GetType(Int32))
      Table.Columns.Add("GUIDINVRegister", GetType(System.Guid))
      Table.Columns("GUIDINVRegister").DefaultValue = System.Guid.NewGuid()
      Table.Columns.Add("RegNumber", GetType(Int32))
			Table.Columns.Add("RegDate", GetType(DateTime))
			Table.Columns.Add("TransactionDate", GetType(DateTime))
      Table.Columns.Add("Source", GetType(String))
			Table.Columns.Add("OpenedBy", GetType(String))
      Table.Columns.Add("Description", GetType(String))
      Table.Columns.Add("Amount", GetType(Decimal))
      Table.Columns.Add("PostedToINV", GetType(Boolean))
      ' The three posted flags default to False, so their Boolean getters on a new row read a
      ' stored False rather than whatever an empty cell converts to.
      Table.Columns("PostedToINV").DefaultValue = False
      Table.Columns.Add("PostedToINVBy", GetType(String))
			Table.Columns.Add("DatePostedToINV", GetType(DateTime))
      Table.Columns.Add("PostedToGL", GetType(Boolean))
      Table.Columns("PostedToGL").DefaultValue = False
      Table.Columns.Add("PostedToGLBy", GetType(String))
			Table.Columns.Add("DatePostedToGL", GetType(DateTime))
      Table.Columns.Add("PostedToAP", GetType(Boolean))
      Table.Columns("PostedToAP").DefaultValue = False
      Table.Columns.Add("PostedToAPBy", GetType(String))
			Table.Columns.Add("DatePostedToAP", GetType(DateTime))
      ' A row loaded with SmallColumns has no Note column, so reading or setting Note on such a
      ' row makes the DataRow indexer throw.
      Table.Columns.Add("Note", GetType(String))
      Table.Columns.Add("GLTransactionBatch", GetType(Int32))
      Table.Columns.Add("TransactionPeriod", GetType(Int32))
      Table.Columns.Add("TransactionYear", GetType(Int32))
      Table.Columns.Add("ParentRegNumber", GetType(Int32))
      Table.Columns.Add("GUIDLandedCostPODetail", GetType(System.Guid))
			Table.Columns.Add("VoidedDate", GetType(DateTime))
      Table.Columns.Add("VoidedBy", GetType(String))
      Table.Columns.Add("GUIDOrder", GetType(System.Guid))
      Return Table
    End Function

    ''' <summary>
    ''' Takes its schema from the database instead of from NewTable, so column types and any extra
    ''' columns match the live table.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As Data.DataTable
      ' The condition 1 = 0 matches no row, so the query returns only column definitions and an
      ' empty table.
      Dim SQLCommand As String = "SELECT * FROM [tbINVRegister] WHERE 1 = 0"
      Return Session.Connections.ReturnDataTable(SQLCommand, TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Gives the object its own one-row table. The row is added at once, so it is attached and its
    ''' RowState is Added before any property is set.
    ''' </summary>
    Public Sub New()
      Dim Table As Data.DataTable = NewTable()
      m__Row = Table.NewRow
      Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The caller's table must already have every column the properties use. The new row is
    ''' appended to that table, so the caller's table grows by one row.
    ''' </summary>
    Public Sub New(ByVal Table As Data.DataTable)
      m__Row = Table.NewRow
      Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps an existing row as is, without adding it anywhere. Property setters write straight
    ''' into that row and its table.
    ''' </summary>
    Public Sub New(ByVal Row As Data.DataRow)
      m__Row = Row
    End Sub

    ''' <summary>
    ''' The WHERE text is the key column name joined to SQLIsEqualTo of the row's current
    ''' PKIDINVRegister value. AcceptChanges is passed through unchanged to SQLModifyGenerator.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
      Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[PKIDINVRegister]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDINVRegister")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared version for a bare DataRow that has no wrapper object. Its parameter is also named
    ''' m__Row and hides the inherited field inside this method.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As Data.DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
      Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[PKIDINVRegister]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDINVRegister")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Walks the rows in table order and appends each generated command to the caller's list, which
    ''' must already exist.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As Data.DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
      For Each m__Row As Data.DataRow In Table.Rows
        Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
        ' A row for which the generator returns Nothing adds no entry, so Statements can end up
        ' with fewer entries than Table has rows.
        If Statement IsNot Nothing Then
          Statements.Add(Statement)
        End If
      Next
    End Sub

    ''' <summary>
    ''' Each wrapper shares its DataRow with the table instead of holding a copy, so edits made
    ''' through the collection show up in Table. An empty table gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As Data.DataTable) As ObservableCollection(Of tbINVRegisterDataRow)
      Dim Out As New ObservableCollection(Of tbINVRegisterDataRow)
      For Each m__Row As Data.DataRow In Table.Rows
        Out.Add(New tbINVRegisterDataRow(m__Row))
      Next
      Return Out
    End Function

    Public Shared Function FromDataRow(ByVal Row As Data.DataRow) As tbINVRegisterDataRow
      ' Turns a missing row into Nothing, so OpenBy methods return Nothing when the lookup yields
      ' no DataRow.
      If Row Is Nothing Then Return Nothing
      Return New tbINVRegisterDataRow(Row)
    End Function

    ''' <summary>
    ''' Builds a fresh in-memory row through the parameterless constructor and sets only its key.
    ''' Nothing is read from the database here, so every other property stays at its column default.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal PKIDINVRegister As Int32)
      Me.New()
      Me.PKIDINVRegister = [PKIDINVRegister]
    End Sub

    ''' <summary>
    ''' Reads all columns ("*") and returns a wrapper, or Nothing when the lookup gives no row.
    ''' </summary>
    Public Shared Function OpenByPKIDINVRegister(ByVal Connections As Connections, ByVal PKIDINVRegister As Int32) As tbINVRegisterDataRow
      Return FromDataRow(OpenDataRowByPKIDINVRegister(Connections, "*", [PKIDINVRegister]))
    End Function

    ''' <summary>
    ''' Returns a single DataRow through ReturnDataRow. The table-returning twin below runs the same
    ''' query and hands back the whole result set.
    ''' </summary>
    Public Shared Function OpenDataRowByPKIDINVRegister(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVRegister As Int32) As Data.DataRow
      Return Connections.ReturnDataRow(GetOpenByPKIDINVRegisterQuery(Connections, Columns, [PKIDINVRegister]), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByPKIDINVRegister(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVRegister As Int32) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByPKIDINVRegisterQuery(Connections, Columns, [PKIDINVRegister]), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns goes into the SQL text verbatim. For example, Columns "*" and key 5 give "Select *
    ''' From [tbINVRegister] Where [PKIDINVRegister]" followed by whatever SQLIsEqualTo returns for
    ''' 5.
    ''' </summary>
    Public Shared Function GetOpenByPKIDINVRegisterQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVRegister As Int32) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [PKIDINVRegister]" & SQLIsEqualTo([PKIDINVRegister]) & ""
    End Function

    ''' <summary>
    ''' The GUID is taken as a string and placed in the query through SQLIsEqualTo, like the
    ''' PKIDINVRegister lookup.
    ''' </summary>
    Public Shared Function OpenByGUIDINVRegister(ByVal Connections As Connections, ByVal GUIDINVRegister As String) As tbINVRegisterDataRow
      Return FromDataRow(OpenDataRowByGUIDINVRegister(Connections, "*", [GUIDINVRegister]))
    End Function

    Public Shared Function OpenDataRowByGUIDINVRegister(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVRegister As String) As Data.DataRow
      Return Connections.ReturnDataRow(GetOpenByGUIDINVRegisterQuery(Connections, Columns, [GUIDINVRegister]), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDINVRegister(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVRegister As String) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDINVRegisterQuery(Connections, Columns, [GUIDINVRegister]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDINVRegisterQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVRegister As String) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [GUIDINVRegister]" & SQLIsEqualTo([GUIDINVRegister]) & ""
    End Function

    ''' <summary>
    ''' The date is typed Object, so any value that SQLIsEqualTo can render can be passed. The match
    ''' is an equality test on the stored DatePostedToINV.
    ''' </summary>
    Public Shared Function OpenDataTableByDatePostedToINV(ByVal Connections As Connections, ByVal Columns As String, ByVal DatePostedToINV As Object) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByDatePostedToINVQuery(Connections, Columns, [DatePostedToINV]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByDatePostedToINVQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal DatePostedToINV As Object) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [DatePostedToINV]" & SQLIsEqualTo([DatePostedToINV]) & ""
    End Function

    ''' <summary>
    ''' Returns every register row whose PostedToINV flag equals the given Boolean. The next lookup
    ''' does the same for PostedToGL.
    ''' </summary>
    Public Shared Function OpenDataTableByPostedToINV(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToINV As Boolean) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByPostedToINVQuery(Connections, Columns, [PostedToINV]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByPostedToINVQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToINV As Boolean) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [PostedToINV]" & SQLIsEqualTo([PostedToINV]) & ""
    End Function

    Public Shared Function OpenDataTableByRegDate(ByVal Connections As Connections, ByVal Columns As String, ByVal RegDate As Object) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByRegDateQuery(Connections, Columns, [RegDate]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByRegDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal RegDate As Object) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [RegDate]" & SQLIsEqualTo([RegDate]) & ""
    End Function

    ''' <summary>
    ''' RegNumber has single-row and table lookups like the primary key. Unlike the primary key
    ''' lookup, it takes an Object, so the caller's value reaches SQLIsEqualTo unconverted.
    ''' </summary>
    Public Shared Function OpenByRegNumber(ByVal Connections As Connections, ByVal RegNumber As Object) As tbINVRegisterDataRow
      Return FromDataRow(OpenDataRowByRegNumber(Connections, "*", [RegNumber]))
    End Function

    Public Shared Function OpenDataRowByRegNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal RegNumber As Object) As Data.DataRow
      Return Connections.ReturnDataRow(GetOpenByRegNumberQuery(Connections, Columns, [RegNumber]), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByRegNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal RegNumber As Object) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByRegNumberQuery(Connections, Columns, [RegNumber]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByRegNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal RegNumber As Object) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [RegNumber]" & SQLIsEqualTo([RegNumber]) & ""
    End Function

    Public Shared Function OpenDataTableByPostedToGL(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToGL As Boolean) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByPostedToGLQuery(Connections, Columns, [PostedToGL]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByPostedToGLQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToGL As Boolean) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [PostedToGL]" & SQLIsEqualTo([PostedToGL]) & ""
    End Function

    ''' <summary>
    ''' Table-only lookup. The rows come back as a DataTable, which can be wrapped with
    ''' CollectionFromTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As Data.DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, [GUIDOrder]), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
      Return "Select " & Columns & " From [tbINVRegister] Where [GUIDOrder]" & SQLIsEqualTo([GUIDOrder]) & ""
    End Function

    ''' <summary>
    ''' The stored value passes through NothingIfNull and is then converted to Int32 on return. If
    ''' that yields Nothing, VB converts it to 0.
    ''' </summary>
    Public Overridable Property PKIDINVRegister() As Int32
      Get
        Return NothingIfNull(m__Row("PKIDINVRegister"))
      End Get
      Set(ByVal Value As Int32)
        m__Row("PKIDINVRegister") = Value
      End Set
    End Property
    ''' <summary>
    ''' The column holds a System.Guid, but the property works in strings. ToAdodbGuid formats the
    ''' value on read, and ToAdoDotNetGuid parses it on write. Prefixing "" makes the getter return
    ''' a String even when the helper returns Nothing.
    ''' </summary>
    Public Overridable Property GUIDINVRegister() As String
      Get
        Return "" & ToAdodbGuid(m__Row("GUIDINVRegister"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDINVRegister") = ToAdoDotNetGuid(Value)
      End Set
    End Property
    ''' <summary>
    ''' Numeric columns exposed as Object go through NumericOrEmpty, which is given the table and
    ''' column names along with the value. The getter returns the stored value via NothingIfNull, so
    ''' callers must handle a non-numeric result.
    ''' </summary>
    Public Overridable Property RegNumber() As Object
      Get
        Return NothingIfNull(m__Row("RegNumber"))
      End Get
      Set(ByVal Value As Object)
        m__Row("RegNumber") = NumericOrEmpty(Value, TABLE_NAME, "RegNumber")
      End Set
    End Property
    ''' <summary>
    ''' Date columns follow the same pattern as the numeric ones, using DateOrEmpty with the table
    ''' and column names.
    ''' </summary>
    Public Overridable Property RegDate() As Object
      Get
        Return NothingIfNull(m__Row("RegDate"))
      End Get
      Set(ByVal Value As Object)
        m__Row("RegDate") = DateOrEmpty(Value, TABLE_NAME, "RegDate")
      End Set
    End Property
    Public Overridable Property TransactionDate() As Object
      Get
        Return NothingIfNull(m__Row("TransactionDate"))
      End Get
      Set(ByVal Value As Object)
        m__Row("TransactionDate") = DateOrEmpty(Value, TABLE_NAME, "TransactionDate")
      End Set
    End Property
    Public Overridable Property Source() As String
      Get
        ' Concatenating with "" makes a DBNull cell read as an empty string instead of raising an
        ' error.
        Return "" & m__Row("Source")
      End Get
      Set(ByVal Value As String)
        ' Left keeps at most one character, so setting "Receipt" stores "R".
        m__Row("Source") = Left(Value, 1)
      End Set
    End Property
    Public Overridable Property OpenedBy() As String
      Get
        Return "" & m__Row("OpenedBy")
      End Get
      Set(ByVal Value As String)
        ' Truncated to 8 characters, so "ABCDEFGHIJ" is stored as "ABCDEFGH". The same limit
        ' applies to PostedToINVBy, PostedToGLBy, PostedToAPBy and VoidedBy.
        m__Row("OpenedBy") = Left(Value, 8)
      End Set
    End Property
    Public Overridable Property Description() As String
      Get
        Return "" & m__Row("Description")
      End Get
      Set(ByVal Value As String)
        ' Keeps the first 50 characters and drops the rest without warning.
        m__Row("Description") = Left(Value, 50)
      End Set
    End Property
    Public Overridable Property Amount() As Object
      Get
        Return NothingIfNull(m__Row("Amount"))
      End Get
      Set(ByVal Value As Object)
        m__Row("Amount") = NumericOrEmpty(Value, TABLE_NAME, "Amount")
      End Set
    End Property
    Public Overridable Property PostedToINV() As Boolean
      Get
        ' NothingIfNull returns an Object that is converted implicitly to Boolean. If it yields
        ' Nothing, the result is False.
        Return NothingIfNull(m__Row("PostedToINV"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("PostedToINV") = Value
      End Set
    End Property
    Public Overridable Property PostedToINVBy() As String
      Get
        Return "" & m__Row("PostedToINVBy")
      End Get
      Set(ByVal Value As String)
        m__Row("PostedToINVBy") = Left(Value, 8)
      End Set
    End Property
    Public Overridable Property DatePostedToINV() As Object
      Get
        Return NothingIfNull(m__Row("DatePostedToINV"))
      End Get
      Set(ByVal Value As Object)
        m__Row("DatePostedToINV") = DateOrEmpty(Value, TABLE_NAME, "DatePostedToINV")
      End Set
    End Property
    Public Overridable Property PostedToGL() As Boolean
      Get
        Return NothingIfNull(m__Row("PostedToGL"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("PostedToGL") = Value
      End Set
    End Property
    Public Overridable Property PostedToGLBy() As String
      Get
        Return "" & m__Row("PostedToGLBy")
      End Get
      Set(ByVal Value As String)
        m__Row("PostedToGLBy") = Left(Value, 8)
      End Set
    End Property
    Public Overridable Property DatePostedToGL() As Object
      Get
        Return NothingIfNull(m__Row("DatePostedToGL"))
      End Get
      Set(ByVal Value As Object)
        m__Row("DatePostedToGL") = DateOrEmpty(Value, TABLE_NAME, "DatePostedToGL")
      End Set
    End Property
    Public Overridable Property PostedToAP() As Boolean
      Get
        Return NothingIfNull(m__Row("PostedToAP"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("PostedToAP") = Value
      End Set
    End Property
    Public Overridable Property PostedToAPBy() As String
      Get
        Return "" & m__Row("PostedToAPBy")
      End Get
      Set(ByVal Value As String)
        m__Row("PostedToAPBy") = Left(Value, 8)
      End Set
    End Property
    Public Overridable Property DatePostedToAP() As Object
      Get
        Return NothingIfNull(m__Row("DatePostedToAP"))
      End Get
      Set(ByVal Value As Object)
        m__Row("DatePostedToAP") = DateOrEmpty(Value, TABLE_NAME, "DatePostedToAP")
      End Set
    End Property
    Public Overridable Property Note() As String
      Get
        Return "" & m__Row("Note")
      End Get
      Set(ByVal Value As String)
        ' Note is the only string setter with no Left limit, so any length is put into the row as
        ' given.
        m__Row("Note") = Value
      End Set
    End Property
    ''' <summary>
    ''' GLTransactionBatch, TransactionPeriod, TransactionYear and ParentRegNumber all take Object
    ''' values and go through NumericOrEmpty, which receives the table and column name.
    ''' </summary>
    Public Overridable Property GLTransactionBatch() As Object
      Get
        Return NothingIfNull(m__Row("GLTransactionBatch"))
      End Get
      Set(ByVal Value As Object)
        m__Row("GLTransactionBatch") = NumericOrEmpty(Value, TABLE_NAME, "GLTransactionBatch")
      End Set
    End Property
    Public Overridable Property TransactionPeriod() As Object
      Get
        Return NothingIfNull(m__Row("TransactionPeriod"))
      End Get
      Set(ByVal Value As Object)
        m__Row("TransactionPeriod") = NumericOrEmpty(Value, TABLE_NAME, "TransactionPeriod")
      End Set
    End Property
    Public Overridable Property TransactionYear() As Object
      Get
        Return NothingIfNull(m__Row("TransactionYear"))
      End Get
      Set(ByVal Value As Object)
        m__Row("TransactionYear") = NumericOrEmpty(Value, TABLE_NAME, "TransactionYear")
      End Set
    End Property
    Public Overridable Property ParentRegNumber() As Object
      Get
        Return NothingIfNull(m__Row("ParentRegNumber"))
      End Get
      Set(ByVal Value As Object)
        m__Row("ParentRegNumber") = NumericOrEmpty(Value, TABLE_NAME, "ParentRegNumber")
      End Set
    End Property
    Public Overridable Property GUIDLandedCostPODetail() As String
      Get
        ' Uses the same string-to-GUID conversion as GUIDINVRegister, in both directions.
        Return "" & ToAdodbGuid(m__Row("GUIDLandedCostPODetail"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDLandedCostPODetail") = ToAdoDotNetGuid(Value)
      End Set
    End Property
    Public Overridable Property VoidedDate() As Object
      Get
        Return NothingIfNull(m__Row("VoidedDate"))
      End Get
      Set(ByVal Value As Object)
        ' VoidedDate goes through DateOrEmpty, just like the other date columns.
        m__Row("VoidedDate") = DateOrEmpty(Value, TABLE_NAME, "VoidedDate")
      End Set
    End Property
    Public Overridable Property VoidedBy() As String
      Get
        Return "" & m__Row("VoidedBy")
      End Get
      Set(ByVal Value As String)
        m__Row("VoidedBy") = Left(Value, 8)
      End Set
    End Property
    Public Overridable Property GUIDOrder() As String
      Get
        ' GUIDOrder is read and written as a string. Its lookup method takes the same string form
        ' and passes it to SQLIsEqualTo.
        Return "" & ToAdodbGuid(m__Row("GUIDOrder"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDOrder") = ToAdoDotNetGuid(Value)
      End Set
    End Property

  End Class
End Namespace
