' Shows one inventory product's detail screen. Setting ID (last step of the constructor) starts
' async queries for the product detail DataSet, the price list and the timeline; the report list
' is queried once when the object is built. When the detail result arrives,
' Results_PropertyChanged exposes each table as a DataView, adds display-only computed columns and
' sets empty sections to Nothing. It raises change notifications for every dependent property and
' then starts the insights and lot/serial variation queries, which need the loaded product row.
' Every async piece is a NotifyTaskCompletion held in a WithEvents field, and its PropertyChanged
' handler republishes the matching view-model property or routes failures to ProviderException.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Text

''' <summary>
''' View model for a product detail page, exposing the timeline and custom fields through the two
''' shared view-model interfaces.
''' </summary>
Public Class ProductDetailViewModel : Inherits DetailViewModel : Implements ITimelineViewModel : Implements ICustomFieldViewModel

#Region "Fields and Properties"
    'Fields
    Private _IDNativeType As Guid
    ''' <summary>
    ''' Each async field below is WithEvents, so assigning a new task detaches the handler from the
    ''' old task and attaches it to the new one; a replaced query's late completion no longer
    ''' reaches the handlers.
    ''' </summary>
    Private WithEvents _PriceList As NotifyTaskCompletion(Of List(Of ACCTivate.DataPresentation.PriceInfo))
    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private WithEvents _LocationList As NotifyTaskCompletion(Of DataTable)
    Private WithEvents _ReportList As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
    Private WithEvents _ProductInsights As NotifyTaskCompletion(Of DataSet)

    'Public Properties
    Public ReadOnly Property Product As DataRowView

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property

    Public ReadOnly Property ProductWarehouse As DataView
    Public ReadOnly Property Substitutions As DataView
    Public ReadOnly Property Vendors As DataView
    Public ReadOnly Property Components As DataView
    Public ReadOnly Property WhereUsed As DataView

    Public ReadOnly Property LocationList As DataView
        Get
            ' Returns Nothing until the location task has finished successfully, so bindings see
            ' no rows rather than a partial result.
            Return If(_LocationList IsNot Nothing AndAlso _LocationList.IsSuccessfullyCompleted, _LocationList.Result.DefaultView, Nothing)
        End Get
    End Property

    Public ReadOnly Property AlternateIDs As DataView

    Public ReadOnly Property PriceList As List(Of ACCTivate.DataPresentation.PriceInfo)
        Get
            ' _PriceList is assigned in IDChanged, which runs from the constructor, so it is set
            ' whenever the view model is reachable; the list stays Nothing while loading or after
            ' a fault.
            Return If(_PriceList.IsSuccessfullyCompleted, _PriceList.Result, Nothing)
        End Get
    End Property

    Public ReadOnly Property ReportList As List(Of Tuple(Of String, String))
        Get
            ' Populated in the constructor before ID is set, so the task exists before any binding
            ' reads this.
            Return If(_ReportList.IsSuccessfullyCompleted, _ReportList.Result, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Passed with the "ProdInfo" group to GetReportListAsync when the report list is requested.
    ''' </summary>
    Private Const _DefaultReportID As String = "InventoryProduc"

    Public ReadOnly Property DefaultReportID As String
        Get
            ' The first entry of the report list is treated as the default; each tuple holds
            ' (report ID, report name). A null or empty list yields Nothing.
            Return If(ReportList?.Count > 0, ReportList(0).Item1, Nothing)
        End Get
    End Property

    Public ReadOnly Property HaveReportMenu As Boolean
        Get
            ' A menu is only worth showing with two or more reports; a Nothing list makes the
            ' comparison Nothing, which reads as False.
            Return ReportList?.Count > 1
        End Get
    End Property

    Public ReadOnly Property DefaultReportName As String
        Get
            Return If(ReportList?.Count > 0, ReportList(0).Item2, Nothing)
        End Get
    End Property

    Public ReadOnly Property ProductInsights As NotifyTaskCompletion(Of DataSet)
        Get
            Return _ProductInsights
        End Get
    End Property

    Public ReadOnly Property TopCustomers As DataView
    Public ReadOnly Property PriceCodeUsage As DataView

    'Public DependentProperties
    Private _ProductWarehouseList As IEnumerable(Of Object)
    Public ReadOnly Property ProductWarehouseList As IEnumerable(Of Object)
        Get
            Return _ProductWarehouseList
        End Get
    End Property

    Private _ProductWarehouseListWithAll As IEnumerable(Of Object)
    Public ReadOnly Property ProductWarehouseListWithAll As IEnumerable(Of Object)
        Get
            Return _ProductWarehouseListWithAll
        End Get
    End Property

    Public ReadOnly Property HaveBOMInfo As Boolean
        Get
            ' Results_PropertyChanged sets empty Components and WhereUsed views to Nothing, so
            ' this is True only when at least one of those sections has rows.
            Return _Components IsNot Nothing OrElse _WhereUsed IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property HaveMetrics As Boolean
        Get
            If _Product Is Nothing Then Return False
            ' Any single non-zero dimension, volume or pack quantity is enough to show the metrics
            ' section; DBNull counts as zero.
            For Each MetricField As String In {"Weight", "Length", "Width", "Height", "Volume", "InnerPackQty", "OuterPackQty"}
                If Common.ZeroIfNull(_Product(MetricField)) <> 0 Then Return True
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property HaveDistinctPackageUnit As Boolean
        Get
            If _Product Is Nothing Then Return False
            Dim SalesUnit As String = Common.DefaultIfNull(_Product("Unit"), "")
            Dim PackageUnit As String = Common.DefaultIfNull(_Product("PackageUnit"), "")
            ' Package metrics are shown only when a package unit exists and differs from the
            ' stocking unit, and at least one Alt metric is non-zero. Example: Unit "EA",
            ' PackageUnit "CS", AltWeight 10 gives True.
            If PackageUnit = "" OrElse SalesUnit = PackageUnit Then Return False
            For Each MetricField As String In {"AltWeight", "AltLength", "AltWidth", "AltHeight", "AltVolume", "AltUnitsPerPalletLayer", "PalletLayers"}
                If Common.ZeroIfNull(_Product(MetricField)) <> 0 Then Return True
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property ViewCostPermission As Boolean
        Get
            ' Only ReadWrite access counts; any other permission level hides costs, which also
            ' hides vendor last prices in AddExtraVendorColumns.
            Return (_User.GetAccessPermission("Inventory", "ViewCost") = Common.AccessPermissionType.ReadWrite)
        End Get
    End Property

    Public ReadOnly Property PricesPermission As Boolean
        Get
            Return _User.GetAccessPermission("Inventory", "Prices")
        End Get
    End Property

    Public ReadOnly Property ProductVendorsPermission As Boolean
        Get
            ' Checked when results load; without it the Vendors view is set to Nothing and the
            ' vendor section stays empty.
            Return _User.GetAccessPermission("Inventory", "ProductVendors")
        End Get
    End Property

