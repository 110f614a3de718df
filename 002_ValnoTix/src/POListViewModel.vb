' Configures the generic list view model for purchase orders: the item type, the new-item label,
' the filterable fields and their value sources, and the open command. Its overrides hand the base
' class the Queries methods for filter columns, row count and row ranges.
Imports ACCTivateApp
Public Class POListViewModel
    Inherits ListViewModel

    Protected Overrides ReadOnly Property LocalRanking As Boolean = False
    Public Shared ReadOnly Property BlankCaption As String = "Purchase Order List"

    Public Sub New(User As ACCTivateAppInterfaces.IUser)
        MyBase.New(User, False)

        ' Space for column-specific initialization.
        _ItemType = ACCTivateAppInterfaces.DataPresentationTypes.PurchaseOrder
        _NewItemTypeName = "Purchase Order"
        _CanAddNew = True
        ' The value sources take three forms here: a True flag with a SQL query that returns a
        ' Value column, a False flag with a comma-separated list, or a Character type with
        ' alternating code and label entries.
        With Me.FilterInfo.FieldValueList
            .Add("ApprovedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("EnteredBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("IssuedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("PONumber", False, "")
            .Add("POStatus", ACCTivate.FieldValueType.Character, "E,Entered,Q,Request for quote,X,Cancelled,C,Completed,A,Pending approval,I,Issued")
            .Add("Printed", False, "No,Yes")
            .Add("RequestedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("StatusChangedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("Terms", True, "SELECT TermsCode AS [Value] FROM tbTermsCode WHERE Status=1")
            .Add("Type", ACCTivate.FieldValueType.Character, "D,Drop Ship,P,Special Order,S,Standard")
            .Add("CurrencyCode", True, "SELECT CurrencyCode AS [Value] FROM tbCurrency WHERE IsActive=1")
        End With
    End Sub

    Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenPO
        End Get
    End Property

    Protected Overrides Sub DoQueryFilterColumns()
        Dim Queries As New ACCTivate.DataPresentation.Queries(_User)
        ' The token from _CTSourceMeta is passed to the query so the query can be cancelled
        ' through that source.
        FilterColumns = New NotifyTaskCompletion(Of DataTable)(Queries.GetPOFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub

    Protected Overrides Sub DoQueryData()
        ' The provider receives the current filter, the sort direction and two delegates, one for
        ' the total count and one for a range of rows, rather than a fully loaded list.
        Dim Queries As New ACCTivate.DataPresentation.Queries(_User)
        ' Pass a bunch of values to our provider
        _ListDataPending = New NotifyTaskCompletionCollection(New PresentationListProvider(_User,
                                                                                                              FilterString,
                                                                                                              FilterExpression,
                                                                                                              SortAscending,
                                                                                                              New PresentationListProvider.GetCountAsyncDelegate(AddressOf Queries.GetPOCountAsync),
                                                                                                              New PresentationListProvider.GetRangeAsyncDelegate(AddressOf Queries.GetPOListAsync)))
    End Sub

    ''' <summary>
    ''' Read once, when the instance is constructed, from the shared POPanelColumns array.
    ''' </summary>
    Private _PanelColumns As String() = ACCTivate.DataPresentation.Queries.POPanelColumns
    Public Overrides ReadOnly Property PanelColumns As String()
        Get
            Return _PanelColumns
        End Get
    End Property


End Class
