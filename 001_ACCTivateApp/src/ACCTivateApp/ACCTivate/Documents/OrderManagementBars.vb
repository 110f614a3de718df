' Builds the order-document bars and their filter buttons: quotes, sales orders, service orders
' and workflow statuses. The constructors fill a field value list that supplies filter choices.
' LoadSystemBar rebuilds any of the four built-in bars from its GUID and gives each button a
' filter expression, an amount column and sometimes a sort or column order. The sales order and
' workflow bars read tbOrderWorkFlowStatus and turn matching rows into quoted IN lists, so their
' pick, pack and ship buttons follow the company's workflow setup. The summary properties supply
' the SQL aggregates whose aliases the buttons name as their Amount.
Option Explicit On
Option Strict On

Imports System.Text
Imports ACCTivateApp.ACCTivate.Inventory.Interfaces
Imports ACCTivateApp.ACCTivate.Transaction.Interfaces.Transaction.DocumentInterface


Namespace ACCTivateApp.ACCTivate.Documents

  ''' <summary>
  ''' Order documents (DocType "O") built on the shared DocumentManagementBars behaviour; only the
  ''' system bar layouts, field values and summary columns are defined here.
  ''' </summary>
  Public Class OrderManagementBars

    Inherits DocumentManagementBars

#Region " System Bar GUIDs "

    ''' <summary>
    ''' LoadSystemBar and IsSystemBar compare these strings through ToGuid, so changing one stops a
    ''' bar stored under the old GUID from being treated as built-in.
    ''' </summary>
    Public Const GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES As String = "{5FE75A18-CC19-4A5C-9418-7F23ECF407E5}"
    Public Const GUIDDOCUMENTMGMTBAR_SALES_ORDERS As String = "{517A38D6-BEF9-445D-B09E-78106CA33A91}"
    Public Const GUIDDOCUMENTMGMTBAR_QUOTES As String = "{6332671A-AD87-4801-AE73-A065F82B6F81}"
    Public Const GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS As String = "{FA24852F-26F4-40BF-A7C2-1C7344C34678}"

    ''' <summary>
    ''' IsSystemBar scans this array, so a new system bar constant must also be added here or it
    ''' will be reported as custom.
    ''' </summary>
    Public Shared ReadOnly SystemBars() As String =
      {
        GUIDDOCUMENTMGMTBAR_QUOTES,
        GUIDDOCUMENTMGMTBAR_SALES_ORDERS,
        GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS,
        GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES
      }