#End Region

#Region "Constructor, ID, Results event handler "
    Public Sub New(User As IUser, GUIDProduct As Guid)
        MyBase.New(User, ACCTivateAppInterfaces.DataPresentationTypes.Inventory)
        ' The report list and timeline types come first because setting ID triggers IDChanged,
        ' which calls QueryTimeline, and that reads TimelineTypeFilter, restored here.
        Dim q As New ACCTivate.DataPresentation.Queries(User)
        _ReportList = New NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))(q.GetReportListAsync("ProdInfo", _DefaultReportID))
        _TimelineTypes = New TimelineTypeList(q.GetProductTimelineTypes())
        _TimelineTypeFilter = RestoreTimelineTypeSelections(Me.TimelineTypes)
        ID = GUIDProduct 'MUST be last, as it calls query to populate data
    End Sub

    Protected Overrides Sub IDChanged()
        ' Runs whenever the base class's ID changes. It casts the ID once and replaces the detail
        ' and price tasks; their handlers then rebuild the views.
        _IDNativeType = CType(_ID, Guid)
        Dim q As New ACCTivate.DataPresentation.Queries(_User)
        ' Assigning _Results rewires Results_PropertyChanged to the new task, so only the latest
        ' product's result fills the views.
        _Results = New NotifyTaskCompletion(Of DataSet)(q.GetProductDetailAsync(_IDNativeType))
        _PriceList = New NotifyTaskCompletion(Of List(Of ACCTivate.DataPresentation.PriceInfo))(q.GetProductPriceListAsync(_IDNativeType))
        QueryTimeline()
    End Sub

    Public Sub QueryVariations()
        ' Variations exist only for lot-tracked ("L") or serial-numbered ("#") products, and need
        ' the loaded product row and warehouse list. Results_PropertyChanged therefore calls this
        ' only after both are set.
        If _Product IsNot Nothing AndAlso _ProductWarehouseList IsNot Nothing AndAlso Common.IsIn(GetInventoryControlType(), "L", "#") Then
            Dim q As New ACCTivate.DataPresentation.Queries(_User)
            ' Display type 0 loads the flat variation list; any other value loads the by-location
            ' list. The inactive one is cleared so at most one view returns rows.
            If VariationDisplayType = 0 Then
                _ProductVariationsByLoc = Nothing
                _ProductVariations = New NotifyTaskCompletion(Of DataTable)(q.GetProductVariationsAsync(_IDNativeType, VariationGUIDWarehouse, VariationsIncludeInactive))
            Else
                _ProductVariations = Nothing
                _ProductVariationsByLoc = New NotifyTaskCompletion(Of DataTable)(q.GetProductVariationsByLocAsync(_IDNativeType, VariationGUIDWarehouse, VariationsIncludeInactive))
            End If
        Else
            ' No task is started on this path, so change notifications are raised here; otherwise
            ' the task handlers raise them when results arrive.
            _ProductVariations = Nothing
            _ProductVariationsByLoc = Nothing
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariations"))
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariationsByLoc"))
        End If
    End Sub

    Public Sub QueryInsights()
        Dim q As New ACCTivate.DataPresentation.Queries(_User)
        ' Replaces any earlier insights task; the new task's handler recalculates the statistics.
        ' IsInventoried decides whether warehouse-level statistics are requested.
        _ProductInsights = New NotifyTaskCompletion(Of DataSet)(q.GetProductAnalysisAsync(_IDNativeType, _InsightsGUIDWarehouse, _InsightsAnalysisPeriod, IsInventoried))
        OnPropertyChanged(New PropertyChangedEventArgs("ProductInsights"))
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        ' Only the final result matters; other task property changes such as IsFaulted are ignored
        ' here.
        If e.PropertyName = "Result" Then
            ' A Product table with no rows means the ID matched nothing, so the Else branch clears
            ' every section.
            If Results.Result.Tables("Product").Rows.Count > 0 Then
                _Product = Results.Result.Tables("Product").DefaultView(0)
                _ProductWarehouse = Results.Result.Tables("ProductWarehouse").DefaultView
                _Substitutions = Results.Result.Tables("Substitutions").DefaultView
                ' Vendor rows are dropped entirely when the user may not view product vendors.
                If ProductVendorsPermission() Then
                    _Vendors = Results.Result.Tables("Vendors").DefaultView
                Else
                    _Vendors = Nothing
                End If
                _Components = Results.Result.Tables("Components").DefaultView
                _WhereUsed = Results.Result.Tables("WhereUsed").DefaultView
                _AlternateIDs = Results.Result.Tables("AlternateIDs").DefaultView
                _TopCustomers = Results.Result.Tables("TopCustomers").DefaultView
                _PriceCodeUsage = Results.Result.Tables("PriceCodeUsage").DefaultView
                _CustomFields = GetCustomFieldInfo(Results.Result.Tables("CustomFields"))
                ' The warehouse list and extra columns are built before empty views become
                ' Nothing, because these steps read _ProductWarehouse.Table.
                ' AddExtraProductWarehouseColumns also needs _Product for IsInventoried.
                GenerateWarehouseList()
                AddExtraProductColumns()
                AddExtraProductWarehouseColumns()
                If _ProductWarehouse.Count = 0 Then
                    _ProductWarehouse = Nothing
                End If
                If _Substitutions.Count = 0 Then
                    _Substitutions = Nothing
                Else
                    AddExtraSubstitutionColumns()
                End If
                ' When vendors were withheld for permission, _Vendors is Nothing, the comparison
                ' yields Nothing and the Else branch keeps it Nothing.
                If _Vendors?.Count > 0 Then
                    AddExtraVendorColumns()
                Else
                    _Vendors = Nothing
                End If
                ' Empty sections become Nothing so HaveBOMInfo and the bound sections can hide
                ' them. Computed columns are added only for sections that have rows.
                If _Components.Count = 0 Then
                    _Components = Nothing
                Else
                    AddExtraComponentColumns()
                End If
                If _WhereUsed.Count = 0 Then
                    _WhereUsed = Nothing
                Else
                    AddExtraWhereUsedColumns()
                End If
                If _AlternateIDs.Count = 0 Then
                    _AlternateIDs = Nothing
                Else
                    AddExtraAlternateIDColumns()
                End If
                If _TopCustomers.Count = 0 Then
                    _TopCustomers = Nothing
                End If
                If _PriceCodeUsage.Count = 0 Then
                    _PriceCodeUsage = Nothing
                Else
                    AddExtraPriceCodeUsageColumns()
                End If
                _Caption = $"Product {_Product("ProductID")} - {_Product("Description")}"
            Else
                _Product = Nothing
                _ProductWarehouse = Nothing
                _ProductWarehouseList = Nothing
                _ProductWarehouseListWithAll = Nothing
                _Substitutions = Nothing
                _Vendors = Nothing
                _Components = Nothing
                _WhereUsed = Nothing
                _AlternateIDs = Nothing
                _TopCustomers = Nothing
                _PriceCodeUsage = Nothing
                _Caption = Nothing
                _CustomFields = Nothing
            End If
            ' Each of these getters reads the fields set above, so all are re-announced together
            ' once the result is in place.
            For Each s As String In {"Caption", "ShowSpinner", "Product", "ProductStatus",
                                     "ProductWarehouse", "Substitutions", "Vendors",
                                     "Components", "WhereUsed", "HaveBOMInfo", "HaveMetrics", "HaveDistinctPackageUnit",
                                     "IsInventoried", "ProductWarehouseList", "ProductWarehouseListWithAll",
                                     "AlternateIDs", "VariationCaption", "VariationType", "VariationTypeHeading",
                                     "TopCustomers", "PriceCodeUsage",
                                     "SalesUnitAndDesc", "PurchaseUnitAndDesc", "PackageUnitAndDesc",
                                     "TaxCodeVisible", "TaxableVisible", "TaxableDesc",
                                     "LocationTrackingEnabled", "LocationLabel",
                                     "CustomFields", "NoPricingInfo"}
                OnPropertyChanged(New PropertyChangedEventArgs(s))
            Next
            ' Both queries need _Product, and QueryVariations also needs the warehouse list, so
            ' they must follow the assignments above.
            QueryInsights()
            QueryVariations()
        End If
    End Sub


    Private Sub _ReportList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ReportList.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("ReportList"))
            OnPropertyChanged(New PropertyChangedEventArgs("HaveReportMenu"))
            OnPropertyChanged(New PropertyChangedEventArgs("DefaultReportName"))
        ElseIf _ReportList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ReportList.Exception)
        End If
    End Sub


