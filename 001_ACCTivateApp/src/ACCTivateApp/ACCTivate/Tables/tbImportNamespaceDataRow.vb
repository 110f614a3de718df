' Wraps one row of the tbImportNamespace table so callers can read and set its columns as typed
' properties, and builds the SQL used to load and save such rows. A wrapper either owns a new row
' added to a table (its own from NewTable, or one the caller passes) or shares an existing
' DataRow, and every property reads and writes that row directly. Lookups build a SELECT with
' GetOpenByTemplateIDSubdocumentIDSourcePrefixQuery, run it through Connections and wrap the
' result with FromDataRow. Saves pass the row and a WHERE clause over TemplateID, SubdocumentID,
' Source and Prefix to SQLModifyGenerator.Generate, one command per row when a whole table is
' saved.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportNamespaceDataRow
Inherits TableRow

  ''' <summary>
  ''' Column list a caller can pass as the Columns argument of the Open methods instead of "*"; it
  ''' names the same five columns NewTable defines.
  ''' </summary>
  Public Const SmallColumns As String = "[TemplateID], [SubdocumentID], [Source], [Prefix], [URI]"
  Private Const TABLE_NAME As String = "tbImportNamespace"

  ''' <summary>
  ''' Builds the schema locally without a database round trip; every column gets a default, so a new
  ''' row starts with "" or 0 rather than DBNull.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim t = New DataTable(TABLE_NAME)
    t.Columns.Add("TemplateID", GetType(String))
    t.Columns("TemplateID").DefaultValue = ""
    t.Columns.Add("SubdocumentID", GetType(String))
    t.Columns("SubdocumentID").DefaultValue = ""
    t.Columns.Add("Source", GetType(Integer))
    t.Columns("Source").DefaultValue = 0
    t.Columns.Add("Prefix", GetType(String))
    t.Columns("Prefix").DefaultValue = ""
    t.Columns.Add("URI", GetType(String))
    t.Columns("URI").DefaultValue = ""
    Return t
  End Function

  ''' <summary>
  ''' Takes the schema from the database instead: WHERE 1 = 0 matches no row, so the result carries
  ''' the server's columns and no data.
  ''' </summary>
  Public Shared Function NewTable(ByVal Session As Session) As DataTable
    Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportNamespace] WHERE 1 = 0", TABLE_NAME, False)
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
    ' The match uses the four key columns with the row's current values; URI is not part of it.
    Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [Prefix]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Prefix")), AcceptChanges)
  End Function

  ''' <summary>
  ''' Shared form of GenerateUpdateStatement for a bare DataRow; here m__Row is the parameter, not
  ''' an instance field.
  ''' </summary>
  Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [Prefix]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Prefix")), AcceptChanges)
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
  Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbImportNamespaceDataRow)
    Dim Collection = New ObjectModel.ObservableCollection(Of tbImportNamespaceDataRow)

    For Each Row As DataRow In Table.Rows
      Collection.Add(New tbImportNamespaceDataRow(Row))
    Next

    Return Collection
  End Function

  ''' <summary>
  ''' Passes Nothing through, so an Open call whose lookup yields no row returns Nothing rather than
  ''' a wrapper.
  ''' </summary>
  Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportNamespaceDataRow
    If Row Is Nothing Then
      Return Nothing
    End If

    Return New tbImportNamespaceDataRow(Row)
  End Function

  ''' <summary>
  ''' Starts from a fresh row in a private table and fills the key columns through the property
  ''' setters, so their length limits apply; URI keeps its default "".
  ''' </summary>
  Public Sub New(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Prefix As String)
    Me.New()

    Me.TemplateID = TemplateID
    Me.SubdocumentID = SubdocumentID
    Me.Source = Source
    Me.Prefix = Prefix
  End Sub

  Public Shared Function OpenByTemplateIDSubdocumentIDSourcePrefix(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Prefix As String) As tbImportNamespaceDataRow
    ' Asks for every column with "*" and the full four-part key.
    Return FromDataRow(OpenDataRowByTemplateIDSubdocumentIDSourcePrefix(Connections, "*", TemplateID, SubdocumentID, Source, Prefix))
  End Function

  Public Shared Function OpenDataRowByTemplateIDSubdocumentIDSourcePrefix(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Prefix As String) As DataRow
    Return Connections.ReturnDataRow(GetOpenByTemplateIDSubdocumentIDSourcePrefixQuery(Connections, Columns, TemplateID, SubdocumentID, Source, Prefix), TABLE_NAME)
  End Function

  ''' <summary>
  ''' Same query as the DataRow form, but returns all matching rows as a table.
  ''' </summary>
  Public Shared Function OpenDataTableByTemplateIDSubdocumentIDSourcePrefix(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Prefix As String) As DataTable
    Return Connections.ReturnDataTable(GetOpenByTemplateIDSubdocumentIDSourcePrefixQuery(Connections, Columns, TemplateID, SubdocumentID, Source, Prefix), TABLE_NAME, False)
  End Function

  Public Shared Function GetOpenByTemplateIDSubdocumentIDSourcePrefixQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Prefix As String) As String
    ' Columns goes into the text as given, e.g. SmallColumns yields "Select [TemplateID],
    ' [SubdocumentID], [Source], [Prefix], [URI] From [tbImportNamespace] Where [TemplateID]"
    ' followed by each SQLIsEqualTo comparison joined with And.
    Return "Select " + Columns + " From [tbImportNamespace] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SubdocumentID]" + SQLIsEqualTo(SubdocumentID) + " And [Source]" + SQLIsEqualTo(Source) + " And [Prefix]" + SQLIsEqualTo(Prefix) + ""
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

  Public Overridable Property Prefix() As String
    Get
      Return "" & m__Row("Prefix")
    End Get
    Set(ByVal Value As String)
      m__Row("Prefix") = Left(Value, 15)
    End Set
  End Property

  Public Overridable Property URI() As String
    Get
      Return "" & m__Row("URI")
    End Get
    Set(ByVal Value As String)
      ' URI takes up to 100 characters, unlike the 15 allowed for each string key column.
      m__Row("URI") = Left(Value, 100)
    End Set
  End Property

End Class
End Namespace
