' Wraps one row of the tbImportTable table so callers can read and set its columns as typed
' properties, and builds the SQL used to load and save such rows. A wrapper either owns a new row
' added to a table (its own from NewTable, or one the caller passes) or shares an existing
' DataRow, and every property reads and writes that row directly. Lookups build a SELECT with
' GetOpenByTemplateIDSubdocumentIDSourceTableNameQuery, run it through Connections and wrap the
' result with FromDataRow. Saves pass the row and a WHERE clause over TemplateID, SubdocumentID,
' Source and TableName to SQLModifyGenerator.Generate, one command per row when a whole table is
' saved.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportTableDataRow
Inherits TableRow

  ''' <summary>
  ''' Column list a caller can pass as the Columns argument of the Open methods instead of "*"; it
  ''' names all six columns NewTable defines.
  ''' </summary>
  Public Const SmallColumns As String = "[TemplateID], [SubdocumentID], [Source], [TableName], [XPath], [Description]"
  Private Const TABLE_NAME As String = "tbImportTable"

  ''' <summary>
  ''' Builds the schema locally without a database round trip; the key columns and XPath get
  ''' defaults of "" or 0.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim t = New DataTable(TABLE_NAME)
    t.Columns.Add("TemplateID", GetType(String))
    t.Columns("TemplateID").DefaultValue = ""
    t.Columns.Add("SubdocumentID", GetType(String))
    t.Columns("SubdocumentID").DefaultValue = ""
    t.Columns.Add("Source", GetType(Integer))
    t.Columns("Source").DefaultValue = 0
    t.Columns.Add("TableName", GetType(String))
    t.Columns("TableName").DefaultValue = ""
    t.Columns.Add("XPath", GetType(String))
    t.Columns("XPath").DefaultValue = ""
    ' Description gets no default, so a new row holds DBNull here until it is set; the getter
    ' still returns "".
    t.Columns.Add("Description", GetType(String))
    Return t
  End Function

  ''' <summary>
  ''' Takes the schema from the database instead: WHERE 1 = 0 matches no row, so the result carries
  ''' the server's columns and no data.
  ''' </summary>
  Public Shared Function NewTable(ByVal Session As Session) As DataTable
    Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportTable] WHERE 1 = 0", TABLE_NAME, False)
  End Function

  ''' <summary>
  ''' Adding the row to its own table puts it in the Added state; a row only created by NewRow would
  ''' stay detached from any table.
  ''' </summary>
  Public Sub New()
    Dim t = NewTable()

    m__Row = t.NewRow

    t.Rows.Add(m__Row)
  End Sub

  ''' <summary>
  ''' The new row joins the caller's table, so several wrappers can fill one table that is then
  ''' saved with GenerateUpdateStatementsForTable.
  ''' </summary>
  Public Sub New(ByVal Table As DataTable)
    m__Row = Table.NewRow

    Table.Rows.Add(m__Row)
  End Sub

  ''' <summary>
  ''' Keeps the reference only, so property sets change the caller's row and the table it belongs
  ''' to.
  ''' </summary>
  Public Sub New(ByVal Row As DataRow)
    m__Row = Row
  End Sub

  Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
    ' The match uses the four key columns with the row's current values; XPath and Description are
    ' not part of it.
    Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [TableName]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TableName")), AcceptChanges)
  End Function

  ''' <summary>
  ''' Shared form of GenerateUpdateStatement for a bare DataRow; here m__Row is the parameter, not
  ''' an instance field.
  ''' </summary>
  Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [TableName]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TableName")), AcceptChanges)
  End Function

  ''' <summary>
  ''' Commands are appended to the caller's list in row order; a row for which Generate returns
  ''' Nothing adds nothing, and an empty table leaves the list as it was.
  ''' </summary>
  Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
    Dim Command = CType(Nothing, System.Data.SqlClient.SqlCommand)

    For Each Row As DataRow In Table.Rows
      Command = GenerateUpdateStatementForRow(Row, AcceptChanges)

      If Command IsNot Nothing Then
        Statements.Add(Command)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Each item shares its DataRow with Table, so edits made through the collection show up in the
  ''' table.
  ''' </summary>
  Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbImportTableDataRow)
    Dim Collection = New ObjectModel.ObservableCollection(Of tbImportTableDataRow)

    For Each Row As DataRow In Table.Rows
      Collection.Add(New tbImportTableDataRow(Row))
    Next

    Return Collection
  End Function

  ''' <summary>
  ''' Passes Nothing through, so an Open call whose lookup yields no row returns Nothing rather than
  ''' a wrapper.
  ''' </summary>
  Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportTableDataRow
    If Row Is Nothing Then
      Return Nothing
    End If

    Return New tbImportTableDataRow(Row)
  End Function

  ''' <summary>
  ''' Starts from a fresh row in a private table and fills the key columns through the property
  ''' setters, so their length limits apply; XPath keeps "" and Description stays DBNull.
  ''' </summary>
  Public Sub New(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal TableName As String)
    Me.New()

    Me.TemplateID = TemplateID
    Me.SubdocumentID = SubdocumentID
    Me.Source = Source
    Me.TableName = TableName
  End Sub

  Public Shared Function OpenByTemplateIDSubdocumentIDSourceTableName(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal TableName As String) As tbImportTableDataRow
    ' Asks for every column with "*" and the full four-part key.
    Return FromDataRow(OpenDataRowByTemplateIDSubdocumentIDSourceTableName(Connections, "*", TemplateID, SubdocumentID, Source, TableName))
  End Function

  Public Shared Function OpenDataRowByTemplateIDSubdocumentIDSourceTableName(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal TableName As String) As DataRow
    Return Connections.ReturnDataRow(GetOpenByTemplateIDSubdocumentIDSourceTableNameQuery(Connections, Columns, TemplateID, SubdocumentID, Source, TableName), TABLE_NAME)
  End Function

  ''' <summary>
  ''' Same query as the DataRow form, but returns all matching rows as a table.
  ''' </summary>
  Public Shared Function OpenDataTableByTemplateIDSubdocumentIDSourceTableName(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal TableName As String) As DataTable
    Return Connections.ReturnDataTable(GetOpenByTemplateIDSubdocumentIDSourceTableNameQuery(Connections, Columns, TemplateID, SubdocumentID, Source, TableName), TABLE_NAME, False)
  End Function

  Public Shared Function GetOpenByTemplateIDSubdocumentIDSourceTableNameQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal TableName As String) As String
    ' Columns goes into the text as given, e.g. "*" yields "Select * From [tbImportTable] Where
    ' [TemplateID]" followed by each SQLIsEqualTo comparison joined with And.
    Return "Select " + Columns + " From [tbImportTable] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SubdocumentID]" + SQLIsEqualTo(SubdocumentID) + " And [Source]" + SQLIsEqualTo(Source) + " And [TableName]" + SQLIsEqualTo(TableName) + ""
  End Function

  Public Overridable Property TemplateID() As String
    Get
      ' Concatenating with "" always yields a String, and a DBNull column comes back as an empty
      ' string.
      Return "" & m__Row("TemplateID")
    End Get
    Set(ByVal Value As String)
      ' Left keeps at most the first 15 characters, so a 20-character ID is stored as its first
      ' 15.
      m__Row("TemplateID") = Left(Value, 15)
    End Set
  End Property

  Public Overridable Property SubdocumentID() As String
    Get
      Return "" & m__Row("SubdocumentID")
    End Get
    Set(ByVal Value As String)
      m__Row("SubdocumentID") = Left(Value, 15)
    End Set
  End Property

  Public Overridable Property Source() As Integer
    Get
      Return Common.NothingIfNull(m__Row("Source"))
    End Get
    Set(ByVal Value As Integer)
      m__Row("Source") = Value
    End Set
  End Property

  Public Overridable Property TableName() As String
    Get
      Return "" & m__Row("TableName")
    End Get
    Set(ByVal Value As String)
      ' TableName is cut to 50 characters, a wider limit than the other string key columns.
      m__Row("TableName") = Left(Value, 50)
    End Set
  End Property

  Public Overridable Property XPath() As String
    Get
      Return "" & m__Row("XPath")
    End Get
    Set(ByVal Value As String)
      ' XPath is the longest column here, cut at 1024 characters.
      m__Row("XPath") = Left(Value, 1024)
    End Set
  End Property

  Public Overridable Property Description() As String
    Get
      Return "" & m__Row("Description")
    End Get
    Set(ByVal Value As String)
      ' Cut to 50 characters; the getter turns the DBNull a new row starts with into "".
      m__Row("Description") = Left(Value, 50)
    End Set
  End Property

End Class
End Namespace
