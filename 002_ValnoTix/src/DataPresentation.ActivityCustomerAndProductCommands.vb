' Turns WPF routed commands from the activity, customer, product and order views into events that
' the host of this Windows Forms control handles. Executed handlers take a record ID either from
' the command parameter (list rows) or from the view model in PresentationDetail.DataContext
' (detail pane). They format it as a braced GUID string and raise the matching event. CanExecute
' handlers enable commands by combining license checks from m_User.Application with access levels
' from m_User.GetAccessPermission. Most handlers catch exceptions and pass them to
' DataPresentation_Exception instead of letting them escape into WPF command routing.
Imports System.Windows.Markup
Imports ACCTivateApp
Imports System.Windows
Imports System.Windows.Input
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Applies the frame type and detail item queued in _showOnLoadFrame and _showOnLoadDetail once
    ''' the frame has loaded. e.Source is assigned straight to a DataPresentationFrame, so a
    ''' different source type throws here, outside any Try.
    ''' </summary>
    Private Sub Frame_Loaded(sender As Object, e As RoutedEventArgs)
        Dim MyFrame As DataPresentationFrame = e.Source
        With MyFrame
            .FrameType = _showOnLoadFrame
            ' A detail is only pushed when one was queued, so a frame loaded without one keeps
            ' whatever DetailItem it already has.
            If _showOnLoadDetail IsNot Nothing Then
                .DetailItem = _showOnLoadDetail
            End If

            ' With the list collapsed, the detail pane is given the frame type and item directly
            ' as a tuple, after FrameType and DetailItem have been set above.
            If .ListCollapsed Then
                .Detail.DisplayItem = Tuple.Create(Of DataPresentationTypes, Object)(.FrameType, .DetailItem)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The parameter must be a boxed Guid. Any other type throws a cast exception, which lands in
    ''' DataPresentation_Exception and raises no event.
    ''' </summary>
    Private Sub OpenActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            ' The "B" format is 32 hex digits in hyphenated groups wrapped in braces, the ID
            ' string shape every event in this class receives.
            RaiseEvent OpenActivity(CType(e.Parameter, Guid).ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts two callers: a list row passes the Guid as the parameter, and the detail pane passes
    ''' something else, so the ID falls back to the activity view model.
    ''' </summary>
    Private Sub EditActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim ID As Guid
            If TypeOf e.Parameter Is Guid Then
                'This is for the listview
                ID = e.Parameter
            Else
                'This is for the detail view
                Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext
                ID = vm.ID
            End If

            RaiseEvent EditActivity(ID.ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The access level is compared with Edit by equality, so only that exact level enables the
    ''' command.
    ''' </summary>
    Private Sub EditActivity_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.GetAccessPermission("IssueTracking", "Issue") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the activity shown in the detail pane, keyed on its ActivityID column.
    ''' </summary>
    Private Sub PrintActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext
            ' The binary If falls back to the view model's report only when the parameter is
            ' Nothing. An empty string parameter is passed through unchanged.
            Dim DefaultReportID As String = If(CStr(e.Parameter), vm.DefaultReportID)
            ' Whether to preview first comes from a company option here, while the customer and
            ' product print handlers always pass True.
            Dim Preview As Boolean = m_User.Company.GetOptionBool("Issue", "PreviewIssue")
            RaiseEvent PrintCrystalReport("Issue ID", vm.Activity("ActivityID"), DefaultReportID, Preview)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Requires exactly the View level on issue reports, compared by equality like the other
    ''' permission checks.
    ''' </summary>
    Private Sub PrintActivity_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.GetAccessPermission("IssueTracking", "Reports") = AccessPermissionType.View
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Emails the detailed activity using the company's default template, the literal code "S" and
    ''' the activity's PrimaryXrefEmail column as the destination.
    ''' </summary>
    Private Sub EmailActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext
            Dim DefaultTemplate As String = m_User.Company.GetOptionStr("Issue", "DefaultTemplate")
            RaiseEvent SendEmail(DefaultTemplate, CType(vm.ID, Guid).ToString("B"), "S", vm.Activity("PrimaryXrefEmail"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always enables the command once the DataContext assignment succeeds. If that assignment
    ''' throws, the exception is handled and CanExecute keeps its default of False.
    ''' </summary>
    Private Sub EmailActivity_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext
            e.CanExecute = True
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' AndAlso short-circuits, so the permission lookup is skipped when the Automation license
    ''' check fails.
    ''' </summary>
    Private Sub CreateBAFromActivity_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Automation) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateBAFromActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext
            RaiseEvent CreateBAFromActivity(CType(vm.ID, Guid).ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared body of the four "create from activity" commands. OrderType is the literal letter
    ''' each caller passes ("Q", "O", "S" or "C") and is forwarded unchanged.
    ''' </summary>
    Private Sub CreateOrderDocFromActivity(CommandParameter As Object, OrderType As String)
        ' A missing parameter returns silently, before the Try, so no error is reported.
        If CommandParameter Is Nothing Then Exit Sub
        Try
            ' The parameter must be a DataRowView holding a linked row. A different type throws
            ' and is routed to DataPresentation_Exception.
            Dim vm As ActivityDetailViewModel = PresentationDetail.DataContext, drv As DataRowView = CommandParameter
            ' The view model resolves the linked row into a (customer, location) string pair,
            ' forwarded as Item1 and Item2.
            Dim CustLoc As Tuple(Of String, String) = vm.GetCustomerLocFromLink(drv)
            ' Each contact column goes through DefaultIfNull with "" as the fallback, so the event
            ' always receives four contact strings.
            RaiseEvent CreateOrderFromActivity(CType(vm.ID, Guid).ToString("B"), CustLoc.Item1, CustLoc.Item2, DefaultIfNull(drv("ContactName"), ""), DefaultIfNull(drv("Phone"), ""), DefaultIfNull(drv("Fax"), ""), DefaultIfNull(drv("Email"), ""), OrderType)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The null-conditional access lets this run when there is no detail control or DataContext. vm
    ''' is then Nothing and the command is disabled instead of throwing.
    ''' </summary>
    Private Sub CreateQuoteFromActivity_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail?.DataContext
            ' Needs a related customer or location on the activity as well as Edit on quotes. No
            ' license is checked, unlike the customer-side quote command.
            e.CanExecute = vm IsNot Nothing AndAlso vm.HaveRelatedCustomerOrLoc AndAlso m_User.GetAccessPermission("OrderProcessing", "Quote") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateQuoteFromActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        CreateOrderDocFromActivity(e.Parameter, "Q")
    End Sub

    ''' <summary>
    ''' Same pattern as the quote check, but gated on the "Order" permission.
    ''' </summary>
    Private Sub CreateSalesOrderFromActivity_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail?.DataContext
            e.CanExecute = vm IsNot Nothing AndAlso vm.HaveRelatedCustomerOrLoc AndAlso m_User.GetAccessPermission("OrderProcessing", "Order") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateSalesOrderFromActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        CreateOrderDocFromActivity(e.Parameter, "O")
    End Sub

    ''' <summary>
    ''' Service orders are gated on the same "Order" permission as sales orders, so these two
    ''' commands are enabled together.
    ''' </summary>
    Private Sub CreateServiceOrderFromActivity_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail?.DataContext
            e.CanExecute = vm IsNot Nothing AndAlso vm.HaveRelatedCustomerOrLoc AndAlso m_User.GetAccessPermission("OrderProcessing", "Order") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateServiceOrderFromActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        CreateOrderDocFromActivity(e.Parameter, "S")
    End Sub

    ''' <summary>
    ''' Uses the "CreditMemo" permission; otherwise identical to the quote and order checks.
    ''' </summary>
    Private Sub CreateCreditMemoFromActivity_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        Try
            Dim vm As ActivityDetailViewModel = PresentationDetail?.DataContext
            e.CanExecute = vm IsNot Nothing AndAlso vm.HaveRelatedCustomerOrLoc AndAlso m_User.GetAccessPermission("OrderProcessing", "CreditMemo") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateCreditMemoFromActivity_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        CreateOrderDocFromActivity(e.Parameter, "C")
    End Sub

    Private Sub OpenCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            RaiseEvent OpenCustomer(CType(e.Parameter, Guid).ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Like EditActivity, takes the ID from a list-row Guid or from the detail view model.
    ''' </summary>
    Private Sub EditCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim ID As String
            ' The view-model assignment runs before the branch, so it must succeed even when a
            ' list row supplies the Guid.
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext

            If TypeOf e.Parameter Is Guid Then
                'This is for the listview
                ID = CType(e.Parameter, Guid).ToString("B")
            Else
                'This is for the detail view
                ID = CType(vm.ID, Guid).ToString("B")
            End If

            RaiseEvent EditCustomer(ID)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs both the Customer license and Edit on customer records.
    ''' </summary>
    Private Sub EditCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Customer) AndAlso m_User.GetAccessPermission("CustomerInfo", "Customer") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the detailed customer keyed on its CustID column, always with preview, using the
    ''' parameter or else the view model's default report.
    ''' </summary>
    Private Sub PrintCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            Dim DefaultReportID As String = If(CStr(e.Parameter), vm.DefaultReportID)
            RaiseEvent PrintCrystalReport("Customer Name", vm.Customer("CustID"), DefaultReportID, True)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub PrintCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.GetAccessPermission("CustomerInfo", "Reports") = AccessPermissionType.View
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' An explicit parameter overrides the customer's Email column as the destination address. The
    ''' template is empty and the literal code "A" is passed.
    ''' </summary>
    Private Sub EmailCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            Dim DefaultDestAddress As String = If(CStr(e.Parameter), CStr(vm.Customer("Email")))
            Dim ID As String = CType(vm.ID, Guid).ToString("B")
            RaiseEvent SendEmail("", ID, "A", DefaultDestAddress)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub EmailCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            ' Disabled unless the user has exactly View on customer email and the customer has a
            ' non-empty address. The null-conditional access and "" fallback keep a missing
            ' customer row or a null email from enabling the command.
            e.CanExecute = m_User.GetAccessPermission("CustomerInfo", "Email") = AccessPermissionType.View AndAlso DefaultIfNull(vm.Customer?("Email"), "") <> ""
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the customer ID with the selected location. With no location selected, "" is sent
    ''' instead of a formatted GUID.
    ''' </summary>
    Private Sub CreateSalesOrderForCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            RaiseEvent EnterOrderForCustomer(CType(vm.ID, Guid).ToString("B"), If(vm.SelectedPKLocation Is Nothing, "", CType(vm.SelectedPKLocation, Guid).ToString("B")))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs the SalesOrderProcessing license and Edit on orders.
    ''' </summary>
    Private Sub CreateSalesOrderForCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.SalesOrderProcessing) AndAlso m_User.GetAccessPermission("OrderProcessing", "Order") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same ID and location handling as the sales order command, raising the credit memo event
    ''' instead.
    ''' </summary>
    Private Sub CreateCreditMemoForCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            RaiseEvent EnterCreditMemoForCustomer(CType(vm.ID, Guid).ToString("B"), If(vm.SelectedPKLocation Is Nothing, "", CType(vm.SelectedPKLocation, Guid).ToString("B")))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same license as sales orders but the "CreditMemo" permission.
    ''' </summary>
    Private Sub CreateCreditMemoForCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.SalesOrderProcessing) AndAlso m_User.GetAccessPermission("OrderProcessing", "CreditMemo") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same ID and location handling, raising the quote event.
    ''' </summary>
    Private Sub CreateQuoteForCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            RaiseEvent EnterQuoteForCustomer(CType(vm.ID, Guid).ToString("B"), If(vm.SelectedPKLocation Is Nothing, "", CType(vm.SelectedPKLocation, Guid).ToString("B")))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs the SalesOrderProcessing license and Edit on quotes.
    ''' </summary>
    Private Sub CreateQuoteForCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.SalesOrderProcessing) AndAlso m_User.GetAccessPermission("OrderProcessing", "Quote") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the event with the detailed customer's ID in braced form.
    ''' </summary>
    Private Sub CreateBAFromCustomer_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As CustomerDetailViewModel = PresentationDetail.DataContext
            Dim CustID As String = CType(vm.ID, Guid).ToString("B")
            RaiseEvent CreateBAFromCustomer(CustID)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same gate as creating from an activity or product: Automation license plus Edit on issues.
    ''' </summary>
    Private Sub CreateBAFromCustomer_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Automation) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter must be a boxed Guid; otherwise the cast throws and is handled.
    ''' </summary>
    Private Sub OpenProduct_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            RaiseEvent OpenProduct(CType(e.Parameter, Guid).ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Same two-source ID logic as EditActivity, using the product view model for the detail pane.
    ''' </summary>
    Private Sub EditProduct_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim ID As Guid
            If TypeOf e.Parameter Is Guid Then
                'This is for the listview
                ID = e.Parameter
            Else
                'This is for the detail view
                Dim vm As ProductDetailViewModel = PresentationDetail.DataContext
                ID = vm.ID
            End If

            RaiseEvent EditProduct(ID.ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs the Inventory license and Edit on products.
    ''' </summary>
    Private Sub EditProduct_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Inventory) AndAlso m_User.GetAccessPermission("Inventory", "Product") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prints keyed on the ProductID column, always with preview.
    ''' </summary>
    Private Sub PrintProduct_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ProductDetailViewModel = PresentationDetail.DataContext
            Dim DefaultReportID As String = If(CStr(e.Parameter), vm.DefaultReportID)
            RaiseEvent PrintCrystalReport("Product ID", vm.Product("ProductID"), DefaultReportID, True)
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always enabled, with no license or permission check.
    ''' </summary>
    Private Sub PrintProduct_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Emails a report for the product keyed on ProductID, using the parameter or else the view
    ''' model's report. Passes the product's braced ID, the literal code "I" and empty strings for
    ''' the remaining arguments.
    ''' </summary>
    Private Sub EmailProduct_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ProductDetailViewModel = PresentationDetail.DataContext
            Dim DefaultReportID As String = If(CStr(e.Parameter), vm.DefaultReportID)
            RaiseEvent EmailCrystalReport("Product ID", vm.Product("ProductID"), DefaultReportID, "", CType(vm.ID, Guid).ToString("B"), "I", "")
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always enabled, like printing a product.
    ''' </summary>
    Private Sub EmailProduct_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Raises the event with the detailed product's ID in braced form.
    ''' </summary>
    Private Sub CreateBAFromProduct_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        Try
            Dim vm As ProductDetailViewModel = PresentationDetail.DataContext
            RaiseEvent CreateBAFromProduct(CType(vm.ID, Guid).ToString("B"))
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    Private Sub CreateBAFromProduct_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Automation) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = AccessPermissionType.Edit
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' A missing parameter returns before the Try, silently.
    ''' </summary>
    Private Sub OpenOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        If e.Parameter Is Nothing Then Exit Sub
        Try
            Dim orderType As String
            ' When the detail pane already shows an order, its Type column is read directly.
            ' Otherwise the type is looked up from the parameter's Guid.
            If TypeOf PresentationDetail.DataContext Is OrderDetailViewModel Then
                orderType = DirectCast(PresentationDetail.DataContext, OrderDetailViewModel).Order("Type")
            Else
                orderType = GetSalesOrderType(CType(e.Parameter, Guid))
            End If

            ' The order type picks which OrderProcessing permission applies. Only the None level
            ' blocks opening, so View or Edit both reach the event.
            If m_User.GetAccessPermission("OrderProcessing", GetPermissionForOrderType(orderType)) = AccessPermissionType.None Then
                ' The message uses the type's description, so the user sees which kind of document
                ' they cannot view.
                System.Windows.Forms.MessageBox.Show($"You do not have permission to view {GetSalesOrderTypeDesc(orderType)}", m_User.Application.Configuration.GetApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                RaiseEvent OpenOrder(CType(e.Parameter, Guid).ToString("B"))
            End If
        Catch Ex As Exception
            DataPresentation_Exception(Ex)
        End Try
    End Sub

End Class
