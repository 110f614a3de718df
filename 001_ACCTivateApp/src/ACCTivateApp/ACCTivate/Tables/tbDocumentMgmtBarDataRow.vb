' Wraps one DataRow of the tbDocumentMgmtBar table behind typed properties, with static helpers
' that build an empty table, load rows by GUID and turn rows into update commands. Each
' constructor either creates a new row in a new or given table or wraps an existing row in m__Row,
' which every property reads and writes directly. Loading goes from OpenByGUIDDocumentMgmtBar
' through OpenDataRowByGUIDDocumentMgmtBar, which runs the text built by
' GetOpenByGUIDDocumentMgmtBarQuery, and then to FromDataRow. Saving passes the row and a key
' condition on GUIDDocumentMgmtBar to SQLModifyGenerator.Generate, for one row or for each row of
' a table.
Imports System.Data
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbDocumentMgmtBarDataRow
  Inherits ACCTivate.TableRow
  '''<summary>
  '''Required columns to select to pass this to a control on a form or to a function that does not need all the columns.
  '''</summary>
  Public Const SmallColumns As String = "[GUIDDocumentMgmtBar], [DocType], [Description], [Custom], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate]"
  ''' <summary>
  ''' Names the in-memory DataTable and is passed to the SQL generator and to DateOrEmpty.
  ''' </summary>
  Private Const TABLE_NAME As String = "tbDocumentMgmtBar"
  ''' <summary>
  ''' Builds the schema in memory without touching the database. The text columns default to "" and
  ''' Custom defaults to False, so a new row already has values for them, while the audit columns
  ''' start as DBNull. Definition is in this schema but not in SmallColumns.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim Table As New DataTable(TABLE_NAME)
    Table.Columns.Add("GUIDDocumentMgmtBar", GetType(System.Guid))
    Table.Columns("GUIDDocumentMgmtBar").DefaultValue = System.Guid.Empty
    Table.Columns.Add("DocType", GetType(String))
    Table.Columns("DocType").DefaultValue = ""
    Table.Columns.Add("Description", GetType(String))
    Table.Columns("Description").DefaultValue = ""
    Table.Columns.Add("Definition", GetType(String))
    Table.Columns("Definition").DefaultValue = ""
    Table.Columns.Add("Custom", GetType(Boolean))
    Table.Columns("Custom").DefaultValue = False
    Table.Columns.Add("CreatedBy", GetType(String))
    Table.Columns.Add("CreatedDate", GetType(Date))
    Table.Columns.Add("UpdatedBy", GetType(String))
    Table.Columns.Add("UpdatedDate", GetType(Date))
    Return Table
  End Function
	''' <summary>
	''' Reads the schema from the server instead: WHERE 1 = 0 matches nothing, so the table has the
	''' server's columns and zero rows.
	''' </summary>
	Public Shared Function NewTable(Session As Session) As DataTable
		Return Session.Connections.ReturnDataTable("SELECT * FROM [tbDocumentMgmtBar] WHERE 1 = 0", TABLE_NAME, False)
	End Function

	''' <summary>
	''' Adds the new row to its own new table at once, so the row is attached with RowState Added
	''' rather than left detached.
	''' </summary>
	Public Sub New()
    Dim Table As DataTable = NewTable()
    m__Row = Table.NewRow
    Table.Rows.Add(m__Row)
  End Sub
  ''' <summary>
  ''' Adds the row to the caller's table, so several instances can share one table that
  ''' GenerateUpdateStatementsForTable later walks.
  ''' </summary>
  Public Sub New(Table As DataTable)
    m__Row = Table.NewRow
    Table.Rows.Add(m__Row)
  End Sub
  ''' <summary>
  ''' Wraps the given row itself, so every property set changes the caller's row.
  ''' </summary>
  Public Sub New(Row As DataRow)
    m__Row = Row
  End Sub
	''' <summary>
	''' Builds the key condition from the row's current GUIDDocumentMgmtBar value, so that column
	''' must hold the target key before this is called.
	''' </summary>
	Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDDocumentMgmtBar]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDDocumentMgmtBar")), AcceptChanges)
	End Function
	Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDDocumentMgmtBar]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDDocumentMgmtBar")), AcceptChanges)
	End Function
	''' <summary>
	''' Skips any command that comes back as Nothing, so Statements can gain fewer entries than the
	''' table has rows.
	''' </summary>
	Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
		Dim MyRow As DataRow
		For Each MyRow In Table.Rows
			Dim Statement As SqlClient.SqlCommand = tbDocumentMgmtBarDataRow.GenerateUpdateStatementForRow(MyRow, AcceptChanges)
			If Not Statement Is Nothing Then
				Statements.Add(Statement)
			End If
		Next
	End Sub

	''' <summary>
	''' Each element wraps the table's own row, so edits made through the collection land in the
	''' table.
	''' </summary>
	Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbDocumentMgmtBarDataRow)
		Dim Collection As New ObjectModel.ObservableCollection(Of tbDocumentMgmtBarDataRow)
		Dim Row As DataRow
		For Each Row In Table.Rows
			Collection.Add(New tbDocumentMgmtBarDataRow(Row))
		Next
		Return Collection
	End Function
	''' <summary>
	''' Passes Nothing through, so a lookup that finds no row yields Nothing instead of a wrapper.
	''' </summary>
	Public Shared Function FromDataRow(Row As DataRow) As tbDocumentMgmtBarDataRow
		If Row Is Nothing Then Return Nothing
		Return New tbDocumentMgmtBarDataRow(Row)
	End Function
	''' <summary>
	''' Creates a new in-memory row with the given key and reads nothing from the database, since
	''' Connections goes unused.
	''' </summary>
	Public Sub New(Connections As Connections, GUIDDocumentMgmtBar As System.String)
    Me.New
    Me.GUIDDocumentMgmtBar = GUIDDocumentMgmtBar
  End Sub
	''' <summary>
	''' Selects every column. The result is Nothing when ReturnDataRow returns no row.
	''' </summary>
	Public Shared Function OpenByGUIDDocumentMgmtBar(Connections As Connections,GUIDDocumentMgmtBar As System.String) As tbDocumentMgmtBarDataRow
		Return FromDataRow(OpenDataRowByGUIDDocumentMgmtBar(Connections, "*", GUIDDocumentMgmtBar))
	End Function
  Public Shared Function OpenDataRowByGUIDDocumentMgmtBar(Connections As Connections,Columns As String,GUIDDocumentMgmtBar As System.String) As DataRow
		Return Connections.ReturnDataRow(GetOpenByGUIDDocumentMgmtBarQuery(Connections, Columns, GUIDDocumentMgmtBar), TABLE_NAME)
	End Function
  Public Shared Function OpenDataTableByGUIDDocumentMgmtBar(Connections As Connections,Columns As String,GUIDDocumentMgmtBar As System.String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDDocumentMgmtBarQuery(Connections, Columns, GUIDDocumentMgmtBar), TABLE_NAME, False)
  End Function
  ''' <summary>
  ''' Puts Columns into the SELECT list exactly as given, for example "*" or SmallColumns. The key
  ''' comparison text comes from SQLIsEqualTo, and Connections goes unused.
  ''' </summary>
  Public Shared Function GetOpenByGUIDDocumentMgmtBarQuery(Connections As Connections,Columns As String,GUIDDocumentMgmtBar As System.String) As String
		Return "Select " & Columns & " From [tbDocumentMgmtBar] Where [GUIDDocumentMgmtBar]" & SQLIsEqualTo(GUIDDocumentMgmtBar) & ""
  End Function

  ''' <summary>
  ''' Stored as a System.Guid but exposed as a string, converted by Common.ToAdodbGuid on read and
  ''' Common.ToAdoDotNetGuid on write. The leading "" turns a Nothing result into "".
  ''' </summary>
  Public Overridable Property GUIDDocumentMgmtBar() As System.String
    Get
      Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDDocumentMgmtBar"))
    End Get
    Set(Value As System.String)
			m__Row.Item("GUIDDocumentMgmtBar") = Common.ToAdoDotNetGuid(Value)
    End Set
  End Property
	''' <summary>
	''' The setter keeps at most the first 3 characters, so "ABCDE" is stored as "ABC". The getter
	''' returns "" for a null column.
	''' </summary>
	Public Overridable Property DocType() As System.String
		Get
			Return "" & m__Row.Item("DocType")
		End Get
		Set(Value As System.String)
			m__Row.Item("DocType") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
	End Property
	''' <summary>
	''' Truncates to 50 characters, so a 60-character text loses its last 10.
	''' </summary>
	Public Overridable Property Description() As System.String
		Get
			Return "" & m__Row.Item("Description")
		End Get
		Set(Value As System.String)
			m__Row.Item("Description") = Microsoft.VisualBasic.Left(Value, 50)
		End Set
	End Property
	''' <summary>
	''' Unlike the other text columns, Definition is stored without truncation.
	''' </summary>
	Public Overridable Property Definition() As System.String
		Get
			Return "" & m__Row.Item("Definition")
		End Get
		Set(Value As System.String)
			m__Row.Item("Definition") = Value
		End Set
	End Property
	''' <summary>
	''' The column defaults to False in NewTable, but a row read from the server can hold DBNull, so
	''' the getter passes it through Common.NothingIfNull.
	''' </summary>
	Public Overridable Property Custom() As System.Boolean
    Get
      Return Common.NothingIfNull(m__Row.Item("Custom"))
    End Get
    Set(Value As System.Boolean)
      m__Row.Item("Custom") = Value
    End Set
  End Property
	''' <summary>
	''' Truncates to 3 characters, the same as UpdatedBy.
	''' </summary>
	Public Overridable Property CreatedBy() As System.String
		Get
			Return "" & m__Row.Item("CreatedBy")
		End Get
		Set(Value As System.String)
			m__Row.Item("CreatedBy") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
	End Property
	''' <summary>
	''' Typed as Object so the getter can return whatever Common.NothingIfNull gives for DBNull
	''' instead of a Date. The setter converts the value through DateOrEmpty, using the table and
	''' column names.
	''' </summary>
	Public Overridable Property CreatedDate() As Object
		Get
			Return Common.NothingIfNull(m__Row.Item("CreatedDate"))
		End Get
		Set(Value As Object)
			m__Row.Item("CreatedDate") = DateOrEmpty(Value, TABLE_NAME, "CreatedDate")
		End Set
	End Property
	''' <summary>
	''' Truncates to 3 characters, like CreatedBy.
	''' </summary>
	Public Overridable Property UpdatedBy() As System.String
		Get
			Return "" & m__Row.Item("UpdatedBy")
		End Get
		Set(Value As System.String)
			m__Row.Item("UpdatedBy") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
	End Property
	''' <summary>
	''' Follows the same rules as CreatedDate: Object on read via Common.NothingIfNull, and
	''' DateOrEmpty on write.
	''' </summary>
	Public Overridable Property UpdatedDate() As Object
		Get
			Return Common.NothingIfNull(m__Row.Item("UpdatedDate"))
		End Get
		Set(Value As Object)
			m__Row.Item("UpdatedDate") = DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")
		End Set
	End Property


End Class
End Namespace
