' Wraps one DataRow of the tbPicklist table behind typed properties, with static helpers to build
' an empty table, open a row by GUIDPicklist and produce update commands. All properties read and
' write the shared m__Row field, which the constructors set either to a new row added to a table
' or to a row passed in. Reads go from OpenByGUIDPicklist through OpenDataRowByGUIDPicklist and
' the query text from GetOpenByGUIDPicklistQuery to FromDataRow. Writes pass the row and a
' GUIDPicklist key condition to SQLModifyGenerator.Generate, either singly or for each row of a
' table. Text setters truncate to fixed widths, while dates and numbers go through DateOrEmpty and
' NumericOrEmpty.
Imports System.Data
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbPicklistDataRow
  Inherits ACCTivate.TableRow
  '''<summary>
  '''Required columns to select to pass this to a control on a form or to a function that does not need all the columns.
  '''</summary>
  Public Const SmallColumns As String = "[GUIDPicklist], [PicklistID], [Description], [GUIDWarehouse], [PicklistStatus], [Length], [LengthUnit], [Weight], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate], [BeingPickedBy], [BeingPickedDate], [PickStartDate], [PickedBy], [PickedDate], [Printed]"
  ''' <summary>
  ''' Used as the DataTable name and passed to the SQL generator, DateOrEmpty and NumericOrEmpty.
  ''' </summary>
  Private Const TABLE_NAME As String = "tbPicklist"
  ''' <summary>
  ''' Builds the schema locally. Only the two GUID columns (defaulting to Guid.Empty) and Printed
  ''' (defaulting to False) have defaults, so every other column of a new row starts as DBNull.
  ''' Length and Weight are Decimal.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim Table As New DataTable(TABLE_NAME)
    Table.Columns.Add("GUIDPicklist", GetType(System.Guid))
    Table.Columns("GUIDPicklist").DefaultValue = System.Guid.Empty
		Table.Columns.Add("PicklistID", GetType(String))
		Table.Columns.Add("Description", GetType(String))
    Table.Columns.Add("GUIDWarehouse", GetType(System.Guid))
    Table.Columns("GUIDWarehouse").DefaultValue = System.Guid.Empty
		Table.Columns.Add("PicklistStatus", GetType(String))
		Table.Columns.Add("Length", GetType(Decimal))
		Table.Columns.Add("LengthUnit", GetType(String))
		Table.Columns.Add("Weight", GetType(Decimal))
		Table.Columns.Add("CreatedBy", GetType(String))
    Table.Columns.Add("CreatedDate", GetType(Date))
		Table.Columns.Add("UpdatedBy", GetType(String))
    Table.Columns.Add("UpdatedDate", GetType(Date))
    Table.Columns.Add("BeingPickedBy", GetType(String))
    Table.Columns.Add("BeingPickedDate", GetType(Date))
    Table.Columns.Add("PickStartDate", GetType(Date))
    Table.Columns.Add("PickedBy", GetType(String))
    Table.Columns.Add("PickedDate", GetType(Date))
    Table.Columns.Add("Printed", GetType(Boolean))
    Table.Columns("Printed").DefaultValue = False
    Return Table
  End Function
	''' <summary>
	''' Gets the server's column layout with zero rows, because WHERE 1 = 0 matches nothing.
	''' </summary>
	Public Shared Function NewTable(Session As Session) As DataTable
		Return Session.Connections.ReturnDataTable("SELECT * FROM [tbPicklist] WHERE 1 = 0", TABLE_NAME, False)
	End Function

	''' <summary>
	''' Adds the new row to a new table right away, so it is attached with RowState Added.
	''' </summary>
	Public Sub New()
    Dim Table As DataTable = NewTable()
    m__Row = Table.NewRow
    Table.Rows.Add(m__Row)
  End Sub
  ''' <summary>
  ''' Adds the row to the caller's table, so several instances can share one table for
  ''' GenerateUpdateStatementsForTable.
  ''' </summary>
  Public Sub New(Table As DataTable)
    m__Row = Table.NewRow
    Table.Rows.Add(m__Row)
  End Sub
  ''' <summary>
  ''' Wraps the given row itself, so property sets change that row and its table.
  ''' </summary>
  Public Sub New(Row As DataRow)
    m__Row = Row
  End Sub
	''' <summary>
	''' Builds the key condition from the row's current GUIDPicklist value, so that column must be
	''' set before this is called.
	''' </summary>
	Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPicklist]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklist")), AcceptChanges)
	End Function
	Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPicklist]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklist")), AcceptChanges)
	End Function
	''' <summary>
	''' Rows whose command comes back as Nothing add nothing, so Statements can end up shorter than
	''' Table.Rows.
	''' </summary>
	Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
		Dim MyRow As DataRow
		For Each MyRow In Table.Rows
			Dim Statement As SqlClient.SqlCommand = tbPicklistDataRow.GenerateUpdateStatementForRow(MyRow, AcceptChanges)
			If Not Statement Is Nothing Then
				Statements.Add(Statement)
			End If
		Next
	End Sub

	''' <summary>
	''' Each wrapper refers to the table's own row, so changes made through the collection are made
	''' in the table.
	''' </summary>
	Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbPicklistDataRow)
		Dim Collection As New ObjectModel.ObservableCollection(Of tbPicklistDataRow)
		Dim Row As DataRow
		For Each Row In Table.Rows
			Collection.Add(New tbPicklistDataRow(Row))
		Next
		Return Collection
	End Function
	''' <summary>
	''' Returns Nothing for a missing row, which lets OpenByGUIDPicklist report "not found" as
	''' Nothing.
	''' </summary>
	Public Shared Function FromDataRow(Row As DataRow) As tbPicklistDataRow
		If Row Is Nothing Then Return Nothing
		Return New tbPicklistDataRow(Row)
	End Function
	''' <summary>
	''' Makes a new in-memory row with the given key. Connections goes unused, and nothing is
	''' loaded.
	''' </summary>
	Public Sub New(Connections As Connections, GUIDPicklist As System.String)
    Me.New
    Me.GUIDPicklist = GUIDPicklist
  End Sub
	''' <summary>
	''' Loads all columns by key. The result is Nothing when no row matches.
	''' </summary>
	Public Shared Function OpenByGUIDPicklist(Connections As Connections,GUIDPicklist As System.String) As tbPicklistDataRow
		Return FromDataRow(OpenDataRowByGUIDPicklist(Connections, "*", GUIDPicklist))
	End Function
  ''' <summary>
  ''' Lets the caller choose the columns, for example SmallColumns, and returns the raw DataRow
  ''' without a wrapper.
  ''' </summary>
  Public Shared Function OpenDataRowByGUIDPicklist(Connections As Connections,Columns As String,GUIDPicklist As System.String) As DataRow
		Return Connections.ReturnDataRow(GetOpenByGUIDPicklistQuery(Connections, Columns, GUIDPicklist), TABLE_NAME)
	End Function
  ''' <summary>
  ''' Runs the same query as OpenDataRowByGUIDPicklist but returns the whole result as a DataTable.
  ''' </summary>
  Public Shared Function OpenDataTableByGUIDPicklist(Connections As Connections,Columns As String,GUIDPicklist As System.String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDPicklistQuery(Connections, Columns, GUIDPicklist), TABLE_NAME, False)
	End Function
	''' <summary>
	''' Puts Columns into the SELECT list as given. The comparison text comes from
	''' SQLIsEqualTo(GUIDPicklist), and Connections goes unused.
	''' </summary>
	Public Shared Function GetOpenByGUIDPicklistQuery(Connections As Connections,Columns As String,GUIDPicklist As System.String) As String
		Return "Select " & Columns & " From [tbPicklist] Where [GUIDPicklist]" & SQLIsEqualTo(GUIDPicklist) & ""
	End Function

  ''' <summary>
  ''' Kept as a Guid in the row but exposed as a string, converted with Common.ToAdodbGuid on read
  ''' and Common.ToAdoDotNetGuid on write. The "" prefix turns Nothing into "".
  ''' </summary>
  Public Overridable Property GUIDPicklist() As System.String
    Get
      Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDPicklist"))
    End Get
    Set(Value As System.String)
			m__Row.Item("GUIDPicklist") = Common.ToAdoDotNetGuid(Value)
    End Set
  End Property
  ''' <summary>
  ''' Truncates to 15 characters, so a 20-character ID keeps only its first 15.
  ''' </summary>
  Public Overridable Property PicklistID() As System.String
    Get
      Return "" & m__Row.Item("PicklistID")
    End Get
    Set(Value As System.String)
			m__Row.Item("PicklistID") = Microsoft.VisualBasic.Left(Value, 15)
		End Set
  End Property
  ''' <summary>
  ''' Truncates to 30 characters, unlike the 50 used for Description in tbDocumentMgmtBar.
  ''' </summary>
  Public Overridable Property Description() As System.String
    Get
      Return "" & m__Row.Item("Description")
    End Get
    Set(Value As System.String)
			m__Row.Item("Description") = Microsoft.VisualBasic.Left(Value, 30)
		End Set
  End Property
  ''' <summary>
  ''' Uses the same Guid/string conversion as GUIDPicklist. A new row holds Guid.Empty here until
  ''' set.
  ''' </summary>
  Public Overridable Property GUIDWarehouse() As System.String
    Get
      Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDWarehouse"))
    End Get
    Set(Value As System.String)
			m__Row.Item("GUIDWarehouse") = Common.ToAdoDotNetGuid(Value)
    End Set
  End Property
  ''' <summary>
  ''' Only the first character is kept, so "Open" is stored as "O".
  ''' </summary>
  Public Overridable Property PicklistStatus() As System.String
    Get
      Return "" & m__Row.Item("PicklistStatus")
    End Get
    Set(Value As System.String)
			m__Row.Item("PicklistStatus") = Microsoft.VisualBasic.Left(Value, 1)
		End Set
  End Property
  ''' <summary>
  ''' Typed as Object so a null Length can come back through Common.NothingIfNull. The setter
  ''' converts through NumericOrEmpty, using the table and column names.
  ''' </summary>
  Public Overridable Property Length() As Object
    Get
      Return Common.NothingIfNull(m__Row.Item("Length"))
    End Get
    Set(Value As System.Object)
			m__Row.Item("Length") = NumericOrEmpty(Value, TABLE_NAME, "Length")
		End Set
  End Property
  ''' <summary>
  ''' Truncates to 5 characters.
  ''' </summary>
  Public Overridable Property LengthUnit() As System.String
    Get
      Return "" & m__Row.Item("LengthUnit")
    End Get
    Set(Value As System.String)
			m__Row.Item("LengthUnit") = Microsoft.VisualBasic.Left(Value, 5)
    End Set
  End Property
  ''' <summary>
  ''' Follows the same rules as Length: NothingIfNull on read and NumericOrEmpty on write into a
  ''' Decimal column.
  ''' </summary>
  Public Overridable Property Weight() As Object
    Get
      Return Common.NothingIfNull(m__Row.Item("Weight"))
    End Get
    Set(Value As System.Object)
			m__Row.Item("Weight") = NumericOrEmpty(Value, TABLE_NAME, "Weight")
		End Set
  End Property
  ''' <summary>
  ''' Truncates to 3 characters, the same width as every other "By" column here.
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
  ''' The getter passes DBNull through Common.NothingIfNull, and the setter converts through
  ''' DateOrEmpty.
  ''' </summary>
  Public Overridable Property CreatedDate() As Object
    Get
      Return Common.NothingIfNull(m__Row.Item("CreatedDate"))
    End Get
    Set(Value As Object)
			m__Row.Item("CreatedDate") = DateOrEmpty(Value, TABLE_NAME, "CreatedDate")
		End Set
  End Property
  Public Overridable Property UpdatedBy() As System.String
    Get
      Return "" & m__Row.Item("UpdatedBy")
    End Get
    Set(Value As System.String)
			m__Row.Item("UpdatedBy") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
  End Property
  Public Overridable Property UpdatedDate() As Object
    Get
      Return Common.NothingIfNull(m__Row.Item("UpdatedDate"))
    End Get
    Set(Value As Object)
			m__Row.Item("UpdatedDate") = DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")
		End Set
  End Property
  ''' <summary>
  ''' Truncates to 3 characters, like PickedBy.
  ''' </summary>
  Public Overridable Property BeingPickedBy() As System.String
		Get
			Return "" & m__Row.Item("BeingPickedBy")
		End Get
		Set(Value As System.String)
			m__Row.Item("BeingPickedBy") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
  End Property
  ''' <summary>
  ''' Uses the same Object and DateOrEmpty handling as the other date columns.
  ''' </summary>
  Public Overridable Property BeingPickedDate() As Object
		Get
			Return Common.NothingIfNull(m__Row.Item("BeingPickedDate"))
		End Get
		Set(Value As Object)
			m__Row.Item("BeingPickedDate") = DateOrEmpty(Value, TABLE_NAME, "BeingPickedDate")
		End Set
  End Property
  ''' <summary>
  ''' Uses the same date handling, with no default, so a new row has DBNull here until set.
  ''' </summary>
  Public Overridable Property PickStartDate() As Object
		Get
			Return Common.NothingIfNull(m__Row.Item("PickStartDate"))
		End Get
		Set(Value As Object)
			m__Row.Item("PickStartDate") = DateOrEmpty(Value, TABLE_NAME, "PickStartDate")
		End Set
  End Property
  ''' <summary>
  ''' Truncates to 3 characters.
  ''' </summary>
  Public Overridable Property PickedBy() As System.String
		Get
			Return "" & m__Row.Item("PickedBy")
		End Get
		Set(Value As System.String)
			m__Row.Item("PickedBy") = Microsoft.VisualBasic.Left(Value, 3)
		End Set
  End Property
  ''' <summary>
  ''' Uses the same date handling as PickStartDate.
  ''' </summary>
  Public Overridable Property PickedDate() As Object
		Get
			Return Common.NothingIfNull(m__Row.Item("PickedDate"))
		End Get
		Set(Value As Object)
			m__Row.Item("PickedDate") = DateOrEmpty(Value, TABLE_NAME, "PickedDate")
		End Set
  End Property
  ''' <summary>
  ''' Defaults to False in NewTable, but a server-loaded row may hold DBNull, so the getter goes
  ''' through Common.NothingIfNull.
  ''' </summary>
  Public Overridable Property Printed() As System.Boolean
    Get
      Return Common.NothingIfNull(m__Row.Item("Printed"))
    End Get
    Set(Value As System.Boolean)
      m__Row.Item("Printed") = Value
    End Set
  End Property

End Class
End Namespace