#End Region

#Region "Warehouse List"
    Private Sub GenerateWarehouseList()
        ' A deferred LINQ query of (GUIDWarehouse, WarehouseDesc) sorted by description. It is
        ' re-evaluated against the table's rows each time it is enumerated.
        _ProductWarehouseList =
            From r As DataRow In _ProductWarehouse.Table.Rows
            Select GUIDWarehouse = r.Field(Of Guid?)("GUIDWarehouse"), WarehouseDesc = r.Field(Of String)("WarehouseDescription")
            Order By WarehouseDesc
        ' Prepends an "All Warehouses" entry whose GUID is Nothing; the property types match the
        ' list's anonymous type, so pickers bind both lists with the same member names.
        _ProductWarehouseListWithAll = Enumerable.Concat(
            {New With {.GUIDWarehouse = CType(Nothing, Guid?), .WarehouseDesc = "All Warehouses"}},
             _ProductWarehouseList
        )
    End Sub
#End Region

#Region "ProductStatus, UnitDesc"
    Public ReadOnly Property ProductStatus As String
        Get
            If _Product Is Nothing Then Return Nothing
            Dim Out As String = ""
            ' Builds a combined status. Status False with Discontinued True gives "Inactive,
            ' Discontinued", Status True with Discontinued False gives "Active", and Status False
            ' alone gives "Inactive".
            If Not CBool(_Product("Status")) Then
                Out = "Inactive"
                If _Product("Discontinued") Then Out &= ", "
            End If
            If _Product("Discontinued") Then Out &= "Discontinued"
            If Out = "" Then Out = "Active"
            Return Out
        End Get
    End Property

    Public ReadOnly Property SalesUnitAndDesc As String
        Get
            If _Product Is Nothing OrElse IsDBNull(_Product("SalesUnit")) Then Return Nothing
            ' When the sales unit equals the stocking unit only the unit is shown. Otherwise the
            ' factor is included, e.g. SalesUnit "CS", factor 12, Unit "EA" gives "CS (12 EA)"; a
            ' factor of 1234.5 prints as "1,234.5".
            If Common.CStr2(_Product("SalesUnit")) = Common.CStr2(_Product("Unit")) Then
                Return Common.CStr2(_Product("Unit"))
            Else
                Return $"{Common.CStr2(_Product("SalesUnit"))} ({Common.CDec2(_Product("SalesUnitFactor"), 1):#,0.###} {Common.CStr2(_Product("Unit"))})"
            End If
        End Get
    End Property

    Public ReadOnly Property PurchaseUnitAndDesc As String
        Get
            ' Same layout as SalesUnitAndDesc, using the purchase unit and its conversion factor.
            If _Product Is Nothing OrElse IsDBNull(_Product("PurchaseUnit")) Then Return Nothing
            If Common.CStr2(_Product("PurchaseUnit")) = Common.CStr2(_Product("Unit")) Then
                Return Common.CStr2(_Product("Unit"))
            Else
                Return $"{Common.CStr2(_Product("PurchaseUnit"))} ({Common.CDec2(_Product("PurchaseUnitFactor"), 1):#,0.###} {Common.CStr2(_Product("Unit"))})"
            End If
        End Get
    End Property

    Public ReadOnly Property PackageUnitAndDesc As String
        Get
            ' Same layout as SalesUnitAndDesc, using the package unit and its conversion factor.
            If _Product Is Nothing OrElse IsDBNull(_Product("PackageUnit")) Then Return Nothing
            If Common.CStr2(_Product("PackageUnit")) = Common.CStr2(_Product("Unit")) Then
                Return Common.CStr2(_Product("Unit"))
            Else
                Return $"{Common.CStr2(_Product("PackageUnit"))} ({Common.CDec2(_Product("PackageUnitFactor"), 1):#,0.###} {Common.CStr2(_Product("Unit"))})"
            End If
        End Get
    End Property
