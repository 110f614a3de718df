' Builds the database queries behind the invoice, order, purchase order, purchase invoice and
' product lists, and the per-record timelines for invoices, orders and purchase orders. The list,
' count and filter-column methods pass table names, column sets and extra WHERE text with its
' parameters to the shared GetListAsync, GetTableCountAsync and GetTableFilterColumnsAsync
' helpers. Each timeline is a list of UnionTypeDefinition entries, one per kind of related record,
' and each entry holds a column map, a FROM/WHERE fragment and search columns. UnionSQL merges the
' chosen entries into one UNION ALL query, numbered newest first. GetTimelineTypes turns the same
' entries into a picker list whose leading "All" item has a Nothing key, which UnionSQL reads as
' "no type filter".
Imports System.Threading
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataPresentation
Partial Public Class Queries

#Region "Private Methods"
	Private Shared Function UnionSQL(UnionInfo As List(Of UnionTypeDefinition), TypeFilter As List(Of String), LookFor As String) As String
		' A Nothing filter makes TypeFilter?.Count Nothing, so this test is not true and all types
		' are used; only a non-null empty list ends here. The empty query still has an rn column
		' but returns no rows.
		If TypeFilter?.Count = 0 Then
			Return "SELECT 0 AS rn WHERE 1=0"
		End If
		' A list whose first item is Nothing is the "All" entry from GetTimelineTypes and also
		' selects every type; otherwise only entries whose TypeKey is in the list are kept.
		Dim ValidTypes = If(TypeFilter Is Nothing OrElse TypeFilter(0) Is Nothing, UnionInfo.AsEnumerable(), UnionInfo.Where(Function(i) TypeFilter.Contains(i.TypeKey)))
		' No type left (the user may see none of them): the same empty form.
		If Not ValidTypes.Any() Then Return "SELECT 0 AS rn WHERE 1=0"
		Dim SB As New Text.StringBuilder()
		' Every type must map a SortTimestamp column, because it drives the numbering: the newest
		' row across all types gets rn 1.
		SB.Append("SELECT ROW_NUMBER() OVER (ORDER BY SortTimestamp DESC) As rn,* FROM (")
		' Collects the union of all column names, case-insensitively, keeping first-seen order.
		' For the three invoice types, Notes gives 14 names, Payments adds 4 and Shipments adds 5,
		' so there are 23 columns. The column list is lazy, so it is enumerated again for each
		' type below, always in the same order.
		Dim ColList As IEnumerable(Of String) = New List(Of String)
		For Each RT In ValidTypes
			ColList = ColList.Union(RT.ColumnDefinitions.Keys, StringComparer.InvariantCultureIgnoreCase)
		Next

		Dim SQLParts As New List(Of String)
		For Each RT In ValidTypes
			Dim ColDefs = RT.ColumnDefinitions
			Dim TableDef = RT.TableDefinition
			Dim TypeSQL As New Text.StringBuilder("SELECT ")
			Dim NullColList As New List(Of String)
			' UNION ALL matches columns by position, so each part lists every collected column in
			' the same order. A column the type lacks becomes NULL under that name.
			For Each ColName In ColList
				Dim ColSQL As String
				If ColDefs.ContainsKey(ColName) Then
					' A Nothing expression means the name is already a column of the type's tables
					' and is selected as is; otherwise the expression is aliased to the name.
					ColSQL = If(ColDefs(ColName) Is Nothing, ColName, $"{ColDefs(ColName)} AS {ColName}")
				Else
					ColSQL = $"NULL AS {ColName}"
				End If
				NullColList.Add(ColSQL)
			Next
			TypeSQL.Append(String.Join(",", NullColList))
			TypeSQL.AppendFormat(" FROM {0}", TableDef)
			' The search text is never put into the SQL. Each search column is compared with the
			' @LookFor parameter, for example "Note LIKE '%'+@LookFor+'%' OR EmailSubject LIKE
			' '%'+@LookFor+'%'". The text is joined with AND, which relies on the fragment's own
			' WHERE.
			If Not String.IsNullOrEmpty(LookFor) Then
				TypeSQL.Append(" AND (")
				TypeSQL.Append(String.Join(" OR ", RT.SearchColumns.Select(Function(SearchCol) $"{SearchCol} LIKE '%'+@LookFor+'%'")))
				TypeSQL.Append(")")
			End If

			SQLParts.Add(TypeSQL.ToString())
		Next

		' The outer query wraps the parts as derived table t so the numbering can run over all of
		' them together.
		SB.Append(String.Join(" UNION ALL ", SQLParts))
		SB.Append(") AS t")
		Return SB.ToString()
	End Function

	''' <summary>
	''' Produces (key, description) pairs: first (Nothing, "All"), then one pair per type sorted by
	''' description. For invoices that gives All, Notes and Email, Payments, Shipments.
	''' </summary>
	Private Shared Function GetTimelineTypes(TimelineInfo As List(Of UnionTypeDefinition)) As List(Of Tuple(Of String, String))
		Dim TypeList As New List(Of Tuple(Of String, String)) From {Tuple.Create(CType(Nothing, String), "All")}
		TypeList.AddRange(TimelineInfo.OrderBy(Function(i) i.TypeDescription).Select(Function(i) Tuple.Create(i.TypeKey, i.TypeDescription)))

		Return TypeList
	End Function

	''' <summary>
	''' Adds the "A" (Business Activities) type for issues linked to the record in ParameterName. If
	''' the IssueTracking license is missing or the user has no Issue permission, it returns and
	''' leaves the list unchanged.
	''' </summary>
	Private Shared Sub AddActivityTimelineInfo(ByVal TimelineInfo As List(Of UnionTypeDefinition), ByVal User As User, ByVal PresentationType As ACCTivateAppInterfaces.DataPresentationTypes, ByVal ParameterName As String)
		If Not User.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.IssueTracking) OrElse User.GetAccessPermission("IssueTracking", "Issue") = Common.AccessPermissionType.NoPermission Then Exit Sub
		Dim IssueColumns As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "'A'"},
			{"GUID", "i.GUIDIssue"},
			{"SortTimestamp", "i.DateOpened"},
			{"Completed", Nothing},
			{"ActivityID", "IssueID"},
			{"PriorityDesc", "pc.Description"},
			{"StatusDesc", "sc.Description"},
			{"Description", "i.Description"},
			{"TypeDesc", "it.Description"},
			{"CodeDesc", "ic.Description"},
			{"DateDue", Nothing},
			{"DatePromised", Nothing},
			{"DateClosed", Nothing},
			{"AssignedTo", Nothing},
			{"Contact", "xr.ContactName"},
			{"Phone", "xr.Phone"}
			}
		' Unprefixed names such as IssueID and AssignedTo resolve against the joined issue tables.
		' The same tables supply the bare Completed, DateDue, DatePromised, DateClosed and
		' AssignedTo columns mapped to Nothing above.
		Dim SearchColumns = New List(Of String) From {"IssueID", "pc.Description", "sc.Description", "i.Description", "it.Description", "ic.Description", "AssignedTo", "xr.ContactName", "xr.Phone"}
		' The INNER JOIN to tbIssueXref keeps only issues that have a link row; the other joins
		' are LEFT so that missing codes give NULL descriptions instead of dropping the issue.
		Dim TableDefinition As String = "tbIssue AS i INNER JOIN tbIssueXref AS xr ON i.GUIDIssue=xr.GUIDIssue LEFT JOIN tbIssueStatusCode AS sc ON sc.GUIDStatusCode=i.GUIDStatusCode LEFT JOIN tbIssueType AS it ON it.GUIDIssueType=i.GUIDIssueType LEFT JOIN tbIssuePriorityCode AS pc ON pc.GUIDPriorityCode=i.GUIDPriorityCode LEFT JOIN tbIssueCode AS ic ON ic.GUIDIssueCode=i.GUIDIssueCode"
		' Each case opens a parenthesis that the line after the Select closes. For an order with
		' "@GUIDOrder", the Case Else branch gives "WHERE (xr.GUIDLink=@GUIDOrder)".
		Select Case PresentationType
			Case ACCTivateAppInterfaces.DataPresentationTypes.Customer
				' Customer issues also match links to any of the customer's ship-to locations.
				TableDefinition &= $" WHERE (xr.GUIDLink={ParameterName} OR xr.GUIDLink IN (SELECT GUIDLocation FROM tbCustomerShip WHERE GUIDCustomer={ParameterName})"
			Case ACCTivateAppInterfaces.DataPresentationTypes.Product
				' Product issues also match links to any lot or serial row of that product.
				TableDefinition &= $" WHERE (xr.GUIDLink={ParameterName} OR xr.GUIDLink IN (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct={ParameterName})"
			Case ACCTivateAppInterfaces.DataPresentationTypes.Vendor
				TableDefinition &= $" WHERE (xr.GUIDLink={ParameterName}"
			Case Else
				TableDefinition &= $" WHERE (xr.GUIDLink={ParameterName}"
		End Select
		TableDefinition &= ")"
		TimelineInfo.Add(New UnionTypeDefinition("A", "Business Activities", TableDefinition, IssueColumns, SearchColumns))
	End Sub
#End Region

#Region "Invoice Methods"
	Public Function GetInvoiceCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of Object)
		Dim AdditionalWhere As String = ""
		Dim AdditionalParameters As List(Of IDbDataParameter) = Nothing
		If m_User.RestrictBySalesperson Then
			AdditionalWhere = $"{"GUIDSalesperson"}=@SalespersonPK"
			AdditionalParameters = New List(Of IDbDataParameter) From {
				New SqlClient.SqlParameter("@SalespersonPK", m_User.SalespersonPK)
				}
		End If
		Return GetTableCountAsync(SearchTerms, FilterExpression, InvoiceSearchColumns, InvoiceAdditionalColumns, AdditionalWhere, AdditionalParameters, InvoiceTableName, False, CancellationToken)
	End Function
	''' <summary>
	''' Start and Count select the page. The fixed "InvoiceNumberSort" argument is passed to
	''' GetListAsync along with SortAscending.
	''' </summary>
	Public Function GetInvoiceListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of List(Of ListItem))
		Dim AdditionalWhere As String = ""
		Dim AdditionalParameters As List(Of IDbDataParameter) = Nothing
		If m_User.RestrictBySalesperson Then
			AdditionalWhere = $"{"GUIDSalesperson"}=@SalespersonPK"
			AdditionalParameters = New List(Of IDbDataParameter) From {
				New SqlClient.SqlParameter("@SalespersonPK", m_User.SalespersonPK)
				}
		End If
		Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, InvoiceSearchColumns, "InvoiceNumberSort", InvoiceListColumns, InvoiceAdditionalColumns, "", AdditionalWhere, AdditionalParameters, InvoiceTableName, False, False, CancellationToken)
	End Function
	Public Function GetInvoiceFilterColumnsAsync(CancellationToken As CancellationToken) As Threading.Tasks.Task(Of DataTable)
		Return GetTableFilterColumnsAsync(InvoiceTableName, InvoiceFilterColumns, False, CancellationToken)
	End Function
	Private Shared Function GetInvoiceTimelineInfo() As List(Of UnionTypeDefinition)
		Dim TimelineInfo As New List(Of UnionTypeDefinition)
		' RecordType comes from each row's DocType, limited to 'E' or 'N' below, so the single "N"
		' type yields rows of two record types. ReminderOverdue is true only for an incomplete
		' note whose ReminderDate has passed. HasAttachment is true when any tbDocument row links
		' to the note with its DocType.
		Dim RecordDefinition As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "DocType"},
			{"GUID", "GUIDNotes"},
			{"SortTimestamp", "DateAdded"},
			{"Note", Nothing},
			{"AddedBy", Nothing},
			{"ReminderDate", Nothing},
			{"AssignedTo", Nothing},
			{"ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)"},
			{"NoteCompleted", "Completed"},
			{"Priority", Nothing},
			{"EmailSubject", Nothing},
			{"EmailTo", Nothing},
			{"EmailFrom", Nothing},
			{"HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)"}
			}
		Dim SearchColumns = New List(Of String) From {"Note", "EmailSubject", "EmailTo", "EmailFrom"}
		' NoteType 'N' selects the notes that belong to invoices. The order timeline uses 'O' with
		' @GUIDOrder.
		Dim TableDefinition As String = $"tbNotes AS n WHERE GUIDLink=@GUIDInvoice AND DocType IN ('E','N') AND NoteType='{"N"}'"
		TimelineInfo.Add(New UnionTypeDefinition("N", "Notes and Email", TableDefinition, RecordDefinition, SearchColumns))

		RecordDefinition = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "'P'"},
			{"GUID", "p.GUIDCustomerPayment"},
			{"SortTimestamp", "TxnDate"},
			{"PayMethod", "m.Name"},
			{"RefNumber", Nothing},
			{"TotalAmount", Nothing},
			{"Memo", Nothing}
			}
		SearchColumns = New List(Of String) From {"m.Name", "RefNumber", "Memo"}
		' Payments reach the invoice through tbCustomerPaymentInvoice, so a payment shows on every
		' invoice it was applied to. A missing payment method gives a NULL PayMethod.
		TableDefinition = "tbCustomerPayment AS p INNER JOIN tbCustomerPaymentInvoice AS cpi ON cpi.GUIDCustomerPayment=p.GUIDCustomerPayment LEFT JOIN tbPaymentMethod AS m ON m.GUIDPaymentMethod=p.GUIDPaymentMethod WHERE cpi.GUIDInvoice=@GUIDInvoice"
		TimelineInfo.Add(New UnionTypeDefinition("P", "Payments", TableDefinition, RecordDefinition, SearchColumns))

		RecordDefinition = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "'S'"},
			{"GUID", "s.GUIDShipment"},
			{"SortTimestamp", "s.ShipmentDate"},
			{"Carrier", "s.Carrier"},
			{"CarrierService", "s.CarrierService"},
			{"GrossWeight", "s.GrossWeight"},
			{"GrossWeightUnit", "s.GrossWeightUnit"},
			{"NumPacks", "(SELECT COUNT(*) FROM tbShipmentPack AS p WHERE p.GUIDShipment=s.GUIDShipment)"}
			}
		' NumPacks counts pack rows per shipment in a subquery, so the shipment text fields are
		' the only ones searched.
		SearchColumns = New List(Of String) From {"s.Carrier", "s.CarrierService"}
		TableDefinition = "tbShipment AS s WHERE s.GUIDInvoice=@GUIDInvoice"
		TimelineInfo.Add(New UnionTypeDefinition("S", "Shipments", TableDefinition, RecordDefinition, SearchColumns))

		Return TimelineInfo
	End Function
	''' <summary>
	''' Reads the stored _InvoiceTimelineInfo rather than building the definitions again.
	''' </summary>
	Public Function GetInvoiceTimelineTypes() As List(Of Tuple(Of String, String))
		Return GetTimelineTypes(_InvoiceTimelineInfo)
	End Function
