' Configures the product list on top of the shared ListViewModel. The constructor sets the item
' type, its display names and the value source offered for each filterable field. The overrides
' supply the open command, the panel columns and the two queries. Both queries are built from
' DataPresentation.Queries for the current user. DoQueryFilterColumns and DoQueryData start their
' asynchronous work and return without awaiting it, leaving the results wrapped in task-completion
' objects.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp

Public Class ProductListViewModel
    Inherits ListViewModel

    ''' <summary>
    ''' _ItemType marks this list as holding products, the two names label a single item and the
    ''' plural, and _CanAddNew allows new products to be added from this list.
    ''' </summary>
    Public Sub New(ByVal User As ACCTivateAppInterfaces.IUser)
        MyBase.New(User, True)
        _ItemType = ACCTivateAppInterfaces.DataPresentationTypes.Product
        _NewItemTypeName = "Product"
        _ItemTypeNamePlural = "Products"
        _CanAddNew = True

        ' Each entry names a filter field and the source of its allowed values: Constant gives a
        ' comma-separated list, SQL a query returning one Value column, and SQLKeyValue a query
        ' returning Key and Value columns.
        With FilterInfo.FieldValueList
            .Add("ProductID", FieldValueType.Constant, "")
            .Add("TaxInPrice", FieldValueType.Constant, "No,Yes")
            .Add("AllowOverride", FieldValueType.Constant, "No,Yes")
            .Add("AllowZero", FieldValueType.Constant, "No,Yes")
            .Add("Unit", FieldValueType.SQL, "SELECT DISTINCT Unit AS [Value] FROM tbProductUnit WHERE Active=1")
            .Add("VariableWeight", FieldValueType.Constant, "No,Yes")
            .Add("VariableLength", FieldValueType.Constant, "No,Yes")
            .Add("ProductPriceCategory", FieldValueType.SQL, "SELECT DISTINCT ProductPriceCategory AS [Value] FROM tbProduct WHERE ProductPriceCategory<>''")
            .Add("PriceByCategory", FieldValueType.Constant, "No,Yes")
            .Add("SalesCategory", FieldValueType.SQLKeyValue, "SELECT SalesCategory AS [Key],Description AS [Value] FROM tbProductSalesCategory WHERE Active=1")
            .Add("Discontinued", FieldValueType.Constant, "No,Yes")
            .Add("CostMethod", FieldValueType.SQLKeyValue, "SELECT CostMethod AS [Key],Description AS [Value] FROM tbProductCostMethod WHERE Active=1")
            .Add("ProductType", FieldValueType.SQLKeyValue, "SELECT ProductType AS [Key],Description AS [Value] FROM tbProductType WHERE Active=1")
            .Add("ControlType", FieldValueType.SQLKeyValue, "SELECT InventoryControlType AS [Key],Description AS [Value] FROM tbProductControlType WHERE Active=1")
            ' ConstantKeyValue strings are written as alternating key,label pairs, so the leading
            ' empty entry pairs a blank key with None, and K pairs with Kit (Standard).
            .Add("AssemblyType", FieldValueType.ConstantKeyValue, ",None,A,Assembly (Standard),C,Assembly (Custom),V,Assembly (Process),S,Assortment,K,Kit (Standard),B,Kit (Custom)")
            .Add("CreatedBy", FieldValueType.SQL, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("UpdatedBy", FieldValueType.SQL, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
            .Add("Active", FieldValueType.Constant, "No,Yes")
            .Add("Popup", FieldValueType.Constant, "No,Yes")
            .Add("VariableHeight", FieldValueType.Constant, "No,Yes")
            .Add("VariableVolume", FieldValueType.Constant, "No,Yes")
            .Add("VariableWidth", FieldValueType.Constant, "No,Yes")
            .Add("NotForResale", FieldValueType.Constant, "No,Yes")
            .Add("ItemType", FieldValueType.Constant, "Non-inventoried,Inventoried,Drop Ship only,Special order only,Labor,Other charge,Shipping")
            .Add("AvailOnWeb", FieldValueType.Constant, "No,Yes")
            .Add("ShipCompleteLots", FieldValueType.Constant, "No,Yes")
            .Add("POPopup", FieldValueType.Constant, "No,Yes")
            .Add("Discountable", FieldValueType.Constant, "No,Yes")
            .Add("SalesUnit", FieldValueType.SQL, "SELECT DISTINCT Unit AS [Value] FROM tbProductUnit WHERE Active=1")
            .Add("PurchaseUnit", FieldValueType.SQL, "SELECT DISTINCT Unit AS [Value] FROM tbProductUnit WHERE Active=1")
            .Add("PackageUnit", FieldValueType.SQL, "SELECT DISTINCT Unit AS [Value] FROM tbProductUnit WHERE Active=1")
            .Add("ProductClassID", FieldValueType.SQLKeyValue, "SELECT ProductClassID AS [Key],Description AS [Value] FROM tbProductClass WHERE Active=1")
            .Add("PreferredVendorID", FieldValueType.SQL, "SELECT VendorID AS [Value] FROM tbVendor WHERE Active=1")
            .Add("ListPriceType", FieldValueType.ConstantKeyValue, "P,Price,C%,Cost+Percent,C$,Cost+Amount,M%,Last Cost+Percent,M$,Last Cost+Amount,L%,List-Percent,L$,List+Amount,S%,Management Cost+Percent,S$,Management Cost+Amount")
            ' Unlike the Unit, SalesUnit, PurchaseUnit and PackageUnit queries, this one has no
            ' Active=1 condition, so inactive units are listed as well.
            .Add("ListPriceUnit", FieldValueType.SQL, "SELECT DISTINCT Unit AS [Value] FROM tbProductUnit")
            .Add("ListPriceTaxIncluded", FieldValueType.Constant, "No,Yes")
            .Add("Taxable", FieldValueType.Constant, "No,Yes")
        End With
    End Sub

    ''' <summary>
    ''' Shared, so every instance reports the same caption, and it can be read without creating a
    ''' view model.
    ''' </summary>
    Private Shared _BlankCaption As String = "Product List"
    Public Shared ReadOnly Property BlankCaption As String
        Get
            Return _BlankCaption
        End Get
    End Property

    Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
        Get
            Return PresentationCommands.OpenProduct
        End Get
    End Property
    Protected Overrides Sub DoQueryFilterColumns()
        Dim Queries As New ACCTivate.DataPresentation.Queries(_User)
        ' The token from _CTSourceMeta lets the column query be cancelled, and FilterColumns holds
        ' the wrapped task rather than a finished table.
        FilterColumns = New NotifyTaskCompletion(Of DataTable)(Queries.GetProductFilterColumnsAsync(_CTSourceMeta.Token))
    End Sub
    Protected Overrides Sub DoQueryData()
        Dim Queries As New ACCTivate.DataPresentation.Queries(_User)
        ' The provider gets the current filter text, filter expression and sort direction, plus
        ' the count and list query methods as delegates, so it can request the total and the rows
        ' separately.
        _ListDataPending = New NotifyTaskCompletionCollection(New PresentationListProvider(_User, FilterString, FilterExpression, SortAscending, AddressOf Queries.GetProductCountAsync, AddressOf Queries.GetProductListAsync))
    End Sub

    Protected Overrides ReadOnly Property LocalRanking As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Filled from the shared ProductListColumns array when the instance is created, so
    ''' PanelColumns hands out that same array reference.
    ''' </summary>
    Private _PanelColumns As String() = ACCTivateApp.ACCTivate.DataPresentation.Queries.ProductListColumns
    Public Overrides ReadOnly Property PanelColumns As String()
        Get
            Return _PanelColumns
        End Get
    End Property

End Class