#End Region

#Region "Tax"
    Public ReadOnly Property TaxCodeVisible As Boolean
        Get
            ' The tax code and the taxable flag are mutually exclusive, and IsVELVATRA decides which
            ' one is shown.
            Return Not(Common.IsVELVATRA())
        End Get
    End Property

    Public ReadOnly Property TaxableVisible As Boolean
        Get
            ' Always the opposite of TaxCodeVisible, so exactly one of the two tax displays is
            ' visible.
            Return Common.IsVELVATRA()
        End Get
    End Property

    Public ReadOnly Property TaxableDesc As String
        Get
            If _Product Is Nothing Then Return Nothing
            ' VAT companies show sales and purchase codes on two lines; other companies show only
            ' the sales tax code.
            If _User.Company.IsVAT Then
                Return $"Sales: {Common.CStr2(_Product("SalesTaxCode"))}{vbCrLf}Purchase: {Common.CStr2(_Product("PurchaseTaxCode"))}"
            Else
                Return Common.CStr2(_Product("SalesTaxCode"))
            End If
        End Get
    End Property
#End Region

#Region "Multiple Bin Locations"
    Public ReadOnly Property LocationTrackingEnabled As Boolean
        Get
            ' Both the production-management license option and the company's
            ' multiple-bin-locations setting must be on.
            Return _User.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ProductionMgmt) AndAlso
                   _User.Company.GetOptionBool("Inventory", "MultipleBinLocations")
        End Get
    End Property

    Public ReadOnly Property LocationLabel As String
        Get
            ' With multiple bins the row's location is labeled as the primary one among several.
            Return If(LocationTrackingEnabled, "Primary Location", "Location")
        End Get
    End Property
#End Region

