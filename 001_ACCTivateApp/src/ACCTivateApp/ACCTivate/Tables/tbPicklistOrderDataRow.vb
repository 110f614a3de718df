Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbPicklistOrderDataRow
	Inherits TableRow
    Public Const SmallColumns As String = "[GUIDPicklist], [GUIDPicklistOrder], [GUIDOrder], [GUIDInvoice], [Sequence]"
    Private Const TABLE_NAME As String = "tbPicklistOrder"

'--------------------------------------------------------
' --- NewTable GENERATED. Do not edit.
'--------------------------------------------------------
    Public Shared Function NewTable() As DataTable

        Dim Table As DataTable = New DataTable(TABLE_NAME)

        With Table.Columns
            .Add("GUIDPicklist", GetType(Guid))
             .Item("GUIDPicklist").DefaultValue = Guid.Empty
            .Add("GUIDPicklistOrder", GetType(Guid))
             .Item("GUIDPicklistOrder").DefaultValue = Guid.Empty
            .Add("GUIDOrder", GetType(Guid))
             .Item("GUIDOrder").DefaultValue = Guid.Empty
            .Add("GUIDInvoice", GetType(Guid))
            .Add("Sequence", GetType(Integer))
        End With
        NewTable = Table
    End Function

    '--------------------------------------------------------
    ' --- NewTable GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbPicklistOrder] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- Constructor GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Sub New()
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    '--------------------------------------------------------
    ' --- Constructor GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Sub New(ByVal Table As DataTable)
	    m__Row = Table.NewRow()
	    Table.Rows.Add(m__Row)
	End Sub

    '--------------------------------------------------------
    ' --- Constructor GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    '--------------------------------------------------------
    ' --- GenerateUpdateStatement GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        GenerateUpdateStatement = SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPicklistOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklistOrder")), AcceptChanges)
    End Function

    '--------------------------------------------------------
    ' --- GenerateUpdateStatementForRow GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        GenerateUpdateStatementForRow = SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPicklistOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklistOrder")), AcceptChanges)
    End Function

    '--------------------------------------------------------
    ' --- GenerateUpdateStatementsForTable GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each m__Row As DataRow In Table.Rows
			Dim Statement As SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
			If Not Statement Is Nothing Then Statements.Add(Statement)
        Next
    End Sub

    '--------------------------------------------------------
    ' --- CollectionFromTable GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbPicklistOrderDataRow)
        Dim Collection As ObservableCollection(Of tbPicklistOrderDataRow) = New ObservableCollection(Of tbPicklistOrderDataRow)
        For Each Row As DataRow In Table.Rows
            Collection.Add(New tbPicklistOrderDataRow(Row))
        Next
        Return Collection
    End Function

    '--------------------------------------------------------
    ' --- FromDataRow GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbPicklistOrderDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbPicklistOrderDataRow(Row)
    End Function

    '--------------------------------------------------------
    ' --- Constructor GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Sub New(ByVal Connections As Connections, ByVal GUIDPicklistOrder As String)
        Me.New()
        Me.GUIDPicklistOrder = GUIDPicklistOrder
    End Sub

    '--------------------------------------------------------
    ' --- OpenByGUIDPicklistOrder GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenByGUIDPicklistOrder(ByVal Connections As Connections, ByVal GUIDPicklistOrder As String) As tbPicklistOrderDataRow
        OpenByGUIDPicklistOrder = FromDataRow(OpenDataRowByGUIDPicklistOrder(Connections, "*", GUIDPicklistOrder))
    End Function

    '--------------------------------------------------------
    ' --- OpenDataRowByGUIDPicklistOrder GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataRowByGUIDPicklistOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistOrder As String) As DataRow
        OpenDataRowByGUIDPicklistOrder = Connections.ReturnDataRow(GetOpenByGUIDPicklistOrderQuery(Connections, Columns, GUIDPicklistOrder), TABLE_NAME)
    End Function

    '--------------------------------------------------------
    ' --- OpenDataTableByGUIDPicklistOrder GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataTableByGUIDPicklistOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistOrder As String) As DataTable
        OpenDataTableByGUIDPicklistOrder = Connections.ReturnDataTable(GetOpenByGUIDPicklistOrderQuery(Connections, Columns, GUIDPicklistOrder), TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- GetOpenByGUIDPicklistOrderQuery GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GetOpenByGUIDPicklistOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistOrder As String) As String
        GetOpenByGUIDPicklistOrderQuery = "Select " & Columns & " From [tbPicklistOrder] Where [GUIDPicklistOrder]" & SQLIsEqualTo(GUIDPicklistOrder)
    End Function

    '--------------------------------------------------------
    ' --- OpenDataTableByGUIDOrder GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataTable
        OpenDataTableByGUIDOrder = Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- GetOpenByGUIDOrderQuery GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
        GetOpenByGUIDOrderQuery = "Select " & Columns & " From [tbPicklistOrder] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder)
    End Function

    '--------------------------------------------------------
    ' --- OpenDataTableByGUIDInvoice GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataTableByGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As DataTable
        OpenDataTableByGUIDInvoice = Connections.ReturnDataTable(GetOpenByGUIDInvoiceQuery(Connections, Columns, GUIDInvoice), TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- GetOpenByGUIDInvoiceQuery GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GetOpenByGUIDInvoiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As String
        GetOpenByGUIDInvoiceQuery = "Select " & Columns & " From [tbPicklistOrder] Where [GUIDInvoice]" & SQLIsEqualTo(GUIDInvoice)
    End Function

    '--------------------------------------------------------
    ' --- Property GUIDPicklist.
    '--------------------------------------------------------
    Public Overridable Property GUIDPicklist As String
        Get
            GUIDPicklist = "" & ToAdodbGuid(m__Row("GUIDPicklist"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDPicklist") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property GUIDPicklistOrder.
    '--------------------------------------------------------
    Public Overridable Property GUIDPicklistOrder As String
        Get
            GUIDPicklistOrder = "" & ToAdodbGuid(m__Row("GUIDPicklistOrder"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDPicklistOrder") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property GUIDOrder.
    '--------------------------------------------------------
    Public Overridable Property GUIDOrder As String
        Get
            GUIDOrder = "" & ToAdodbGuid(m__Row("GUIDOrder"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDOrder") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property GUIDInvoice.
    '--------------------------------------------------------
    Public Overridable Property GUIDInvoice As String
        Get
            GUIDInvoice = "" & ToAdodbGuid(m__Row("GUIDInvoice"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDInvoice") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property Sequence.
    '--------------------------------------------------------
    Public Overridable Property Sequence As Object
        Get
            Sequence = NothingIfNull(m__Row("Sequence"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Sequence") = NumericOrEmpty(Value, TABLE_NAME, "Sequence")
        End Set
    End Property

End Class
End Namespace
