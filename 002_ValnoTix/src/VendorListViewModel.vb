' Vendor list model that sets up the filterable fields and supplies the base list class with
' vendor queries for filter columns and for paged rows.
Imports System.Windows
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class VendorListViewModel
    Inherits ListViewModel

    Protected Overrides ReadOnly Property LocalRanking As Boolean = False
    Public Shared ReadOnly Property BlankCaption As String = "Vendor List"

    Public Sub New(User As IUser)
        MyBase.New(User, True)
        _ItemType = DataPresentationTypes.Vendor
        _CanAddNew = False
        _ItemTypeNamePlural = "Vendors"
        ' VendorType takes its choices from a SQL query on tbVendorType; the other entries use
        ' fixed comma-separated choices or none.
        With FilterInfo.FieldValueList
            .Add("VendorID", False, "")
            .Add("Active", False, "No,Yes")
            .Add("IsTaxOnTax", False, "No,Yes")
            .Add("VendorType", True,
                 "SELECT Name AS [Value] FROM tbVendorType")
        End With
    End Sub
    Public Overrides ReadOnly Property OpenItem As Input.RoutedCommand
        Get
            Return PresentationCommands.OpenVendor
        End Get
    End Property

#Region "Load list data"
    Protected Overrides Sub DoQueryFilterColumns()
        Dim Query As New ACCTivate.DataPresentation.Queries(_User)
        FilterColumns = New NotifyTaskCompletion(Of DataTable)(
            Query.GetVendorFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub
    Public ReadOnly Property PageSize As Integer = 1000

    Protected Overrides Sub DoQueryData()
        Dim Query As New ACCTivate.DataPresentation.Queries(_User)
        ' Rows are fetched through the count and list query delegates using the current filter and
        ' sort, in pages of PageSize (1000) rows.
        _ListDataPending = New NotifyTaskCompletionCollection(
            New PresentationListProvider(_User, FilterString, FilterExpression, Me.SortAscending,
                                         AddressOf Query.GetVendorCountAsync,
                                         AddressOf Query.GetVendorListAsync),
            Me.PageSize)
    End Sub
#End Region

    Public Overrides ReadOnly Property PanelColumns As String() = ACCTivate.DataPresentation.Queries.VendorPanelColumns

End Class