#Region "Variations"
    Public ReadOnly Property VariationCaption As String
        Get
            ' Caption, lowercase noun and column heading share the same mapping: "#" gives the
            ' serial-number texts, "L" gives the lot texts, and anything else gives Nothing.
            Select Case GetInventoryControlType()
                Case "#"
                    Return "Serial #s"
                Case "L"
                    Return "Lots"
            End Select
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property VariationType As String
        Get
            Select Case GetInventoryControlType()
                Case "#"
                    Return "serial number"
                Case "L"
                    Return "lot"
            End Select
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property VariationTypeHeading As String
        Get
            Select Case GetInventoryControlType()
                Case "#"
                    Return "Serial Number"
                Case "L"
                    Return "Lot Number"
            End Select
            Return Nothing
        End Get
    End Property

    Private Function GetInventoryControlType() As String
        If _Product Is Nothing Then Return Nothing
        ' Returns Nothing before the product loads and "" when the column is DBNull, so callers
        ' treat both as "no variations".
        Return Common.DefaultIfNull(_Product("InventoryControlType"), "")
    End Function

    Private _VariationGUIDWarehouse As Guid
    Public Property VariationGUIDWarehouse As Guid
        Get
            Return _VariationGUIDWarehouse
        End Get
        Set(value As Guid)
            _VariationGUIDWarehouse = value
            ' Each of the three variation settings re-runs the query immediately, so changing one
            ' filter refreshes the list.
            QueryVariations()
        End Set
    End Property

    Private _VariationDisplayType As Integer
    Public Property VariationDisplayType As Integer
        Get
            Return _VariationDisplayType
        End Get
        Set(value As Integer)
            _VariationDisplayType = value
            QueryVariations()
        End Set
    End Property

    Private _VariationsIncludeInactive As Boolean
    Public Property VariationsIncludeInactive As Boolean
        Get
            Return _VariationsIncludeInactive
        End Get
        Set(value As Boolean)
            _VariationsIncludeInactive = value
            QueryVariations()
        End Set
    End Property

    Private WithEvents _ProductVariations As NotifyTaskCompletion(Of DataTable)
    Public ReadOnly Property ProductVariations As DataView
        Get
            ' Returns Nothing while loading, after a fault, or when the by-location display is
            ' active, since the inactive task field is Nothing.
            Return If(_ProductVariations IsNot Nothing AndAlso _ProductVariations.IsSuccessfullyCompleted, _ProductVariations.Result.DefaultView, Nothing)
        End Get
    End Property

    Private WithEvents _ProductVariationsByLoc As NotifyTaskCompletion(Of DataTable)
    Public ReadOnly Property ProductVariationsByLoc As DataView
        Get
            Return If(_ProductVariationsByLoc IsNot Nothing AndAlso _ProductVariationsByLoc.IsSuccessfullyCompleted, _ProductVariationsByLoc.Result.DefaultView, Nothing)
        End Get
    End Property
#End Region

#Region "Insights"
    Private _AverageQtySold As Single
    Public ReadOnly Property AverageQtySold As Single
        Get
            Return _AverageQtySold
        End Get
    End Property

    Private _AverageQtyPurchased As Single
    Public ReadOnly Property AverageQtyPurchased As Single
        Get
            Return _AverageQtyPurchased
        End Get
    End Property

    Private _PreferredVendorLeadTime As Integer
    ''' <summary>
    ''' Lead time is -1 when none is defined; both fields feed StockLevelText.
    ''' </summary>
    Private _AverageDailyDemand As Decimal

    Public ReadOnly Property StockLevelText As String
        Get
            ' Zero demand is checked first, so a product with no demand reports that even if no
            ' lead time is set. Example: lead time 10 days and demand 2.5 gives a minimum stocking
            ' level of 25.
            If _AverageDailyDemand = 0 Then
                Return "Recommended minimum stocking level cannot be calculated because there has been no demand for this product during the analysis period."
            ElseIf _PreferredVendorLeadTime <= 0 Then
                Return "Recommended minimum stocking level cannot be calculated because no preferred vendor lead time has been defined."
            Else
                Return $"Based on a lead time of {_PreferredVendorLeadTime} days and average daily demand of {_AverageDailyDemand:#,0.##}, your minimum stocking level should be {_PreferredVendorLeadTime * _AverageDailyDemand:#,0.##}."
            End If
        End Get
    End Property

    Private _TurnoverRate As Single
    Public ReadOnly Property TurnoverRate As Single
        Get
            Return _TurnoverRate
        End Get
    End Property

    Private _CustomerServiceLevel As Integer?
    Public ReadOnly Property CustomerServiceLevel As String
        Get
            ' Nothing here means no customer shipments were requested in the period, as set by the
            ' insights handler.
            Return If(_CustomerServiceLevel.HasValue, CStr(_CustomerServiceLevel.Value) & "%", "This product has not been sold during the analysis period")
        End Get
    End Property

    Private _VendorServiceLevel As Integer?
    Public ReadOnly Property VendorServiceLevel As String
        Get
            Return If(_VendorServiceLevel.HasValue, CStr(_VendorServiceLevel.Value) & "%", "This product has not been purchased during the analysis period")
        End Get
    End Property

    Private _InsightsGUIDWarehouse As Guid?
    Public Property InsightsGUIDWarehouse As Guid?
        Get
            Return _InsightsGUIDWarehouse
        End Get
        Set(value As Guid?)
            _InsightsGUIDWarehouse = value
            ' Changing the warehouse filter re-runs the insights query at once; a Nothing value is
            ' passed to the query as is.
            QueryInsights()
        End Set
    End Property

    ''' <summary>
    ''' Analysis period defaults to 12 and is passed to the insights query.
    ''' </summary>
    Private _InsightsAnalysisPeriod As Integer = 12
    Public Property InsightsAnalysisPeriod As Integer
        Get
            Return _InsightsAnalysisPeriod
        End Get
        Set(value As Integer)
            ' Values below 1 are clamped, e.g. 0 becomes 1. The change is raised explicitly so a
            ' bound control shows the clamped value.
            If value < 1 Then value = 1
            _InsightsAnalysisPeriod = value
            OnPropertyChanged(New PropertyChangedEventArgs("InsightsAnalysisPeriod"))
            QueryInsights()
        End Set
    End Property