#End Region

    ''' <summary>
    ''' Per-instance list filled by Init and exposed through the FieldValueList property; each
    ''' constructor creates it before calling Init.
    ''' </summary>
    Private m_FieldValueList As FieldValueList

    Public Sub New(
      ByVal Session As Session)

      MyBase.New(Session)
      m_FieldValueList = New FieldValueList()
      Init()

    End Sub

    Public Sub New(
      ByVal Session As Session,
      ByVal Table As DataTable)

      MyBase.New(Session, Table)
      m_FieldValueList = New FieldValueList()
      Init()

    End Sub

    ''' <summary>
    ''' Each entry takes a field name, a flag and a value source. The flag is True on every entry
    ''' whose source is a SQL query and False where the source is a fixed comma list or empty.
    ''' </summary>
    Private Sub Init()

      ' Clearing first lets Init run again without adding the same fields twice.
      m_FieldValueList.Clear()

      m_FieldValueList.Add("Type", False, "Order,Quote,Service Order,Credit Memo")
      ' The list alternates one-letter codes and status names; the button filters below compare
      ' [OrderStatus] against the names, such as 'Booked'.
      m_FieldValueList.Add("OrderStatus", False, ValuesOnly("Q,Quoted,B,Booked,S,Scheduled,C,Completed,X,Cancelled,K,Backordered,R,Rejected"))
      ' Every query source aliases its single column as [Value], and most keep only active rows.
      m_FieldValueList.Add("Class", True, "SELECT [FullName] AS [Value] FROM tbClass WHERE IsActive <> 0")
      m_FieldValueList.Add("CustomerType", True, "SELECT [CustomerType] AS [Value] FROM tbCustomerTypeInfo WHERE Active <> 0")
      m_FieldValueList.Add("StatusBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
      m_FieldValueList.Add("WorkflowStatus", True, "SELECT Description AS [Value] FROM tbOrderWorkFlowStatus")
      m_FieldValueList.Add("WorkflowBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
      m_FieldValueList.Add("UpdatedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
      m_FieldValueList.Add("SalespersonName", True, "SELECT [Name] AS [Value] FROM tbSalespersonInfo WHERE Status <> 0")
      ' CustomerID and OrderNumber get an empty source, so no value list is offered for them here.
      m_FieldValueList.Add("CustomerID", False, "")
      m_FieldValueList.Add("BranchID", True, "SELECT BranchID AS [Value] FROM tbBranch WHERE Active <> 0")
      m_FieldValueList.Add("CurrencyCode", True, "SELECT CurrencyCode AS [Value] FROM tbCurrency WHERE IsActive <> 0")
      m_FieldValueList.Add("OrderNumber", False, "")
      m_FieldValueList.Add("OriginType", False, "Manual,EDI,Web")
      m_FieldValueList.Add("TermsCode", True, "SELECT TermsCode AS [Value] FROM tbTermsCode WHERE Status <> 0")
      m_FieldValueList.Add("Route", True, "SELECT [Route] AS [Value] FROM tbRoute WHERE Active <> 0")

    End Sub

#Region " NewBar Methods "

    ''' <summary>
    ''' Creates a bar on the shared m_Table named "New Bar", whose definition wraps the company's
    ''' default button XML in an OrderManagement element. The bar is added to this collection before
    ''' it is returned, so callers such as LoadSystemBar receive a bar that is already registered.
    ''' </summary>
    Public Overrides Function NewBar() As DocumentManagementBar

      Dim bar As DocumentManagementBar = New OrderManagementBar(Me, m_Table, _
        "New Bar", _
        "<OrderManagement>" & OrderManagementButton.ButtonXml(Me.Session.Company) & "</OrderManagement>")

      Me.Add(bar)

      Return bar

    End Function

    ''' <summary>
    ''' Wraps an existing stored row instead of building a default definition, and registers it the
    ''' same way.
    ''' </summary>
    Public Overrides Function NewBar(
      ByVal Row As DataRow) _
      As DocumentManagementBar

      Dim bar As DocumentManagementBar = New OrderManagementBar(Me, Row)

      Me.Add(bar)

      Return bar

    End Function

#End Region

#Region " OpenOrderWorkflowStatusTable Methods "

    ''' <summary>
    ''' The inner join drops any order workflow status whose code has no tbWorkFlowStatus row. Rows
    ''' come back ordered by that table's SortOrder, then by description, and the Workflow Statuses
    ''' bar creates its buttons in this order.
    ''' </summary>
    Private Function OpenOrderWorkflowStatusTable() As DataTable

      Dim sql As String
      sql = "SELECT owfs.GUIDOrderWorkFlowStatus, owfs.Description, owfs.WorkFlowStatus " & _
        "FROM tbOrderWorkFlowStatus owfs " & _
        "INNER JOIN tbWorkFlowStatus wfs ON wfs.WorkFlowStatus = owfs.WorkFlowStatus " & _
        "ORDER BY wfs.SortOrder, owfs.Description"

      Return Session.Connections.ReturnDataTable(sql, "tbOrderWorkFlowStatus", False)

    End Function

    ''' <summary>
    ''' Collects the descriptions of rows whose WorkFlowStatus code passes ContainsThis against the
    ''' given code set, such as "R" or "RN", and skips rows with a blank code or description. Two
    ''' matching rows described A and B give "'A', 'B'". An empty result tells LoadSystemBar to fall
    ''' back to a printed-flag test or to leave a button out.
    ''' </summary>
    Private Function OrderWorkflowStatusList(
      ByVal OrderWorkFlowStatusTable As DataTable,
      ByVal WorkflowStatus As String) _
      As String

      Dim b As New StringBuilder
      Dim r As DataRow

      For Each r In OrderWorkFlowStatusTable.Rows

        If WorkflowStatus.ContainsThis(CStr2(r("WorkFlowStatus")), True) _
          AndAlso (CStr2(r("Description")) <> "") _
          AndAlso (CStr2(r("WorkFlowStatus")) <> "") Then

          ' The separator goes in only before the second and later items, so the list has no
          ' leading or trailing comma.
          If b.Length > 0 Then b.Append(", ")
          b.Append("'")
          ' Descriptions get the same PrepLIKEString treatment as the Workflow Statuses button
          ' filters, so both kinds of filter compare the description in the same form.
          b.Append(PrepLIKEString(CStr(r("Description"))))
          b.Append("'")

        End If

      Next

      Return b.ToString

    End Function

#End Region

#Region " LoadSystemBar Methods "

    ''' <summary>
    ''' Returns a newly built bar for one of the four system GUIDs, or Nothing for any other. Each
    ''' branch calls NewBar, which already adds the bar to this collection. It then marks the bar as
    ''' not custom, gives it the fixed GUID and description, and empties it before adding its own
    ''' buttons in display order.
    ''' </summary>
    Public Overrides Function LoadSystemBar(ByVal GUID As Guid) As DocumentManagementBar

      If GUID.Equals(ToGuid(GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES)) Then

        Dim aBar As DocumentManagementBar
        aBar = NewBar()
        aBar.Custom = False
        aBar.GUIDDocumentMgmtBar = GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES
        aBar.Description = "Workflow Statuses"
        aBar.Clear()

        ' One button per workflow status row, in the table's sort order.
        Dim WFTable As DataTable = OpenOrderWorkflowStatusTable()

        For Each r As DataRow In WFTable.Rows

          ' Skips rows whose workflow code is "C", in any case, and rows with no description.
          ' Every other row becomes a button that shows open orders (Booked, Scheduled or
          ' Backordered) carrying that description.
          If Not String.Equals(CStr(r("WorkflowStatus")), "C", StringComparison.CurrentCultureIgnoreCase) _
            AndAlso CStr2(r("Description")) <> "" Then

            Dim WFButton As DocumentManagementButton
            WFButton = aBar.NewButton
            ' The button takes the status row's own GUID, so its identity follows that row.
            WFButton.GUID = ToStringGuid(r("GUIDOrderWorkflowStatus"))
            WFButton.Description = CStr(r("Description"))
            WFButton.ActiveFilterString =
              "[Type] = 'Order' And " &
              "[OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And " &
              "[WorkflowStatus] = '" & PrepLIKEString(CStr(r("Description"))) & "'"
            WFButton.Amount = "Ordered"
            aBar.Add(WFButton)

          End If

        Next

        Dim bt As DocumentManagementButton

        bt = aBar.NewButton
        bt.GUID = "{BDB75779-D8B0-49A3-8D9E-A5D17C08AFC2}"
        bt.Description = "Unassigned"
        ' Catches open orders that have no workflow status, which none of the per-status buttons
        ' above match.
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [WorkflowStatus] = ''"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
        bt.GUID = "{4B318D13-58C8-4353-B96B-F58C1B1E0A39}"
        bt.Description = "Changed Today"
        ' Orders updated today, newest first and then grouped by user, with the update columns
        ' moved to the front.
        bt.ActiveFilterString = "[Type] = 'Order' And IsOutlookIntervalToday([UpdatedDate])"
        bt.Sort = "<Column><FieldName>UpdatedDate</FieldName><IsGrouped>False</IsGrouped><SortOrder>Descending</SortOrder></Column><Column><FieldName>UpdatedBy</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        Return aBar

      End If

      If GUID.Equals(ToGuid(GUIDDOCUMENTMGMTBAR_SALES_ORDERS)) Then

        ' Read once and reused by every OrderWorkflowStatusList call in this branch.
        Dim WFTable As DataTable = OpenOrderWorkflowStatusTable()

        Dim aBar As DocumentManagementBar
        aBar = NewBar()
        aBar.Custom = False
        aBar.GUIDDocumentMgmtBar = GUIDDOCUMENTMGMTBAR_SALES_ORDERS
        aBar.Description = "Sales Orders"
        aBar.Clear()

        Dim bt As DocumentManagementButton

        bt = aBar.NewButton
        ' Uses the same GUID and filter as the Quoted button on the Quotes bar.
        bt.GUID = "{F3654D3E-E458-4B8B-BEDC-5564D119B125}"
        bt.Description = "Quotes"
        bt.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Quoted'"
        bt.Amount = "Ordered"
        ' This button, like the Booked buttons, drops the SchedSubTotal and Backordered columns.
        bt.RemoveColumn("SchedSubTotal")
        bt.RemoveColumn("Backordered")
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{FE69650A-2D09-4944-8BEE-AC890C48963D}"
        bt.Description = "Open"
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{7D81341E-DB5B-4F20-ACBE-81C7C3EA0F01}"
        bt.Description = "Booked"
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] = 'Booked'"
        bt.Amount = "Ordered"
        bt.RemoveColumn("SchedSubTotal")
        bt.RemoveColumn("Backordered")
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{26FAA1C5-E539-4BF2-80D9-ED0CD253256F}"
        bt.Description = "Backordered"
        ' Covers Scheduled orders as well as Backordered ones, as long as some backordered
        ' quantity is counted; Amount sums the Backordered column.
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] IN ('Scheduled', 'Backordered') And [BackorderedCount] > 0"
        bt.Amount = "Backordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{110D5FBB-7AA8-4F58-A6E0-7C28E5AEF785}"
        bt.Description = "Scheduled"
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] = 'Scheduled' And [ScheduledCount] > 0"
        bt.Amount = "Scheduled"
        aBar.Add(bt)

        bt = aBar.NewButton
        ' The whole definition comes from one ButtonXml call: GUID, description, filter, amount, a
        ' sort by order number, and HoldStatus as an extra column. The column order is then set on
        ' top of it.
        bt.Definition = OrderManagementButton.ButtonXml(Me.Session.Company, "{7581926A-B01A-4F10-AB68-250F9BE03086}", "On Credit Hold", "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And Not IsNullOrEmpty([HoldStatus])", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "HoldStatus")
        bt.SetColumnOrder("ScheduledIcon,OrderNumber,OrderDate,HoldStatus")
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{79784D73-F3DD-4A87-A45F-AA5E98C86D45}"
        bt.Description = "Ready to Acknowledge"
        ' Open orders whose acknowledgement has not been printed.
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [Printed] = False"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        ' Only Scheduled or Backordered orders that are not on hold and have at least one payment
        ' authorization. Amount "Authorized" matches the AuthorizedAmount aggregate alias.
        bt.Definition = OrderManagementButton.ButtonXml(Me.Session.Company, "{6FF208B6-53F5-4904-AEF5-0206137674A9}", "Ready to Capture Payment", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered') And IsNullOrEmpty([HoldStatus]) And [PaymentAuthorizationCount] > 0", "Authorized", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "AuthorizedAmount")
        bt.SetColumnOrder("ScheduledIcon,OrderNumber,OrderDate,AuthorizedAmount")
        aBar.Add(bt)

        Dim WFList As String

        bt = aBar.NewButton
        ' If any workflow status matches "R", the button filters on those descriptions; otherwise
        ' it falls back to [PickTicketPrinted] = False. Held orders still count when OriginType is
        ' Web. For example, a list of 'Ready' yields "... And [WorkflowStatus] IN ('Ready') And
        ' (IsNullOrEmpty([HoldStatus]) Or [OriginType] = 'Web')".
        WFList = OrderWorkflowStatusList(WFTable, "R")
        bt.Definition = OrderManagementButton.ButtonXml(Me.Session.Company, "{C9620E91-7368-4F6D-AB68-F8C197628EB3}", "Ready to Pick", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered')" & If(WFList <> "", " And [WorkflowStatus] IN (" & WFList & ")", " And [PickTicketPrinted] = False") & " And (IsNullOrEmpty([HoldStatus]) Or [OriginType] = 'Web')", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "WarningIcon")
        aBar.Add(bt)

        bt = aBar.NewButton
        WFList = OrderWorkflowStatusList(WFTable, "RN")
        ' Uses the "RN" code set with the same fallback. Its hold clause is the exact negation of
        ' Ready to Pick's: held and not from Web.
        bt.Definition = OrderManagementButton.ButtonXml(Me.Session.Company, "{11E6D4C9-11D9-4687-A6DE-F3D679E8DB99}", "Not Ready to Pick", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered')" & If(WFList <> "", " And [WorkflowStatus] IN (" & WFList & ")", " And [PickTicketPrinted] = False") & " And Not IsNullOrEmpty([HoldStatus]) And [OriginType] <> 'Web'", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "WarningIcon")
        aBar.Add(bt)

        ' Picking and Picked use the "IH" and "P" code sets and fall back to PickTicketPrinted and
        ' ShippingDocumentPrinted being True. Unlike the pick buttons, they include Booked orders.
        WFList = OrderWorkflowStatusList(WFTable, "IH")

        bt = aBar.NewButton
        bt.GUID = "{D14B8A1B-E7CC-4635-A453-344C1510EB35}"
        bt.Description = "Picking"
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')" & If(WFList <> "", " And [WorkflowStatus] IN (" & WFList & ")", " And [PickTicketPrinted] = True")
        bt.Amount = "Scheduled"
        aBar.Add(bt)

        WFList = OrderWorkflowStatusList(WFTable, "P")

        bt = aBar.NewButton
        bt.GUID = "{543889F8-A9BF-473E-A193-DED880E627E8}"
        bt.Description = "Picked"
        bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')" & If(WFList <> "", " And [WorkflowStatus] IN (" & WFList & ")", " And [ShippingDocumentPrinted] = True")
        bt.Amount = "Scheduled"
        aBar.Add(bt)

        WFList = OrderWorkflowStatusList(WFTable, "K")
        ' Packaging and Shipped have no printed-flag fallback, so these buttons appear only when
        ' some workflow status matches "K" or "S".
        If WFList <> "" Then
          bt = aBar.NewButton
          bt.GUID = "{87E15220-513F-4349-B04E-1B6B658288F9}"
          bt.Description = "Packaging"
          bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [WorkflowStatus] IN (" & WFList & ")"
          bt.Amount = "Scheduled"
          aBar.Add(bt)
        End If

        WFList = OrderWorkflowStatusList(WFTable, "S")
        If WFList <> "" Then
          bt = aBar.NewButton
          bt.GUID = "{67A99EA2-E2A2-4B2F-9BAA-BE38020FA997}"
          bt.Description = "Shipped"
          bt.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [WorkflowStatus] IN (" & WFList & ")"
          bt.Amount = "Scheduled"
          aBar.Add(bt)
        End If

        bt = aBar.NewButton
        bt.GUID = "{96281BEC-EA34-426E-978C-1D4F26B54D1F}"
        bt.Description = "Credits"
        ' Credit memos still in Scheduled status.
        bt.ActiveFilterString = "[Type] = 'Credit Memo' And [OrderStatus] = 'Scheduled'"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
        bt.GUID = "{F70FB3E1-9D64-4C4C-8006-9C8B96191F84}"
        bt.Description = "Changed Today"
        ' Spans quotes, orders and credit memos; it has its own GUID, distinct from the Workflow
        ' Statuses bar's Changed Today button.
        bt.ActiveFilterString = "[Type] IN ('Quote', 'Order', 'Credit Memo') And IsOutlookIntervalToday([UpdatedDate])"
        bt.Sort = "<Column><FieldName>UpdatedDate</FieldName><IsGrouped>False</IsGrouped><SortOrder>Descending</SortOrder></Column><Column><FieldName>UpdatedBy</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        Return aBar

      End If

      ' Quotes split by status: Quoted, Cancelled or Rejected.
      If GUID.Equals(ToGuid(GUIDDOCUMENTMGMTBAR_QUOTES)) Then

        Dim aBar As DocumentManagementBar
        aBar = NewBar()
        aBar.Custom = False
        aBar.GUIDDocumentMgmtBar = GUIDDOCUMENTMGMTBAR_QUOTES
        aBar.Description = "Quotes"
        aBar.Clear()

        Dim bt As DocumentManagementButton

        bt = aBar.NewButton
        bt.GUID = "{F3654D3E-E458-4B8B-BEDC-5564D119B125}"
        bt.Description = "Quoted"
        bt.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Quoted'"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{F3C0C6DA-AFB3-426B-8D52-C9FF369F2908}"
        bt.Description = "Cancelled"
        bt.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Cancelled'"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{6B7172CD-1366-4E3E-A76F-8E40EFF754B8}"
        bt.Description = "Rejected"
        bt.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Rejected'"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        Return aBar

      End If

      ' Repeats the main sales order status buttons, restricted to Type 'Service Order', with no
      ' workflow-driven buttons.
      If GUID.Equals(ToGuid(GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS)) Then

        Dim aBar As DocumentManagementBar
        aBar = NewBar()
        aBar.Custom = False
        aBar.GUIDDocumentMgmtBar = GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS
        aBar.Description = "Service Orders"
        aBar.Clear()

        Dim bt As DocumentManagementButton

        bt = aBar.NewButton
        bt.GUID = "{6C0BB03A-FCDF-4522-B2F4-C8AB9DC50714}"
        bt.Description = "Open"
        bt.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{B0781604-AF15-4CA9-AE9D-C569E0589457}"
        bt.Description = "Scheduled"
        bt.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] = 'Scheduled' And [ScheduledCount] > 0"
        bt.Amount = "Scheduled"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{836C2E77-4D86-4405-B0B5-0B1D1E285CCC}"
        bt.Description = "Backordered"
        bt.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] IN ('Scheduled', 'Backordered') And [BackorderedCount] > 0"
        bt.Amount = "Backordered"
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.GUID = "{010F1DD0-5624-4391-98B7-CAA52DFD8C4A}"
        bt.Description = "Booked"
        bt.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] = 'Booked'"
        bt.Amount = "Ordered"
        bt.RemoveColumn("SchedSubTotal")
        bt.RemoveColumn("Backordered")
        aBar.Add(bt)

        bt = aBar.NewButton
        bt.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
        bt.GUID = "{00175DE5-3B64-47BC-835B-17DCD07C7327}"
        bt.Description = "Changed Today"
        bt.ActiveFilterString = "[Type] = 'Service Order' And IsOutlookIntervalToday([UpdatedDate])"
        bt.Sort = "<Column><FieldName>UpdatedDate</FieldName><IsGrouped>False</IsGrouped><SortOrder>Descending</SortOrder></Column><Column><FieldName>UpdatedBy</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>"
        bt.Amount = "Ordered"
        aBar.Add(bt)

        Return aBar

      End If

      ' Any unrecognised GUID yields Nothing, and no bar is created or added.
      Return Nothing

    End Function
