' Wraps a DataRow for typed table-row classes and for the business-logic layer. TableRow forwards
' indexing, deletion and state queries to the wrapped row. It also offers shared helpers that
' validate incoming values and build SQL comparison text. Subclasses supply
' GenerateUpdateStatement, which the base leaves returning Nothing. TableRowBusinessLogicObject
' adapts a TableRow to IBusinessLogicObject, collecting its statements into a list and running
' them through the session's connections.
Namespace ACCTivateApp.ACCTivate
Public Class TableRow

	''' <summary>
	''' Nothing in this class assigns it, yet every member dereferences it, so it must be set before
	''' any member is used.
	''' </summary>
	Protected m__Row As DataRow


	Public Overridable ReadOnly Property DataRow() As DataRow
		Get
			Return m__Row
		End Get
	End Property

	Public Overridable ReadOnly Property DataColumns As DataColumnCollection
		Get
			Return m__Row.Table.Columns
		End Get
	End Property

	Public Overridable Sub MarkAsDeleted()
		m__Row.Delete()
	End Sub

	Public Overridable ReadOnly Property MarkedAsDeleted() As Boolean
		Get
			Return m__Row.MarkedAsDeleted
		End Get
	End Property

	Public Overridable ReadOnly Property InDatabase() As Boolean
		Get
			Return m__Row.InDatabase
		End Get
	End Property

	''' <summary>
	''' The default indexers forward straight to the DataRow, so reads and writes follow DataRow
	''' rules, including version selection in the read-only overloads.
	''' </summary>
	Default Public Overridable Property m__Columns(Index As Integer) As Object
		Get
			Return m__Row(Index)
		End Get
		Set(value As Object)
			m__Row(Index) = value
		End Set
	End Property

	Default Public Overridable Property m__Columns(ColumnName As String) As Object
		Get
			Return m__Row(ColumnName)
		End Get
		Set(value As Object)
			m__Row(ColumnName) = value
		End Set
	End Property

	Default Public Overridable Property m__Columns(Column As DataColumn) As Object
		Get
			Return m__Row(Column)
		End Get
		Set(value As Object)
			m__Row(Column) = value
		End Set
	End Property

	Default Public Overridable ReadOnly Property m__Columns(Index As Integer, Version As DataRowVersion) As Object
		Get
			Return m__Row(Index, Version)
		End Get
	End Property

	Default Public Overridable ReadOnly Property m__Columns(ColumnName As String, Version As DataRowVersion) As Object
		Get
			Return m__Row(ColumnName, Version)
		End Get
	End Property

	Default Public Overridable ReadOnly Property m__Columns(Column As DataColumn, Version As DataRowVersion) As Object
		Get
			Return m__Row(Column, Version)
		End Get
	End Property

	Protected Shared Sub ThrowError(TableName As String, FieldName As String, Message As String)
		' The message joins table, field and text, for example T.F must be numeric or empty.
		Throw New ACCTivateException(TableName & "." & FieldName & " " & Message)
	End Sub

	''' <summary>
	''' Returns the right-hand side of a WHERE comparison, leading space included. Nothing and
	''' DBNull give is null, a Guid uses its braced B format, Integer and Long are inlined, and
	''' Decimal, Single and Double use the invariant culture. Everything else, including Short and
	''' Date, is converted with CStr and quoted after Common.PrepLIKEString.
	''' </summary>
	Friend Shared Function SQLIsEqualTo(Value As Object) As String
		If Value Is Nothing Then
			Return " is null"
		ElseIf IsDBNull(Value) Then
			Return " is null"
		ElseIf TypeOf Value Is Guid Then
			Return " = '" & CType(Value, Guid).ToString("B") & "'"
		ElseIf TypeOf Value Is Integer Or TypeOf Value Is Long Then
			Return " = " & CStr(Value)
		ElseIf TypeOf Value Is Decimal Then
			Return " = " & CDec(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
		ElseIf TypeOf Value Is Single Then
			Return " = " & CSng(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
		ElseIf TypeOf Value Is Double Then
			Return " = " & CDbl(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
		Else
			Return " = '" & Common.PrepLIKEString(CStr(Value)) & "'"
		End If
	End Function

	''' <summary>
	''' DBNull equals only DBNull, and Guids compare with Equals. Other values use late-bound =, so
	''' mixed types follow Visual Basic comparison rules; Nothing is not DBNull and reaches that
	''' branch.
	''' </summary>
	Friend Shared Function SQLEquals(A As Object, B As Object) As Boolean
		If IsDBNull(A) Then
			Return IsDBNull(B)
		ElseIf IsDBNull(B) Then
			Return False
		ElseIf TypeOf A Is Guid And TypeOf B Is Guid Then
			Return CType(A, Guid).Equals(B)
		Else
			Return A = B
		End If
	End Function

	''' <summary>
	''' Nothing and the empty string become DBNull. A string that Decimal.TryParse accepts under the
	''' current culture becomes a Decimal, so "12.5" becomes 12.5D. DBNull and values IsNumeric
	''' accepts pass through unchanged, and anything else throws.
	''' </summary>
	Protected Shared Function NumericOrEmpty(Value As Object, TableName As String, FieldName As String) As Object
		If Value Is Nothing Then
			Return DBNull.Value
		ElseIf TypeOf Value Is String AndAlso Value = "" Then
			Return DBNull.Value
		Else
			Dim DecimalValue As Decimal
			If TypeOf Value Is String AndAlso Decimal.TryParse(CStr(Value), DecimalValue) Then
				Value = DecimalValue
			ElseIf Not IsDBNull(Value) AndAlso Not IsNumeric(Value) Then
				ThrowError(TableName, FieldName, "must be numeric or empty")
			End If
			Return Value
		End If
	End Function

	''' <summary>
	''' Same shape as NumericOrEmpty for dates: parsable strings become DateTime, and anything that
	''' is neither DateTime nor DBNull throws.
	''' </summary>
	Protected Shared Function DateOrEmpty(Value As Object, TableName As String, FieldName As String) As Object
		If Value Is Nothing Then
			Return DBNull.Value
		ElseIf TypeOf Value Is String AndAlso Value = "" Then
			Return DBNull.Value
		Else
			Dim DateValue As DateTime
			If TypeOf Value Is String AndAlso DateTime.TryParse(CStr(Value), DateValue) Then
				Value = DateValue
			ElseIf Not IsDBNull(Value) AndAlso Not TypeOf Value Is DateTime Then
				TableRow.ThrowError(TableName, FieldName, "must be a date or empty")
			End If
			Return Value
		End If
	End Function

	''' <summary>
	''' There is no string conversion here, so an empty string is not Boolean and throws instead of
	''' becoming DBNull as in the other helpers.
	''' </summary>
	Protected Shared Function BooleanOrEmpty(Value As Object, TableName As String, FieldName As String) As Object
		If Value Is Nothing Then
			Return DBNull.Value
		Else
			If Not IsDBNull(Value) AndAlso Not TypeOf Value Is Boolean Then
				TableRow.ThrowError(TableName, FieldName, "must be yes/no or empty")
			End If
			Return Value
		End If
	End Function

	Public Sub UpdateDatabase(Connections As Connections)
		' Uses the default AcceptChanges of False, so the row keeps its pending state after the
		' command is handed over.
		Connections.ExecuteADODotNetCommand(GenerateUpdateStatement)
	End Sub

	''' <summary>
	''' The base returns Nothing, which GenerateUpdateStatements treats as no statement.
	''' </summary>
	Public Overridable Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
		Return Nothing
	End Function

	Public Overridable Sub GenerateUpdateStatements(Statements As ArrayList, Optional AcceptChanges As Boolean = False)
		Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatement(AcceptChanges)
		' Only real commands are added, so the list holds one entry per row that needs writing.
		If Statement IsNot Nothing Then Statements.Add(Statement)
	End Sub

	Public Overridable Sub AcceptChanges()
		m__Row.AcceptChanges()
	End Sub

End Class
''' <summary>
''' Exposes a TableRow through IBusinessLogicObject; members delegate to the row or to the stored
''' session and log.
''' </summary>
Public Class TableRowBusinessLogicObject
	Implements Documents.IBusinessLogicObject

	Private m_Session As Session
	Private m_Log As DataExchange.Log
	Private m_TableRow As TableRow

	Public Sub New(Session As Session, Log As DataExchange.Log, TableRow As TableRow)
		m_Session = Session
		m_Log = Log
		m_TableRow = TableRow
	End Sub

	Public Overridable ReadOnly Property MarkedAsDeleted As Boolean Implements Documents.IBusinessLogicObject.MarkedAsDeleted
		Get
			Return m_TableRow.MarkedAsDeleted
		End Get
	End Property

	Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements Documents.IBusinessLogicObject.DataRow
		Get
			Return m_TableRow.DataRow
		End Get
	End Property
	Public Sub Delete() Implements Documents.IBusinessLogicObject.Delete
		m_TableRow.MarkAsDeleted()
	End Sub
	Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements Documents.IBusinessLogicObject.GenerateUpdateStatements
		' AcceptChanges is left at False, so collecting statements does not change row state.
		m_TableRow.GenerateUpdateStatements(Statements)
	End Sub
	Public Sub Update() Implements Documents.IBusinessLogicObject.Update
		Dim Statements As New ArrayList
		GenerateUpdateStatements(Statements)
		' Statements for this object are collected first and then handed to the connections
		' together.
		Session.Connections.ExecuteADODotNetCommands(Statements, True)
	End Sub
	Public Overridable ReadOnly Property InDatabase As Boolean Implements Documents.IBusinessLogicObject.InDatabase
		Get
			Return m_TableRow.InDatabase
		End Get
	End Property

	Public Property Log As ACCTivate.DataExchange.Log Implements Documents.IBusinessLogicObject.Log
		Get
			Return m_Log
		End Get
		Set(Value As ACCTivate.DataExchange.Log)
			m_Log = Value
		End Set
	End Property

	Private Property Session As ACCTivate.Session Implements Documents.IBusinessLogicObject.Session
		Get
			Return m_Session
		End Get
		Set(Value As ACCTivate.Session)
			m_Session = Value
		End Set
	End Property

	Public Sub SetProperty(PropertyName As String, Value As Object, DateTimeConverter As DataExchange.IConvert) Implements Documents.IBusinessLogicObject.SetProperty
		' The column is looked up by PropertyName in the row's own table and passed on with the
		' converter, session and log.
		Common.SetProperty(DateTimeConverter, m_Session, m_Log, m_TableRow, PropertyName, Value, True, m_TableRow.DataRow.Table.Columns(PropertyName))
	End Sub

End Class
End Namespace
