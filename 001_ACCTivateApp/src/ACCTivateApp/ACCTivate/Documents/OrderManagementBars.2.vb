' Defines the order-side collection of document management bars. It supplies the filterable field
' lists, creates bars, and builds the four built-in bars whose buttons carry filter strings over
' order type, status and workflow status. LoadSystemBar is the centre: for a known bar GUID it
' calls NewBar, which already adds the bar to this collection, then fills it with buttons. For the
' Sales Orders and Workflow Statuses bars it first reads the order workflow status table, so those
' filters follow the statuses configured in the database. The summary, include and exclude members
' describe the grid totals and columns that the buttons' Amount values refer to.
Imports ACCTivateApp.ACCTivate.Components

Namespace ACCTivateApp.ACCTivate.Documents
Public Class OrderManagementBars
	Inherits DocumentManagementBars
	''' <summary>
	''' GUID strings of the four bars that LoadSystemBar can build. IsSystemBar tests membership
	''' against this array, so a new built-in bar needs both an entry here and a branch in
	''' LoadSystemBar.
	''' </summary>
	Public Shared ReadOnly SystemBars As String() = { _
		DocumentManagementBars.GUIDDOCUMENTMGMTBAR_QUOTES, _
		DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SALES_ORDERS, _
		DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS, _
		DocumentManagementBars.GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES _
		}
	''' <summary>
	''' Choices for filter fields, rebuilt by Init from both constructors and returned by
	''' FieldValueList.
	''' </summary>
	Private m_FieldValueList As New FieldValueList

	Public Sub New(ByVal Session As Session)
		MyBase.New(Session)
		Init()
	End Sub

	''' <summary>
	''' Wraps an existing bar table, as Clone does. Init still runs, so the field list is rebuilt
	''' rather than taken from the source.
	''' </summary>
	Public Sub New(ByVal Session As Session, ByVal Table As DataTable)
		MyBase.New(Session, Table)
		Init()
	End Sub

	''' <summary>
	''' Clear comes first, so repeated calls never double the list. Each Add names a field and a
	''' source for its choices. The flag is True exactly where the source is a SELECT returning a
	''' [Value] column. It is False for literal comma lists and for the empty sources of CustomerID
	''' and OrderNumber.
	''' </summary>
	Private Sub Init()
		m_FieldValueList.Clear()
		' These literal Type values are the ones the button filters below compare [Type] with.
		m_FieldValueList.Add("Type", False, "Order,Quote,Service Order,Credit Memo")
		' The status text alternates one-letter codes and names and goes through ValuesOnly. The
		' names (Quoted, Booked, Scheduled and so on) are the words the filters below test
		' [OrderStatus] against, so renaming one here means changing those filter strings too.
		m_FieldValueList.Add("OrderStatus", False, ValuesOnly("Q,Quoted,B,Booked,S,Scheduled,C,Completed,X,Cancelled,K,Backordered,R,Rejected"))
		m_FieldValueList.Add("Class", True, "SELECT [FullName] AS [Value] FROM tbClass WHERE IsActive <> 0")
		m_FieldValueList.Add("CustomerType", True, "SELECT [CustomerType] AS [Value] FROM tbCustomerTypeInfo WHERE Active <> 0")
		m_FieldValueList.Add("StatusBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
		m_FieldValueList.Add("WorkflowStatus", True, "SELECT Description AS [Value] FROM tbOrderWorkFlowStatus")
		m_FieldValueList.Add("WorkflowBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
		m_FieldValueList.Add("UpdatedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active <> 0")
		m_FieldValueList.Add("SalespersonName", True, "SELECT [Name] AS [Value] FROM tbSalespersonInfo WHERE Status <> 0")
		m_FieldValueList.Add("CustomerID", False, "")
		m_FieldValueList.Add("BranchID", True, "SELECT BranchID AS [Value] FROM tbBranch WHERE Active <> 0")
		m_FieldValueList.Add("CurrencyCode", True, "SELECT CurrencyCode AS [Value] FROM tbCurrency WHERE IsActive <> 0")
		m_FieldValueList.Add("OrderNumber", False, "")
		m_FieldValueList.Add("OriginType", False, "Manual,EDI,Web")
		m_FieldValueList.Add("TermsCode", True, "SELECT TermsCode AS [Value] FROM tbTermsCode WHERE Status <> 0")
		m_FieldValueList.Add("Route", True, "SELECT [Route] AS [Value] FROM tbRoute WHERE Active <> 0")
	End Sub

	''' <summary>
	''' Creates a bar over the shared table, named "New Bar". Its definition wraps the company's
	''' order button XML in an &lt;OrderManagement&gt; root.
	''' </summary>
	Public Overrides Function NewBar() As DocumentManagementBar
		Dim oDocumentManagementBar As DocumentManagementBar
		oDocumentManagementBar = New OrderManagementBar(Me, m_Table, "New Bar", _
		"<OrderManagement>" & OrderManagementButton.ButtonXml(Session.Company) & "</OrderManagement>")
		' The bar joins the collection before it is returned, so callers such as LoadSystemBar
		' configure a bar that is already a member.
		MyBase.Add(oDocumentManagementBar)
		Return oDocumentManagementBar
	End Function

	''' <summary>
	''' Wraps a stored row as a bar and adds it to the collection, without building a new
	''' definition.
	''' </summary>
	Public Overrides Function NewBar(ByVal Row As DataRow) As DocumentManagementBar
		Dim oDocumentManagementBar As DocumentManagementBar
		oDocumentManagementBar = New OrderManagementBar(Me, Row)
		MyBase.Add(oDocumentManagementBar)
		Return oDocumentManagementBar
	End Function

	''' <summary>
	''' Reads every order workflow status joined to its base workflow status. The inner join leaves
	''' out statuses whose code has no tbWorkFlowStatus row. Ordering by SortOrder, then
	''' Description, sets the order of the per-status buttons on the Workflow Statuses bar.
	''' </summary>
	Private Function OpenOrderWorkflowStatusTable() As DataTable
		Const ksSQL As String = "" & _
		"SELECT owfs.GUIDOrderWorkFlowStatus, owfs.Description, owfs.WorkFlowStatus " & _
		"FROM tbOrderWorkFlowStatus owfs " & _
		"INNER JOIN tbWorkFlowStatus wfs ON " & _
		"wfs.WorkFlowStatus = owfs.WorkFlowStatus " & _
		"ORDER BY wfs.SortOrder, owfs.Description"
		Return Session.Connections.ReturnDataTable(ksSQL, "tbOrderWorkFlowStatus", False)
	End Function

	''' <summary>
	''' Builds a quoted, comma-separated list of workflow status descriptions for an IN (...)
	''' clause. A row is taken when ContainsThis matches its WorkFlowStatus code against the given
	''' code string and both code and description are non-empty. Each description goes through
	''' PrepLIKEString before quoting, so two matching rows described A and B give 'A', 'B' as
	''' PrepLIKEString returns them. No match gives an empty string, which each caller checks so it
	''' can use a fallback condition instead of emitting an empty IN ().
	''' </summary>
	Private Function OrderWorkflowStatusList(ByVal OrderWorkFlowStatusTable As DataTable, ByVal WorkflowStatus As String) As String
		Dim oDataRow As DataRow
		Dim oStringBuilder As New Text.StringBuilder()

		For Each oDataRow In OrderWorkFlowStatusTable.Rows
			If WorkflowStatus.ContainsThis(CStr2(oDataRow("WorkFlowStatus")), True) _
			AndAlso CStr2(oDataRow("Description")) <> "" _
			AndAlso CStr2(oDataRow("WorkFlowStatus")) <> "" Then
				' The separator is written only once something precedes it, so the list never
				' starts with a comma.
				If oStringBuilder.Length > 0 Then oStringBuilder.Append(", ")
				oStringBuilder.Append("'")
				oStringBuilder.Append(PrepLIKEString(oDataRow("Description")))
				oStringBuilder.Append("'")
			End If
		Next

		Return oStringBuilder.ToString()
	End Function

	''' <summary>
	''' Builds one of the four built-in bars from its GUID. Each branch creates the bar through
	''' NewBar, marks it non-custom, and gives it its fixed GUID and name. Each branch calls Clear
	''' before any NewButton or Add, and that order should be kept when adding buttons. Button GUIDs
	''' are literals, so rebuilding a bar gives its buttons the same GUIDs every time.
	''' </summary>
	Public Overrides Function LoadSystemBar(ByVal GUID As System.Guid) As DocumentManagementBar
		If GUID.Equals(ToGuid(DocumentManagementBars.GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES)) Then
			Dim oDocumentManagementBar As DocumentManagementBar
			Dim oDocumentManagementButton As DocumentManagementButton
			Dim oOrderWorkFlowStatusTable As DataTable
			Dim oDataRow As DataRow

			oDocumentManagementBar = NewBar()
			oDocumentManagementBar.Custom = False
			oDocumentManagementBar.GUIDDocumentMgmtBar = DocumentManagementBars.GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES
			oDocumentManagementBar.Description = "Workflow Statuses"
			oDocumentManagementBar.Clear()

			oOrderWorkFlowStatusTable = OpenOrderWorkflowStatusTable()
			' One button per workflow status, in the query's sort order. Rows whose code is C (in
			' any case) and rows with an empty description get no button.
			For Each oDataRow In oOrderWorkFlowStatusTable.Rows
				If Not String.Equals(oDataRow("WorkflowStatus"), "C", StringComparison.CurrentCultureIgnoreCase) _
				AndAlso CStr2(oDataRow("Description")) <> "" Then
					oDocumentManagementButton = oDocumentManagementBar.NewButton()
					' The button takes the status row's own GUID, so each per-status button's
					' identity follows its database row.
					oDocumentManagementButton.GUID = ToStringGuid(oDataRow("GUIDOrderWorkflowStatus"))
					oDocumentManagementButton.Description = oDataRow("Description")
					' Matches open orders (Booked, Scheduled or Backordered) whose
					' [WorkflowStatus] equals this description exactly.
					oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [WorkflowStatus] = '" & PrepLIKEString(oDataRow("Description")) & "'"
					oDocumentManagementButton.Amount = "Ordered"
					oDocumentManagementBar.Add(oDocumentManagementButton)
				End If
			Next

			' Catches open orders with an empty [WorkflowStatus], which no per-status button above
			' can match.
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{BDB75779-D8B0-49A3-8D9E-A5D17C08AFC2}"
			oDocumentManagementButton.Description = "Unassigned"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [WorkflowStatus] = ''"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			' Shows edit columns first and lists orders updated today, newest first and then by
			' user. The sort is column XML with one <Column> per sort key.
			oDocumentManagementButton.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
			oDocumentManagementButton.GUID = "{4B318D13-58C8-4353-B96B-F58C1B1E0A39}"
			oDocumentManagementButton.Description = "Changed Today"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And IsOutlookIntervalToday([UpdatedDate])"
			oDocumentManagementButton.Sort = ("" & _
			"<Column>" & _
			  "<FieldName>UpdatedDate</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Descending</SortOrder>" & _
			"</Column>" & _
			"<Column>" & _
			  "<FieldName>UpdatedBy</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Ascending</SortOrder>" & _
			"</Column>")
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			Return oDocumentManagementBar
		ElseIf GUID.Equals(ToGuid(DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SALES_ORDERS)) Then
			Dim oOrderWorkflowStatusTable As DataTable
			Dim oDocumentManagementBar As DocumentManagementBar
			Dim oDocumentManagementButton As DocumentManagementButton

			' The workflow table is read once here and reused for every OrderWorkflowStatusList
			' call in this branch.
			oOrderWorkflowStatusTable = OpenOrderWorkflowStatusTable()

			oDocumentManagementBar = NewBar()
			oDocumentManagementBar.Custom = False
			oDocumentManagementBar.GUIDDocumentMgmtBar = DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SALES_ORDERS
			oDocumentManagementBar.Description = "Sales Orders"
			oDocumentManagementBar.Clear()

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{F3654D3E-E458-4B8B-BEDC-5564D119B125}"
			oDocumentManagementButton.Description = "Quotes"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Quoted'"
			oDocumentManagementButton.Amount = "Ordered"
			' Quotes and Booked drop SchedSubTotal and Backordered, the columns behind the
			' Scheduled and Backordered totals in SummaryColumnExpressions.
			oDocumentManagementButton.RemoveColumn("SchedSubTotal")
			oDocumentManagementButton.RemoveColumn("Backordered")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{FE69650A-2D09-4944-8BEE-AC890C48963D}"
			oDocumentManagementButton.Description = "Open"
			' Open is the broadest order button: any of the three open statuses, with no count or
			' workflow condition.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{7D81341E-DB5B-4F20-ACBE-81C7C3EA0F01}"
			oDocumentManagementButton.Description = "Booked"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] = 'Booked'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementButton.RemoveColumn("SchedSubTotal")
			oDocumentManagementButton.RemoveColumn("Backordered")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{26FAA1C5-E539-4BF2-80D9-ED0CD253256F}"
			oDocumentManagementButton.Description = "Backordered"
			' Unlike Open, this button requires a positive backordered count and totals the
			' Backordered summary column instead of Ordered. Scheduled below does the same with
			' its own count and column.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] IN ('Scheduled', 'Backordered') And [BackorderedCount] > 0"
			oDocumentManagementButton.Amount = "Backordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{110D5FBB-7AA8-4F58-A6E0-7C28E5AEF785}"
			oDocumentManagementButton.Description = "Scheduled"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] = 'Scheduled' And [ScheduledCount] > 0"
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			'Querying the order header instead of individual packages, if at least one package is on hold.
			oDocumentManagementButton.Definition = OrderManagementButton.ButtonXml(Session.Company, "{7581926A-B01A-4F10-AB68-250F9BE03086}", "On Credit Hold", "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And Not IsNullOrEmpty([HoldStatus])", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "HoldStatus")
			oDocumentManagementButton.SetColumnOrder("ScheduledIcon,OrderNumber,OrderDate,HoldStatus")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{79784D73-F3DD-4A87-A45F-AA5E98C86D45}"
			oDocumentManagementButton.Description = "Ready to Acknowledge"
			' Open orders whose acknowledgement has not been printed.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [Printed] = False"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			' Needs Scheduled or Backordered status, no hold, and at least one payment
			' authorization. It totals the Authorized summary column.
			oDocumentManagementButton.Definition = OrderManagementButton.ButtonXml(Session.Company, "{6FF208B6-53F5-4904-AEF5-0206137674A9}", "Ready to Capture Payment", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered') And IsNullOrEmpty([HoldStatus]) And [PaymentAuthorizationCount] > 0", "Authorized", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "AuthorizedAmount")
			oDocumentManagementButton.SetColumnOrder("ScheduledIcon,OrderNumber,OrderDate,AuthorizedAmount")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			' Pick Pending uses statuses matched by "D". If any exist, the filter tests
			' [WorkflowStatus] IN that list; if none do, it falls back to [PickTicketPrinted] =
			' False. Either way an order on hold qualifies only if it came from the web. With one
			' status described X, the tail reads: And [WorkflowStatus] IN ('X') And
			' (IsNullOrEmpty([HoldStatus]) Or [OriginType] = 'Web').
			Dim sWorkflowStatusList As String = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "D")
			oDocumentManagementButton.Definition = OrderManagementButton.ButtonXml(Session.Company, "{339B1EB3-7028-4A79-885A-F795F19B02C2}", "Pick Pending", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered')" & If(sWorkflowStatusList <> "", " And [WorkflowStatus] IN (" & sWorkflowStatusList & ")", " And [PickTicketPrinted] = False") & " And (IsNullOrEmpty([HoldStatus]) Or [OriginType] = 'Web')", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "WarningIcon")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			' Ready to Pick is built the same way from statuses matched by "R". When neither "D"
			' nor "R" matches any status, this filter and Pick Pending's are identical.
			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "R")
			oDocumentManagementButton.Definition = OrderManagementButton.ButtonXml(Session.Company, "{C9620E91-7368-4F6D-AB68-F8C197628EB3}", "Ready to Pick", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered')" & If(sWorkflowStatusList <> "", " And [WorkflowStatus] IN (" & sWorkflowStatusList & ")", " And [PickTicketPrinted] = False") & " And (IsNullOrEmpty([HoldStatus]) Or [OriginType] = 'Web')", "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "WarningIcon")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			' Not Ready to Pick joins two parts. The first is "R" statuses that are on hold and
			' not from the web, which are the orders Ready to Pick's hold clause leaves out. The
			' second is every status matched by "N".
			Dim sWHold As String = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "R")
			If sWHold <> "" Then
				sWHold = "([WorkflowStatus] IN (" & sWHold & ")" & " And Not IsNullOrEmpty([HoldStatus]) And [OriginType] <> 'Web')"
			End If
			Dim sWLoad As String = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "N")
			If sWLoad <> "" Then
				sWLoad = "[WorkflowStatus] IN (" & sWLoad & ")"
			End If
			' If both parts exist they are joined as "(hold Or load)"; if only one exists it is
			' used alone. For example, "R" matching A and "N" matching B gives (([WorkflowStatus]
			' IN ('A') And Not IsNullOrEmpty([HoldStatus]) And [OriginType] <> 'Web') Or
			' [WorkflowStatus] IN ('B')). The outer parentheses keep the Or inside the preceding
			' And.
			sWorkflowStatusList = If(sWHold <> "" AndAlso sWLoad <> "", "(" & sWHold & " Or " & sWLoad & ")", If(sWHold <> "", sWHold, sWLoad))
			' With neither part, the button created above is never added, so the bar has no Not
			' Ready to Pick button.
			If sWorkflowStatusList <> "" Then
				oDocumentManagementButton.Definition = OrderManagementButton.ButtonXml(Session.Company, "{11E6D4C9-11D9-4687-A6DE-F3D679E8DB99}", "Not Ready to Pick", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered') And " & sWorkflowStatusList, "Ordered", "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", "WarningIcon")
				oDocumentManagementBar.Add(oDocumentManagementButton)
			End If

			' Picking uses statuses matched by "IH", or [PickTicketPrinted] = True when there are
			' none. In both cases it also takes any order with a pick list in progress. Unlike the
			' pick buttons above, it includes Booked orders.
			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "IH")
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{D14B8A1B-E7CC-4635-A453-344C1510EB35}"
			oDocumentManagementButton.Description = "Picking"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And (" & If(sWorkflowStatusList <> "", "[WorkflowStatus] IN (" & sWorkflowStatusList & ")", "[PickTicketPrinted] = True") & " Or [PicklistInProgressCount] > 0)"
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "H")
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{38AD8EAF-6A9A-45E0-9E03-414DBEEA6384}"
			oDocumentManagementButton.Description = "Pick On Hold"
			' Parentheses are added only when the status list is non-empty. With list 'A' the tail
			' is ([WorkflowStatus] IN ('A') Or [PicklistOnHoldCount] > 0); with no list it is
			' [PicklistOnHoldCount] > 0 alone.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And " & If(sWorkflowStatusList <> "", "([WorkflowStatus] IN (" & sWorkflowStatusList & ") Or ", "") & "[PicklistOnHoldCount] > 0" & If(sWorkflowStatusList <> "", ")", "")
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "P")
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{543889F8-A9BF-473E-A193-DED880E627E8}"
			oDocumentManagementButton.Description = "Picked"
			' Picked follows Picking's shape with statuses matched by "P", falling back to
			' [ShippingDocumentPrinted] = True. It also takes any order with a pick list ready to
			' invoice.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And (" & If(sWorkflowStatusList <> "", "[WorkflowStatus] IN (" & sWorkflowStatusList & ")", "[ShippingDocumentPrinted] = True") & " Or [PicklistReadyToInvoiceCount] > 0)"
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			' Add ready to package button if proper license
			If (m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.TabletPackageVerification) OrElse m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.AcctivateMobileBLL)) Then
				' The same two-license test also guards Packed and Ready to Invoice Packages
				' below. With neither option authorized, all three buttons are left out and the
				' remaining buttons keep their order.
				oDocumentManagementButton = oDocumentManagementBar.NewButton()
				oDocumentManagementButton.GUID = "{2E4858F4-8C01-4170-9803-A6531D14D50B}"
				oDocumentManagementButton.Description = "Ready to Package"
				oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And ([PicklistReadyToPackageCount] > 0 Or [ShipmentCreatedCount] > 0)"
				oDocumentManagementButton.Amount = "Scheduled"
				oDocumentManagementBar.Add(oDocumentManagementButton)
			End If

			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "K")
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{87E15220-513F-4349-B04E-1B6B658288F9}"
			oDocumentManagementButton.Description = "Packaging"
			' Packaging uses statuses matched by "K" or a created shipment, with the same
			' conditional parentheses as Pick On Hold. Shipped below does the same with "S" and
			' shipped shipments.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And " & If(sWorkflowStatusList <> "", "([WorkflowStatus] IN (" & sWorkflowStatusList & ") Or ", "") & "[ShipmentCreatedCount] > 0" & If(sWorkflowStatusList <> "", ")", "")
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			If (m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.TabletPackageVerification) OrElse m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.AcctivateMobileBLL)) Then
				oDocumentManagementButton = oDocumentManagementBar.NewButton()
				oDocumentManagementButton.GUID = "{5BFF5399-6FB6-44DB-91BF-09BC556840A3}"
				oDocumentManagementButton.Description = "Packed"
				oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [ShipmentPackedCount] > 0"
				oDocumentManagementButton.Amount = "Scheduled"
				oDocumentManagementBar.Add(oDocumentManagementButton)
			End If

			sWorkflowStatusList = OrderWorkflowStatusList(oOrderWorkflowStatusTable, "S")
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{67A99EA2-E2A2-4B2F-9BAA-BE38020FA997}"
			oDocumentManagementButton.Description = "Shipped"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And " & If(sWorkflowStatusList <> "", "([WorkflowStatus] IN (" & sWorkflowStatusList & ") Or ", "") & "[ShipmentShippedCount] > 0" & If(sWorkflowStatusList <> "", ")", "")
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			If (m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.TabletPackageVerification) OrElse m_Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.AcctivateMobileBLL)) Then
				oDocumentManagementButton = oDocumentManagementBar.NewButton()
				oDocumentManagementButton.GUID = "{6C5FE334-C292-4D4F-B43F-151418EA3DD0}"
				oDocumentManagementButton.Description = "Ready to Invoice Packages"
				' Counts open orders that still have packages without an invoice.
				oDocumentManagementButton.ActiveFilterString = "[Type] = 'Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered') And [UninvoicedPackageCount] > 0"
				oDocumentManagementButton.Amount = "Scheduled"
				oDocumentManagementBar.Add(oDocumentManagementButton)
			End If

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{96281BEC-EA34-426E-978C-1D4F26B54D1F}"
			oDocumentManagementButton.Description = "Credits"
			' Credits covers only credit memos in Scheduled status.
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Credit Memo' And [OrderStatus] = 'Scheduled'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
			oDocumentManagementButton.GUID = "{F70FB3E1-9D64-4C4C-8006-9C8B96191F84}"
			oDocumentManagementButton.Description = "Changed Today"
			' This Changed Today covers quotes, orders and credit memos, unlike the order-only one
			' on the Workflow Statuses bar, and it has its own GUID.
			oDocumentManagementButton.ActiveFilterString = "[Type] IN ('Quote', 'Order', 'Credit Memo') And IsOutlookIntervalToday([UpdatedDate])"
			oDocumentManagementButton.Sort = ("" & _
			"<Column>" & _
			  "<FieldName>UpdatedDate</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Descending</SortOrder>" & _
			"</Column>" & _
			"<Column>" & _
			  "<FieldName>UpdatedBy</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Ascending</SortOrder>" & _
			"</Column>")
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			Return oDocumentManagementBar
		ElseIf GUID.Equals(ToGuid(DocumentManagementBars.GUIDDOCUMENTMGMTBAR_QUOTES)) Then
			Dim oDocumentManagementBar As DocumentManagementBar
			Dim oDocumentManagementButton As DocumentManagementButton

			oDocumentManagementBar = NewBar()
			oDocumentManagementBar.Custom = False
			oDocumentManagementBar.GUIDDocumentMgmtBar = DocumentManagementBars.GUIDDOCUMENTMGMTBAR_QUOTES
			oDocumentManagementBar.Description = "Quotes"
			oDocumentManagementBar.Clear()

			' The Quotes bar has one button each for Quoted, Cancelled and Rejected quotes, all
			' totalling Ordered.
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{F3654D3E-E458-4B8B-BEDC-5564D119B125}"
			oDocumentManagementButton.Description = "Quoted"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Quoted'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{F3C0C6DA-AFB3-426B-8D52-C9FF369F2908}"
			oDocumentManagementButton.Description = "Cancelled"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Cancelled'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{6B7172CD-1366-4E3E-A76F-8E40EFF754B8}"
			oDocumentManagementButton.Description = "Rejected"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Quote' And [OrderStatus] = 'Rejected'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			Return oDocumentManagementBar
		ElseIf GUID.Equals(ToGuid(DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS)) Then
			Dim oDocumentManagementBar As DocumentManagementBar
			Dim oDocumentManagementButton As DocumentManagementButton

			oDocumentManagementBar = NewBar()
			oDocumentManagementBar.Custom = False
			oDocumentManagementBar.GUIDDocumentMgmtBar = DocumentManagementBars.GUIDDOCUMENTMGMTBAR_SERVICE_ORDERS
			oDocumentManagementBar.Description = "Service Orders"
			oDocumentManagementBar.Clear()

			' The Service Orders bar repeats the order buttons Open, Scheduled, Backordered,
			' Booked and Changed Today, with [Type] = 'Service Order' in each filter.
			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{6C0BB03A-FCDF-4522-B2F4-C8AB9DC50714}"
			oDocumentManagementButton.Description = "Open"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] In ('Booked', 'Scheduled', 'Backordered')"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{B0781604-AF15-4CA9-AE9D-C569E0589457}"
			oDocumentManagementButton.Description = "Scheduled"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] = 'Scheduled' And [ScheduledCount] > 0"
			oDocumentManagementButton.Amount = "Scheduled"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{836C2E77-4D86-4405-B0B5-0B1D1E285CCC}"
			oDocumentManagementButton.Description = "Backordered"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] IN ('Scheduled', 'Backordered') And [BackorderedCount] > 0"
			oDocumentManagementButton.Amount = "Backordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.GUID = "{010F1DD0-5624-4391-98B7-CAA52DFD8C4A}"
			oDocumentManagementButton.Description = "Booked"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Service Order' And [OrderStatus] = 'Booked'"
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementButton.RemoveColumn("SchedSubTotal")
			oDocumentManagementButton.RemoveColumn("Backordered")
			oDocumentManagementBar.Add(oDocumentManagementButton)

			oDocumentManagementButton = oDocumentManagementBar.NewButton()
			oDocumentManagementButton.SetColumnOrder("ScheduledIcon,OrderNumber,UpdatedDate,UpdatedBy,OrderStatus,WorkflowStatus")
			oDocumentManagementButton.GUID = "{00175DE5-3B64-47BC-835B-17DCD07C7327}"
			oDocumentManagementButton.Description = "Changed Today"
			oDocumentManagementButton.ActiveFilterString = "[Type] = 'Service Order' And IsOutlookIntervalToday([UpdatedDate])"
			oDocumentManagementButton.Sort = ("" & _
			"<Column>" & _
			  "<FieldName>UpdatedDate</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Descending</SortOrder>" & _
			"</Column>" & _
			"<Column>" & _
			  "<FieldName>UpdatedBy</FieldName>" & _
			  "<IsGrouped>False</IsGrouped>" & _
			  "<SortOrder>Ascending</SortOrder>" & _
			"</Column>")
			oDocumentManagementButton.Amount = "Ordered"
			oDocumentManagementBar.Add(oDocumentManagementButton)

			Return oDocumentManagementBar
		Else
			' Any GUID other than the four system bars gives Nothing, so the caller gets no bar
			' and nothing is added.
			Return Nothing
		End If
	End Function

	Public Overrides ReadOnly Property DocType() As String
		Get
			Return "O"
		End Get
	End Property

	''' <summary>
	''' Copies the collection. First, each bar's UpdateRow runs. Then a new instance is built over a
	''' cloned table, and its constructor re-runs Init. Finally, the quick filters are copied
	''' across.
	''' </summary>
	Public Overrides Function Clone() As DocumentManagementBars
		Dim OrderManagementBars As OrderManagementBars

		'lock any unlocked rows so that values reflect the cloned bars rather than last unlocked values
		For Each DocumentManagementBar As DocumentManagementBar In Me
			DocumentManagementBar.UpdateRow()
		Next
		OrderManagementBars = New OrderManagementBars(Session, DataTableClone(m_Table))
		OrderManagementBars.QuickFilters.CopyFrom(QuickFilters)
		Return OrderManagementBars
	End Function

	''' <summary>
	''' Shared test of whether a bar GUID belongs to one of the four built-in bars. Each SystemBars
	''' string is converted with ToGuid and compared; any other GUID gives False.
	''' </summary>
	Public Shared Function IsSystemBar(ByVal GUIDDocumentMgmtBar As Guid) As Boolean
		For Each sSystemBar As String In OrderManagementBars.SystemBars
			If ToGuid(sSystemBar).Equals(GUIDDocumentMgmtBar) Then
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

	'Added a sum column to the sql statement so that the grid summary at the bottom of the screen would have a "Total" column
	'with the sum of total sales amount for each user bar.
	Public Overrides ReadOnly Property SummaryColumnExpressions() As String
		Get
			' The aliases match SummaryColumnList in the same order, and every button's Amount
			' names one of them (Ordered, Scheduled, Backordered or Authorized). COALESCE turns a
			' SUM over no rows into 0.
			Return "COALESCE(COUNT(*), 0) AS [Count], COALESCE(SUM(SubTotal), 0) AS Ordered, COALESCE(SUM(SchedSubTotal), 0) AS Scheduled, COALESCE(SUM(Backordered), 0) AS Backordered, COALESCE(SUM(AuthorizedAmount), 0) AS [Authorized]"
		End Get
	End Property

	Public Overrides ReadOnly Property SummaryColumnList() As String()
		Get
			' Keep this list in step with the aliases in SummaryColumnExpressions.
			Return New String() {"Count", "Ordered", "Scheduled", "Backordered", "Authorized"}
		End Get
	End Property

	Public Overrides ReadOnly Property IncludeColumns() As String()
		Get
			Return New String() {"OrderNumber", "Type"}
		End Get
	End Property

	Public Overrides ReadOnly Property ExcludeColumns() As String()
		Get
			' CurrencyCode is excluded only when the company has multicurrency turned off;
			' otherwise nothing is excluded. Each call returns a new array.
			If Not Session.Company.IsMulticurrencyEnabled Then
				Return New String() {"CurrencyCode"}
			End If
			Return New String() {}
		End Get
	End Property

End Class
End Namespace
