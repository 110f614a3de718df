Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbPicklistDetailLotDataRow
    Inherits TableRow
    Public Const SmallColumns As String = "[GUIDPicklist], [GUIDPicklistDetail], [GUIDPicklistDetailLot], [GUIDINVLotSerial], [GUIDOrder], [GUIDOrderDetail], [QtyPicked], [WeightPicked], [LengthPicked], [QtyToPick]"
    Private Const TABLE_NAME As String = "tbPicklistDetailLot"
    ''' <summary>
    ''' Return a datatable with the same schema as this table
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        ' Builds the schema in memory with no database round trip. Column names and types have to
        ' be kept in step by hand with the server table and with SmallColumns.
        NewTable = New DataTable(TABLE_NAME)
        NewTable.Columns.Add("GUIDPicklist", GetType(System.Guid))
        NewTable.Columns("GUIDPicklist").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("GUIDPicklistDetail", GetType(System.Guid))
        NewTable.Columns("GUIDPicklistDetail").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("GUIDPicklistDetailLot", GetType(System.Guid))
        NewTable.Columns("GUIDPicklistDetailLot").DefaultValue = System.Guid.Empty
        ' GUIDINVLotSerial is the only Guid column with no default. A new row holds DBNull here
        ' until it is set, while the other Guid columns start as Guid.Empty.
        NewTable.Columns.Add("GUIDINVLotSerial", GetType(System.Guid))
        NewTable.Columns.Add("GUIDOrder", GetType(System.Guid))
        NewTable.Columns("GUIDOrder").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("GUIDOrderDetail", GetType(System.Guid))
        NewTable.Columns("GUIDOrderDetail").DefaultValue = System.Guid.Empty
        ' The four Decimal columns have no default either, so a new row leaves them DBNull rather
        ' than zero.
        NewTable.Columns.Add("QtyPicked", GetType(Decimal))
        NewTable.Columns.Add("WeightPicked", GetType(Decimal))
        NewTable.Columns.Add("LengthPicked", GetType(Decimal))
        NewTable.Columns.Add("QtyToPick", GetType(Decimal))
    End Function
    ''' <summary>
    ''' Return a datatable with the same schema as this table
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 returns no rows, only the column layout the server reports. This overload
        ' therefore follows the live table rather than the hand-built schema above.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbPicklistDetailLot] WHERE 1 = 0", TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Create a new Row in the table
    ''' </summary>
    Public Sub New()
        ' Adding the row to its own private table puts it in the Added state instead of leaving it
        ' detached.
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Add a new row to the table
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Attach to an existing row
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub
    ''' <summary>
    ''' Generate an SQL update statement
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        ' The update finds its target by GUIDPicklistDetailLot alone, so that column must hold the
        ' key of the record to change. The order and picklist Guids are not part of the match.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPicklistDetailLot]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(Me.m__Row, "GUIDPicklistDetailLot")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Generate an SQL update statment for a row from this table
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPicklistDetailLot]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklistDetailLot")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Generate a list of update statements for all modified rows in Table
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        ' Every row is passed to the generator, not only changed ones, and rows for which it
        ' returns Nothing add no command. Statements is appended to and never cleared, so it must
        ' not be Nothing. Commands follow the order of Table.Rows.
        For Each m__Row As DataRow In Table.Rows
            Dim SQLCommand As SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            If SQLCommand IsNot Nothing Then
                Statements.Add(SQLCommand)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Create a collection of table rows from a datatable
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbPicklistDetailLotDataRow)
        Dim Result As New ObjectModel.ObservableCollection(Of tbPicklistDetailLotDataRow)
        For Each m__Row As DataRow In Table.Rows
            Result.Add(New tbPicklistDetailLotDataRow(m__Row))
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Called when inserting a row in a grid
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbPicklistDetailLotDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbPicklistDetailLotDataRow(Row)
    End Function
    ''' <summary>
    ''' Create a row and set the Table Keys
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDPicklistDetailLot As String)
        ' Me.New() runs first so that the key given here replaces the Guid.Empty default.
        Me.New()
        Me.GUIDPicklistDetailLot = GUIDPicklistDetailLot
    End Sub
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenByGUIDPicklistDetailLot(ByVal Connections As Connections, ByVal GUIDPicklistDetailLot As String) As tbPicklistDetailLotDataRow
        ' Returns Nothing when no row comes back, because FromDataRow maps a missing row to
        ' Nothing.
        Return FromDataRow(OpenDataRowByGUIDPicklistDetailLot(Connections, "*", GUIDPicklistDetailLot))
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDPicklistDetailLot(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetailLot As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDPicklistDetailLotQuery(Connections, Columns, GUIDPicklistDetailLot), TABLE_NAME)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDPicklistDetailLot(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetailLot As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDPicklistDetailLotQuery(Connections, Columns, GUIDPicklistDetailLot), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function GetOpenByGUIDPicklistDetailLotQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetailLot As String) As String
        ' Columns goes into the SELECT exactly as given, so it must be a valid column list such as
        ' "*" or SmallColumns.
        Return "Select " & Columns & " From [tbPicklistDetailLot] Where [GUIDPicklistDetailLot]" & SQLIsEqualTo(GUIDPicklistDetailLot) & ""
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDPicklist(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklist As String) As DataTable
        ' Returns a table because several lot rows may share one GUIDPicklist.
        Return Connections.ReturnDataTable(GetOpenByGUIDPicklistQuery(Connections, Columns, GUIDPicklist), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function GetOpenByGUIDPicklistQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklist As String) As String
        Return "Select " & Columns & " From [tbPicklistDetailLot] Where [GUIDPicklist]" & SQLIsEqualTo(GUIDPicklist) & ""
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataTable
        ' Returns a table because several lot rows may share one GUIDOrder.
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
        Return "Select " & Columns & " From [tbPicklistDetailLot] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDPicklist() As String
        Get
            ' The Guid is exposed as a string. The "" prefix makes the getter yield a String even
            ' when the conversion gives Nothing.
            Return "" & ToAdodbGuid(m__Row.Item("GUIDPicklist"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDPicklist") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDPicklistDetail() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDPicklistDetail"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDPicklistDetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDPicklistDetailLot() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDPicklistDetailLot"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDPicklistDetailLot") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDINVLotSerial() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDINVLotSerial"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDINVLotSerial") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDOrder() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrder"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDOrder") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDOrderDetail() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrderDetail"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDOrderDetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' Numeric
    ''' </summary>
    Public Overridable Property QtyPicked() As Object
        Get
            ' The value comes back as Object rather than Decimal, so callers must convert it
            ' before doing arithmetic.
            Return NothingIfNull(m__Row.Item("QtyPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row.Item("QtyPicked") = NumericOrEmpty(Value, TABLE_NAME, "QtyPicked")
        End Set
    End Property
    ''' <summary>
    ''' Numeric
    ''' </summary>
    Public Overridable Property WeightPicked() As Object
        Get
            Return NothingIfNull(m__Row.Item("WeightPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row.Item("WeightPicked") = NumericOrEmpty(Value, TABLE_NAME, "WeightPicked")
        End Set
    End Property
    ''' <summary>
    ''' Numeric
    ''' </summary>
    Public Overridable Property LengthPicked() As Object
        Get
            Return NothingIfNull(m__Row.Item("LengthPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row.Item("LengthPicked") = NumericOrEmpty(Value, TABLE_NAME, "LengthPicked")
        End Set
    End Property
    ''' <summary>
    ''' Numeric
    ''' </summary>
    Public Overridable Property QtyToPick() As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyToPick"))
        End Get
        Set(ByVal Value As Object)
            m__Row.Item("QtyToPick") = NumericOrEmpty(Value, TABLE_NAME, "QtyToPick")
        End Set
    End Property
End Class
End Namespace
