' Configures the generic list view for invoices. It fixes the item type and labels, turns off
' adding new items, and registers the fields users can filter on, with value sources for each. It
' also supplies the invoice-specific asynchronous queries for filter columns and paged list data,
' plus the command used to open an item.
Imports ACCTivateApp

Public Class InvoiceListViewModel
    Inherits ListViewModel

    Protected Overrides ReadOnly Property LocalRanking As Boolean = False
    Public Shared ReadOnly Property BlankCaption As String = "Invoice List"

    Public Sub New(User As ACCTivateAppInterfaces.IUser)
        MyBase.New(User, False)

        _ItemType = ACCTivateAppInterfaces.DataPresentationTypes.Invoice
        _NewItemTypeName = "Invoice"
        _ItemTypeNamePlural = "Invoices"

        _CanAddNew = False

        ' Fields added with only a name have no value source. The user fields draw their choices
        ' from a query over active tbAccess rows, returned in a column named Value. Completed and
        ' InDispute offer a fixed comma-separated No/Yes list.
        With FilterInfo.FieldValueList
            .Add("CustomerID")
            .Add("InvoiceNumber")
            .Add("OrderNumber")
            .Add("EnteredBy", ACCTivate.FieldValueType.Query, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("HoldReleasedBy", ACCTivate.FieldValueType.Query, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("CreatedBy", ACCTivate.FieldValueType.Query, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("UpdatedBy", ACCTivate.FieldValueType.Query, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("Completed", ACCTivate.FieldValueType.List, "No,Yes")
            .Add("InDispute", ACCTivate.FieldValueType.List, "No,Yes")
        End With
    End Sub

    Public Overrides ReadOnly Property OpenItem As Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenInvoice
        End Get
    End Property

    Protected Overrides Sub DoQueryFilterColumns()
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        ' The shared cancellation token lets the pending filter-column load be cancelled.
        FilterColumns = New NotifyTaskCompletion(Of DataTable)(queries.GetInvoiceFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub

    Protected Overrides Sub DoQueryData()
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        ' The provider receives the current filter and sort plus separate count and page
        ' delegates. The result is held in _ListDataPending rather than replacing the shown data
        ' directly.
        _ListDataPending = New NotifyTaskCompletionCollection(
            New PresentationListProvider(_User, FilterString, FilterExpression, SortAscending,
            AddressOf queries.GetInvoiceCountAsync,
            AddressOf queries.GetInvoiceListAsync))
    End Sub

    Public Overrides ReadOnly Property PanelColumns As String() = ACCTivate.DataPresentation.Queries.InvoiceListColumns
End Class