#End Region

#Region "Order Methods"
	''' <summary>
	''' Uses the same salesperson restriction as the invoice count, here against the order table.
	''' </summary>
	Public Function GetOrderCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of Object)
		Dim AdditionalWhere As String = ""
		Dim AdditionalParameters As List(Of IDbDataParameter) = Nothing
		If m_User.RestrictBySalesperson Then
			AdditionalWhere = $"{"GUIDSalesperson"}=@SalespersonPK"
			AdditionalParameters = New List(Of IDbDataParameter) From {
				New SqlClient.SqlParameter("@SalespersonPK", m_User.SalespersonPK)
				}
		End If
		Return GetTableCountAsync(SearchTerms, FilterExpression, OrderSearchColumns, OrderAdditionalColumns, AdditionalWhere, AdditionalParameters, OrderTableName, False, CancellationToken)
	End Function
	Public Function GetOrderListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of List(Of ListItem))
		Dim AdditionalWhere As String = ""
		Dim AdditionalParameters As List(Of IDbDataParameter) = Nothing
		If m_User.RestrictBySalesperson Then
			AdditionalWhere = $"{"GUIDSalesperson"}=@SalespersonPK"
			AdditionalParameters = New List(Of IDbDataParameter) From {
				New SqlClient.SqlParameter("@SalespersonPK", m_User.SalespersonPK)
				}
		End If
		' "OrderSort" is passed as the sort column for the order list.
		Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, OrderSearchColumns, "OrderSort", OrderListColumns, OrderAdditionalColumns, "", AdditionalWhere, AdditionalParameters, OrderTableName, False, False, CancellationToken)
	End Function
	Public Function GetOrderFilterColumnsAsync(CancellationToken As CancellationToken) As Threading.Tasks.Task(Of DataTable)
		Return GetTableFilterColumnsAsync("Orders", OrderFilterColumns, False, CancellationToken)
	End Function
	Private Function GetOrderTimelineInfo() As List(Of UnionTypeDefinition)
		Dim TimelineInfo As New List(Of UnionTypeDefinition)

		' Invoices are part of an order's timeline only for users with ViewInvoice permission.
		' Type 'R' invoices are excluded by the fragment.
		If m_User.GetAccessPermission("OrderProcessing", "ViewInvoice") <> Common.AccessPermissionType.NoPermission Then
			Dim RecordDefinition As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
				{"RecordType", "'I'"},
				{"GUID", "GUIDInvoice"},
				{"SortTimestamp", "InvoiceDate"},
				{"Type", Nothing},
				{"InvoiceNumber", Nothing},
				{"AmtPaid", "COALESCE(AmtPaid,0)"},
				{"PKCustomer", "GUIDCustomer"},
				{CustomerSortColumn, CustomerSortColumn},
				{"TotalAmount", Nothing},
				{"PO", Nothing},
				{"TrackingNumber", Nothing}
				}
			Dim InvoiceSearchColumnList = New List(Of String) From {"InvoiceNumber", CustomerSortColumn, "PO"}
			Dim InvoiceTableDefinition As String = "tbInvoice AS i WHERE Type<>'R' AND i.GUIDOrder=@GUIDOrder"
			TimelineInfo.Add(New UnionTypeDefinition("I", "Invoices", InvoiceTableDefinition, RecordDefinition, InvoiceSearchColumnList))
		End If

		Dim Column As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "DocType"},
			{"GUID", "GUIDNotes"},
			{"SortTimestamp", "DateAdded"},
			{"Note", Nothing},
			{"AddedBy", Nothing},
			{"ReminderDate", Nothing},
			{"AssignedTo", Nothing},
			{"ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)"},
			{"NoteCompleted", "Completed"},
			{"Priority", Nothing},
			{"EmailSubject", Nothing},
			{"EmailTo", Nothing},
			{"EmailFrom", Nothing},
			{"HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)"}
			}
		Dim SearchColumns = New List(Of String) From {"Note", "EmailSubject", "EmailTo", "EmailFrom"}
		' This is the same note shape as the invoice timeline, but for order notes (NoteType 'O').
		Dim TableDefinition As String = $"tbNotes AS n WHERE GUIDLink=@GUIDOrder AND DocType IN ('E','N') AND NoteType='{"O"}'"
		TimelineInfo.Add(New UnionTypeDefinition("N", "Notes and Email", TableDefinition, Column, SearchColumns))

		Column = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"RecordType", "'S'"},
			{"GUID", "s.GUIDShipment"},
			{"SortTimestamp", "s.ShipmentDate"},
			{"Carrier", "s.Carrier"},
			{"CarrierService", "s.CarrierService"},
			{"GrossWeight", "s.GrossWeight"},
			{"GrossWeightUnit", "s.GrossWeightUnit"},
			{"NumPacks", "(SELECT COUNT(*) FROM tbShipmentPack AS p WHERE p.GUIDShipment=s.GUIDShipment)"}
			}
		SearchColumns = New List(Of String) From {"s.Carrier", "s.CarrierService"}
		' Shipments are matched through tbShipmentOrder, so one shipment can appear under each
		' order it covers.
		TableDefinition = "tbShipment AS s INNER JOIN tbShipmentOrder AS so ON so.GUIDShipment=s.GUIDShipment WHERE so.GUIDOrder=@GUIDOrder"
		TimelineInfo.Add(New UnionTypeDefinition("S", "Shipments", TableDefinition, Column, SearchColumns))

		' Order falls to Case Else, so issues linked directly to the order are matched.
		AddActivityTimelineInfo(TimelineInfo, m_User, ACCTivateAppInterfaces.DataPresentationTypes.Order, "@GUIDOrder")

		Return TimelineInfo
	End Function
	Public Function GetOrderTimelineTypes() As List(Of Tuple(Of String, String))
		Return GetTimelineTypes(_OrderTimelineInfo)
	End Function
#End Region

#Region "POList Methods"
	Public Function GetPOCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of Object)
		Return GetTableCountAsync(SearchTerms, FilterExpression, POSearchColumns, POAdditionalColumns, "", Nothing, POTableName, False, CancellationToken)
	End Function
	Public Function GetPOListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of List(Of ListItem))
		Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, POSearchColumns, "PONumber", POPanelColumns, POAdditionalColumns, "", "", Nothing, POTableName, False, False, CancellationToken)
	End Function
	Public Function GetPOFilterColumnsAsync(CancellationToken As CancellationToken) As Threading.Tasks.Task(Of DataTable)
		Return GetTableFilterColumnsAsync(POTableName, POFilterColumns, False, CancellationToken)
	End Function
	Private Function GetPOTimelineInfo() As List(Of UnionTypeDefinition)
		Dim TimelineInfo As New List(Of UnionTypeDefinition)
		If m_User.GetAccessPermission("Purchasing", "PurchaseInvoice") <> Common.AccessPermissionType.NoPermission Then
			Dim Column = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
				{"RecordType", "'I'"},
				{"GUID", "GUIDPOInvoice"},
				{"SortTimestamp", "InvoiceDate"},
				{"InvoiceNumber", Nothing},
				{"TransactionDate", Nothing},
				{"Terms", "t.Description"},
				{"TaxCode", "c.Name"},
				{"TaxCodeDescription", "c.Description"},
				{"Balance", Nothing},
				{"PKVendor", "i.GUIDVendor"},
				{"VendorID", "i.VendorID"},
				{"Amount", Nothing},
				{"DiscountAmount", Nothing},
				{"GUIDPO", "i.GUIDPO"},
				{"PONumber", "p.PONumber"}
				}
			' Column("Terms") reads "t.Description" from the map, so the search tests the joined
			' terms description rather than a bare Terms column.
			Dim SearchColumns = New List(Of String) From {"InvoiceNumber", "i.VendorID", Column("Terms"), "p.PONumber"}
			Dim TableDefinition = "tbPOInvoice AS i LEFT JOIN tbPO AS p ON p.GUIDPO=i.GUIDPO LEFT JOIN tbTermsCode AS t ON t.GUIDTerms=i.GUIDTerms LEFT JOIN tbTaxCode AS c ON c.GUIDTaxCode=i.GUIDTaxCode WHERE i.GUIDPO=@GUIDPO"
			' Without VendorBalance permission, invoices with FromQB set are hidden. The purchase
			' invoice list applies the same rule through FromQB=0.
			If m_User.GetAccessPermission("Purchasing", "VendorBalance") = Common.AccessPermissionType.NoPermission Then
				TableDefinition &= " AND i.FromQB=0"
			End If
			TimelineInfo.Add(New UnionTypeDefinition("I", "Purchase Invoices", TableDefinition, Column, SearchColumns))
		End If
		If m_User.GetAccessPermission("Inventory", "InventoryTransactions") <> Common.AccessPermissionType.NoPermission Then
			' This map has no GUID entry. When purchase invoices are also in the union, receipt
			' rows get NULL in the GUID column.
			Dim Column = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
				{"RecordType", "'R'"},
				{"SortTimestamp", "RegDate"},
				{"GUIDINVTransaction", Nothing},
				{"RegNumber", "r.RegNumber"},
				{"TransactionNumber", Nothing},
				{"OpenedBy", Nothing},
				{"Warehouse", "w.WarehouseID"},
				{"Reference", "p.Reference"},
				{"Amount", "(SELECT SUM(Amount) FROM tbINVTransactionDetail AS d WHERE d.RegNumber=t.RegNumber AND d.TransactionNumber=t.TransactionNumber)"}
				}
			Dim SearchColumns = New List(Of String) From {"r.RegNumber", "TransactionNumber", "w.WarehouseID", "p.Reference"}
			' Only posted, unvoided receipt registers (Source 'R') whose transactions name this
			' PO's PONumber are included. Amount sums the detail lines of each transaction.
			Dim TableDefinition = String.Format("tbINVRegister AS r INNER JOIN tbINVTransaction AS t ON t.RegNumber=r.RegNumber INNER JOIN tbPO AS p ON p.PONumber=t.PONumber LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=t.GUIDWarehouse WHERE p.GUIDPO=@GUIDPO AND r.PostedToINV=1 AND r.VoidedBy IS NULL AND r.Source='R'", "GUIDVendor")
			TimelineInfo.Add(New UnionTypeDefinition("R", "Receipts", TableDefinition, Column, SearchColumns))
		End If

		Return TimelineInfo
	End Function
	Public Function GetPOTimelineTypes() As List(Of Tuple(Of String, String))
		Return GetTimelineTypes(_POTimelineInfo)
	End Function
#End Region

#Region "POInvoice Methods"
	''' <summary>
	''' Without VendorBalance permission, the count is limited to rows with FromQB=0, matching the
	''' list below and the purchase invoice timeline type.
	''' </summary>
	Public Function GetPOInvoiceCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of Object)
		Dim AdditionalWhere As String = ""
		If m_User.GetAccessPermission("Purchasing", "VendorBalance") = Common.AccessPermissionType.NoPermission Then
			AdditionalWhere = "FromQB=0"
		End If
		Return GetTableCountAsync(SearchTerms, FilterExpression, POInvoiceSearchColumns, POInvoiceAdditionalColumns, AdditionalWhere, Nothing, POInvoiceTableName, False, CancellationToken)
	End Function
	Public Function GetPOInvoiceListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of List(Of ListItem))
		Dim AdditionalWhere As String = ""
		If m_User.GetAccessPermission("Purchasing", "VendorBalance") = Common.AccessPermissionType.NoPermission Then
			AdditionalWhere = "FromQB=0"
		End If
		Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, POInvoiceSearchColumns, "InvoiceNumber", POInvoicePanelColumns, POInvoiceAdditionalColumns, "", AdditionalWhere, Nothing, POInvoiceTableName, False, False, CancellationToken)
	End Function
	Public Function GetPOInvoiceFilterColumnsAsync(CancellationToken As CancellationToken) As Threading.Tasks.Task(Of DataTable)
		Return GetTableFilterColumnsAsync(POInvoiceTableName, POInvoiceFilterColumns, False, CancellationToken)
	End Function
#End Region

#Region "Product Methods"
	''' <summary>
	''' ProductSearchColumns is passed as both the search columns and the additional columns.
	''' </summary>
	Public Function GetProductCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of Object)
		Return GetTableCountAsync(SearchTerms, FilterExpression, ProductSearchColumns, ProductSearchColumns, "", Nothing, ProductTableName, False, CancellationToken)
	End Function
	Public Function GetProductListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, CancellationToken As CancellationToken) As Threading.Tasks.Task(Of List(Of ListItem))
		' Unlike the other lists, this one names extra product columns to load and hands the rows
		' to ProductListPostProcessor through the overload that takes a post-processor.
		Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, ProductSearchColumns, "ProductID", ProductListColumns, ProductSearchColumns, "AssemblyType,CostMethod,ListPriceType,GUIDWarehouse,UnitCost,StdCost,LastCost", "", Nothing, ProductTableName, False, False, AddressOf ProductListPostProcessor, CancellationToken)
	End Function

#End Region
End Class
End Namespace
