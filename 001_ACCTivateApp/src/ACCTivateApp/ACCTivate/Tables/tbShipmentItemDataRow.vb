' Wraps one row of the tbShipmentItem table in a typed object and builds the SQL that loads or
' saves such rows. The properties read and write its columns as strings and Objects. A wrapper
' gets its row from one of three constructors: a fresh private table, a caller's table, or an
' existing DataRow. The shared Open functions fetch rows through Connections by the
' GUIDShipmentItem key or by any of the other three Guid columns. Edits change only the wrapped
' DataRow until GenerateUpdateStatement turns that row into a SqlCommand keyed on
' GUIDShipmentItem.
Option Compare Binary
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbShipmentItemDataRow
	Inherits TableRow

    ''' <summary>
    ''' Column list to pass as the Columns argument of the Open and query functions instead of "*".
    ''' Each name is bracketed and goes into the SELECT exactly as written.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDShipmentItem], [GUIDShipmentOrder], [GUIDOrderDetail], [GUIDShipmentPack], [LineNumber], [QtyShipped]" 

	Private Const TABLE_NAME As String = "tbShipmentItem"

	Public Shared Function NewTable() As DataTable
		' Builds the schema locally with no database round trip. The three Guid columns given a
		' default start as Guid.Empty. GUIDShipmentPack, LineNumber and QtyShipped have no
		' default, so a new row holds DBNull there until it is set.
		Dim m__Table As New Data.DataTable(TABLE_NAME)

		m__Table.Columns.Add("GUIDShipmentItem", GetType(Guid))
		m__Table.Columns("GUIDShipmentItem").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDShipmentOrder", GetType(Guid))
		m__Table.Columns("GUIDShipmentOrder").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDOrderDetail", GetType(Guid))
		m__Table.Columns("GUIDOrderDetail").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDShipmentPack", GetType(Guid))
		m__Table.Columns.Add("LineNumber", GetType(Integer))
		m__Table.Columns.Add("QtyShipped", GetType(Decimal))
		Return m__Table
	End Function

    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 matches no row, so the result carries the database table's own columns and
        ' types but no data.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbShipmentItem] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    Sub New()
        ' Adding the row to its own private table gives it the Added row state.
        Dim m__Table = tbShipmentItemDataRow.NewTable
        m__Row = m__Table.NewRow
        m__Table.Rows.Add(m__Row)
    End Sub

	Public Sub New(ByVal Table As DataTable)
		' The caller's table must contain the column names the properties below use, or reading
		' them fails. The row is appended, so it shows up when that table is enumerated.
		m__Row = Table.NewRow
		Table.Rows.Add(m__Row)
	End Sub
	Public Sub New(ByVal Row As DataRow)
		' Keeps the caller's row object itself, so setting a property changes that row and its
		' table directly.
		m__Row = Row
	End Sub

    ''' <summary>
    ''' The WHERE clause is the key column followed by SQLIsEqualTo of the key value read from the
    ''' wrapped row, so GUIDShipmentItem must be set before this is called. AcceptChanges is passed
    ''' through unchanged.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDShipmentItem]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentItem")), AcceptChanges)
	End Function

	''' <summary>
	''' Builds the same statement as GenerateUpdateStatement from a bare DataRow, so a whole table
	''' can be processed without creating wrappers. The parameter named m__Row hides the inherited
	''' field inside this method.
	''' </summary>
	Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDShipmentItem]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentItem")), AcceptChanges)
	End Function

    ''' <summary>
    ''' Appends one command per row, in table order, to Statements without clearing it first. Rows
    ''' for which GenerateUpdateStatementForRow returns Nothing add nothing, so the list can grow by
    ''' fewer entries than the table has rows.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each __Row As DataRow In Table.Rows
            Dim Command = GenerateUpdateStatementForRow(__Row, AcceptChanges)
            If Not Command Is Nothing Then
                Statements.Add(Command)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one wrapper per row, in the same order, each sharing its row with the table. An empty
    ''' table gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbShipmentItemDataRow)
        Dim result As New ObjectModel.ObservableCollection(Of tbShipmentItemDataRow)
        For Each row As DataRow In Table.Rows
            result.Add(New tbShipmentItemDataRow(row))
        Next
        Return result
    End Function

    ''' <summary>
    ''' A lookup that found no row yields Nothing instead of a wrapper around Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbShipmentItemDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbShipmentItemDataRow(Row)
    End Function
    
	''' <summary>
	''' Makes a new unsaved row whose key is the given string. Nothing is read from the database, so
	''' the other columns keep the defaults from NewTable.
	''' </summary>
	Sub New(ByVal Connections As Connections, ByVal GUIDShipmentItem As String)
		Me.New
		
		Me.GUIDShipmentItem = GUIDShipmentItem
	End Sub
	''' <summary>
	''' Passes "*" so the loaded row has every column the properties use.
	''' </summary>
	Public Shared Function OpenByGUIDShipmentItem(ByVal Connections As Connections, ByVal GUIDShipmentItem As String) As tbShipmentItemDataRow
		Return FromDataRow(OpenDataRowByGUIDShipmentItem(Connections, "*", GUIDShipmentItem))
	End Function
    Public Shared Function OpenDataRowByGUIDShipmentItem(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentItem As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDShipmentItemQuery(Connections, Columns, GUIDShipmentItem), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByGUIDShipmentItem(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentItem As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentItemQuery(Connections, Columns, GUIDShipmentItem), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Columns goes into the SELECT unchanged. For example, Columns = SmallColumns yields "Select
    ''' [GUIDShipmentItem], [GUIDShipmentOrder], ... From [tbShipmentItem] Where [GUIDShipmentItem]"
    ''' followed by the comparison text from SQLIsEqualTo.
    ''' </summary>
    Public Shared Function GetOpenByGUIDShipmentItemQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentItem As String) As String
        Return "Select " & Columns & " From [tbShipmentItem] Where [GUIDShipmentItem]" & SQLIsEqualTo(GUIDShipmentItem) & ""
    End Function

    ''' <summary>
    ''' Returns every item whose GUIDShipmentOrder matches, so the table can hold zero, one or many
    ''' rows. The single-row lookup by key returns one DataRow instead.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDShipmentOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentOrderQuery(Connections, Columns, GUIDShipmentOrder), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDShipmentOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As String
        Return "Select " & Columns & " From [tbShipmentItem] Where [GUIDShipmentOrder]" & SQLIsEqualTo(GUIDShipmentOrder) & ""
    End Function

    Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As String
        Return "Select " & Columns & " From [tbShipmentItem] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
    End Function

    Public Shared Function OpenDataTableByGUIDShipmentPack(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentPack As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentPackQuery(Connections, Columns, GUIDShipmentPack), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDShipmentPackQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentPack As String) As String
        Return "Select " & Columns & " From [tbShipmentItem] Where [GUIDShipmentPack]" & SQLIsEqualTo(GUIDShipmentPack) & ""
    End Function
    
	Public Overridable Property GUIDShipmentItem() As String
		Get
			' Concatenating with "" makes the getter always return a String, an empty one when the
			' conversion gives Nothing.
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipmentItem"))
		End Get
		Set(ByVal Value As String)
            ' The text is converted before it is stored because the column is typed Guid.
            m__Row.Item("GUIDShipmentItem") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property GUIDShipmentOrder() As String
		Get
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipmentOrder"))
		End Get
		Set(ByVal Value As String)
            m__Row.Item("GUIDShipmentOrder") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property GUIDOrderDetail() As String
		Get
			Return "" & ToAdodbGuid(m__Row.Item("GUIDOrderDetail"))
		End Get
		Set(ByVal Value As String)
            m__Row.Item("GUIDOrderDetail") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property GUIDShipmentPack() As String
		Get
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipmentPack"))
		End Get
		Set(ByVal Value As String)
            m__Row.Item("GUIDShipmentPack") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property LineNumber() As Object
		Get
			' The property is typed Object, not Integer, so whatever NothingIfNull returns for an
			' unset column passes through unconverted. A row from NewTable holds DBNull here until
			' it is set.
			Return NothingIfNull(m__Row.Item("LineNumber"))
		End Get
		Set(ByVal Value As Object)
            ' NumericOrEmpty receives the table and column names along with the value, and its
            ' result must fit the Integer column.
            m__Row.Item("LineNumber") = NumericOrEmpty(Value, TABLE_NAME, "LineNumber")
		End Set
	End Property

	Public Overridable Property QtyShipped() As Object
		Get
			Return NothingIfNull(m__Row.Item("QtyShipped"))
		End Get
		Set(ByVal Value As Object)
            ' The column is Decimal, so fractional quantities are kept. The value goes through the
            ' same conversion path as LineNumber.
            m__Row.Item("QtyShipped") = NumericOrEmpty(Value, TABLE_NAME, "QtyShipped")
		End Set
	End Property

End Class
End Namespace