#End Region

#Region " Other Old Methods "

    ''' <summary>
    ''' Single-letter document type identifying these bars as order bars.
    ''' </summary>
    Public Overrides ReadOnly Property DocType() As String
      Get
        Return "O"
      End Get
    End Property

    ''' <summary>
    ''' UpdateRow writes each bar's current state back into m_Table first, so the copied table
    ''' includes unsaved edits. The new instance runs its own Init, and quick filters are copied
    ''' separately because they are not part of the table.
    ''' </summary>
    Public Overrides Function Clone() As DocumentManagementBars

      ' To be able to clone the table, update the row & copy the table
      Dim bar As DocumentManagementBar
      For Each bar In Me
        bar.UpdateRow()
      Next

      Dim tmp As DocumentManagementBars
      tmp = New OrderManagementBars(
      Me.Session, Common.DataTableClone(m_Table))

      tmp.QuickFilters.CopyFrom(QuickFilters)

      Return tmp

    End Function

    ''' <summary>
    ''' True only when the GUID equals one of the SystemBars entries; custom bars return False.
    ''' </summary>
    Public Shared Function IsSystemBar(ByVal GUIDDocumentMgmtBar As Guid) As Boolean

      Dim s As String
      For Each s In SystemBars
        If ToGuid(s).Equals(GUIDDocumentMgmtBar) Then
          Return True
        End If
      Next
      Return False

    End Function

    Public Overrides ReadOnly Property FieldValueList() As FieldValueList
      Get
        Return m_FieldValueList
      End Get
    End Property

    ''' <summary>
    ''' SQL aggregates whose aliases match SummaryColumnList and the Amount names set on the
    ''' buttons. COALESCE turns a NULL sum over zero matching rows into 0.
    ''' </summary>
    Public Overrides ReadOnly Property SummaryColumnExpressions() As String
      Get
        Return _
          "COALESCE(COUNT(*), 0) AS [Count], " & _
          "COALESCE(SUM(SubTotal), 0) AS Ordered, " & _
          "COALESCE(SUM(SchedSubTotal), 0) AS Scheduled, " & _
          "COALESCE(SUM(Backordered), 0) AS Backordered, " & _
          "COALESCE(SUM(AuthorizedAmount), 0) AS [Authorized]"
      End Get
    End Property

    Public Overrides ReadOnly Property SummaryColumnList() As String()
      Get
        Return New String() {"Count", "Ordered", "Scheduled", "Backordered", "Authorized"}
      End Get
    End Property

    ''' <summary>
    ''' OrderNumber and Type are always included, since the button filters test [Type] and the order
    ''' buttons display OrderNumber.
    ''' </summary>
    Public Overrides ReadOnly Property IncludeColumns() As String()
      Get
        Return New String() {"OrderNumber", "Type"}
      End Get
    End Property

    Public Overrides ReadOnly Property ExcludeColumns() As String()
      Get
        ' CurrencyCode is hidden only when the company does not have multicurrency enabled;
        ' otherwise nothing is excluded.
        If Not Session.Company.IsMulticurrencyEnabled Then
          Return New String() {"CurrencyCode"}
        Else
          Return New String() {}
        End If
      End Get
    End Property

#End Region

  End Class



End Namespace