#End Region

#Region "Timeline"
    Public ReadOnly Property IsInventoried As Boolean
        Get
            ' Only MaintainInventoryType 1 counts as inventoried; this gates warehouse statistics,
            ' location views and the insights request.
            Return _Product IsNot Nothing AndAlso CInt(_Product("MaintainInventoryType")) = 1
        End Get
    End Property
    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor
    Private _TimelineTypes As TimelineTypeList
    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes
        Get
            Return _TimelineTypes
        End Get
    End Property

    Private _TimelineTypeFilter As List(Of String)
    Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set
            _TimelineTypeFilter = Value
            ' Each change of the filter is persisted as it is set; it takes effect on the next
            ' QueryTimeline call.
            SaveTimelineTypeSelections(Value)
        End Set
    End Property
#End Region

#Region "Custom Fields"
    Private _CustomFields As List(Of CustomFieldInfo)
    Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
        Get
            Return _CustomFields
        End Get
    End Property

#End Region

    Public ReadOnly Property NoPricingInfo As Boolean
        Get
            ' Returns False until both the product and the price list are loaded. It is True only
            ' when the product has no price category and the list is empty.
            If _Product Is Nothing OrElse PriceList Is Nothing Then Return False
            Return String.IsNullOrEmpty(Common.DefaultIfNull(_Product("ProductPriceCategory"), "")) AndAlso PriceList.Count = 0
        End Get

    End Property

