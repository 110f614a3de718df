' Handles WPF routed commands for sales orders, invoices and purchase orders shown in the
' DataPresentation control. Most Executed handlers find the target record, either from a Guid
' command parameter or from the view model bound to PresentationDetail. They then raise an event
' carrying that ID as a braced "B" string and leave the real work to the event's handlers.
' CanExecute handlers enable commands from license options and the user's access permissions on
' m_User. Print and email handlers also mark the record as printed after raising their event, and
' most handlers pass exceptions to DataPresentation_Exception.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Common
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Linq
Imports ACCTivateApp.ACCTivate.Documents
Imports ValnoTix.Utilities
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports ACCTivateApp.ACCTivate.Inventory

Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reads the one-letter Type code of a single order on its own connection, which the Using
    ''' blocks close. When no order matches, ExecuteScalar returns Nothing, so the function returns
    ''' Nothing.
    ''' </summary>
    Private Function GetSalesOrderType(GUIDOrder As Guid) As String
        Dim strType As String
        Using conn As SqlClient.SqlConnection = m_User.OpenDBConnectionADODotNet
            Using cmd As New SqlClient.SqlCommand("SELECT Type FROM tbOrders WHERE GUIDOrder=@GUID", conn)
                ' The Guid is bound as a parameter instead of being joined into the SQL text, so
                ' the order ID never has to be formatted or quoted.
                cmd.Parameters.AddWithValue("@GUID", GUIDOrder)
                strType = cmd.ExecuteScalar
            End Using
        End Using
        Return strType
    End Function

    ''' <summary>
    ''' Maps an order Type code to the permission name used for that kind of document. Service
    ''' orders ("S") share the "Order" permission with sales orders. Any unrecognised code,
    ''' including Nothing, also falls back to "Order", so for example "Q" gives "Quote" but "X"
    ''' gives "Order".
    ''' </summary>
    Private Function GetPermissionForOrderType(OrderType As String) As String
        Select Case OrderType
            Case "O", "S"
                Return "Order"
            Case "C"
                Return "CreditMemo"
            Case "Q"
                Return "Quote"
            Case Else
                Return "Order"
        End Select
    End Function
    ''' <summary>
    ''' Gives the plural wording for an order Type code, for use in user messages. Unknown codes
    ''' give the generic "orders".
    ''' </summary>
    Private Function GetSalesOrderTypeDesc(OrderType As String) As String
        Select Case OrderType
            Case "O"
                Return "sales orders"
            Case "C"
                Return "credit memos"
            Case "S"
                Return "service orders"
            Case "Q"
                Return "quotes"
            Case Else
                Return "orders"
        End Select
    End Function

    'EDIT ORDER
    Private Sub EditOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim GUIDOrder As Guid
        Try
            ' A Guid parameter comes from a caller that already knows the record. Any other
            ' parameter, including Nothing, falls back to the order currently shown in the detail
            ' pane.
            If TypeOf e.Parameter Is Guid Then
                GUIDOrder = e.Parameter
            Else
                ' Returns silently, raising no event, when the detail pane is not showing an
                ' order.
                If TypeOf PresentationDetail.DataContext IsNot OrderDetailViewModel Then Exit Sub
                Dim detail As OrderDetailViewModel = PresentationDetail.DataContext
                GUIDOrder = detail.ID
            End If
            RaiseEvent EditOrder(GUIDOrder.ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EditOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' Both the license and full read/update/create/delete rights are required. AndAlso
            ' skips the permission lookup when the license check fails.
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.Sales_Service) AndAlso m_User.GetAccessPermission("OrderProcessing", "Order") = AccessPermissionType.ReadUpdateCreateDelete)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'COPY ORDER
    Private Sub CopyOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim GUIDOrder As Guid
        Try
            If TypeOf e.Parameter Is Guid Then
                GUIDOrder = e.Parameter
            Else
                ' There is no type check here, unlike EditOrder. If the detail pane holds another
                ' view model, the conversion throws and the Catch reports it.
                Dim detail As OrderDetailViewModel = PresentationDetail.DataContext
                GUIDOrder = detail.ID
            End If
            RaiseEvent CopyOrder(GUIDOrder.ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CopyOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.Sales_Service) AndAlso m_User.GetAccessPermission("OrderProcessing", "Order") = AccessPermissionType.ReadUpdateCreateDelete)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    'PRINT ORDER
    Private Sub PrintOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Const REPORTTYPE = "OrderProcessing"
        Const PREVIEWOPTION = "PreviewOrderPrint"

        Try
            detail = PresentationDetail.DataContext

            Dim reportId As String
            ' A report chosen by the caller takes priority. Otherwise the order's default report
            ' is used.
            If e.Parameter IsNot Nothing Then
                reportId = e.Parameter
            Else
                reportId = detail.DefaultReportID
            End If

            ' Type "Q" gives the label "Quote Number". Every other type, such as "O", "S" or "C",
            ' gives "Order Number".
            Dim strReportLabel = If(CStr(detail.Order("Type")) = "Q", "Quote Number", "Order Number")
            ' Whether the report opens in preview comes from a company-wide option, not from the
            ' command.
            Dim blnPreview = m_User.Company.GetOptionBool(REPORTTYPE, PREVIEWOPTION)
            RaiseEvent PrintCrystalReport(strReportLabel, detail.Order("OrderNumber"), reportId, blnPreview)

            'Update printed flag
            Using sess = m_User.OpenSession(15)
                ' This runs only after the print event's handlers return, because RaiseEvent is
                ' synchronous. If a handler throws, the Catch is reached first and the order is
                ' not flagged as printed.
                SalesOrder.UpdateBitFlag(sess, DBQuote(DirectCast(detail.ID, Guid).ToString("B"), False), "Printed", True)
            End Using
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub PrintOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "PrintOrders") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    Private Sub EmailOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            ' The email template comes from the order view model. Invoices use their own
            ' EmailTemplate property, and POs pass an empty template.
            Dim strTemplate = detail.GetOrderEmailTemplate

            Dim strReportLabel = If(CStr(detail.Order("Type")) = "Q", "Quote Number", "Order Number")
            Dim strReportId = If(e.Parameter IsNot Nothing, e.Parameter, detail.DefaultReportID)
            ' Each email handler passes its own record code: "O" here, "N" for invoices and "P"
            ' for purchase orders. The recipient is the order's contact email address.
            RaiseEvent EmailCrystalReport(strReportLabel, detail.Order("OrderNumber"), strReportId, strTemplate, DirectCast(detail.ID, Guid).ToString("B"), "O", detail.Order("ContactEmailAddress"))

            'Update printed flag
            Using sess = m_User.OpenSession(15)
                ' Emailing sets the same Printed flag as printing, so both count as the document
                ' having been sent out.
                SalesOrder.UpdateBitFlag(sess, DBQuote(DirectCast(detail.ID, Guid).ToString("B"), False), "Printed", True)
            End Using
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EmailOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "PrintOrders") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    'CREATE CREDIT MEMO FROM ORDER
    Private Sub CreateCreditMemoFromOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            RaiseEvent CreateCreditMemoFromOrder(DirectCast(detail.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CreateCreditMemoFromOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            ' A credit memo can be made only from a sales ("O") or service ("S") order, and only
            ' while the trial has not expired. For example, a quote of Type "Q" leaves the command
            ' disabled even for a fully licensed user with full rights.
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.Sales_Service) AndAlso m_User.GetAccessPermission("OrderProcessing", "CreditMemo") = AccessPermissionType.ReadUpdateCreateDelete AndAlso
                            Common.IsIn(CStr(detail.Order("Type")), "S", "O") AndAlso
                            m_User.Application.TrialExpired = False)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'CREATE DROP SHIP PO
    Private Sub CreateDropShipPOFromOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim strErrMessage As String = Nothing
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            ' The drop-ship wizard opens only when validation for mode "D" passes. It gets an
            ' empty warehouse, whereas special orders pass one warehouse per wizard. On failure
            ' the user sees strErrMessage in a warning box instead.
            If detail.Validate_CreateShipWizardPOFromOrder("D", strErrMessage) Then
                RaiseEvent DisplayShipWizard("D", detail.Order("OrderNumber"), "")
            Else
                System.Windows.Forms.MessageBox.Show(strErrMessage, m_User.Application.Configuration.GetApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CreateDropShipPOFromOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            ' Needs the AdvancedPurchasing license and Execute rights on the DropShip permission.
            ' The order's own state is not part of this check.
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.AdvancedPurchasing) AndAlso m_User.GetAccessPermission("Purchasing", "DropShip") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'CREATE SPECIAL ORDER PO
    Private Sub CreateSpecialOrderPOFromOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim strErrMessage As String
        Dim detail As OrderDetailViewModel
        Try

            strErrMessage = Nothing
            detail = PresentationDetail.DataContext
            If detail.Validate_CreateShipWizardPOFromOrder("S", strErrMessage) Then
                ' One wizard event is raised per warehouse, in the order returned. For example,
                ' two warehouses open two wizards one after the other. If the list is empty,
                ' nothing is raised and no message is shown.
                For Each strWarehouse In detail.GetSpecialOrderWarehouses
                    RaiseEvent DisplayShipWizard("S", detail.Order("OrderNumber"), strWarehouse)
                Next
            Else
                System.Windows.Forms.MessageBox.Show(strErrMessage, m_User.Application.Configuration.GetApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CreateSpecialOrderPOFromOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim detail As OrderDetailViewModel = PresentationDetail.DataContext
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.AdvancedPurchasing) AndAlso m_User.GetAccessPermission("Purchasing", "SpecialOrder") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'CREATE ASSEMBLY FROM ORDER
    Private Sub CreateAssemblyFromOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            Dim strErrMessage As String = Nothing
            ' The validation returns an assembly session ID, and any negative value means failure.
            ' Zero is a valid session and opens normally.
            Dim intAssemblySessionId = detail.Validate_CreateAssemblyFromOrder(strErrMessage)
            If intAssemblySessionId >= 0 Then
                RaiseEvent DisplayAssemblySession(intAssemblySessionId)
            Else
                System.Windows.Forms.MessageBox.Show(strErrMessage, m_User.Application.Configuration.GetApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CreateAssemblyFromOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' Only the Work_Orders license is checked; no access permission is consulted.
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.Work_Orders))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    'CREATE ISSUE FROM ORDER
    Private Sub CreateBAFromOrder_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As OrderDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            RaiseEvent CreateBAFromOrder(DirectCast(detail.ID, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub CreateBAFromOrder_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' Creating an issue needs the BackOfficeAdmin license and full rights on IssueTracking
            ' "Issue".
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.BackOfficeAdmin) AndAlso m_User.GetAccessPermission("IssueTracking", "Issue") = AccessPermissionType.ReadUpdateCreateDelete)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub


    'OPEN INVOICE FROM ORDER
    Private Sub OpenInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' With no parameter there is no invoice to open, so the handler returns before checking
        ' permissions.
        If e.Parameter Is Nothing Then
            Exit Sub
        End If
        Const strPermissionCategory As String = "OrderProcessing"
        Const strPermission As String = "ViewInvoice"
        Try
            ' Permission is checked when the command runs, not in a CanExecute handler. Only
            ' NotAllowed blocks it, so any other access level may open the invoice.
            If m_User.GetAccessPermission(strPermissionCategory, strPermission) = AccessPermissionType.NotAllowed Then
                System.Windows.Forms.MessageBox.Show("You do not have permission to view invoices", m_User.Application.Configuration.GetApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' The parameter must hold a Guid. Any other type makes DirectCast throw, and the
                ' Catch reports it.
                RaiseEvent OpenInvoice(DirectCast(e.Parameter, Guid).ToString("B"))
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'EDIT INVOICE
    Private Sub EditInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim GUIDInvoice As Guid
        Try
            If TypeOf e.Parameter Is Guid Then
                GUIDInvoice = e.Parameter
            Else
                Dim detail As InvoiceDetailViewModel = PresentationDetail.DataContext
                ' The invoice ID is read from the header row's GUIDInvoice column rather than from
                ' detail.ID.
                GUIDInvoice = detail.Header("GUIDInvoice")
            End If
            RaiseEvent EditInvoice(GUIDInvoice.ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EditInvoice_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "ViewInvoice") = AccessPermissionType.ReadUpdateCreateDelete)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    'VOID INVOICE
    Private Sub VoidInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim GUIDInvoice As Guid
        Try
            If TypeOf e.Parameter Is Guid Then
                GUIDInvoice = e.Parameter
            Else
                Dim detail As InvoiceDetailViewModel = PresentationDetail.DataContext
                GUIDInvoice = detail.Header("GUIDInvoice")
            End If
            RaiseEvent VoidInvoice(GUIDInvoice.ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub VoidInvoice_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            Dim detail As InvoiceDetailViewModel = PresentationDetail.DataContext
            ' Invoices of Type "R" cannot be voided. When Header is Nothing, the ?. operator
            ' yields Nothing, and DefaultIfNull is given "" as the fallback so the comparison
            ' still has a string.
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "ViewInvoice") = AccessPermissionType.ReadUpdateCreateDelete) AndAlso
                (DefaultIfNull(detail.Header?("Type"), "") <> "R")
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'PRINT INVOICE
    Private Sub PrintInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As InvoiceDetailViewModel

        Try
            detail = PresentationDetail.DataContext

            Dim strReportId As String = detail.ReportID

            Dim strReportLabel As String = "Invoice Number"
            ' Invoices always open in preview, unlike orders and POs, which read a company option.
            Dim blnPreview As Boolean = True
            RaiseEvent PrintCrystalReport(strReportLabel, detail.Header("InvoiceNumber"), strReportId, blnPreview)

            Using ses = m_User.OpenSession(15)
                ' The update runs on the session's own connection. It stamps DatePrinted with the
                ' database server's clock through GETDATE, not the client's.
                Using cmd As New SqlClient.SqlCommand("UPDATE tbInvoice SET Printed=1,DatePrinted=GETDATE() WHERE GUIDInvoice=@GUIDInvoice", ses.Connections.ConnectionADODotNet)
                    cmd.Parameters.AddWithValue("@GUIDInvoice", DirectCast(detail.ID, Guid))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub PrintInvoice_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "PrintInvoices") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub EmailInvoice_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As InvoiceDetailViewModel
        Try
            detail = PresentationDetail.DataContext
            Dim strTemplate = detail.EmailTemplate

            Dim strReportLabel As String = "Invoice Number"
            ' The report always comes from the view model, and any command parameter is ignored,
            ' unlike order and PO email.
            Dim strReportId = detail.ReportID
            ' The recipient is the invoice header's contact email address. Emailing an invoice
            ' does not set its Printed flag here.
            RaiseEvent EmailCrystalReport(strReportLabel, detail.Header("InvoiceNumber"), strReportId, strTemplate, DirectCast(detail.ID, Guid).ToString("B"), "N", detail.Header("ContactEmailAddress"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EmailInvoice_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            e.CanExecute = (m_User.GetAccessPermission("OrderProcessing", "PrintInvoices") = AccessPermissionType.Execute)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'OPEN PO
    Private Sub OpenPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            ' There is no fallback to the detail pane. The caller must pass the PO's Guid, and a
            ' wrong type throws into the Catch.
            RaiseEvent OpenPO(DirectCast(e.Parameter, Guid).ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    'EDIT PURCHASE ORDER
    Private Sub EditPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim GUIDPO As Guid
        Try
            If TypeOf e.Parameter Is Guid Then
                GUIDPO = e.Parameter
            Else
                Dim detail As PODetailViewModel = PresentationDetail.DataContext
                ' The PO ID is taken from detail.ID when no Guid parameter is given.
                GUIDPO = detail.ID
            End If
            RaiseEvent EditPO(GUIDPO.ToString("B"))
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EditPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Try
            ' Editing a PO needs the Purchasing license and full rights on the PurchaseOrder
            ' permission.
            e.CanExecute = (m_User.Application.IsAuthorized(LicenseOption.Purchasing) AndAlso m_User.GetAccessPermission("Purchasing", "PurchaseOrder") = AccessPermissionType.ReadUpdateCreateDelete)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Private Sub PrintPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As PODetailViewModel
        Const REPORTTYPE = "Purchasing"
        Const PREVIEWOPTION = "PreviewPOPrint"

        Try
            detail = PresentationDetail.DataContext

            Dim strReportId As String
            If e.Parameter IsNot Nothing Then
                strReportId = e.Parameter
            Else
                strReportId = detail.DefaultReportID
            End If

            Dim strReportLabel As String = "PO Number"
            Dim blnPreview = m_User.Company.GetOptionBool(REPORTTYPE, PREVIEWOPTION)
            ' After the print event returns, the view model's MarkPOAsPrinted records the print
            ' for detail.ID. It is skipped if anything before it throws.
            RaiseEvent PrintCrystalReport(strReportLabel, detail.PO("PONumber"), strReportId, blnPreview)

            'Update printed flag
            detail.MarkPOAsPrinted(detail.ID)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub PrintPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled, with no license or permission check, unlike order and invoice printing.
        e.CanExecute = True
    End Sub

    Private Sub EmailPO_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim detail As PODetailViewModel
        Try
            detail = PresentationDetail.DataContext
            ' The ID is read once and reused for the email event and for marking the PO printed,
            ' so both refer to the same record.
            Dim GUIDPO As Guid = detail.ID

            Dim strReportId As String
            If e.Parameter IsNot Nothing Then
                strReportId = e.Parameter
            Else
                strReportId = detail.DefaultReportID
            End If

            Dim strReportLabel As String = "PO Number"
            ' An empty template is passed. The recipient is the PO's Email column, and "P"
            ' identifies a purchase order to the handler.
            RaiseEvent EmailCrystalReport(strReportLabel, detail.PO("PONumber"), strReportId, "", GUIDPO.ToString("B"), "P", detail.PO("Email"))

            'Update printed flag
            detail.MarkPOAsPrinted(GUIDPO)
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub
    Private Sub EmailPO_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Always enabled, the same as PrintPO_CanExecute.
        e.CanExecute = True
    End Sub

End Class
