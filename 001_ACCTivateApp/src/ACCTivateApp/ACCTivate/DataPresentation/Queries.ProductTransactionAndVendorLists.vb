' Builds the product, inventory transaction and vendor list, count, filter-column and timeline
' query definitions for the Queries class. Most public methods forward to shared helpers, passing
' each entity's table name, search columns and panel columns. Product rows get a computed list
' price that replaces UpperRight; one session is opened for the whole pass and closed in Finally.
' The product timeline is a list of union definitions, each pairing a SQL FROM/WHERE fragment with
' a column map and search columns, and the user's access permissions decide which ones are added.
' Vendor lists hide balances without permission and add currency codes to them when multicurrency
' is on.
Imports System.Threading

Namespace ACCTivateApp.ACCTivate.DataPresentation

	Partial Public Class Queries

#Region "Products"

		''' <summary>
		''' Picks the list price formula by ListPriceType. "P" or empty keeps UpperRight unchanged.
		''' A C, M or S prefix selects unit, market or standard cost; a "%" suffix treats UpperRight
		''' as a markup percent and "$" as a flat amount. Example: cost 20 and UpperRight 25 give
		''' 20*125/100 = 25 under C%, and 45 under C$. A null type matches the "" case because VB
		''' compares Nothing equal to an empty string. Any other code leaves ComputedListPrice as
		''' DBNull.
		''' </summary>
		Private Sub ProductListPostProcessor(ByVal Table As DataTable)

			' Compute the list price (UpperRight) depending on the ListPriceType
			Table.Columns.Add("ComputedListPrice", GetType(Decimal))
			' Read once before the loop so every row is rounded to the same number of price
			' decimals.
			Dim PriceDecimalPlaces As Integer = m_User.Company.GetCalculatedPriceDecimalPlaces
			' One session serves every row's cost lookups, so connections are not opened per row.
			Dim Session As Session = m_User.OpenSession(15)
			Try
			For Each row As DataRow In Table.Rows
				Select Case row.Field(Of String)("ListPriceType")
					Case "P", ""
						row("ComputedListPrice") = row("UpperRight")
					Case "C%"
						row("ComputedListPrice") = Product.RoundPrice(GetUnitCost(Session, row) * ((100 + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault) / 100), PriceDecimalPlaces)
					Case "C$"
						row("ComputedListPrice") = Product.RoundPrice(GetUnitCost(Session, row) + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault, PriceDecimalPlaces)
					Case "M%"
						row("ComputedListPrice") = Product.RoundPrice(GetMarketCost(Session, row) * ((100 + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault) / 100), PriceDecimalPlaces)
					Case "M$"
						row("ComputedListPrice") = Product.RoundPrice(GetMarketCost(Session, row) + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault, PriceDecimalPlaces)
					Case "S%"
						row("ComputedListPrice") = Product.RoundPrice(GetStdCost(Session, row) * ((100 + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault) / 100), PriceDecimalPlaces)
					Case "S$"
						row("ComputedListPrice") = Product.RoundPrice(GetStdCost(Session, row) + row.Field(Of Decimal?)("UpperRight").GetValueOrDefault, PriceDecimalPlaces)
				End Select
			Next row
			Finally
				' Closed in Finally so the session is released even when a cost lookup throws
				' partway through the rows.
				Session.Close()
			End Try

			' Replace UpperRight with ComputedListPrice
			Table.Columns.Remove("UpperRight")
			' The old column must be removed first, or the rename would clash with the existing
			' UpperRight name. After this, consumers read the computed price under the original
			' column name.
			Table.Columns("ComputedListPrice").ColumnName = "UpperRight"

		End Sub

		''' <summary>
		''' Kits and assemblies (K or B) take their cost from a component rollup. A standard cost
		''' method ("S") uses the stored UnitCost column. Any other method asks the warehouse's
		''' on-hand inventory for the current unit cost. For the non-assembly paths, a zero or
		''' negative result falls back to LastCost: an on-hand cost of 0 with LastCost 12.50 returns
		''' 12.50.
		''' </summary>
		Private Function GetUnitCost(Session As Session, row As DataRow) As Decimal
			Dim UnitCost As Decimal
			If Common.IsIn(If(row.Field(Of String)("AssemblyType"), ""), "K", "B") Then
				Dim Cmpl As Decimal
				Dim Assm As Decimal
				' The rollup leaves its result in UnitCost, which is returned as-is without the
				' LastCost fallback.
				Inventory.RollupComponentCosts(Session, row.Field(Of Guid)("GUIDProduct").ToString("B"), row.Field(Of Guid)("GUIDWarehouse").ToString("B"), UnitCost, Cmpl, Assm, 1)
				Return UnitCost
			Else
				' A null CostMethod becomes "", so it takes the on-hand path.
				If If(row.Field(Of String)("CostMethod"), "") = "S" Then
					UnitCost = row.Field(Of Decimal?)("UnitCost").GetValueOrDefault
				Else
					Dim Available As Decimal = Nothing
					Dim fCost As Decimal = Nothing
					' The company's maximum cost decimals are passed in, and the cost comes back
					' in UnitCost. Available and fCost are not read afterwards.
					Inventory.GetInventoryOnHand(Session, row.Field(Of Guid)("ItemKey").ToString("B"), row.Field(Of Guid)("GUIDWarehouse").ToString("B"), Available, fCost, Session.Company.GetMaxDecimalsForCosts, UnitCost, Nothing, "")
				End If
				If UnitCost <= 0 Then UnitCost = row.Field(Of Decimal?)("LastCost").GetValueOrDefault
				Return UnitCost
			End If
		End Function

		''' <summary>
		''' Non-assembly items prefer a positive LastCost and otherwise use UnitCost. For example,
		''' LastCost 0 and UnitCost 8 return 8. Null columns count as 0.
		''' </summary>
		Private Function GetMarketCost(Session As Session, row As DataRow) As Decimal
			If Common.IsIn(If(row.Field(Of String)("AssemblyType"), ""), "K", "B") Then
				Dim Std As Decimal
				Dim Mkt As Decimal
				Dim Cmpl As Decimal
				' Mkt sits in the sixth argument position here and is the value returned.
				Inventory.RollupComponentCosts(Session, row.Field(Of Guid)("ItemKey").ToString("B"), row.Field(Of Guid)("GUIDWarehouse").ToString("B"), Std, Cmpl, Mkt, 1)
				Return Mkt
			Else
				If row.Field(Of Decimal?)("LastCost").GetValueOrDefault > 0 Then
					Return row.Field(Of Decimal?)("LastCost").GetValueOrDefault
				Else
					Return row.Field(Of Decimal?)("UnitCost").GetValueOrDefault
				End If
			End If
		End Function

		''' <summary>
		''' Kits and assemblies return the variable in the rollup's fifth argument position. Other
		''' items return the StdCost column, or 0 when it is null.
		''' </summary>
		Private Function GetStdCost(Session As Session, row As DataRow) As Decimal
			If Common.IsIn(If(row.Field(Of String)("AssemblyType"), ""), "K", "B") Then
				Dim Std As Decimal
				Dim Cmpl As Decimal
				Dim Mkt As Decimal
				Inventory.RollupComponentCosts(Session, row.Field(Of Guid)("ItemKey").ToString("B"), row.Field(Of Guid)("GUIDWarehouse").ToString("B"), Cmpl, Std, Mkt, 1)
				Return Std
			Else
				Return row.Field(Of Decimal?)("StdCost").GetValueOrDefault
			End If
		End Function

		''' <summary>
		''' Forwards to the shared filter-column helper with the product table and its filter
		''' columns.
		''' </summary>
		Public Function GetProductFilterColumnsAsync(CancellationToken As CancellationToken) As Task(Of DataTable)
			Return GetTableFilterColumnsAsync(ProductTableName, ProductFilterColumns, False, CancellationToken)
		End Function

		Private Function GetProductTimelineInfo() As List(Of UnionTypeDefinition)

			Dim TimelineInfo As New List(Of UnionTypeDefinition)
			Dim ColumnMap As Dictionary(Of String, String)
			Dim SearchColumns As List(Of String)
			Dim TableSql As String

			' Orders
			Dim SalespersonFilter As String = ""
			' The salesperson predicate is appended only to the sales order fragment and needs
			' @SalespersonPK to be supplied with the query.
			If m_User.RestrictBySalesperson Then SalespersonFilter = String.Format(" AND o.{0}=@SalespersonPK", "GUIDSalesperson")
			If m_User.GetAccessPermission("OrderProcessing", "Order") <> AccessPermissionType.NoPermission Then
				' Keys are case-insensitive, so adding a name that differs from an existing one
				' only in case throws instead of creating a second entry.
				ColumnMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
				With ColumnMap
					.Add("RecordType", "'O'")
					.Add("GUID", "GUIDOrder")
					.Add("SortTimestamp", "OrderDate")
					.Add("EntryDate", Nothing)
					.Add("StatusDate", Nothing)
					.Add("RequestedShipDate", Nothing)
					.Add("ShipmentPromisedDate", Nothing)
					.Add("DontShipBefore", Nothing)
					.Add("DontShipAfter", Nothing)
					.Add("OrderNumber", Nothing)
					' Status codes become labels in SQL; an unrecognised code yields an empty
					' string.
					.Add("OrderStatus", "CASE OrderStatus WHEN 'Q' THEN 'Quote' WHEN '?' THEN 'Rejected' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'K' THEN 'Backordered' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END")
					.Add("TotalAmount", Nothing)
					.Add("WorkflowStatus", "w.Description")
					.Add("CustID", Nothing)
					.Add("PKCustomer", "o.GUIDCustomer")
					.Add("SalespersonID", "SalespersonID")
					.Add("PO", Nothing)
				End With
				SearchColumns = New List(Of String)
				With SearchColumns
					.Add("OrderNumber")
					.Add("ContactName")
					.Add("SalespersonID")
					.Add("PO")
				End With
				' The EXISTS test lists each order once, even when the product appears on several
				' of its lines. The LEFT JOINs keep orders that have no workflow status, customer
				' or salesperson.
				TableSql = "tbOrders AS o LEFT JOIN tbOrderWorkFlowStatus AS w ON w.GUIDOrderWorkFlowStatus=o.GUIDOrderWorkFlowStatus LEFT JOIN tbCustomer AS c ON c.GUIDCustomer=o.GUIDCustomer LEFT JOIN tbSalespersonInfo AS s ON s.GUIDSalesperson=o.GUIDSalesperson WHERE EXISTS(SELECT * FROM tbOrderDetail AS od WHERE o.GUIDOrder=od.GUIDOrder AND od.GUIDProduct=@GUIDProduct)" & SalespersonFilter
				TimelineInfo.Add(New UnionTypeDefinition("O", "Sales Orders", TableSql, ColumnMap, SearchColumns))
			End If

			' Purchase Orders
			If m_User.GetAccessPermission("Purchasing", "PurchaseOrder") <> AccessPermissionType.NoPermission Then
				ColumnMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
				With ColumnMap
					.Add("RecordType", "'P'")
					.Add("GUID", "GUIDPO")
					.Add("SortTimestamp", "DateEntered")
					.Add("PONumber", Nothing)
					.Add("POStatus", Nothing)
					.Add("POStatusDescription", "CASE POStatus WHEN 'E' THEN 'Entered' WHEN 'Q' THEN 'Quote' WHEN 'A' THEN 'Pending Approval' WHEN 'I' THEN 'Issued' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END")
					.Add("VendorID", Nothing)
					.Add("StatusDate", "p.StatusDate")
					.Add("DateIssued", Nothing)
					.Add("DateRequested", Nothing)
					.Add("PromisedDate", Nothing)
					.Add("DontShipBefore", "p.DontShipBefore")
					.Add("DontShipAfter", "p.DontShipAfter")
					.Add("TotalAmount", "p.TotalAmount")
					.Add("Warehouse", "w.WarehouseID")
					.Add("GUIDOrder", "o.GUIDOrder")
					.Add("OrderNumber", "o.OrderNumber")
				End With
				SearchColumns = New List(Of String)
				With SearchColumns
					.Add("PONumber")
					' The order number search column is qualified with the o alias from the
					' tbOrders join.
					.Add("o.OrderNumber")
				End With
				' As with orders, EXISTS over the PO detail lines keeps one row per purchase
				' order.
				TableSql = "tbPO AS p LEFT JOIN tbOrders AS o ON o.GUIDOrder=p.GUIDOrder LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=p.GUIDWarehouse LEFT JOIN tbVendor AS v ON v.GUIDVendor=p.GUIDVendor WHERE EXISTS(SELECT * FROM tbPODetail AS pd WHERE p.GUIDPO=pd.GUIDPO AND pd.GUIDProduct=@GUIDProduct)"
				TimelineInfo.Add(New UnionTypeDefinition("P", "Purchase Orders", TableSql, ColumnMap, SearchColumns))
			End If

			' Notes and email
			ColumnMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
			With ColumnMap
				.Add("RecordType", "DocType")
				.Add("GUID", "GUIDNotes")
				.Add("SortTimestamp", "DateAdded")
				.Add("Note", Nothing)
				.Add("AddedBy", Nothing)
				.Add("ReminderDate", Nothing)
				.Add("AssignedTo", Nothing)
				' True only for incomplete notes whose reminder time is before the database
				' server's current time.
				.Add("ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)")
				.Add("NoteCompleted", "Completed")
				.Add("Priority", Nothing)
				.Add("EmailSubject", Nothing)
				.Add("EmailTo", Nothing)
				.Add("EmailFrom", Nothing)
				' Yields 1 when any tbDocument row links to the note with the same document type;
				' otherwise COALESCE turns the empty subquery into 0.
				.Add("HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)")
			End With
			SearchColumns = New List(Of String)
			With SearchColumns
				.Add("Note")
				.Add("EmailSubject")
				.Add("EmailTo")
				.Add("EmailFrom")
			End With
			' Limits the fragment to email and note document types whose NoteType is 'I'.
			TableSql = String.Format("tbNotes AS n WHERE GUIDLink=@GUIDProduct AND DocType IN ('E','N') AND NoteType='{0}'", "I")
			TimelineInfo.Add(New UnionTypeDefinition("N", "Notes and Email", TableSql, ColumnMap, SearchColumns))

			' Transactions
			If m_User.GetAccessPermission("Inventory", "InventoryTransactions") <> AccessPermissionType.NoPermission Then
				AddProductTransactionTimelineInfo(TimelineInfo, "A", "Adjustment")
				AddProductTransactionTimelineInfo(TimelineInfo, "P", "Assembly")
				AddProductTransactionTimelineInfo(TimelineInfo, "C", "Assembly Component")
				AddProductTransactionTimelineInfo(TimelineInfo, "V", "Balance Adjustment")
				AddProductTransactionTimelineInfo(TimelineInfo, "N", "Count")
				AddProductTransactionTimelineInfo(TimelineInfo, "I", "Issue")
				AddProductTransactionTimelineInfo(TimelineInfo, "L", "Landed Cost")
				AddProductTransactionTimelineInfo(TimelineInfo, "R", "Receipt")
				AddProductTransactionTimelineInfo(TimelineInfo, "X", "Transfer")
			End If

			' Activities
			AddActivityTimelineInfo(TimelineInfo, m_User, ACCTivateAppInterfaces.DataPresentationTypes.Product, "@GUIDProduct")

			' Return
			Return TimelineInfo

		End Function

		''' <summary>
		''' Builds one union definition per transaction type. The type code is placed both in the
		''' literal RecordType and in the WHERE clause, so each definition returns only its own
		''' type's rows.
		''' </summary>
		Private Sub AddProductTransactionTimelineInfo(TimelineInfo As List(Of UnionTypeDefinition), TransactionType As String, TransactionDesc As String)

			Dim ColumnMap As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
			With ColumnMap
				.Add("RecordType", String.Format("'T{0}'", TransactionType))
				.Add("GUID", "tr.GUIDINVTransaction")
				.Add("SortTimestamp", "TransactionDate")
				' Shows the register number alone unless the register also has a transaction
				' number other than 1. In that case the transaction number is appended: register
				' 500 holding transactions 1 and 2 shows "500-1" and "500-2".
				.Add("RegTrans", "CAST(tr.RegNumber AS varchar(10))+CASE WHEN EXISTS(SELECT * FROM tbINVTransaction WHERE RegNumber=tr.RegNumber AND TransactionNumber<>1) THEN '-'+CAST(tr.TransactionNumber AS varchar(10)) ELSE '' END")
				.Add("TransactionType", Nothing)
				.Add("TransactionTypeDescription", Nothing)
				.Add("Quantity", Nothing)
				.Add("Unit", Nothing)
				.Add("InvoiceNumber", Nothing)
				.Add("OrderNumber", Nothing)
				.Add("PONumber", "itd.PONumber")
				.Add("UnitCost", Nothing)
				.Add("Amount", Nothing)
				.Add("LotNumber", Nothing)
				.Add("CostLayer", Nothing)
				' Prefers the warehouse location description and falls back to the raw location
				' text on the detail row.
				.Add("Location", "COALESCE(wl.Description,itd.Location)")
				.Add("Note", "itd.Note")
				.Add("Reference", "tr.Reference")
				.Add("Document", "tr.[Document]")
				.Add("Vendor", "tr.VendorName")
				.Add("Description", "tr.Description")
				.Add("GLOffsetDesc", "a.Description")
				.Add("ToWarehouse", "wt.Description")
				.Add("ToLocation", "COALESCE(wlt.Description,itd.ToLocation)")
			End With
			Dim SearchColumns As New List(Of String)
			With SearchColumns
				.Add("itd.PONumber")
				.Add("itd.Note")
				.Add("tr.Reference")
				.Add("tr.[Document]")
				.Add("tr.VendorName")
				.Add("tr.Description")
				.Add("a.Description")
				.Add("wt.Description")
			End With
			' Only detail rows posted to inventory (PostedToINV=1) for the product are included.
			Dim TableSql As String = String.Format(
					"INVTransactionDetail As itd " &
					"LEFT JOIN tbINVTransaction As tr On itd.RegNumber = tr.RegNumber And itd.TransactionNumber = tr.TransactionNumber " &
					"LEFT JOIN tbWHLocation As wl On wl.GUIDWHLocation=itd.GUIDWHLocation " &
					"LEFT JOIN tbWHLocation As wlt On wlt.GUIDWHLocation=itd.GUIDToWHLocation " &
					"LEFT JOIN tbWarehouse As wt On wt.GUIDWarehouse=tr.GUIDToWarehouse " &
					"LEFT JOIN tbGLAccount As a On a.GUIDAccount=tr.GUIDGLOffsetAccount " &
					"WHERE GUIDProduct=@GUIDProduct AND TransactionType='{0}' AND itd.PostedToINV=1", TransactionType)
			TimelineInfo.Add(New UnionTypeDefinition("T" & TransactionType, TransactionDesc, TableSql, ColumnMap, SearchColumns))

		End Sub

		''' <summary>
		''' Reads the _ProductTimelineInfo field rather than rebuilding the definitions on each
		''' call.
		''' </summary>
		Public Function GetProductTimelineTypes() As List(Of Tuple(Of String, String))
			Return GetTimelineTypes(_ProductTimelineInfo)
		End Function