#Region "Extra Columns"

    Private Sub AddExtraProductColumns()
        Dim t As DataTable = Results.Result.Tables("Product")
        For Each MetricField As String In {"Weight", "Length", "Width", "Height", "Volume"}
            Dim VariableMetricField As String = "Variable" & MetricField
            ' Adds an expression column such as VariableWeightStr that the DataTable computes
            ' itself: " (variable)" when the VariableWeight flag is true, otherwise "".
            t.Columns.Add(VariableMetricField & "Str", GetType(String), "IIF(" & VariableMetricField & ",' (variable)','')")
        Next
    End Sub

    Private Sub AddExtraProductWarehouseColumns()
        Dim LocationListTable As DataTable = Nothing
        Dim t As DataTable = Results.Result.Tables("ProductWarehouse")
        With t.Columns
            .Add("AvgCostString", GetType(String))
            .Add("MgmtCostString", GetType(String))
            .Add("LastCostString", GetType(String))
            .Add("IsMinStockVisible", GetType(Boolean))
            .Add("Locations", GetType(DataView))
        End With
        If _User.Company.IsMultipleBinLocationsEnabled Then
            LocationListTable = Results.Result.Tables("Locations")
        End If
        ' Builds a custom numeric format with the culture's currency symbol escaped as a literal.
        ' Decimals come from the company cost setting, e.g. "$" and 4 give "\$#,0.0000", so an
        ' AvgCost of 12.5 with unit EA becomes "$12.5000/EA".
        Dim FormatString As String = "\" & Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol & "#,0." & New String("0"c, _User.Company.GetMaxDecimalsForCosts)
        For Each r As DataRow In t.Rows
            r("AvgCostString") = String.Format("{0:" & FormatString & "}/{1}", r("AvgCost"), r("Unit"))
            r("MgmtCostString") = String.Format("{0:" & FormatString & "}/{1}", r("MgmtCost"), r("Unit"))
            r("LastCostString") = String.Format("{0:" & FormatString & "}/{1}", r("LastCost"), r("Unit"))
            ' Minimum stock is shown only when both the reorder point and stocking level are
            ' non-zero; null counts as zero.
            r("IsMinStockVisible") = r.Field(Of Decimal?)("ReorderPoint").GetValueOrDefault <> 0 AndAlso r.Field(Of Decimal?)("StockingLevel").GetValueOrDefault <> 0
            ' For inventoried products each warehouse row gets its own view of the Locations
            ' table, filtered to that warehouse's GUID and sorted by location.
            If LocationListTable IsNot Nothing Then r("Locations") = If(IsInventoried,
                                                                      New DataView(LocationListTable,
                                                                                   $"GUIDWarehouse='{r.Field(Of Guid)("GUIDWarehouse").ToString}'",
                                                                                   "Location",
                                                                                   DataViewRowState.CurrentRows), Nothing)
            ' Marks the computed values as original data so the rows do not appear as pending
            ' edits.
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraSubstitutionColumns()
        Dim t As DataTable = Results.Result.Tables("Substitutions")
        With t.Columns
            .Add("EffectiveDates", GetType(String))
            .Add("PreferredTooltip", GetType(String))
        End With
        For Each r As DataRow In t.Rows
            ' The date range text comes from the shared Queries formatter, which receives nullable
            ' effective and expiration dates.
            r("EffectiveDates") = ACCTivate.DataPresentation.Queries.FormatEffectiveDate(r.Field(Of Date?)("EffectiveDate"),
                                                                               r.Field(Of Date?)("ExpirationDate"))
            r("PreferredTooltip") = If(r.Field(Of Boolean)("Preferred"), "Preferred Substitution", Nothing)
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraVendorColumns()
        Dim t As DataTable = Results.Result.Tables("Vendors")
        With t.Columns
            .Add("VendorPriceInfo", GetType(String))
            .Add("LastReceiptInfo", GetType(String))
            .Add("LastPOInfo", GetType(String))
            .Add("PreferredTooltip", GetType(String))
        End With
        Dim ViewCost = (ViewCostPermission)
        For Each r As DataRow In t.Rows
            Dim VendorPrice As Decimal? = r.Field(Of Decimal?)("VendorPrice")
            Dim VendorPriceUnit As String = r.Field(Of String)("Unit")
            ' The vendor price shows only when present, formatted as currency, with "/unit"
            ' appended only when a unit is set.
            If VendorPrice.HasValue Then r("VendorPriceInfo") = VendorPrice.Value.ToString("c") & If(String.IsNullOrWhiteSpace(VendorPriceUnit), "", "/" & VendorPriceUnit)
            ' Without view-cost permission a null price is passed, so the receipt and PO summaries
            ' omit prices. Only the PO summary is told whether the company is multi-currency.
            r("LastReceiptInfo") = FormatInfo(r.Field(Of Decimal?)("LastReceiptQty"),
                                              If(ViewCost, r.Field(Of Decimal?)("LastPrice"), New Decimal?),
                                              r.Field(Of String)("LastReceiptUnit"),
                                              r.Field(Of Date?)("LastReceiptDate"),
                                              False)
            r("LastPOInfo") = FormatInfo(r.Field(Of Decimal?)("LastPurchaseQty"),
                                         If(ViewCost, r.Field(Of Decimal?)("LastPurchasePrice"), New Decimal?),
                                         r.Field(Of String)("LastPurchaseUnit"),
                                         r.Field(Of Date?)("LastPurchaseDate"),
                                         IsMultiCurrency)
            r("PreferredTooltip") = If(r.Field(Of Boolean)("Preferred"), "Preferred Vendor", Nothing)
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraComponentColumns()
        Dim t As DataTable = Results.Result.Tables("Components")
        With t.Columns
            .Add("QuantityAndUnit", GetType(String))
            .Add("AdditionalInfo", GetType(String))
        End With
        For Each r As DataRow In t.Rows
            Dim Quantity As Decimal? = r.Field(Of Decimal?)("Quantity")
            Dim Unit As String = r.Field(Of String)("Unit")
            ' Example: quantity 1500 and unit "EA" give "1,500 EA"; a missing quantity leaves the
            ' column DBNull.
            If Quantity.HasValue Then r("QuantityAndUnit") = Quantity.Value.ToString("#,0.###") & If(String.IsNullOrWhiteSpace(Unit), "", " " & Unit)
            Dim Color As String = r.Field(Of String)("Color")
            Dim Size As String = r.Field(Of String)("Size")
            Dim Info As StringBuilder = New StringBuilder
            ' Builds text like "Color: Red Size: L " from whichever attributes are present; with
            ' neither it is "".
            If Not String.IsNullOrEmpty(Color) Then Info.AppendFormat("Color: {0} ", Color)
            If Not String.IsNullOrEmpty(Size) Then Info.AppendFormat("Size: {0} ", Size)
            r("AdditionalInfo") = Info.ToString
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraWhereUsedColumns()
        Dim t As DataTable = Results.Result.Tables("WhereUsed")
        t.Columns.Add("QuantityAndUnit", GetType(String))
        For Each r As DataRow In t.Rows
            Dim Quantity As Decimal? = r.Field(Of Decimal?)("Quantity")
            Dim Unit As String = r.Field(Of String)("Unit")
            If Quantity.HasValue Then r("QuantityAndUnit") = Quantity.Value.ToString("#,0.###") & If(String.IsNullOrWhiteSpace(Unit), "", " " & Unit)
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraAlternateIDColumns()
        Dim t As DataTable = Results.Result.Tables("AlternateIDs")
        t.Columns.Add("IconName", GetType(String))
        For Each r As DataRow In t.Rows
            ' Maps each cross-reference type to an icon name; unknown types get no icon.
            Select Case r.Field(Of String)("XrefType")
                Case "ALT"
                    r("IconName") = "tags"
                Case "UPC"
                    r("IconName") = "barcode"
                Case "W"
                    r("IconName") = "shopping_cart2"
                Case Else
                    r("IconName") = Nothing
            End Select
            ' Prefixes the description with its template ID when there is one, e.g. "T1" and
            ' "Case" give "T1: Case".
            If Not String.IsNullOrEmpty(r.Field(Of String)("TemplateID")) Then r("Description") = $"{r.Field(Of String)("TemplateID")}: {r.Field(Of String)("Description")}"
            r.AcceptChanges()
        Next
    End Sub

    Private Sub AddExtraPriceCodeUsageColumns()
        Dim t As DataTable = Results.Result.Tables("PriceCodeUsage")
        t.Columns.Add("Percentage", GetType(Integer))
        ' Percentages are each row's share of the summed counts, e.g. counts 3 and 1 give 75 and
        ' 25. CInt rounds halves to even, so 2.5 becomes 2.
        Dim Total As Integer = (From row As DataRow In t.Rows Select row.Field(Of Integer)("Count")).Sum
        For Each r As DataRow In t.Rows
            r("Percentage") = CInt((r.Field(Of Integer)("Count") * 100) / Total)
            r.AcceptChanges()
        Next
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub _Timeline_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timeline.PropertyChanged
        ' Timeline and spinner notifications fire once, when loading finishes.
        If e.PropertyName = "IsLoading" AndAlso Not _Timeline.IsLoading Then
            OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
            OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
        End If
    End Sub

    Private Sub _Timeline_Exception(ex As Exception) Handles _Timeline.Exception
        ProviderException(ex)
    End Sub

    Private Sub _LocationList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _LocationList.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("LocationList"))
        ElseIf _LocationList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_LocationList.Exception)
        End If
    End Sub

    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        ' Builds a new provider from the current product, type filter and search text; assigning
        ' the WithEvents field moves the handlers to the new collection.
        _Timeline = New NotifyTaskCompletionCollection(New ProductTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor))
        Dim c = _Timeline.Count 'trigger load
        OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
    End Sub

    ''' <summary>
    ''' Both variation properties are re-announced from either handler, since at most one of them
    ''' returns rows at a time.
    ''' </summary>
    Private Sub _ProductVariations_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ProductVariations.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariations"))
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariationsByLoc"))
        ElseIf _ProductVariations.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ProductVariations.Exception)
        End If
    End Sub

    Private Sub _ProductVariationsByLoc_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ProductVariationsByLoc.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariations"))
            OnPropertyChanged(New PropertyChangedEventArgs("ProductVariationsByLoc"))
        ElseIf _ProductVariationsByLoc.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ProductVariationsByLoc.Exception)
        End If
    End Sub

    Private Sub _ProductInsights_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ProductInsights.PropertyChanged
        If e.PropertyName = "Result" Then
            Try
                ' Any missing table, row or non-null column throws into the Catch and is reported
                ' rather than escaping the event.
                Dim row As DataRow = _ProductInsights.Result.Tables("ProductStats").Rows(0)
                _AverageQtySold = row.Field(Of Decimal)("AverageQtySold")
                _AverageQtyPurchased = row.Field(Of Decimal)("AverageQtyPurchased")
                If IsInventoried Then
                    row = _ProductInsights.Result.Tables("ProductWarehouseStats").Rows(0)
                    ' A missing lead time becomes -1, which StockLevelText reports as undefined.
                    _PreferredVendorLeadTime = If(row.Field(Of Integer?)("LeadTime"), -1)
                    _AverageDailyDemand = row.Field(Of Decimal?)("Demand").GetValueOrDefault
                    Dim AverageInventoryQty As Decimal = row.Field(Of Decimal)("MeanValue")
                    ' Turnover is COGS divided by average inventory, e.g. 1200 / 300 = 4; averages
                    ' below 0.01 give 0 rather than dividing by a tiny value.
                    _TurnoverRate = If(AverageInventoryQty < 0.01D, 0.0F, row.Field(Of Decimal?)("COGSAmount").GetValueOrDefault / AverageInventoryQty)
                    row = _ProductInsights.Result.Tables("ProductWarehouseStats2").Rows(0)
                    ' A null or zero requested count takes the Else branch. Example: 45 on time
                    ' out of 50 requested gives 90.
                    If row.Field(Of Integer?)("CustShipmentsRequested") Then
                        _CustomerServiceLevel = CInt(row.Field(Of Integer?)("CustShipmentsOnTime").GetValueOrDefault * 100.0 / _
                            row.Field(Of Integer)("CustShipmentsRequested"))
                    Else
                        _CustomerServiceLevel = Nothing
                    End If
                    ' Same calculation for vendor shipments: on-time receipts as a percentage of
                    ' requested ones, or Nothing when none were requested.
                    If row.Field(Of Integer?)("VendorShipmentsRequested") Then
                        _VendorServiceLevel = CInt(row.Field(Of Integer?)("VendorShipmentsOnTime").GetValueOrDefault * 100.0 / _
                            row.Field(Of Integer)("VendorShipmentsRequested"))
                    Else
                        _VendorServiceLevel = Nothing
                    End If

                End If
                ' The statistics are announced together after every field above has been updated.
                For Each s As String In {"AverageQtySold", "AverageQtyPurchased", "StockLevelText", "TurnoverRate",
                                         "CustomerServiceLevel", "VendorServiceLevel"}
                    OnPropertyChanged(New PropertyChangedEventArgs(s))
                Next
            Catch ex As Exception
                ProviderException(ex)
            End Try
        ElseIf _ProductInsights.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            If Not IsExecutionTimedOut(_ProductInsights.Exception) Then ProviderException(_ProductInsights.Exception) 'Don't generate error for Timeout
        End If
    End Sub

    Private Sub _PriceList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _PriceList.PropertyChanged
        If e.PropertyName = "Result" Then
            ' The getter reads the task's result, so one notification publishes the loaded list.
            OnPropertyChanged(New PropertyChangedEventArgs("PriceList"))
        ElseIf _PriceList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_PriceList.Exception)
        End If
    End Sub

#End Region

End Class
