Imports ACCTivateApp

Public Class OrderListViewModel
    Inherits ListViewModel

    Sub New(ByVal User As ACCTivateApp.ACCTivateAppInterfaces.IUser)
        MyBase.New(User, False)

        _ItemType = ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes.SalesDocument

        _NewItemTypeName = "Sales Order"

        _ItemTypeNamePlural = "Sales Documents"

        _CanAddNew = True

        'For Filtering
        With Me.FilterInfo.FieldValueList

            ' Text-typed lists alternate a stored code with its display label, so "O,Order" shows
            ' Order and filters on O.
            .Add("Type", ACCTivate.FieldValueType.Text, "O,Order,Q,Quote,S,Service Order,C,Credit Memo")

            .Add("OrderStatus", ACCTivate.FieldValueType.Text, "Q,Quoted,B,Booked,S,Scheduled,C,Completed,X,Cancelled,K,Backordered,R,Rejected")

            ' With True, the third argument is a query whose [Value] column supplies the choices.
            ' With False, it is a literal comma-separated list.
            .Add("Class", True, "SELECT [FullName] AS [Value] FROM tbClass WHERE IsActive=1")
            .Add("CustomerType", True, "SELECT [CustomerType] AS [Value] FROM tbCustomerTypeInfo WHERE Active=1")
            .Add("SalespersonName", True, "SELECT [Name] AS [Value] FROM tbSalespersonInfo WHERE Status=1")
            .Add("TermsCode", True, "SELECT TermsCode AS [Value] FROM tbTermsCode WHERE Status=1")
            .Add("CurrencyCode", True, "SELECT CurrencyCode AS [Value] FROM tbCurrency WHERE IsActive=1")

            'We only list non-deactivate users in the filters
            .Add("StatusBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")

            ' Unlike the other lookups, this query has no active flag, so every workflow status is
            ' offered.
            .Add("WorkflowStatus", True, "SELECT Description AS [Value] FROM tbOrderWorkFlowStatus")

            'We only list non-deactivate users in the filters
            .Add("WorkFlowStatusChangedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")

            'We only list non-deactivate users in the filters
            .Add("UpdatedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")

            ' An empty list offers no preset choices for this column.
            .Add("CustomerID", False, "")

            .Add("BranchID", True, "SELECT BranchID AS [Value] FROM tbBranch WHERE Active=1")

            .Add("OrderNumber", False, "")

            .Add("OriginType", ACCTivate.FieldValueType.Text, "M,Manual,E,EDI,W,Web")

            .Add("Route", True, "SELECT [Route] AS [Value] FROM tbRoute WHERE Active=1")


            ' These lists are plain values rather than code/label pairs, so No and Yes are both
            ' stored and shown.
            .Add("Completed", False, "No,Yes")

            .Add("Printed", False, "No,Yes")

            .Add("PickTicketPrinted", False, "No,Yes")

            .Add("ShippingDocumentPrinted", False, "No,Yes")

            'We only list non-deactivate users in the filters
            .Add("CreditApprovedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")

            .Add("ManualHold", False, "No,Yes")

            'We only list non-deactivate users in the filters
            .Add("HoldReleasedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")

            .Add("Taxable", False, "No,Yes")

            ' Two literal values, not a code/label pair.
            .Add("DiscountType", False, "$,%")

        End With

    End Sub

    'True means only consider the current ranked node to determine what column values
    'are possible when picking values to filter on
    Protected Overrides ReadOnly Property LocalRanking As Boolean = False

    Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenOrder
        End Get
    End Property

    Public Shared ReadOnly Property BlankCaption As String = "Sales Document List"

    ''' <summary>
    ''' The token from _CTSourceMeta is handed to the query so that the column load can be
    ''' cancelled.
    ''' </summary>
    Protected Overrides Sub DoQueryFilterColumns()
        'On configuration of the model, this is called once to load the data grid
        'with the initial data.

        'Creat the query object to be userd by the provider.
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)

        'Specify the data to be loaded
        FilterColumns = New NotifyTaskCompletion(Of DataTable)( _
            queries.GetOrderFilterColumnsAsync(_CTSourceMeta.Token))

    End Sub

    ''' <summary>
    ''' The provider gets separate count and range queries rather than a full result set.
    ''' FilterString, FilterExpression and SortAscending are read now, so later changes need this to
    ''' run again.
    ''' </summary>
    Protected Overrides Sub DoQueryData()
        'On configuration of the model, this is called once to load the data grid
        'with the initial data.

        'Creat the query object to be userd by the provider.
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)

        'Specify the data to be loaded
        _ListDataPending = New NotifyTaskCompletionCollection( _
            New PresentationListProvider(_User, _
            FilterString, _
            FilterExpression, _
            SortAscending, _
            New PresentationListProvider.GetCountAsyncDelegate(AddressOf queries.GetOrderCountAsync), _
            New PresentationListProvider.GetRangeAsyncDelegate(AddressOf queries.GetOrderListAsync)))

    End Sub

    Public Overrides ReadOnly Property PanelColumns() As String() = ACCTivate.DataPresentation.Queries.OrderListColumns

End Class
