' Wraps one row of the tbUserOption table, a string value stored under a GUIDAccess and Option
' pair, and builds the SQL used to load and save such rows. A wrapper either owns a new row added
' to a table or shares an existing DataRow, and every property reads and writes that row directly.
' GUIDAccess is typed Guid in the row but exposed as a String, converted through Common helpers on
' each get and set. Lookups and saves both match on GUIDAccess and Option, so Value is the only
' column neither uses.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbUserOptionDataRow
Inherits TableRow

  ''' <summary>
  ''' Column list for the Open methods; unlike "*" it leaves out the Value column.
  ''' </summary>
  Public Const SmallColumns As String = "[GUIDAccess], [Option]"
  Private Const TABLE_NAME As String = "tbUserOption"

  ''' <summary>
  ''' Builds the schema locally; GUIDAccess defaults to Guid.Empty and Option to "", while Value has
  ''' no default and starts as DBNull.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim t = New DataTable(TABLE_NAME)
    t.Columns.Add("GUIDAccess", GetType(Guid))
    t.Columns("GUIDAccess").DefaultValue = Guid.Empty
    t.Columns.Add("Option", GetType(String))
    t.Columns("Option").DefaultValue = ""
    t.Columns.Add("Value", GetType(String))
    Return t
  End Function

  ''' <summary>
  ''' Takes the schema from the database instead: WHERE 1 = 0 matches no row, so the result carries
  ''' the server's columns and no data.
  ''' </summary>
  Public Shared Function NewTable(ByVal Session As Session) As DataTable
    Return Session.Connections.ReturnDataTable("SELECT * FROM [tbUserOption] WHERE 1 = 0", TABLE_NAME, False)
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
    ' The match uses GUIDAccess and Option with the row's current values.
    Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDAccess]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDAccess")) + " AND [Option]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Option")), AcceptChanges)
  End Function

  ''' <summary>
  ''' Shared form of GenerateUpdateStatement for a bare DataRow; here m__Row is the parameter, not
  ''' an instance field.
  ''' </summary>
  Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDAccess]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDAccess")) + " AND [Option]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Option")), AcceptChanges)
  End Function

  ''' <summary>
  ''' Commands are appended to the caller's list in row order; a row for which Generate returns
  ''' Nothing adds nothing.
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
  Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbUserOptionDataRow)
    Dim Collection = New ObjectModel.ObservableCollection(Of tbUserOptionDataRow)

    For Each Row As DataRow In Table.Rows
      Collection.Add(New tbUserOptionDataRow(Row))
    Next

    Return Collection
  End Function

  ''' <summary>
  ''' Passes Nothing through, so an Open call whose lookup yields no row returns Nothing rather than
  ''' a wrapper.
  ''' </summary>
  Public Shared Function FromDataRow(ByVal Row As DataRow) As tbUserOptionDataRow
    If Row Is Nothing Then
      Return Nothing
    End If

    Return New tbUserOptionDataRow(Row)
  End Function

  ''' <summary>
  ''' Takes GUIDAccess as a String, which the property setter turns into the Guid the column holds;
  ''' Value stays DBNull.
  ''' </summary>
  Public Sub New(ByVal Connections As Connections, ByVal GUIDAccess As String, ByVal [Option] As String)
    Me.New()

    Me.GUIDAccess = GUIDAccess
    Me.[Option] = [Option]
  End Sub

  Public Shared Function OpenByGUIDAccessOption(ByVal Connections As Connections, ByVal GUIDAccess As String, ByVal [Option] As String) As tbUserOptionDataRow
    Return FromDataRow(OpenDataRowByGUIDAccessOption(Connections, "*", GUIDAccess, [Option]))
  End Function

  Public Shared Function OpenDataRowByGUIDAccessOption(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAccess As String, ByVal [Option] As String) As DataRow
    Return Connections.ReturnDataRow(GetOpenByGUIDAccessOptionQuery(Connections, Columns, GUIDAccess, [Option]), TABLE_NAME)
  End Function

  Public Shared Function OpenDataTableByGUIDAccessOption(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAccess As String, ByVal [Option] As String) As DataTable
    Return Connections.ReturnDataTable(GetOpenByGUIDAccessOptionQuery(Connections, Columns, GUIDAccess, [Option]), TABLE_NAME, False)
  End Function

  ''' <summary>
  ''' Option is bracketed because it is a Visual Basic keyword; Columns goes into the text as given.
  ''' </summary>
  Public Shared Function GetOpenByGUIDAccessOptionQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAccess As String, ByVal [Option] As String) As String
    Return "Select " + Columns + " From [tbUserOption] Where [GUIDAccess]" + SQLIsEqualTo(GUIDAccess) + " And [Option]" + SQLIsEqualTo([Option]) + ""
  End Function

  Public Overridable Property GUIDAccess() As String
    Get
      ' The stored Guid passes through Common.ToAdodbGuid and is concatenated with "" to give a
      ' String.
      Return "" & Common.ToAdodbGuid(m__Row("GUIDAccess"))
    End Get
    Set(ByVal Value As String)
      ' Common.ToAdoDotNetGuid turns the string back into the column's Guid value.
      m__Row("GUIDAccess") = Common.ToAdoDotNetGuid(Value)
    End Set
  End Property

  Public Overridable Property [Option]() As String
    Get
      Return "" & m__Row("Option")
    End Get
    Set(ByVal Value As String)
      ' Option is cut to 100 characters by Left.
      m__Row("Option") = Left(Value, 100)
    End Set
  End Property

  Public Overridable Property Value() As String
    Get
      Return "" & m__Row("Value")
    End Get
    Set(ByVal Value As String)
      ' Value is stored as given, with no length limit.
      m__Row("Value") = Value
    End Set
  End Property

End Class
End Namespace