#End Region

#Region "Transactions"

		Public Function GetTransactionCountAsync(SearchTerms As String, FilterExpression As ACCTivateAppInterfaces.IAdhocFilter, CancellationToken As CancellationToken) As Task(Of Object)
			Return GetTableCountAsync(SearchTerms, FilterExpression, TransactionSearchColumns, TransactionAdditionalColumns, "", Nothing, TransactionTableName, False, CancellationToken)
		End Function

		Public Function GetTransactionListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As ACCTivateAppInterfaces.IAdhocFilter, CancellationToken As CancellationToken) As Task(Of List(Of ListItem))
			' Transactions are ordered by register and then by transaction number.
			Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, TransactionSearchColumns, "RegNumber,TransactionNumber", TransactionPanelColumns, TransactionAdditionalColumns, "", "", Nothing, TransactionTableName, False, False, CancellationToken)
		End Function

		Public Function GetTransactionFilterColumnsAsync(CancellationToken As CancellationToken) As Task(Of DataTable)
			Return GetTableFilterColumnsAsync(TransactionTableName, TransactionFilterColumns, False, CancellationToken)
		End Function

#End Region

#Region "Vendors"

		Public Function GetVendorCountAsync(SearchTerms As String, FilterExpression As ACCTivateAppInterfaces.IAdhocFilter, CancellationToken As CancellationToken) As Task(Of Object)
			' IsVELVATRA is passed to the count, list and filter-column helpers alike, so all
			' three operate on the same vendor source.
			Return GetTableCountAsync(SearchTerms, FilterExpression, VendorSearchColumns, VendorAdditionalColumns, "", Nothing, VendorTableName, IsVELVATRA, CancellationToken)
		End Function

		Public Function GetVendorListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As ACCTivateAppInterfaces.IAdhocFilter, CancellationToken As CancellationToken) As Task(Of List(Of ListItem))
			Dim PostProcessor As ListPostProcessor = Nothing
			' Clone is shallow, but strings are immutable, so replacing an element leaves the
			' shared array untouched.
			Dim PanelColumns As String() = CType(VendorPanelColumns.Clone(), String())
			' Without VendorBalance permission, the panel column at index 3 of a per-call copy becomes
			' SQL NULL, so no balance is returned. The currency post-processor runs only for users who
			' may see balances and only when multicurrency is on.
			If m_User.GetAccessPermission("Purchasing", "VendorBalance") = AccessPermissionType.NoPermission Then
				PanelColumns(3) = "NULL"
			ElseIf m_User.Company.IsMulticurrencyEnabled Then
				PostProcessor = AddressOf VendorListPostProcessor
			End If
			' Vendors are ordered by VendorID; PostProcessor stays Nothing unless the
			' multicurrency branch set it.
			Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, VendorSearchColumns, "VendorID", PanelColumns, VendorAdditionalColumns, "", "", Nothing, VendorTableName, False, IsVELVATRA, PostProcessor, CancellationToken)
		End Function

		''' <summary>
		''' Replaces the decimal balance in LowerLeft with text such as "USD 1,234.50". A null
		''' balance formats as empty, leaving just the currency code and a space. After the rename,
		''' LowerLeft holds strings instead of decimals.
		''' </summary>
		Private Sub VendorListPostProcessor(ByVal Table As DataTable)
			Table.Columns.Add("BalanceStr", GetType(String))
			For Each row As DataRow In Table.Rows
				row("BalanceStr") = String.Format("{0} {1:#,0.00}", row.Field(Of String)("CurrencyCode"), row.Field(Of Decimal?)("LowerLeft"))
			Next row
			Table.Columns.Remove("LowerLeft")
			Table.Columns("BalanceStr").ColumnName = "LowerLeft"
		End Sub

		''' <summary>
		''' Passes the same IsVELVATRA flag as the vendor count and list methods.
		''' </summary>
		Public Function GetVendorFilterColumnsAsync(CancellationToken As CancellationToken) As Task(Of DataTable)
			Return GetTableFilterColumnsAsync(VendorTableName, VendorFilterColumns, IsVELVATRA, CancellationToken)
		End Function

#End Region

	End Class

End Namespace
