' Wraps one row of tbShipmentOrderDetail, which holds three Guid columns and a Decimal
' QtyScheduled, as a typed object. It also builds the SQL that loads and saves such rows. A
' wrapper gets its row from a private table made by NewTable, a caller's table, or an existing
' DataRow. The shared Open functions fetch rows through Connections by the GUIDShipmentOrderDetail
' key or by GUIDShipmentOrder or GUIDOrderDetail. Property sets change only the wrapped DataRow,
' and GenerateUpdateStatement later turns that row into a SqlCommand keyed on
' GUIDShipmentOrderDetail.
Option Compare Binary
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbShipmentOrderDetailDataRow
	Inherits TableRow

    ''' <summary>
    ''' Column list for the Columns argument of the Open and query functions, covering every column
    ''' a property reads.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDShipmentOrderDetail], [GUIDShipmentOrder], [GUIDOrderDetail], [QtyScheduled]" 

	Private Const TABLE_NAME As String = "tbShipmentOrderDetail"

	Public Shared Function NewTable() As DataTable
		' The three Guid columns default to Guid.Empty. QtyScheduled has no default, so a new row
		' holds DBNull there until it is set.
		Dim m__Table As New Data.DataTable(TABLE_NAME)

		m__Table.Columns.Add("GUIDShipmentOrderDetail", GetType(Guid))
		m__Table.Columns("GUIDShipmentOrderDetail").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDShipmentOrder", GetType(Guid))
		m__Table.Columns("GUIDShipmentOrder").DefaultValue = Guid.Empty
		m__Table.Columns.Add("GUIDOrderDetail", GetType(Guid))
		m__Table.Columns("GUIDOrderDetail").DefaultValue = Guid.Empty
		m__Table.Columns.Add("QtyScheduled", GetType(Decimal))
		Return m__Table
	End Function

    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 brings back the database table's columns and types without any rows.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbShipmentOrderDetail] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    Sub New()
        ' Adding the row to its private table gives it the Added row state.
        Dim m__Table = tbShipmentOrderDetailDataRow.NewTable
        m__Row = m__Table.NewRow
        m__Table.Rows.Add(m__Row)
    End Sub

	Public Sub New(ByVal Table As DataTable)
		' The caller's table must have the four column names used by the properties. The new row
		' is appended to it.
		m__Row = Table.NewRow
		Table.Rows.Add(m__Row)
	End Sub
	Public Sub New(ByVal Row As DataRow)
		' Keeps the caller's row object, so edits through this wrapper change that row directly.
		m__Row = Row
	End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		' The WHERE clause is "[GUIDShipmentOrderDetail]" plus SQLIsEqualTo of the key read from
		' the wrapped row, so the key must be set first.
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDShipmentOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentOrderDetail")), AcceptChanges)
	End Function

	Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
		' Same statement built from a bare DataRow. The parameter named m__Row hides the inherited
		' field in this method.
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDShipmentOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentOrderDetail")), AcceptChanges)
	End Function

    ''' <summary>
    ''' Appends to Statements without clearing it, one command per row in table order. Rows for
    ''' which the generator returns Nothing are skipped.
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
    ''' One wrapper per row, in the same order, each sharing its row with the table. An empty table
    ''' gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbShipmentOrderDetailDataRow)
        Dim result As New ObjectModel.ObservableCollection(Of tbShipmentOrderDetailDataRow)
        For Each row As DataRow In Table.Rows
            result.Add(New tbShipmentOrderDetailDataRow(row))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Turns a missing row into Nothing instead of a wrapper around Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbShipmentOrderDetailDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbShipmentOrderDetailDataRow(Row)
    End Function
    
	''' <summary>
	''' Creates a new unsaved row with only the key set. The other Guid columns stay Guid.Empty,
	''' QtyScheduled stays DBNull, and nothing is read from the database.
	''' </summary>
	Sub New(ByVal Connections As Connections, ByVal GUIDShipmentOrderDetail As String)
		Me.New
		
		Me.GUIDShipmentOrderDetail = GUIDShipmentOrderDetail
	End Sub
	Public Shared Function OpenByGUIDShipmentOrderDetail(ByVal Connections As Connections, ByVal GUIDShipmentOrderDetail As String) As tbShipmentOrderDetailDataRow
		' "*" loads all columns so every property can be read on the result.
		Return FromDataRow(OpenDataRowByGUIDShipmentOrderDetail(Connections, "*", GUIDShipmentOrderDetail))
	End Function
    Public Shared Function OpenDataRowByGUIDShipmentOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrderDetail As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDShipmentOrderDetailQuery(Connections, Columns, GUIDShipmentOrderDetail), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByGUIDShipmentOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentOrderDetailQuery(Connections, Columns, GUIDShipmentOrderDetail), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Columns is inserted verbatim. For example, "*" yields "Select * From [tbShipmentOrderDetail]
    ''' Where [GUIDShipmentOrderDetail]" followed by the comparison text from SQLIsEqualTo.
    ''' </summary>
    Public Shared Function GetOpenByGUIDShipmentOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrderDetail As String) As String
        Return "Select " & Columns & " From [tbShipmentOrderDetail] Where [GUIDShipmentOrderDetail]" & SQLIsEqualTo(GUIDShipmentOrderDetail) & ""
    End Function

    ''' <summary>
    ''' Returns every detail row under one shipment order, so the table can be empty or hold many
    ''' rows.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDShipmentOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDShipmentOrderQuery(Connections, Columns, GUIDShipmentOrder), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDShipmentOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDShipmentOrder As String) As String
        Return "Select " & Columns & " From [tbShipmentOrderDetail] Where [GUIDShipmentOrder]" & SQLIsEqualTo(GUIDShipmentOrder) & ""
    End Function

    ''' <summary>
    ''' Filters on GUIDOrderDetail and can likewise return any number of rows.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As String
        Return "Select " & Columns & " From [tbShipmentOrderDetail] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
    End Function
    
	Public Overridable Property GUIDShipmentOrderDetail() As String
		Get
			' Concatenating with "" makes the result always a String, empty when the conversion
			' returns Nothing.
			Return "" & ToAdodbGuid(m__Row.Item("GUIDShipmentOrderDetail"))
		End Get
		Set(ByVal Value As String)
            ' The text is converted because the column is typed Guid.
            m__Row.Item("GUIDShipmentOrderDetail") = ToAdoDotNetGuid(Value)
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

	Public Overridable Property QtyScheduled() As Object
		Get
			' The property is typed Object, so whatever NothingIfNull returns for an unset
			' quantity passes through unconverted.
			Return NothingIfNull(m__Row.Item("QtyScheduled"))
		End Get
		Set(ByVal Value As Object)
            ' The value goes through NumericOrEmpty with the table and column names before it is
            ' stored in the Decimal column, so fractional quantities are kept.
            m__Row.Item("QtyScheduled") = NumericOrEmpty(Value, TABLE_NAME, "QtyScheduled")
		End Set
	End Property

End Class
End Namespace
