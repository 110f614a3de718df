Imports System.Drawing.Drawing2D

Imports WPF = System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signatures for the control's events. Most carry one ID as a string, and the command handlers
    ''' below build that string from a Guid in braced "B" form before raising.
    ''' </summary>
    Public Delegate Sub CopyOrderEventHandler(GUIDOrder As String)
    Public Delegate Sub CreateBAFromActivityEventHandler(GUIDIssue As String)
    Public Delegate Sub CreateBAFromCustomerEventHandler(IDCustomer As String)
    Public Delegate Sub CreateBAFromOrderEventHandler(GUIDOrder As String)
    Public Delegate Sub CreateBAFromPOEventHandler(GUIDPO As String)
    Public Delegate Sub CreateBAFromProductEventHandler(GUIDProduct As String)
    Public Delegate Sub CreateBAFromVendorEventHandler(IDVendor As String)
    Public Delegate Sub CreateCreditMemoFromOrderEventHandler(GUIDOrder As String)
    Public Delegate Sub CreateInvoiceFromPOEventHandler(GUIDPO As String)
    ''' <summary>
    ''' Unlike the single-ID signatures, this one carries the customer, location, contact details
    ''' and a document type along with the activity GUID.
    ''' </summary>
    Public Delegate Sub CreateOrderFromActivityEventHandler(GUIDIssue As String, IDCustomer As String, IDLocation As String, ContactName As String, Phone As String, Fax As String, Email As String, DocType As String)
    Public Delegate Sub CreatePOForVendorEventHandler(IDVendor As String)
    Public Delegate Sub CreateReceiptFromPOEventHandler(GUIDPO As String)
    ''' <summary>
    ''' The assembly session is identified by an Integer register number, not a GUID string.
    ''' </summary>
    Public Delegate Sub DisplayAssemblySessionEventHandler(RegNumber As Integer)
    Public Delegate Sub DisplayMapEventHandler(Location As String)
    Public Delegate Sub DisplayShipWizardEventHandler(LineType As String, GUIDOrder As String, GUIDWarehouse As String)
    Public Delegate Sub EditActivityEventHandler(GUIDIssue As String)
    Public Delegate Sub EditCustomerEventHandler(IDCustomer As String)
    Public Delegate Sub EditEmailEventHandler(GUIDNote As String)
    Public Delegate Sub EditInvoiceEventHandler(GUIDInvoice As String)
    Public Delegate Sub EditNoteEventHandler(GUIDNote As String)
    Public Delegate Sub EditOrderEventHandler(GUIDOrder As String)
    Public Delegate Sub EditPOEventHandler(GUIDPO As String)
    Public Delegate Sub EditPicklistEventHandler(GUIDPicklist As String)
    Public Delegate Sub EditProductEventHandler(GUIDProduct As String)
    ''' <summary>
    ''' Transactions are edited by register number and source, the pair that
    ''' EditTransaction_Executed works out before raising this event.
    ''' </summary>
    Public Delegate Sub EditTransactionEventHandler(RegNumber As Integer, TransactionSource As String)
    Public Delegate Sub EmailCrystalReportEventHandler(CriteriaColumn As String, ID As String, ReportID As String, TemplateID As String, GUIDLink As String, LinkType As String, EmailAddress As String)
    Public Delegate Sub EnterCreditMemoForCustomerEventHandler(IDCustomer As String, PKLocation As String)
    Public Delegate Sub EnterOrderForCustomerEventHandler(PKCustomer As String, PKLocation As String)
    Public Delegate Sub EnterQuoteForCustomerEventHandler(PKCustomer As String, PKLocation As String)
    ''' <summary>
    ''' Carries no arguments.
    ''' </summary>
    Public Delegate Sub ExceptionEventHandler()
    Public Delegate Sub FrameLoadedEventHandler()
    ''' <summary>
    ''' The item type is passed as a DataPresentationTypes value, not as an ID string.
    ''' </summary>
    Public Delegate Sub NewItemEventHandler(ItemType As ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes)
    Public Delegate Sub NewNoteEventHandler(GUIDLink As String, LinkType As String)
    Public Delegate Sub OpenActivityEventHandler(GUIDIssue As String)
    Public Delegate Sub OpenBrowserEventHandler(URL As String)
    Public Delegate Sub OpenCustomerEventHandler(IDCustomer As String)
    ''' <summary>
    ''' The filter receives the field list together with the control that asked for it, typed only
    ''' as Object.
    ''' </summary>
    Public Delegate Sub OpenFilterEventHandler(FieldValueList As ACCTivateApp.ACCTivateAppInterfaces.IFieldValueList, SourceControl As Object)
    Public Delegate Sub OpenInvoiceEventHandler(GUIDInvoice As String)
    Public Delegate Sub OpenOrderEventHandler(GUIDOrder As String)
    Public Delegate Sub OpenPOEventHandler(GUIDPO As String)
    Public Delegate Sub OpenPOInvoiceEventHandler(GUIDPOInvoice As String)
    Public Delegate Sub OpenProductEventHandler(GUIDProduct As String)
    Public Delegate Sub OpenTransactionEventHandler(GUIDINVTransaction As String)
    Public Delegate Sub OpenVendorEventHandler(IDVendor As String)
    Public Delegate Sub PrintCrystalReportEventHandler(CriteriaColumn As String, ID As String, ReportID As String, Preview As Boolean)
    Public Delegate Sub SendEmailEventHandler(TemplateID As String, GUIDLink As String, LinkType As String, EmailAddress As String)
    Public Delegate Sub SetCaptionEventHandler(Caption As String)
    Public Delegate Sub VoidInvoiceEventHandler(GUIDInvoice As String)

    ''' <summary>
    ''' Enables the command only when the IssueTracking license is held and Issue access is
    ''' ReadWrite. AndAlso skips the permission lookup when the license check fails.
    ''' </summary>
    Private Sub CreateBAFromPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' If this throws, CanExecute keeps its WPF default of False, so the command stays
            ' disabled after the error is reported.
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.IssueTracking) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = Common.AccessPermissionType.ReadWrite
        Catch ex As Exception
            ' The exception is handled here and not rethrown, so it never reaches WPF command
            ' routing.
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub CreateBAFromPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' This only works while a PO detail is shown. Any other DataContext makes CType throw,
            ' and the exception is reported instead of raising the event.
            Dim viewModel As PODetailViewModel = CType(PresentationDetail.DataContext, PODetailViewModel)
            ' The "B" format wraps the GUID in braces, for example
            ' "{00000000-0000-0000-0000-000000000000}". A non-Guid ID makes the cast throw.
            RaiseEvent CreateBAFromPO(CType(viewModel.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as CreateBAFromPO_CanExecute, but it checks the Purchasing license and
    ''' ReadWrite access to PurchaseInvoice.
    ''' </summary>
    Private Sub CreateInvoiceFromPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Purchasing) AndAlso m_User.GetAccessPermission("Purchasing", "PurchaseInvoice") = Common.AccessPermissionType.ReadWrite
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shares CreateBAFromPO_Executed's precondition: the detail's DataContext must be a
    ''' PODetailViewModel whose ID is a Guid.
    ''' </summary>
    Private Sub CreateInvoiceFromPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim viewModel As PODetailViewModel = CType(PresentationDetail.DataContext, PODetailViewModel)
            RaiseEvent CreateInvoiceFromPO(CType(viewModel.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other PO checks, this one reads the shown PO. If the DataContext is not a
    ''' PODetailViewModel, each CanExecute query ends in the Catch. For example, a "P" or "S" PO
    ''' with the Inventory license and ReadWrite InventoryTransactions is enabled, while any other
    ''' type is disabled.
    ''' </summary>
    Private Sub CreateReceiptFromPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim viewModel As PODetailViewModel = CType(PresentationDetail.DataContext, PODetailViewModel)
            ' Only PO types "P" and "S" can be received. A null Type becomes "" and fails the
            ' check, and AndAlso then skips the license and permission calls.
            e.CanExecute = Common.IsIn(Of String)(Common.DefaultIfNull(viewModel.PO("Type"), ""), New String() {"P", "S"}) AndAlso m_User.Application.IsAuthorized(LicenseOption.Inventory) AndAlso m_User.GetAccessPermission("Inventory", "InventoryTransactions") = Common.AccessPermissionType.ReadWrite
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' CanExecute looks only at PO type and permissions. This handler adds the view model's own
    ''' receipt validation before anything is raised.
    ''' </summary>
    Private Sub CreateReceiptFromPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim viewModel As PODetailViewModel = CType(PresentationDetail.DataContext, PODetailViewModel)
            ' Starts as Nothing. The message box below shows whatever text the validation call
            ' leaves here.
            Dim message As String = Nothing
            ' When validation fails, the reason is shown to the user and no event is raised.
            If viewModel.Validate_CreateReceiptFromPO(message) Then
                RaiseEvent CreateReceiptFromPO(CType(viewModel.ID, Guid).ToString("B"))
            Else
                ' The box is titled with the application name and offers only OK, so the user can
                ' only acknowledge the reason.
                MessageBox.Show(message, m_User.Application.Configuration.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The ID comes from the command parameter and not from the shown detail, so any view that
    ''' passes a Guid can open a PO invoice.
    ''' </summary>
    Private Sub OpenPOInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The command parameter must be a boxed Guid, or the cast throws.
            RaiseEvent OpenPOInvoice(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same rule as OpenPOInvoice_Executed: the parameter must be a boxed Guid.
    ''' </summary>
    Private Sub OpenTransaction_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            RaiseEvent OpenTransaction(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the register number and source for either a transaction given by parameter or the
    ''' one on screen, then raises EditTransaction with that pair. EditTransaction_CanExecute uses
    ''' the same branch rule, so the enabled state matches the transaction that would be edited.
    ''' </summary>
    Private Sub EditTransaction_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim regNumber As Integer
            Dim source As String
            Dim guidTransaction As Guid
            Dim regAndSource As Tuple(Of Integer, String)
            Dim viewModel As TransactionDetailViewModel
            ' A Guid parameter identifies a transaction other than the one shown, so its register
            ' number and source are looked up. Without a parameter, the transaction in the current
            ' detail view is used.
            If TypeOf e.Parameter Is Guid Then
                ' Unboxes the parameter, which the TypeOf test has already shown to be a Guid.
                guidTransaction = CType(e.Parameter, Guid)
                ' A lookup by GUID. Item1 of the result is used as the register number and Item2
                ' as the source.
                regAndSource = TransactionDetailViewModel.GetTransactionRegAndSource(m_User, guidTransaction)
                regNumber = regAndSource.Item1
                source = regAndSource.Item2
            Else
                viewModel = CType(PresentationDetail.DataContext, TransactionDetailViewModel)
                ' CInt throws on a null RegNumber, so a transaction without one is reported as an
                ' error rather than edited.
                regNumber = CInt(viewModel.Transaction("RegNumber"))
                ' A null Source becomes "", so the event always gets a non-null string.
                source = Common.DefaultIfNull(viewModel.Transaction("Source"), "")
            End If
            RaiseEvent EditTransaction(regNumber, source)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A Guid parameter triggers an IsPosted lookup each time WPF queries the command. Without one,
    ''' the flag is read from the transaction already loaded in the detail view.
    ''' </summary>
    Private Sub EditTransaction_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim isPosted As Boolean
            If TypeOf e.Parameter Is Guid Then
                Dim guidTransaction As Guid = CType(e.Parameter, Guid)
                ' Checks the transaction named by the parameter, not the one that may be on
                ' screen.
                isPosted = TransactionDetailViewModel.IsPosted(m_User, guidTransaction)
            Else
                Dim viewModel As TransactionDetailViewModel = CType(PresentationDetail.DataContext, TransactionDetailViewModel)
                ' A null PostedToINV counts as not posted, which leaves editing enabled.
                isPosted = Common.DefaultIfNull(Of Boolean)(viewModel.Transaction("PostedToINV"), False)
            End If
            ' Posted transactions can never be edited, whatever the user's permissions are.
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.Inventory) AndAlso m_User.GetAccessPermission("Inventory", "InventoryTransactions") = Common.AccessPermissionType.ReadWrite AndAlso Not isPosted
        Catch ex As ACCTivateException
            ' Catch clauses are tried in order, so an ACCTivateException is caught here first. It
            ' quietly disables the command without reporting anything, while other exceptions go
            ' to DataPresentation_Exception.
            e.CanExecute = False
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises OpenVendor with the parameter's braced Guid text as the vendor ID.
    ''' </summary>
    Private Sub OpenVendor_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            RaiseEvent OpenVendor(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OrElse skips reading the company option when the user has FullAccess. For example,
    ''' FullAccess enables the command whatever DefaultPOStatus is, while ReadWrite access with a
    ''' DefaultPOStatus of "I" disables it.
    ''' </summary>
    Private Sub CreatePOForVendor_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' Users without full IssuePO access can still create a PO as long as the company's
            ' default PO status is not "I". No license check is made here.
            e.CanExecute = m_User.GetAccessPermission("Purchasing", "IssuePO") = Common.AccessPermissionType.FullAccess OrElse m_User.Company.GetOptionStr("Purchasing", "DefaultPOStatus") <> "I"
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the vendor shown in the detail view. The DataContext must be a VendorDetailViewModel
    ''' with a Guid ID, or the exception is reported and nothing is raised.
    ''' </summary>
    Private Sub CreatePOForVendor_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim viewModel As VendorDetailViewModel = CType(PresentationDetail.DataContext, VendorDetailViewModel)
            RaiseEvent CreatePOForVendor(CType(viewModel.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same license and permission test as CreateBAFromPO_CanExecute. Only the source record
    ''' differs.
    ''' </summary>
    Private Sub CreateBAFromVendor_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = m_User.Application.IsAuthorized(LicenseOption.IssueTracking) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = Common.AccessPermissionType.ReadWrite
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Vendor counterpart of CreateBAFromPO_Executed: it casts the detail to VendorDetailViewModel
    ''' and raises with the vendor's braced Guid.
    ''' </summary>
    Private Sub CreateBAFromVendor_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim viewModel As VendorDetailViewModel = CType(PresentationDetail.DataContext, VendorDetailViewModel)
            RaiseEvent CreateBAFromVendor(CType(viewModel.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers the function and node-type extensions when the control loads. All of them share
    ''' one Try, so a failure skips every registration after it.
    ''' </summary>
    Private Sub DataPresentation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' These registrations run on every Load. Any failure is reported through
            ' DataPresentation_Exception and is not passed to the host form.
            DateFunctions.Register()
            FindFunction.Register()
            StringParameterFunctions.Register()
            OffsetFromTodayFunctions.Register()
            ' Runs last, after the function registrations above have completed without error.
            OurFilterTreeNodeModel.RegisterCustomNodeTypes()
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
End Class
