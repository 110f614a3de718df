Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbPicklistDetailDataRow
	Inherits TableRow
    Public Const SmallColumns As String = "[GUIDPicklist], [GUIDPicklistDetail], [GUIDOrder], [GUIDOrderDetail], [Weight], [Length], [QtyPicked], [WeightPicked], [LengthPicked], [QtyToPick], [GUIDWHLocation], [Sequence], [PickedDate]"
    Private Const TABLE_NAME As String = "tbPicklistDetail"

'--------------------------------------------------------
' --- NewTable GENERATED. Do not edit.
'--------------------------------------------------------
    Public Shared Function NewTable() As DataTable

        Dim Table As DataTable = New DataTable(TABLE_NAME)

        With Table.Columns
            .Add("GUIDPicklist", GetType(Guid))
             .Item("GUIDPicklist").DefaultValue = Guid.Empty
            .Add("GUIDPicklistDetail", GetType(Guid))
             .Item("GUIDPicklistDetail").DefaultValue = Guid.Empty
            .Add("GUIDOrder", GetType(Guid))
             .Item("GUIDOrder").DefaultValue = Guid.Empty
            .Add("GUIDOrderDetail", GetType(Guid))
             .Item("GUIDOrderDetail").DefaultValue = Guid.Empty
            .Add("Weight", GetType(Decimal))
            .Add("Length", GetType(Decimal))
            .Add("QtyPicked", GetType(Decimal))
            .Add("WeightPicked", GetType(Decimal))
            .Add("LengthPicked", GetType(Decimal))
            .Add("QtyToPick", GetType(Decimal))
            .Add("GUIDWHLocation", GetType(Guid))
            .Add("Sequence", GetType(Integer))
            .Add("PickedDate", GetType(DateTime))
        End With
        NewTable = Table
    End Function

    '--------------------------------------------------------
    ' --- NewTable GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbPicklistDetail] WHERE 1 = 0", TABLE_NAME, False)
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
        GenerateUpdateStatement = SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDPicklistDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklistDetail")), AcceptChanges)
    End Function

    '--------------------------------------------------------
    ' --- GenerateUpdateStatementForRow GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        GenerateUpdateStatementForRow = SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDPicklistDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDPicklistDetail")), AcceptChanges)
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
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbPicklistDetailDataRow)
        Dim Collection As ObservableCollection(Of tbPicklistDetailDataRow) = New ObservableCollection(Of tbPicklistDetailDataRow)
        For Each Row As DataRow In Table.Rows
            Collection.Add(New tbPicklistDetailDataRow(Row))
        Next
        Return Collection
    End Function

    '--------------------------------------------------------
    ' --- FromDataRow GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbPicklistDetailDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbPicklistDetailDataRow(Row)
    End Function

    '--------------------------------------------------------
    ' --- Constructor GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Sub New(ByVal Connections As Connections, ByVal GUIDPicklistDetail As String)
        Me.New()
        Me.GUIDPicklistDetail = GUIDPicklistDetail
    End Sub

    '--------------------------------------------------------
    ' --- OpenByGUIDPicklistDetail GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenByGUIDPicklistDetail(ByVal Connections As Connections, ByVal GUIDPicklistDetail As String) As tbPicklistDetailDataRow
        OpenByGUIDPicklistDetail = FromDataRow(OpenDataRowByGUIDPicklistDetail(Connections, "*", GUIDPicklistDetail))
    End Function

    '--------------------------------------------------------
    ' --- OpenDataRowByGUIDPicklistDetail GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataRowByGUIDPicklistDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetail As String) As DataRow
        OpenDataRowByGUIDPicklistDetail = Connections.ReturnDataRow(GetOpenByGUIDPicklistDetailQuery(Connections, Columns, GUIDPicklistDetail), TABLE_NAME)
    End Function

    '--------------------------------------------------------
    ' --- OpenDataTableByGUIDPicklistDetail GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataTableByGUIDPicklistDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetail As String) As DataTable
        OpenDataTableByGUIDPicklistDetail = Connections.ReturnDataTable(GetOpenByGUIDPicklistDetailQuery(Connections, Columns, GUIDPicklistDetail), TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- GetOpenByGUIDPicklistDetailQuery GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GetOpenByGUIDPicklistDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPicklistDetail As String) As String
        GetOpenByGUIDPicklistDetailQuery = "Select " & Columns & " From [tbPicklistDetail] Where [GUIDPicklistDetail]" & SQLIsEqualTo(GUIDPicklistDetail)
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
        GetOpenByGUIDOrderQuery = "Select " & Columns & " From [tbPicklistDetail] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder)
    End Function

    '--------------------------------------------------------
    ' --- OpenDataTableByGUIDOrderDetail GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataTable
        OpenDataTableByGUIDOrderDetail = Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function

    '--------------------------------------------------------
    ' --- GetOpenByGUIDOrderDetailQuery GENERATED. Do not edit.
    '--------------------------------------------------------
    Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As String
        GetOpenByGUIDOrderDetailQuery = "Select " & Columns & " From [tbPicklistDetail] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail)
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
    ' --- Property GUIDPicklistDetail.
    '--------------------------------------------------------
    Public Overridable Property GUIDPicklistDetail As String
        Get
            GUIDPicklistDetail = "" & ToAdodbGuid(m__Row("GUIDPicklistDetail"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDPicklistDetail") = ToAdoDotNetGuid(Value)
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
    ' --- Property GUIDOrderDetail.
    '--------------------------------------------------------
    Public Overridable Property GUIDOrderDetail As String
        Get
            GUIDOrderDetail = "" & ToAdodbGuid(m__Row("GUIDOrderDetail"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDOrderDetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property Weight.
    '--------------------------------------------------------
    Public Overridable Property Weight As Object
        Get
            Weight = NothingIfNull(m__Row("Weight"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Weight") = NumericOrEmpty(Value, TABLE_NAME, "Weight")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property Length.
    '--------------------------------------------------------
    Public Overridable Property Length As Object
        Get
            Length = NothingIfNull(m__Row("Length"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Length") = NumericOrEmpty(Value, TABLE_NAME, "Length")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property QtyPicked.
    '--------------------------------------------------------
    Public Overridable Property QtyPicked As Object
        Get
            QtyPicked = NothingIfNull(m__Row("QtyPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row("QtyPicked") = NumericOrEmpty(Value, TABLE_NAME, "QtyPicked")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property WeightPicked.
    '--------------------------------------------------------
    Public Overridable Property WeightPicked As Object
        Get
            WeightPicked = NothingIfNull(m__Row("WeightPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row("WeightPicked") = NumericOrEmpty(Value, TABLE_NAME, "WeightPicked")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property LengthPicked.
    '--------------------------------------------------------
    Public Overridable Property LengthPicked As Object
        Get
            LengthPicked = NothingIfNull(m__Row("LengthPicked"))
        End Get
        Set(ByVal Value As Object)
            m__Row("LengthPicked") = NumericOrEmpty(Value, TABLE_NAME, "LengthPicked")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property QtyToPick.
    '--------------------------------------------------------
    Public Overridable Property QtyToPick As Object
        Get
            QtyToPick = NothingIfNull(m__Row("QtyToPick"))
        End Get
        Set(ByVal Value As Object)
            m__Row("QtyToPick") = NumericOrEmpty(Value, TABLE_NAME, "QtyToPick")
        End Set
    End Property

    '--------------------------------------------------------
    ' --- Property GUIDWHLocation.
    '--------------------------------------------------------
    Public Overridable Property GUIDWHLocation As String
        Get
            GUIDWHLocation = "" & ToAdodbGuid(m__Row("GUIDWHLocation"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDWHLocation") = ToAdoDotNetGuid(Value)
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

    '--------------------------------------------------------
    ' --- Property PickedDate.
    '--------------------------------------------------------
    Public Overridable Property PickedDate As Object
        Get
            PickedDate = NothingIfNull(m__Row("PickedDate"))
        End Get
        Set(ByVal Value As Object)
            m__Row("PickedDate") = DateOrEmpty(Value, TABLE_NAME, "PickedDate")
        End Set
    End Property

End Class
End Namespace
