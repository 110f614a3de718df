' Wraps one DataRow of the notes table in typed properties and adds static helpers that load such
' rows through Connections and build update commands through SQLModifyGenerator. Every property
' reads and writes the inherited m__Row, so a wrapper must be built around a row before any
' property is used. Rows come either from an in-memory schema (NewTable) or from a query
' (OpenByGUIDNotes, OpenDataTableByGUIDLink, CollectionFromTable). Edits are made on the wrapped
' row, and GenerateUpdateStatement then turns the row into a command keyed on GUIDNotes.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbNotesDataRow 
	Inherits TableRow
		
	''' <summary>
	''' Every column except Note, ready to pass as the Columns argument of the Open helpers when the
	''' note body is not needed.
	''' </summary>
	Public Const SmallColumns As String = "[GUIDNotes], [GUIDLink], [NoteType], [ReminderDate], [DateAdded], [AddedBy], [AssignedTo], [Completed], [DateCompleted], [Status], [Category], [Priority], [EmailSubject], [EmailTo], [EmailFrom], [EmailCc], [EmailBcc], [DocType]"
	Private Const TABLE_NAME As String = "tbNotes"
	''' <summary>
	''' Builds the schema offline, with no database call. Only GUIDNotes, NoteType, Note, Completed,
	''' Priority and DocType get defaults (Guid.Empty, "", "", False, 1, "N"); the other columns
	''' start as DBNull in a new row.
	''' </summary>
	Public Shared Function NewTable() As DataTable
		Dim ReturnValue As New DataTable(TABLE_NAME)
		
		' Create the columns
		ReturnValue.Columns.Add("GUIDNotes", GetType(System.Guid))
		ReturnValue.Columns("GUIDNotes").DefaultValue = System.Guid.Empty
		ReturnValue.Columns.Add("GUIDLink", GetType(System.Guid))
		ReturnValue.Columns.Add("NoteType", GetType(System.String))
		ReturnValue.Columns("NoteType").DefaultValue = ""
		ReturnValue.Columns.Add("ReminderDate", GetType(System.DateTime))
		ReturnValue.Columns.Add("DateAdded", GetType(System.DateTime))
		ReturnValue.Columns.Add("AddedBy", GetType(System.String))
		ReturnValue.Columns.Add("Note", GetType(System.String))
		ReturnValue.Columns("Note").DefaultValue = ""
		ReturnValue.Columns.Add("AssignedTo", GetType(System.String))
		ReturnValue.Columns.Add("Completed", GetType(System.Boolean))
		ReturnValue.Columns("Completed").DefaultValue = false
		ReturnValue.Columns.Add("DateCompleted", GetType(System.DateTime))
		ReturnValue.Columns.Add("Status", GetType(System.String))
		ReturnValue.Columns.Add("Category", GetType(System.String))
		ReturnValue.Columns.Add("Priority", GetType(System.Int32))
		ReturnValue.Columns("Priority").DefaultValue = CType(1,Integer) 
		ReturnValue.Columns.Add("EmailSubject", GetType(System.String))
		ReturnValue.Columns.Add("EmailTo", GetType(System.String))
		ReturnValue.Columns.Add("EmailFrom", GetType(System.String))
		ReturnValue.Columns.Add("EmailCc", GetType(System.String))
		ReturnValue.Columns.Add("EmailBcc", GetType(System.String))
		ReturnValue.Columns.Add("DocType", GetType(System.String))
		ReturnValue.Columns("DocType").DefaultValue = "N"
 
		Return ReturnValue
	End Function
	''' <summary>
	''' The WHERE 1 = 0 filter returns no rows but still carries the server's column schema.
	''' </summary>
	Public Shared Function NewTable(Session As Session) As DataTable
		Return Session.Connections.ReturnDataTable("SELECT * FROM [tbNotes] WHERE 1 = 0", TABLE_NAME, False)
	End Function
	''' <summary>
	''' Each parameterless instance gets its own new table. The row is added to it at once so it is
	''' attached and tracked as a new row.
	''' </summary>
	Public Sub New()
		Dim Table As DataTable = tbNotesDataRow.NewTable
		m__Row = Table.NewRow()
		Table.Rows.Add(m__Row)
	End Sub
	Public Sub New(Table As DataTable)
		m__Row = Table.NewRow()
		Table.Rows.Add(m__Row)
	End Sub
	''' <summary>
	''' Wraps the given row without copying it, so property writes change that row in its own table.
	''' </summary>
	Public Sub New(Row As DataRow)
		m__Row = Row
	End Sub

	''' <summary>
	''' Uses the row's own GUIDNotes as the WHERE key. AcceptChanges is passed through unchanged.
	''' </summary>
	Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Dim ReturnValue As System.Data.SqlClient.SqlCommand = SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDNotes]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDNotes")), AcceptChanges)
        Return ReturnValue
    End Function
	Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
		Dim ReturnValue As System.Data.SqlClient.SqlCommand = SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDNotes]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDNotes")), AcceptChanges)
		Return ReturnValue
	End Function
	''' <summary>
	''' Appends commands to the caller's list in table row order. Rows whose generator result is
	''' Nothing are skipped.
	''' </summary>
	Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
		For Each Row As DataRow In Table.Rows
			Dim Statement As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
			If Statement Is Nothing = False Then
				Statements.Add(Statement)
			End If
		Next
	End Sub
	''' <summary>
	''' An empty table gives an empty collection. Each item shares its DataRow with the table.
	''' </summary>
	Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbNotesDataRow)
		Dim ReturnValue As New ObservableCollection(Of tbNotesDataRow)
		For Each Row As DataRow In Table.Rows
			ReturnValue.Add(New tbNotesDataRow(Row))
		Next Row
		Return ReturnValue
	End Function
	''' <summary>
	''' Passes Nothing through, so OpenByGUIDNotes returns Nothing whenever ReturnDataRow returns
	''' Nothing.
	''' </summary>
	Public Shared Function FromDataRow(Row As DataRow) As tbNotesDataRow
		If Row Is Nothing = True Then
			Return Nothing
		Else
			Return New tbNotesDataRow(Row)
		End If
	End Function
		
	''' <summary>
	''' Creates a fresh in-memory row as New() does and sets its key. No row is read from the
	''' database here.
	''' </summary>
	Public Sub New(Connections As Connections, GUIDNotes As String)
		Me.New()
		Me.GUIDNotes = GUIDNotes
	End Sub
	
		
	Public Shared Function OpenByGUIDNotes(Connections as Connections, GUIDNotes As String) As tbNotesDataRow
		Return FromDataRow(OpenDataRowByGUIDNotes(Connections, "*", GUIDNotes))
	End Function
	Public Shared Function OpenDataRowByGUIDNotes(Connections as Connections, Columns As String, GUIDNotes As String) As DataRow
		Return Connections.ReturnDataRow(GetOpenByGUIDNotesQuery(Connections, Columns, GUIDNotes), TABLE_NAME)
	End Function
	Public Shared Function OpenDataTableByGUIDNotes(Connections as Connections, Columns As String, GUIDNotes As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDNotesQuery(Connections, Columns, GUIDNotes), TABLE_NAME, False)
	End Function
	''' <summary>
	''' Columns is inserted verbatim. For example, "*" gives "Select * From [tbNotes] Where
	''' [GUIDNotes]" followed by the comparison text from SQLIsEqualTo.
	''' </summary>
	Public Shared Function GetOpenByGUIDNotesQuery(Connections as Connections, Columns As String, GUIDNotes As String) As String
		Return "Select " & Columns & " From [tbNotes] Where [GUIDNotes]" & SQLIsEqualTo(GUIDNotes) & ""
	End Function
	''' <summary>
	''' Returns every note whose GUIDLink matches, so one linked record can yield many rows.
	''' </summary>
	Public Shared Function OpenDataTableByGUIDLink(Connections as Connections, Columns As String, GUIDLink As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDLinkQuery(Connections, Columns, GUIDLink), TABLE_NAME, False)
	End Function
	Public Shared Function GetOpenByGUIDLinkQuery(Connections as Connections, Columns As String, GUIDLink As String) As String
		Return "Select " & Columns & " From [tbNotes] Where [GUIDLink]" & SQLIsEqualTo(GUIDLink) & ""
	End Function	
	''' <summary>
	''' The key is held as a Guid in the row but exposed as a string. It is converted on each get
	''' and set by ToAdodbGuid and ToAdoDotNetGuid.
	''' </summary>
	Public Overridable Property GUIDNotes() As String 
		Get
			' Prefixing "" makes a DBNull or Nothing result read as an empty string instead of
			' failing.
			Return "" & ToAdodbGuid(m__Row("GUIDNotes"))
		End Get
		Set
			m__Row("GUIDNotes") = ToAdoDotNetGuid(Value)
		End Set
	End Property
	Public Overridable Property GUIDLink() As String 
		Get
			Return "" & ToAdodbGuid(m__Row("GUIDLink"))
		End Get
		Set
			m__Row("GUIDLink") = ToAdoDotNetGuid(Value)
		End Set
	End Property
	Public Overridable Property NoteType() As String 
		Get
			Return "" & m__Row("NoteType")
		End Get
		Set
			' Setters truncate to the column's width; for example "Email" is stored as "E".
			m__Row("NoteType") = Left(value, 1 )
		End Set
	End Property
	''' <summary>
	''' Typed Object so the getter can return whatever NothingIfNull yields for an empty date.
	''' </summary>
	Public Overridable Property ReminderDate() As Object 
		Get
			Return NothingIfNull(m__Row("ReminderDate"))
		End Get
		Set
			' The table and column names are passed to DateOrEmpty along with the value.
			m__Row("ReminderDate") = DateOrEmpty(value, TABLE_NAME, "ReminderDate")
		End Set
	End Property
	Public Overridable Property DateAdded() As Object 
		Get
			Return NothingIfNull(m__Row("DateAdded"))
		End Get
		Set
			m__Row("DateAdded") = DateOrEmpty(value, TABLE_NAME, "DateAdded")
		End Set
	End Property
	Public Overridable Property AddedBy() As String 
		Get
			Return "" & m__Row("AddedBy")
		End Get
		Set
			' At most 10 characters are kept.
			m__Row("AddedBy") = Left(value, 10)
		End Set
	End Property
	Public Overridable Property Note() As String 
		Get
			Return "" & m__Row("Note")
		End Get
		Set
			' Note is the only text column written without truncation.
			m__Row("Note") = value
		End Set
	End Property
	Public Overridable Property AssignedTo() As String 
		Get
			Return "" & m__Row("AssignedTo")
		End Get
		Set
			' At most 3 characters are kept; for example "ABCD" becomes "ABC".
			m__Row("AssignedTo") = Left(value, 3)
		End Set
	End Property
	Public Overridable Property Completed() As Boolean 
		Get
			' The value from NothingIfNull is converted implicitly to Boolean for the return.
			Return NothingIfNull(m__Row("Completed"))
		End Get
		Set
			m__Row("Completed") = value
		End Set
	End Property
	Public Overridable Property DateCompleted() As Object 
		Get
			Return NothingIfNull(m__Row("DateCompleted"))
		End Get
		Set
			m__Row("DateCompleted") = DateOrEmpty(value, TABLE_NAME, "DateCompleted")
		End Set
	End Property
	Public Overridable Property Status() As String 
		Get
			Return "" & m__Row("Status")
		End Get
		Set
			' At most 15 characters are kept, the same limit as Category.
			m__Row("Status") = Left(value, 15)
		End Set
	End Property
	Public Overridable Property Category() As String 
		Get
			Return "" & m__Row("Category")
		End Get
		Set
			m__Row("Category") = Left(value, 15)
		End Set
	End Property
	''' <summary>
	''' The column is Int32 with default 1, while the property is typed Byte. Reads and writes rely
	''' on VB's implicit conversions between the two.
	''' </summary>
	Public Overridable Property Priority() As Byte 
		Get
			Return NothingIfNull(m__Row("Priority"))
		End Get
		Set
			m__Row("Priority") = value
		End Set
	End Property
	Public Overridable Property EmailSubject() As String 
		Get
			Return "" & m__Row("EmailSubject")
		End Get
		Set
			' All five email fields keep at most 255 characters.
			m__Row("EmailSubject") = Left(value, 255)
		End Set
	End Property
	Public Overridable Property EmailTo() As String 
		Get
			Return "" & m__Row("EmailTo")
		End Get
		Set
			m__Row("EmailTo") = Left(value, 255)
		End Set
	End Property
	Public Overridable Property EmailFrom() As String 
		Get
			Return "" & m__Row("EmailFrom")
		End Get
		Set
			m__Row("EmailFrom") = Left(value, 255)
		End Set
	End Property
	Public Overridable Property EmailCc() As String 
		Get
			Return "" & m__Row("EmailCc")
		End Get
		Set
			m__Row("EmailCc") = Left(value, 255)
		End Set
	End Property
	Public Overridable Property EmailBcc() As String 
		Get
			Return "" & m__Row("EmailBcc")
		End Get
		Set
			m__Row("EmailBcc") = Left(value, 255)
		End Set
	End Property
	''' <summary>
	''' One character, defaulting to "N" in rows created from NewTable().
	''' </summary>
	Public Overridable Property DocType() As String 
		Get
			Return "" & m__Row("DocType")
		End Get
		Set
			m__Row("DocType") = Left(value, 1)
		End Set
	End Property
End Class
End Namespace
