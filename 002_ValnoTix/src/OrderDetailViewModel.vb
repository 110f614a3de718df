Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ComponentModel

Public Class OrderDetailViewModel
    Inherits DetailViewModel
    Implements ITimelineViewModel
    Implements ICustomFieldViewModel

    Private _IDNativeType As Guid
    Private _Order As DataRowView
    Private _OrderDetail As DataView
    Private _SalesOrder As SalesOrder
    Private _Picklists As DataView

    Private WithEvents _ReportList As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))


    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private _CustomFields As List(Of CustomFieldInfo)
    Private _CustomDetailDefs As DataTable
    Private _TimelineTypeFilter As List(Of String)
    Private _ShowForeignAmounts As Boolean = True
    Private Const MSG_MUST_BE_SCHEDULED = "The {0} must be scheduled before a {1} PO can be created."
    Private Const MSG_THERE_ARE_NO = "There are no {0} items on this order."
    Private Const MSG_ON_HOLD_OVERRIDE = "Sales Order {0} is on hold.  You must override the hold before creating {1}."

    Public Sub New(User As IUser, GUIDOrder As Guid)
        MyBase.New(User, DataPresentationTypes.Order)

        Dim qry = New Queries(User)
        _TimelineTypes = New TimelineTypeList(qry.GetOrderTimelineTypes)
        ' The filter is restored before ID is assigned because QueryTimeline reads
        ' TimelineTypeFilter.
        _TimelineTypeFilter = RestoreTimelineTypeSelections(Me.TimelineTypes)

        ID = GUIDOrder
    End Sub

    Protected Overrides Sub IDChanged()
        _IDNativeType = _ID
        Dim qry As New Queries(_User)
        ' Replacing _Results starts a new load. Results_PropertyChanged repopulates everything
        ' once "Result" changes.
        _Results = New NotifyTaskCompletion(Of DataSet)(qry.GetOrderDetailAsync(_IDNativeType))
        ' The timeline is re-queried for the new ID alongside the order load.
        QueryTimeline()
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        If e.PropertyName = "Result" Then
            If Results.Result.Tables("Order").Rows.Count > 0 Then
                _Order = Results.Result.Tables("Order").DefaultView(0)
                _OrderDetail = Results.Result.Tables("OrderDetail").DefaultView
                _Picklists = Results.Result.Tables("Picklists").DefaultView
                ' An empty pick list view is replaced by Nothing, so bindings see no view at all
                ' rather than an empty one.
                If _Picklists.Count = 0 Then
                    _Picklists = Nothing
                End If

                ' For example, this gives "Sales Order 1042 - ACME".
                _Caption = $"{TypeDescription} {_Order("OrderNumber")} - {_Order("CustomerID")}"

                _ReportList = GetOrderReportList()

                _CustomFields = GetCustomFieldInfo(Results.Result.Tables("CustomFields"))
                _CustomDetailDefs = Results.Result.Tables("CustomDetailDefinitions")

                ' These columns must exist before OnDisplayCurrencyChanged writes into them.
                ' _CustomDetailDefs must also be set before AddExtraOrderDetailColumns reads it,
                ' so keep this order.
                AddExtraOrderColumns()

                AddExtraOrderDetailColumns()

                OnDisplayCurrencyChanged()

            Else
                _Order = Nothing
                _OrderDetail = Nothing
                _Picklists = Nothing
                _ReportList = Nothing
                _Caption = Nothing
                _CustomFields = Nothing
                _CustomDetailDefs = Nothing
            End If

            ' Notifications are raised only after all fields are set. They also go out when the
            ' order is missing, so the screen clears.
            Dim bindprops = New String() {
                "Caption",
                "ShowSpinner",
                "Order",
                "TypeDescription",
                "RequestedShipPastDue",
                "ShipmentPromisedPastDue",
                "TaxDescription",
                "HaveOrderDiscount",
                "ShowOrderQuantities",
                "HaveContactInfo",
                "OrderDetail",
                "Picklists",
                "ReportList",
                "HaveReportMenu",
                "DefaultReportName",
                "CustomFields"}
            For Each prop In bindprops
                OnPropertyChanged(New PropertyChangedEventArgs(prop))
            Next

        End If
    End Sub

    Public ReadOnly Property TypeDescription As String
        Get
            If _Order Is Nothing Then
                Return Nothing
            Else
                Select Case CStr(_Order("Type"))
                    Case "O" : Return "Sales Order"
                    Case "C" : Return "Credit Memo"
                    Case "S" : Return "Service Order"
                    Case "Q" : Return "Quote"
                    ' An unrecognized type gives an empty string rather than Nothing.
                    Case Else
                        ' This shouldn't be possible.
                        Return ""
                End Select
            End If
        End Get
    End Property

    Public ReadOnly Property RequestedShipPastDue As Boolean
        Get
            If _Order Is Nothing Then
                Return False
            Else
                ' Very odd that IsDBNull is needed, possibly because of Nulls from the server.
                If IsDBNull(_Order("RequestedShipDate")) OrElse DefaultIfNull(Of Boolean)(_Order("Completed"), False) Then
                    Return False
                Else
                    ' Only the date before today counts as past due, so a date of today is not
                    ' late.
                    Return CDate(_Order("RequestedShipDate")) < Date.Today
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property ShipmentPromisedPastDue As Boolean
        Get
            If _Order Is Nothing Then
                Return False
            Else
                ' Very odd that IsDBNull is needed, possibly because of Nulls from the server.
                If IsDBNull(_Order("ShipmentPromisedDate")) OrElse DefaultIfNull(Of Boolean)(_Order("Completed"), False) Then
                    Return False
                Else
                    Return CDate(_Order("ShipmentPromisedDate")) < Date.Today
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property TaxDescription As String
        Get
            If _Order Is Nothing Then
                Return Nothing
            Else
                ' The result starts with a space, as in " TX (8.25%)". The part in parentheses is
                ' omitted when the percent text is blank.
                Dim result = $" {_Order("TaxCatID")}"
                Dim text_result = DefaultIfNull(_Order("TaxPercentText"), "")
                If Not String.IsNullOrWhiteSpace(text_result) Then
                    result += $" ({_Order("TaxPercentText")})"
                End If
                Return result
            End If
        End Get
    End Property

    Public ReadOnly Property HaveOrderDiscount As Boolean
        Get
            If _Order Is Nothing Then
                Return False
            Else
                ' A null discount counts as zero.
                Return ZeroIfNull(_Order("DiscountAmount")) <> 0
            End If
        End Get
    End Property

    Public ReadOnly Property ShowOrderQuantities As Boolean
        Get
            If _Order Is Nothing Then
                ' Quantities are shown when no order is loaded. They are hidden only for quotes.
                Return True
            Else
                Return DefaultIfNull(_Order("Type"), "") <> "Q"
            End If
        End Get
    End Property

    Public ReadOnly Property HaveContactInfo As Boolean
        Get
            If _Order Is Nothing Then
                Return False
            Else
                ' This is True when any one of name, email, phone or fax is non-blank.
                Return Not (String.IsNullOrWhiteSpace(DefaultIfNull(_Order("ContactName"), "")) AndAlso
                        String.IsNullOrWhiteSpace(DefaultIfNull(_Order("ContactEmailAddress"), "")) AndAlso
                        String.IsNullOrWhiteSpace(DefaultIfNull(_Order("ContactPhoneNumber"), ""))) OrElse
                        Not String.IsNullOrWhiteSpace(DefaultIfNull(_Order("ContactFax"), ""))
            End If
        End Get
    End Property


    Public ReadOnly Property AmountHeading As String
        Get
            ' In foreign mode the order's currency code is used. It is empty when there is no
            ' order or the code is null.
            Return AddCurrencyCode("Amount", If(ShowForeignAmounts, DefaultIfNull(_Order?("CurrencyCode"), ""), HomeCurrencyCode))
        End Get
    End Property

    Public ReadOnly Property PaidHeading As String
        Get
            Return AddCurrencyCode("Paid", If(ShowForeignAmounts, DefaultIfNull(_Order?("CurrencyCode"), ""), HomeCurrencyCode))
        End Get
    End Property

    Public ReadOnly Property TotalHeading As String
        Get
            Return AddCurrencyCode("Total", If(ShowForeignAmounts, DefaultIfNull(_Order?("CurrencyCode"), ""), HomeCurrencyCode))
        End Get
    End Property

    Public Property ShowForeignAmounts As Boolean
        Get
            Return _ShowForeignAmounts
        End Get
        Set(value As Boolean)
            _ShowForeignAmounts = value
            ' This recomputes the display strings right away when a result with an Order row is
            ' already loaded. Otherwise the load applies the setting when it completes.
            If Results IsNot Nothing AndAlso Results.IsSuccessfullyCompleted AndAlso Results.Result.Tables("Order").Rows.Count > 0 Then
                OnDisplayCurrencyChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property Order As DataRowView
        Get
            Return _Order
        End Get
    End Property
    Public ReadOnly Property OrderDetail As DataView
        Get
            Return _OrderDetail
        End Get
    End Property

    Public ReadOnly Property Picklists As DataView
        Get
            Return _Picklists
        End Get
    End Property

    Public ReadOnly Property DefaultReportID As String
        Get
            ' The first report in the list is the default one.
            Return If(ReportList?.Count > 0, ReportList(0).Item1, Nothing)
        End Get
    End Property
    Public ReadOnly Property ReportList As List(Of Tuple(Of String, String))
        Get
            ' This is Nothing while the query runs, after it faults, or when the order type had no
            ' report list.
            Return If(_ReportList?.IsSuccessfullyCompleted, _ReportList.Result, Nothing)
        End Get
    End Property

    Public ReadOnly Property HaveReportMenu As Boolean
        Get
            ' The menu is shown only when there is more than one report to choose from.
            Return ReportList?.Count > 1
        End Get
    End Property

    Public ReadOnly Property DefaultReportName As String
        Get
            Return If(ReportList?.Count > 0, ReportList(0).Item2, Nothing)
        End Get
    End Property

    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes

    Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set(value As List(Of String))
            ' The selection is saved but not re-queried. Call QueryTimeline to apply it.
            _TimelineTypeFilter = value
            SaveTimelineTypeSelections(value)
        End Set
    End Property

    ''' <summary>
    ''' An unknown order type returns Nothing, so ReportList stays Nothing.
    ''' </summary>
    Private Function GetOrderReportList() As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
        Dim TypeKey As String
        Dim OptionKey As String
        Select Case CStr(_Order("Type"))
            Case "O"
                TypeKey = "Order"
                OptionKey = _User.Company.GetOptionStr("OrderProcessing", "DefaultOrderForm")
            Case "S"
                TypeKey = "SvcOrder"
                OptionKey = _User.Company.GetOptionStr("OrderProcessing", "DefaultSvcOrderForm")
            Case "Q"
                TypeKey = "Quote"
                OptionKey = _User.Company.GetOptionStr("OrderProcessing", "DefaultQuote")
            Case "C"
                TypeKey = "Credit"
                OptionKey = _User.Company.GetOptionStr("OrderProcessing", "DefaultCreditForm")
            Case Else
                ' Unknown order type
                Return Nothing
        End Select

        Dim qry As New Queries(_User)
        Return New NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))(qry.GetReportListAsync(TypeKey, OptionKey))
    End Function

    Private Sub _ReportList_PropertyChanged(sender As Object, e As Global.System.ComponentModel.PropertyChangedEventArgs) Handles _ReportList.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("ReportList"))
            OnPropertyChanged(New PropertyChangedEventArgs("HaveReportMenu"))
            OnPropertyChanged(New PropertyChangedEventArgs("DefaultReportName"))
        ElseIf _ReportList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ReportList.Exception)
        End If
    End Sub

    Protected Friend Function GetOrderEmailTemplate() As String
        Dim OptionKey As String

        ' This reads the public Order property, so an order must be loaded.
        Select Case CStr(Order("Type"))
            Case "O"
                OptionKey = "DefaultOrderTemplate"
            Case "S"
                OptionKey = "DefaultSvcOrderTemplate"
            Case "Q"
                OptionKey = "DefaultQuoteTemplate"
            Case "C"
                OptionKey = "DefaultCreditTemplate"
            Case Else
                Return Nothing
        End Select

        Return _User.Company.GetOptionStr("OrderProcessing", OptionKey)
    End Function

    ''' <summary>
    ''' LineType "D" is described as drop ship, and any other value as special order. It returns
    ''' True only when at least one line has exactly this LineType.
    ''' </summary>
    Public Function Validate_CreateShipWizardPOFromOrder(LineType As String, ByRef ErrorMessage As String) As Boolean
        ' A Special Order is identified by having a "Line Type" of "Special".

        ' A Drop Ship is identified by having a "Line Type" of "Drop Ship".

        ' To create a Purchase Order from a Special Order:
        ' a) The Special Order must have an Order Status of "Scheduled".
        ' b) The Special Order "Type" must not be a quote.
        ' c) The Special Order must not be on hold.
        ' d) There must be at least one detail item with "Line Type" of "Special".

        ' To create a Purchase Order from a Drop Ship:
        ' a) The DropShip Order must have an Order Status of "Scheduled".
        ' c) The DropShip Order must not be on hold.
        ' d) There must be at least one detail item with "Line Type" of "Drop Ship".


        Dim POTypeDescription = If(LineType = "D", "drop ship", "special order")

        Using session = _User.OpenSession(15)
            ' The "B" format gives the GUID in braces, for example
            ' "{00000000-0000-0000-0000-000000000000}".
            _SalesOrder = SalesOrder.LoadOrder(session, _IDNativeType.ToString("B"), True)

            ' The checks run in a fixed order: status first, then hold, then line type. Only the
            ' first failure is reported.
            If _SalesOrder.OrderStatus <> "S" Then
                ' Order not Scheduled.
                ErrorMessage = String.Format(MSG_MUST_BE_SCHEDULED, TypeDescription, POTypeDescription)
            ElseIf _SalesOrder.OrderType = "O" AndAlso GetOrderHoldType(_SalesOrder.HoldStatus) <> 0 Then
                ' E1402 - Sales Order {0} is on hold.  You must override the hold before creating purchase order.
                ErrorMessage = String.Format(MSG_ON_HOLD_OVERRIDE, Order("OrderNumber"), "purchase orders")
            ElseIf HasLineTypeOf(_SalesOrder.SalesOrderDetails, LineType) Then
                ' OK.
                Return True
            Else
                ' No lines of the requested type.
                ErrorMessage = String.Format(MSG_THERE_ARE_NO, POTypeDescription)
            End If
        End Using

        Return False
    End Function

    ''' <summary>
    ''' This returns -1 when the order is blocked by a hold. Otherwise it returns whatever
    ''' CreateAssembly returns, and the order status is not checked here.
    ''' </summary>
    Public Function Validate_CreateAssemblyFromOrder(ByRef ErrorMessage As String) As Integer
        ' To create a Assembly from a Special Order:
        ' a) The Special Order must have an Order Status of "Scheduled" or "In Progress".  Status is
        '    assumed to be valid.
        ' b) The Special Order "Type" must not be a quote.
        ' c) The Special Order must not be on hold.
        ' d) There must be at least one detail item with "Line Type" of "Special".

        Using session = _User.OpenSession(15)
            _SalesOrder = SalesOrder.LoadOrder(session, _IDNativeType.ToString("B"), True)

            If _SalesOrder.OrderType = "O" AndAlso GetOrderHoldType(_SalesOrder.HoldStatus) <> 0 Then
                ' E1402 - Sales Order {0} is on hold.  You must override the hold before creating assembly.
                ErrorMessage = String.Format(MSG_ON_HOLD_OVERRIDE, Order("OrderNumber"), "assemblies")
            Else
                Return SalesOrder.CreateAssembly(session, _SalesOrder.GUIDOrder, True, ErrorMessage)
            End If
        End Using

        Return -1
    End Function
    ''' <summary>
    ''' This yields one entry per distinct warehouse among lines of type "S". LINQ to Objects
    ''' grouping keeps the order in which each warehouse first appears.
    ''' </summary>
    Public Function GetSpecialOrderWarehouses() As IEnumerable(Of String)
        Debug.Assert(_SalesOrder IsNot Nothing,
                     "Validate_CreateShipWizardPOFromOrder must be called before GetSpecialOrderWarehouses")

        Return From od In _SalesOrder.SalesOrderDetails
               Where od.LineType = "S"
               Group By GUIDWarehouse = od.GUIDWarehouse
                    Into grp = Group
               Select grp.First().GUIDWarehouse
    End Function

    Private Function HasLineTypeOf(OrderDetails As SalesOrderDetails, LineType As String) As Boolean
        Return OrderDetails.Any(Function(od) od.LineType = LineType)
    End Function

    ' NOTE - This should be done in the DB at the time the order was put on hold,
    ' Not determined later from the hold status.
    Private Function GetOrderHoldType(HoldStatus As Integer) As Integer
        ' Holds Types
        Select Case HoldStatus
            ' Callers treat every result other than 0 as on hold. That includes 2 for prepaid and
            ' -1 for unrecognized.
            Case 0, 1, 4
                ' No Hold
                Return 0
            Case 5, 6, 7
                ' Credit Hold
                Return 1
            Case 2, 3
                ' Due to Prepaid values.
                Return 2
            Case Else
                ' not recognized.
                Return -1
        End Select
    End Function
#Region "Timeline"

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property

    Private Sub _Timeline_Exception(ex As Exception) Handles _Timeline.Exception
        ProviderException(ex)
    End Sub

    Private Sub Timeline_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timeline.PropertyChanged
        ' Timeline and ShowSpinner are raised only when loading finishes, not when it starts.
        If e.PropertyName = "IsLoading" AndAlso Not _Timeline.IsLoading Then
            OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
            OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
        End If
    End Sub

    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        Dim qry As New Queries(_User)
        ' Each call replaces the collection, so handlers attached through WithEvents move to the
        ' new one.
        _Timeline = New NotifyTaskCompletionCollection(New OrderTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor, Me))
        ' I don't understand why NotifyTaskCompletion needs you to say you actually used the NOTIFY object before it
        ' will let you update, but if you don't actually reference one of its properties, then when its data arrives,
        ' it doesn't let the UI know, even though your binding actually said TimelineViewModel.Timeline.Result or
        ' ITimelineVM.Timeline.Result.The Collection needs the same treatment or the Notify isn't told to tell the UI.
        Dim icount = _Timeline.Count
        ' I don't understand why I have to send a 2nd PropertyChanged event when _Time.IsLoading goes True then False,
        ' but the ShowSpinner control above won't "hide" unless I make this trivial system test.
        OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
    End Sub

#End Region

    ''' <summary>
    ''' DataColumnCollection.Add throws on a duplicate column name. Run this only once per loaded
    ''' DataSet.
    ''' </summary>
    Private Sub AddExtraOrderColumns()

        With Results.Result.Tables("Order")
            With .Columns
                ' Output
                .Add("SubTotalStr", GetType(String))
                .Add("DiscountAmountStr", GetType(String))
                .Add("SalesTaxStr", GetType(String))
                .Add("TotalAmountStr", GetType(String))
            End With
        End With
    End Sub

    ''' <summary>
    ''' This requires a loaded result with at least one Order row and with the Str columns already
    ''' added. It rewrites every display string from either the home or the Foreign source columns.
    ''' </summary>
    Private Sub OnDisplayCurrencyChanged()
        Dim CurrencyPrefix As String = ""
        If ShowForeignAmounts Then
            CurrencyPrefix = "Foreign"
        End If
        With Results.Result.Tables("Order").Rows(0)
            ' Output
            .Item("SubTotalStr") = FormatAmount(.Field(Of Decimal?)($"{CurrencyPrefix}SubTotal"))
            .Item("DiscountAmountStr") = FormatAmount(.Field(Of Decimal?)($"{CurrencyPrefix}DiscountAmount"))
            .Item("SalesTaxStr") = FormatAmount(.Field(Of Decimal?)($"{CurrencyPrefix}SalesTax"))
            .Item("TotalAmountStr") = FormatAmount(.Field(Of Decimal?)($"{CurrencyPrefix}TotalAmount"))
        End With

        ' Repeat for OrderDetail
        With Results.Result.Tables("OrderDetail")
            For Each row As DataRow In .Rows
                ' A null or empty unit shows the price alone. Otherwise the price is followed by "
                ' / " and the unit, as in "<price> / EA".
                If String.IsNullOrEmpty(row.Field(Of String)("PriceUnit")) Then
                    row("PriceUnitStr") = FormatPrice(row.Field(Of Decimal?)($"{CurrencyPrefix}Price"))
                Else
                    row("PriceUnitStr") =
                        $"{FormatPrice(row.Field(Of Decimal?)($"{CurrencyPrefix}Price"))} / {row.Field(Of String)("PriceUnit")}"
                End If
                row("AmountStr") = FormatAmount(row.Field(Of Decimal?)($"{CurrencyPrefix}Amount"))
            Next
        End With

        Dim bindprops = New String() {
            "AmountHeading",
            "PaidHeading",
            "TotalHeading",
            "Order",
            "OrderDetail"}
        For Each prop In bindprops
            OnPropertyChanged(New PropertyChangedEventArgs(prop))
        Next
    End Sub

    ''' <summary>
    ''' The three columns are added even when there are no custom detail definitions. In that case
    ''' the CustomFields cell stays null on every row.
    ''' </summary>
    Private Sub AddExtraOrderDetailColumns()

        With Results.Result.Tables("OrderDetail")
            With .Columns
                .Add("CustomFields", GetType(List(Of CustomFieldInfo)))
                .Add("PriceUnitStr", GetType(String))
                .Add("AmountStr", GetType(String))
            End With

            If _CustomDetailDefs Is Nothing OrElse _CustomDetailDefs.Rows.Count = 0 Then
                Exit Sub
            End If

            For Each row As DataRow In .Rows
                ' Each detail row gets its own list of custom field values built from the shared
                ' definitions.
                row("CustomFields") = GetCustomDetailFields(row, _CustomDetailDefs)
            Next
        End With

    End Sub

    ' TimelineLookFor can be looked at by any code that queries MailboxMessages. (We don't allow the user to type what
    ' to look for in the window for individual orders.)
    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

    Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
        Get
            Return _CustomFields
        End Get
    End Property

End Class
