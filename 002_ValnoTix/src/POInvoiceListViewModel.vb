' Sets up the shared list view model for purchase invoices. The constructor fills inherited
' settings and two filter fields. The overrides supply the invoice queries when the base class
' asks for filter columns or list data, and each query is built from the user passed in.
Imports ACCTivateApp

Public Class POInvoiceListViewModel
  Inherits ListViewModel


  Protected Overrides ReadOnly Property LocalRanking As Boolean = False

  Public Shared ReadOnly Property BlankCaption As String = "Purchase Invoice List"

  Public Sub New(User As ACCTivateApp.ACCTivateAppInterfaces.IUser)
    MyBase.New(User, False)
    _ItemType = ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes.POInvoice
    _NewItemTypeName = "Purchase Invoice"
    _ItemTypeNamePlural = "Invoices"
    _CanAddNew = False
    With Me.FilterInfo.FieldValueList
      .Add("PONumber", False, "")
      .Add("VendorID", False, "")
    End With
  End Sub

  Public Overrides ReadOnly Property OpenItem As Windows.Input.RoutedCommand
    Get
      Return PresentationCommands.OpenPOInvoice
    End Get
  End Property


  Protected Overrides Sub DoQueryFilterColumns()
    Dim q As New ACCTivate.DataPresentation.Queries(_User)
    ' The token from _CTSourceMeta goes into the query, so cancelling that source also reaches the
    ' filter-column request.
    FilterColumns = New NotifyTaskCompletion(Of DataTable)(q.GetPOInvoiceFilterColumnsAsync(_CTSourceMeta.Token))
  End Sub

  Protected Overrides Sub DoQueryData()
    Dim q As New ACCTivate.DataPresentation.Queries(_User)
    ' The count and page methods are passed as delegates rather than called here, so
    ' PresentationListProvider decides when they run, using the filter string, filter expression
    ' and sort direction read at this point.
    _ListDataPending = New NotifyTaskCompletionCollection(New PresentationListProvider(_User,
                                                                                       FilterString,
                                                                                       FilterExpression,
                                                                                       SortAscending,
                                                                                       AddressOf q.GetPOInvoiceCountAsync,
                                                                                       AddressOf q.GetPOInvoiceListAsync))
  End Sub

  Public Overrides ReadOnly Property PanelColumns As String() = ACCTivateApp.ACCTivate.DataPresentation.Queries.POInvoicePanelColumns


End Class
