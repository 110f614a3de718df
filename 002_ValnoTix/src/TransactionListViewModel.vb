' Sets up a list model for transactions. The constructor sets the item type and plural name,
' disallows adding, and registers where each filterable field gets its values: queries, CSV
' strings or boolean labels. The overrides load filter columns and list data through a Queries
' object built for the current user. Filter columns run under the _CTSourceMeta cancellation
' token. List data goes through a PresentationListProvider that is given the count and list
' functions along with the current filter and sort state.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class TransactionListViewModel
    Inherits ListViewModel

    Sub New(ByVal User As IUser)
        MyBase.New(User, False)
        _ItemType = DataPresentationTypes.dpType_Transaction
        _ItemTypeNamePlural = "Transactions"
        _CanAddNew = False

        With FilterInfo.FieldValueList
            ' OpenedBy, PostedToINVBy and VoidedBy share this query, so they offer only active
            ' tbAccess IDs.
            .Add("OpenedBy", FieldValueType.ValueTypeQuery, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            ' Read as code and label pairs, for example A with Adjustment and X with Transfer.
            .Add("TransactionType", FieldValueType.ValueTypeCSVString, "A,Adjustment,P,Assembly,V,Balance Adjustment,N,Count,I,Issue,L,Landed Cost,R,Receipt,X,Transfer")
            .Add("PostedToINV", FieldValueType.ValueTypeBoolean, "No,Yes")
            .Add("PostedToINVBy", FieldValueType.ValueTypeQuery, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("VoidedBy", FieldValueType.ValueTypeQuery, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            ' Warehouse and DestWarehouse both list every WarehouseID from tbWarehouse.
            .Add("Warehouse", FieldValueType.ValueTypeQuery, "SELECT WarehouseID AS [Value] FROM tbWarehouse")
            .Add("DestWarehouse", FieldValueType.ValueTypeQuery, "SELECT WarehouseID AS [Value] FROM tbWarehouse")
        End With
    End Sub

    Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenTransaction
        End Get
    End Property

    Protected Overrides Sub DoQueryFilterColumns()
        Dim Queries As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' The task is wrapped so FilterColumns can report completion, and the token lets the
        ' column query be cancelled.
        FilterColumns = New NotifyTaskCompletion(Of DataTable)(Queries.GetTransactionFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub

    Protected Overrides Sub DoQueryData()
        Dim Queries As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' Count and list queries are passed as delegates, leaving the provider to call them with
        ' the filter and sort values captured here.
        _ListDataPending = New NotifyTaskCompletionCollection(New PresentationListProvider(_User, FilterString, FilterExpression, SortAscending, AddressOf Queries.GetTransactionCountAsync, AddressOf Queries.GetTransactionListAsync))
    End Sub

    Protected Overrides ReadOnly Property LocalRanking As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property BlankCaption As String
        Get
            Return "Transaction List"
        End Get
    End Property

    Public Overrides ReadOnly Property PanelColumns As String() = Queries.TransactionPanelColumns

End Class
