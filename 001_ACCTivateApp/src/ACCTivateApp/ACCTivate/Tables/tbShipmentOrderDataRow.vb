' Wraps one row of tbShipmentOrder, a table of three Guid columns, as a typed object whose string
' properties convert between text and Guid column values. A wrapper gets its row from a new
' private table, a caller's table or an existing DataRow. The shared Open functions fetch rows
' through Connections by the GUIDShipmentOrder key, or by GUIDShipment or GUIDOrder. Changes stay
' in the wrapped DataRow until GenerateUpdateStatement turns the row into a SqlCommand whose WHERE
' clause matches on GUIDShipmentOrder.
Option Compare Binary
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbShipmentOrderDataRow
	Inherits TableRow

    ''' <summary>
    ''' Column list for the Columns argument of the Open and query functions. It names every column
    ''' the properties read, so it loads the same fields as "*" for this class.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDShipmentOrder], [GUIDShipment], [GUIDOrder]" 

	Private Const TABLE_NAME As String = "tbShipmentOrder"

	Public Shared Function NewTable() As DataTable
		' All three columns default to Guid.Empty, so a row built from this table starts with no
		' DBNull values.
		Dim m__Table As New Data.DataTable(TABLE_NAME)

		m__Table.Columns.Add("GUIDShipmentOrder", GetType(Guid))
		m__Table.Columns("GUIDShipmentOrder").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDShipment", GetType(Guid))
		m__Table.Columns("GUIDShipment").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDOrder", GetType(Guid))
		m__Table.Columns("GUIDOrder").DefaultValue = Guid.Empty
		Return m__Table
	End Function

    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 returns the database table's schema with no rows.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbShipmentOrder] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    Sub New()
        ' Adding the row to its private table gives it the Added row state.
        Dim m__Table = tbShipmentOrderDataRow.NewTable
        m__Row = m__Table.NewRow
        m__Table.Rows.Add(m__Row)
    End Sub

	Public Sub New(ByVal Table As DataTable)
		' The caller's table needs the three Guid columns named by the properties.
		m__Row = Table.NewRow
		Table.Rows.Add(m__Row)
	End Sub
	Public Sub New(ByVal Row As DataRow)
		' Wraps the caller's row object, so property changes land in that row's table.
		m__Row = Row
	End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		' The key value is read from the wrapped row at call time, so set GUIDShipmentOrder before
		' generating the statement.
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDShipmentOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentOrder")), AcceptChanges)
	End Function

	Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		' Variant for a bare DataRow. The parameter named m__Row hides the inherited field here.
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDShipmentOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentOrder")), AcceptChanges)
	End Function

    ''' <summary>
    ''' Adds commands to the end of Statements in row order, skipping rows that produce Nothing.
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
    ''' Each wrapper shares its row with the table. An empty table gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbShipmentOrderDataRow)
        Dim result As New ObjectModel.ObservableCollection(Of tbShipmentOrderDataRow)
        For Each row As DataRow In Table.Rows
            result.Add(New tbShipmentOrderDataRow(row))
        Next
        Return result
    End Function

    ''' <summary>
    ''' A Nothing row gives Nothing, not a wrapper around Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbShipmentOrderDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbShipmentOrderDataRow(Row)
    End Function
    
	''' <summary>
	''' Only the key is set. GUIDShipment and GUIDOrder stay Guid.Empty, and no database read
	''' happens.
	''' </summary>
	Sub New(ByVal Connections As Connections, ByVal GUIDShipmentOrder As String)
		Me.New
		
		Me.GUIDShipmentOrder = GUIDShipmentOrder
	End Sub
	Public Shared Function OpenByGUIDShipmentOrder(ByVal Connections As Connections, ByVal GUIDShipmentOrder As String) As tbShipmentOrderDataRow
		' "*" loads every column so all properties can be read.
		Return FromDataRow(OpenDataRowByGUIDShipmentOrder(Connections, "*", GUIDShipmentOrder))
	End Function
    Public Shared Function OpenDataRowByGUIDShipmentOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDShipmentOrderQuery(Connections, Columns, GUIDShipmentOrder), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByGUIDShipmentOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentOrderQuery(Connections, Columns, GUIDShipmentOrder), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDShipmentOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As String
        Return "Select " & Columns & " From [tbShipmentOrder] Where [GUIDShipmentOrder]" & SQLIsEqualTo(GUIDShipmentOrder) & ""
    End Function

    ''' <summary>
    ''' Can return many rows, one per shipment order row sharing the given GUIDShipment.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDShipment(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipment As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentQuery(Connections, Columns, GUIDShipment), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' With Columns = SmallColumns this builds "Select [GUIDShipmentOrder], [GUIDShipment],
    ''' [GUIDOrder] From [tbShipmentOrder] Where [GUIDShipment]" followed by the comparison text
    ''' from SQLIsEqualTo.
    ''' </summary>
    Public Shared Function GetOpenByGUIDShipmentQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipment As String) As String
        Return "Select " & Columns & " From [tbShipmentOrder] Where [GUIDShipment]" & SQLIsEqualTo(GUIDShipment) & ""
    End Function

    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
        Return "Select " & Columns & " From [tbShipmentOrder] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function
    
	Public Overridable Property GUIDShipmentOrder() As String
		Get
			' Concatenating with "" always returns a String, empty when the conversion yields
			' Nothing.
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipmentOrder"))
		End Get
		Set(ByVal Value As String)
            ' The text is converted because the column is typed Guid.
            m__Row.Item("GUIDShipmentOrder") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property GUIDShipment() As String
		Get
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipment"))
		End Get
		Set(ByVal Value As String)
            m__Row.Item("GUIDShipment") = ToAdoDotNetGuid(Value)
		End Set
	End Property

	Public Overridable Property GUIDOrder() As String
		Get
			Return "" & ToAdodbGuid(m__Row.Item("GUIDOrder"))
		End Get
		Set(ByVal Value As String)
            m__Row.Item("GUIDOrder") = ToAdoDotNetGuid(Value)
		End Set
	End Property

End Class
End Namespace
