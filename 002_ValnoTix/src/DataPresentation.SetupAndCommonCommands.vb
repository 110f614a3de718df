' Hosts a WPF presentation element inside a WinForms user control and connects the two sides. The
' constructor builds the control, and WndProc turns focus and child-click messages into Enter
' events. ValidationHandler, wired to every added child control, raises Leave and runs the
' Validating/Validated cycle once focus moves outside the control. AttachFrameHandlers and
' AttachCommonHandlers must run after m_PresentationElement is set; they bind each routed command
' to an _Executed handler that raises an event for the host. Every handler sends its exceptions
' through DataPresentation_Exception, which stores the exception in _LastException and then raises
' the Exception event.
Imports System.Windows.Forms.Integration
Imports System.ComponentModel

Imports Category = System.ComponentModel.CategoryAttribute
Imports Description = System.ComponentModel.DescriptionAttribute
Imports System.Runtime.InteropServices

Imports ACCTivateApp
Imports System.Windows.Input

Partial Public Class DataPresentation
    Inherits UserControl

    ''' <summary>
    ''' If InitializeComponent fails, the exception is logged under a tag naming this constructor
    ''' and rethrown, so the control is never returned half-built.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ACCTivate.ErrorLog.MsgLog("DataPresentation.New.InitializeComponent", ex, "")
            Throw
        End Try
        ' Runs OnCreateControl, and any override of it, at the end of construction rather than
        ' only when the framework first creates the control.
        Me.OnCreateControl()
    End Sub

    ''' <summary>
    ''' Callers that link to this override must hold unmanaged-code permission, because it reads raw
    ''' window messages.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'The following code is required
        'because the focus is never given to hosted winforms and WPF controls
        'see:
        '   http://social.msdn.microsoft.com/Forums/en-US/wpf/thread/6ca7c2ed-078d-4a2b-9f93-964d03d2cef8
        'and
        '   http://connect.microsoft.com/VisualStudio/feedback/details/311186/when-a-ux-hosts-an-activex-control-that-calls-setfocus-the-tab-key-stops-working
        If m.Msg = WindowMessageCode.WM_SETFOCUS Then
            ' A raw focus message raises Enter directly, so code listening for Enter still runs
            ' when the hosted content receives focus without going through normal WinForms focus
            ' handling.
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = WindowMessageCode.WM_PARENTNOTIFY Then
            ' The whole WParam is compared with the button codes, so only a left or right button
            ' press reported by a child window matches here.
            If m.WParam.ToInt32() = WindowMessageCode.WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WindowMessageCode.WM_RBUTTONDOWN Then
                ' Enter is raised only when focus is not already inside this control, so a click
                ' on a child of an already focused control does not raise a second Enter.
                If Me.ContainsFocus = False Then
                    Me.OnEnter(New EventArgs)
                End If
            End If
            'Improve application stability when closing the application
            'When the odbc query throws errors in response to bad credentials input, 
            'the WPF form sends a close message to the WinForms form, which tries to close,
            'and protects against re-entrance.
            'Because the WinForms control protects against re-entrance, it no longer closes,
            'and pending close messages cause an app error message which needs to be cleared manually.
            'By preventing reentrance explicitly, the app application no longer gets clogged with
            'unattended error messages needing to be cleared manually, while actual Close events 
            'proceed normally.
        ElseIf m.Msg = 2 Then
            ' Dispose runs only when the control is neither disposed nor disposing, so a repeated
            ' message number 2 does not dispose it twice. The message still falls through to
            ' MyBase.WndProc below.
            If Me.IsDisposed = False AndAlso Me.Disposing = False Then
                MyBase.Dispose()
            End If
        End If
        ' Every message, including those handled above, is passed to the base procedure so default
        ' processing still happens.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Each child added to this control is wired to ValidationHandler through the helper, so focus
    ''' leaving that child can trigger Leave and validation for this control.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf Me.ValidationHandler)
    End Sub

    ''' <summary>
    ''' Does nothing while focus is still anywhere inside this control. Otherwise it raises Leave
    ''' and, when CausesValidation is True, Validating. Example: a Validating handler sets Cancel
    ''' and ActiveControl is a child text box; focus goes back to the text box and Validated is not
    ''' raised. If Cancel is set but ActiveControl is Nothing, the Else branch runs and Validated is
    ''' still raised.
    ''' </summary>
    Friend Sub ValidationHandler(sender As Object, e As EventArgs)
        If Me.ContainsFocus Then Return
        OnLeave(e)
        'https://msdn.microsoft.com/en-us/library/system.windows.forms.control.validating(v=vs.110).aspx
        'If the Causes Validation property is set to true, the Validating and Validated events occur 
        'when the user attempts to set the focus to a control that requires validation logic to occur.
        If Me.CausesValidation Then
            ' A new CancelEventArgs starts with Cancel = False, so validation passes unless a
            ' handler sets Cancel.
            Dim args As New CancelEventArgs
            OnValidating(args)
            If args.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
                'When the CausesValidation property is false, the Validating and Validated events are suppressed. 
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the same element field, typed as the frame, so frame-only members such as List can
    ''' be reached.
    ''' </summary>
    Private ReadOnly Property PresentationFrame As DataPresentationFrame
        Get
            Return m_PresentationElement
        End Get
    End Property

    Private ReadOnly Property PresentationDetail As DataPresentationDetail
        Get
            ' The null-conditional operator returns Nothing when no element is assigned yet,
            ' instead of throwing.
            Return m_PresentationElement?.Detail
        End Get
    End Property

    ''' <summary>
    ''' m_PresentationElement must be assigned first, or the AddHandler line throws. Adds the
    ''' bindings that only the frame uses (filter and new item) and then the common ones. Each call
    ''' adds handlers and bindings again, so calling it twice duplicates them.
    ''' </summary>
    Private Sub AttachFrameHandlers()
        AddHandler m_PresentationElement.Loaded, AddressOf Frame_Loaded

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenFilter, AddressOf OpenFilter_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.NewItem, AddressOf NewItem_Executed, AddressOf NewItem_CanExecute))
        AttachCommonHandlers()
    End Sub

    Private Sub AttachCommonHandlers()
        ' Exceptions from both the element and its Detail go to the same handler. This requires
        ' Detail to be non-null at this point.
        With m_PresentationElement
            AddHandler .Exception, AddressOf DataPresentation_Exception
            AddHandler .Detail.Exception, AddressOf DataPresentation_Exception
        End With

        ' These bindings have no CanExecute handler, so WPF treats their commands as executable
        ' whenever routing reaches this binding.
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.DisplayMap, AddressOf DisplayMap_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenBrowser, AddressOf OpenBrowser_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditNote, AddressOf EditNote_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.NewNote, AddressOf NewNote_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditPicklist, AddressOf EditPicklist_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.SetCaption, AddressOf SetCaption_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.Reload, AddressOf Reload_Executed))
        ' Email parameters attachment, should not depend on user rights
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditEmail, AddressOf EditEmail_Executed))

        ' The Open commands also have no CanExecute handler; each one only raises an event for the
        ' host.
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenActivity, AddressOf OpenActivity_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenCustomer, AddressOf OpenCustomer_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenInvoice, AddressOf OpenInvoice_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenOrder, AddressOf OpenOrder_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenProduct, AddressOf OpenProduct_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenPO, AddressOf OpenPO_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenTransaction, AddressOf OpenTransaction_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenVendor, AddressOf OpenVendor_Executed))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.OpenPOInvoice, AddressOf OpenPOInvoice_Executed))

        ' From here on, each binding pairs an Executed handler with a CanExecute handler, so WPF
        ' enables or disables the matching UI from the second handler.
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditCustomer, AddressOf EditCustomer_Executed, AddressOf EditCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintCustomer, AddressOf PrintCustomer_Executed, AddressOf PrintCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailCustomer, AddressOf EmailCustomer_Executed, AddressOf EmailCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateSalesOrderForCustomer, AddressOf CreateSalesOrderForCustomer_Executed, AddressOf CreateSalesOrderForCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateCreditMemoForCustomer, AddressOf CreateCreditMemoForCustomer_Executed, AddressOf CreateCreditMemoForCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateQuoteForCustomer, AddressOf CreateQuoteForCustomer_Executed, AddressOf CreateQuoteForCustomer_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromCustomer, AddressOf CreateBAFromCustomer_Executed, AddressOf CreateBAFromCustomer_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditOrder, AddressOf EditOrder_Executed, AddressOf EditOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CopyOrder, AddressOf CopyOrder_Executed, AddressOf CopyOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintOrder, AddressOf PrintOrder_Executed, AddressOf PrintOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailOrder, AddressOf EmailOrder_Executed, AddressOf EmailOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateCreditMemoFromOrder, AddressOf CreateCreditMemoFromOrder_Executed, AddressOf CreateCreditMemoFromOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateDropShipPOFromOrder, AddressOf CreateDropShipPOFromOrder_Executed, AddressOf CreateDropShipPOFromOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateSpecialOrderPOFromOrder, AddressOf CreateSpecialOrderPOFromOrder_Executed, AddressOf CreateSpecialOrderPOFromOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateAssemblyFromOrder, AddressOf CreateAssemblyFromOrder_Executed, AddressOf CreateAssemblyFromOrder_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromOrder, AddressOf CreateBAFromOrder_Executed, AddressOf CreateBAFromOrder_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditInvoice, AddressOf EditInvoice_Executed, AddressOf EditInvoice_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.VoidInvoice, AddressOf VoidInvoice_Executed, AddressOf VoidInvoice_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintInvoice, AddressOf PrintInvoice_Executed, AddressOf PrintInvoice_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailInvoice, AddressOf EmailInvoice_Executed, AddressOf EmailInvoice_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditProduct, AddressOf EditProduct_Executed, AddressOf EditProduct_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintProduct, AddressOf PrintProduct_Executed, AddressOf PrintProduct_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailProduct, AddressOf EmailProduct_Executed, AddressOf EmailProduct_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromProduct, AddressOf CreateBAFromProduct_Executed, AddressOf CreateBAFromProduct_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditPO, AddressOf EditPO_Executed, AddressOf EditPO_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintPO, AddressOf PrintPO_Executed, AddressOf PrintPO_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailPO, AddressOf EmailPO_Executed, AddressOf EmailPO_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateReceiptFromPO, AddressOf CreateReceiptFromPO_Executed, AddressOf CreateReceiptFromPO_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateInvoiceFromPO, AddressOf CreateInvoiceFromPO_Executed, AddressOf CreateInvoiceFromPO_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromPO, AddressOf CreateBAFromPO_Executed, AddressOf CreateBAFromPO_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditTransaction, AddressOf EditTransaction_Executed, AddressOf EditTransaction_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EditActivity, AddressOf EditActivity_Executed, AddressOf EditActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.PrintActivity, AddressOf PrintActivity_Executed, AddressOf PrintActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.EmailActivity, AddressOf EmailActivity_Executed, AddressOf EmailActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromActivity, AddressOf CreateBAFromActivity_Executed, AddressOf CreateBAFromActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateQuoteFromActivity, AddressOf CreateQuoteFromActivity_Executed, AddressOf CreateQuoteFromActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateSalesOrderFromActivity, AddressOf CreateSalesOrderFromActivity_Executed, AddressOf CreateSalesOrderFromActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateServiceOrderFromActivity, AddressOf CreateServiceOrderFromActivity_Executed, AddressOf CreateServiceOrderFromActivity_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateCreditMemoFromActivity, AddressOf CreateCreditMemoFromActivity_Executed, AddressOf CreateCreditMemoFromActivity_CanExecute))

        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreatePOForVendor, AddressOf CreatePOForVendor_Executed, AddressOf CreatePOForVendor_CanExecute))
        m_PresentationElement.CommandBindings.Add(New CommandBinding(PresentationCommands.CreateBAFromVendor, AddressOf CreateBAFromVendor_Executed, AddressOf CreateBAFromVendor_CanExecute))

    End Sub

    Private Sub NewItem_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' DirectCast needs the parameter to be a boxed DataPresentationTypes value. Any other
            ' type throws InvalidCastException, which reaches the exception path instead of
            ' raising NewItem.
            RaiseEvent NewItem(DirectCast(e.Parameter, ACCTivateAppInterfaces.DataPresentationTypes))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub NewItem_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' The assertion only fires in debug builds. In release builds a Nothing parameter reaches
        ' the Select instead.
        Debug.Assert(e.Parameter IsNot Nothing)
        Try
            ' Each item type maps to one module and object pair, and only FullControl enables the
            ' command. Example: for Order, a permission below FullControl on
            ' "OrderProcessing"/"Order" gives CanExecute = False.
            Select Case DirectCast(e.Parameter, ACCTivateAppInterfaces.DataPresentationTypes)
                Case ACCTivateAppInterfaces.DataPresentationTypes.Activity
                    e.CanExecute = m_User.GetAccessPermission("IssueTracking", "Issue") = ACCTivate.Common.AccessPermissionType.FullControl
                Case ACCTivateAppInterfaces.DataPresentationTypes.Customer
                    e.CanExecute = m_User.GetAccessPermission("CustomerInfo", "Customer") = ACCTivate.Common.AccessPermissionType.FullControl
                Case ACCTivateAppInterfaces.DataPresentationTypes.Order
                    e.CanExecute = m_User.GetAccessPermission("OrderProcessing", "Order") = ACCTivate.Common.AccessPermissionType.FullControl
                Case ACCTivateAppInterfaces.DataPresentationTypes.PurchaseOrder
                    e.CanExecute = m_User.GetAccessPermission("Purchasing", "PurchaseOrder") = ACCTivate.Common.AccessPermissionType.FullControl
                Case ACCTivateAppInterfaces.DataPresentationTypes.Product
                    e.CanExecute = m_User.GetAccessPermission("Inventory", "Product") = ACCTivate.Common.AccessPermissionType.FullControl
                ' Item types without a mapping are never creatable from here.
                Case Else
                    e.CanExecute = False
            End Select
        Catch ex As Exception
            ' If a permission lookup fails, CanExecute is left at its default and the exception is
            ' reported.
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub DisplayMap_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The parameter is passed to the host as text through CStr, for example an address or
            ' search string to map.
            RaiseEvent DisplayMap(CStr(e.Parameter))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub OpenBrowser_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            RaiseEvent OpenBrowser(CStr(e.Parameter))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    Private Sub EditNote_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The note id arrives as a boxed Guid and is sent as its braced hyphenated string
            ' form. A parameter that is not a Guid throws and is reported instead.
            RaiseEvent EditNote(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try

    End Sub

    Private Sub NewNote_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The parent id comes from the detail view model, not from the command parameter. If
            ' there is no detail, or its DataContext is not a DetailViewModel, the exception is
            ' reported.
            Dim DetailModel As DetailViewModel = CType(PresentationDetail.DataContext, DetailViewModel)
            ' The command parameter is passed unchanged as the second argument, after the braced
            ' form of the detail id.
            RaiseEvent NewNote(CType(DetailModel.ID, Guid).ToString("B"), CType(e.Parameter, String))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub EditEmail_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' Same conversion as EditNote: the boxed Guid parameter is sent as its braced string
            ' form.
            RaiseEvent EditEmail(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    Private Sub EditPicklist_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The picklist id is converted to braced form in the same way, so the host receives
            ' every id in one format.
            RaiseEvent EditPicklist(CType(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub SetCaption_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The caption text comes straight from the parameter. A parameter that is not a string
            ' makes CType throw, and that exception is reported.
            RaiseEvent SetCaption(CType(e.Parameter, String))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub Reload_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' Reload runs in this control itself; unlike most handlers here, no host event is
            ' raised.
            Reload()
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub OpenFilter_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' The filter state is read from the list's view model, so OpenFilter needs the frame
            ' and its List to be bound to a ListViewModel.
            Dim ListModel As ListViewModel = CType(PresentationFrame.List.DataContext, ListViewModel)
            Dim Filter As FilterInfo = ListModel.FilterInfo
            ' The host receives both the current field values and the filter column result, so it
            ' can show the filter with its present state.
            RaiseEvent OpenFilter(Filter.FieldValueList, Filter.FilterColumns.Result)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Used both as the target of each Catch block above and as the handler for the element's and
    ''' Detail's Exception events. _LastException is set before the parameterless event is raised,
    ''' so handlers of Exception can read the cause.
    ''' </summary>
    Private Sub DataPresentation_Exception(ex As Exception)
        _LastException = ex
        RaiseEvent [Exception]()
    End Sub

#Region "Properties"

#End Region

#Region "Events"

#End Region

End Class
