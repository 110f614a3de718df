' Keeps invoices in step between the local database and Intacct. A sync entry enters through
' SyncOneInvoiceEntry, which settles who owns the invoice from the FromOther flag and then pushes
' it to Intacct (CreateIntacctInvoice), deletes the Intacct copy (VoidIntacctInvoice) or pulls the
' Intacct invoice down (CopyOneIntacctInvoice). A push builds one create_invoice request from the
' local header, detail and tax rows, creating missing Intacct items on the way, and stores the
' returned key in tbInvoice.TxnID. A pull inserts header, addresses and lines through the three
' commands from GetInvoiceCopyCommands. All SQL runs on m_cn inside Transaction, and
' CopyAllIntacctInvoices replaces every local invoice with the full Intacct list.
Imports System.Data.SqlClient
Imports System.Web
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.MyCommon
Imports ACCTivateEnums
Imports ACCTivateExceptions
Imports ACCTivateReportClasses
Imports Interop.XtremeReportControl
Imports ACCTivateXmlClasses
Imports ACCTivateClasses
Imports System.Data.SqlTypes
Imports System.Xml.Serialization.XmlSerializer
Imports System.Xml.Serialization
Imports System.ServiceModel.Description
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports My.Resources
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraNavBar
Imports ACCTivateApp.ACCTivate.IntacctXML
Namespace ACCTivateApp.ACCTivate
Partial Public Class Intacct
	Implements IIntacct

	Private m_Session As Session
	''' <summary>
	''' Item IDs already known to exist in Intacct, so each item is looked up or created at most
	''' once for the life of this instance; created lazily in CreateIntacctInvoice and filled by
	''' CheckAndCreateIntacctItem.
	''' </summary>
	Private m_IntacctItemCache As HashSet(Of String)
	''' <summary>
	''' Dimension mapping rows, loaded by GetDimensionConfig before CreateIntacctInvoice filters
	''' them into a DataView.
	''' </summary>
	Private m_DimensionConfig As DataTable
	Private m_cn As SqlConnection
	''' <summary>
	''' Holds the exception from the most recent failed public sync call; cleared at the start of
	''' each call.
	''' </summary>
	Private m_LastException As Exception

#Region "Sync Functions"

	''' <summary>
	''' For entries logged on the Intacct side, ownership is read from the database rather than
	''' trusted from Info. Owned invoices are forced back to the local version: a local insert or an
	''' Intacct delete recreates them in Intacct, and a local delete or an Intacct insert voids the
	''' Intacct copy. Invoices not owned locally are pulled from Intacct only on an Intacct insert
	''' or a local delete.
	''' </summary>
	Private Sub SyncOneInvoiceEntry(Info As SyncFunctionInfo)
		If Not Info.LogSourceIsACCT Then
			Dim cmd As New SqlCommand("SELECT FromOther FROM tbInvoice WHERE TxnID=@TxnID", m_cn, Transaction)
			' TxnID stores the Intacct key as an integer, as written by CreateIntacctInvoice, so
			' the string key is converted here.
			cmd.Parameters.AddWithValue("@TxnID", CInt(Info.IntacctKey))
			Dim obj As Object = cmd.ExecuteScalar
			If obj Is Nothing Then
				'This might be an unsaved invoice. Check to see if there is an ACTIVITYLOG record for this invoice
				cmd = New SqlCommand("SELECT TOP 1 FromOther FROM tbActivityLog WHERE OtherID=@TxnID ORDER BY PK DESC", m_cn, Transaction)
				cmd.Parameters.AddWithValue("@TxnID", Info.IntacctKey)
				obj = cmd.ExecuteScalar
			End If
			' FromOther True means the invoice came from Intacct, so it is not owned locally; if
			' neither table has a row, OwnedByACCT keeps the value the caller supplied.
			If obj IsNot Nothing Then Info.OwnedByACCT = Not CBool(obj)
		End If
		If Info.OwnedByACCT Then
			If (Info.Operation = EventLogOperation.eloInsert AndAlso Info.LogSourceIsACCT) OrElse (Info.Operation = EventLogOperation.eloDelete AndAlso Not Info.LogSourceIsACCT) Then
				CreateIntacctInvoice(Info.RecordNo, Info.LogSourceIsACCT, Info.ACCTKey.Value)
			ElseIf (Info.Operation = EventLogOperation.eloDelete AndAlso Info.LogSourceIsACCT) OrElse (Info.Operation = EventLogOperation.eloInsert AndAlso Not Info.LogSourceIsACCT) Then
				VoidIntacctInvoice(Info.RecordNo, Info.LogSourceIsACCT, Info.ACCTKey, Info.IntacctKey)
			End If
			' RecordNo -1 marks a call from the public overload, which has no log record, so the
			' invoice itself is flagged as synced instead.
			If Info.RecordNo = -1 AndAlso Info.ACCTKey IsNot Nothing Then MarkACCTAsSynced(Info.ACCTKey.Value)
		Else
			If (Info.Operation = EventLogOperation.eloInsert AndAlso Not Info.LogSourceIsACCT) OrElse (Info.Operation = EventLogOperation.eloDelete AndAlso Info.LogSourceIsACCT) Then CopyOneIntacctInvoice(Info.RecordNo, Info.OwnedByACCT, Info.LogSourceIsACCT, Info.IntacctKey)
			MarkAsSynced(Info.RecordNo, Info.LogSourceIsACCT)
		End If
	End Sub

	''' <summary>
	''' Asc takes the character code of the first character of Operation, which must match an
	''' EventLogOperation value. An empty ACCTKey becomes Nothing. Because LogSourceIsACCT is always
	''' True here, the ownership lookup is skipped and FromACCT alone picks the branch. Any
	''' exception is kept in m_LastException and rethrown.
	''' </summary>
	Public Sub SyncOneInvoiceEntry(Operation As String, ACCTKey As String, IntacctKey As String, FromACCT As Boolean) Implements IIntacct.SyncOneInvoiceEntry
		m_LastException = Nothing
		Try
			Dim info As New SyncFunctionInfo() With {.RecordNo = -1, .Operation = Asc(Operation), .ACCTKey = If(ACCTKey = "", Nothing, New Guid(ACCTKey)), .IntacctKey = IntacctKey,
											   .OwnedByACCT = FromACCT, .Timestamp = Date.MinValue, .LogSourceIsACCT = True}
			SyncOneInvoiceEntry(info)
		Catch ex As Exception
			m_LastException = ex
			Throw
		End Try
	End Sub

	''' <summary>
	''' Reads the header (only if InvoiceDate is set), the detail lines except LineType '*', and the
	''' tax IDs of the invoice's tax category. If there is no header or no detail line, it returns
	''' without marking the entry synced, so the entry stays pending.
	''' </summary>
	Private Sub CreateIntacctInvoice(RecordNo As Integer, ACCTLog As Boolean, ACCTKey As Guid)
		Dim req As IntacctRequest = GetIntacctRequest(True)
		Dim result As Response.result
		Dim dt As New DataTable
		Dim dtDetail As New DataTable
		Dim dtTax As New DataTable
		If m_IntacctItemCache Is Nothing Then m_IntacctItemCache = New HashSet(Of String)
		Dim prefs As Dictionary(Of String, String) = GetCompanyPrefsDict("AR")
		' When the AR preference CUSTOMERDIMENSION is true, every line also carries the customer
		' ID.
		Dim CustomersAreDimensions As Boolean = (prefs.ContainsKey("CUSTOMERDIMENSION") AndAlso CBoolean(prefs("CUSTOMERDIMENSION"), False, False))
		GetDimensionConfig()
		' Dimension rules for sales invoice lines, sorted by DimensionType; SetDimensions uses
		' them with the Dimensions map, which turns configured dimension names into line-item
		' field names.
		Dim DimView As New DataView(m_DimensionConfig, "TransactionType='SalesInvoiceLine'", "DimensionType", DataViewRowState.CurrentRows)
		Dim Dimensions As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
			{"Class", "classid"},
			{"Department", "departmentid"},
			{"Employee", "employeeid"},
			{"Item", "itemid"},
			{"Location", "locationid"},
			{"Project", "projectid"}
			}

		Dim cmd As New SqlCommand("SELECT i.*,ct.CustomerType FROM tbInvoice AS i LEFT JOIN tbCustomer AS c ON c.GUIDCustomer=i.GUIDCustomer LEFT JOIN tbCustomerTypeInfo AS ct ON ct.GUIDCustomerType=c.GUIDCustomerType WHERE GUIDInvoice=@GUIDInvoice AND InvoiceDate IS NOT NULL", m_cn, Transaction)
		cmd.Parameters.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier).Value = ACCTKey
		Dim da As New SqlDataAdapter(cmd)
		da.Fill(dt)

		cmd = New SqlCommand("SELECT Amount,id.GUIDProduct,id.ProductID,g.Account AS GLAccountNo,pc.ProductClassID,p.ProductType,p.ProductID as CanonicalProductID FROM tbInvoiceDetail AS id INNER JOIN tbGLAccount AS g ON g.GUIDAccount=id.GUIDSalesAccount LEFT JOIN tbProduct AS p ON p.GUIDProduct=id.GUIDProduct LEFT JOIN tbProductClass AS pc ON pc.GUIDProductClass=p.GUIDProductClass WHERE GUIDInvoice=@GUIDInvoice AND LineType<>'*'", m_cn, Transaction)
		cmd.Parameters.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier).Value = ACCTKey
		da = New SqlDataAdapter(cmd)
		da.Fill(dtDetail)

		cmd = New SqlCommand("SELECT t.TaxID,t.TaxRate,g.Account FROM tbInvoice AS i INNER JOIN tbTaxCatDefinition AS td ON i.GUIDTaxCategory=td.GUIDTaxCategory INNER JOIN tbTaxID AS t ON t.GUIDTaxID=td.GUIDTaxID LEFT JOIN tbGLAccount AS g ON g.GUIDAccount=t.GUIDGLAccrualAccount WHERE GUIDInvoice=@GUIDInvoice", m_cn, Transaction)
		cmd.Parameters.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier).Value = ACCTKey
		da = New SqlDataAdapter(cmd)
		da.Fill(dtTax)

		If dt.Rows.Count = 0 Then
			Debug.WriteLine($"Could not find Acctivate invoice {ACCTKey.ToString}")
			Return
		ElseIf dtDetail.Rows.Count = 0 Then
			Debug.WriteLine($"Acctivate invoice {ACCTKey.ToString} has no details")
			Return
		End If
		' Tax IDs without an accrual account are only reported; the grouping below drops them, so
		' their share of the tax goes to the other accounts.
		Dim dv As New DataView(dtTax, "Account IS NULL", "", DataViewRowState.CurrentRows)
		For i As Integer = 0 To dv.Count - 1
			Debug.WriteLine($"Could not find GL Account for tax ID {dv(i)!TaxID}")
		Next
		' Sums the tax rates per GL account. For example, rates 5 and 2 on account A and 3 on
		' account B give A=7 and B=3, so totalRate is 10. A SalesTax of 20.00 then splits into
		' 14.00 for A and 6.00 for B, and the larger share comes first.
		Dim TaxMap = From tax In dtTax
					 Group By Account = tax.Field(Of String)("Account") Into Group
					 Select Account, GroupRate = Group.Sum(Function(t) t.Field(Of Decimal)("TaxRate"))
		Dim HasAccount = From grp In TaxMap Where grp.Account IsNot Nothing
		Dim sortedTaxMap = From grp In HasAccount Order By grp.GroupRate Descending
		Dim totalRate = sortedTaxMap.Sum(Function(t) t.GroupRate)
		dv = New DataView(dtTax, "Account IS NOT NULL", "TaxRate DESC", DataViewRowState.CurrentRows)
		Dim hdr = dt.Rows(0)

		Dim inv As New Request.create_invoice()
		Dim customerID As String = hdr.Field(Of String)("CustomerID")
		With inv
			.customerid = customerID
			Dim invoiceDate As Date = hdr.Field(Of Date)("InvoiceDate")
			MakeIntacctDate(.datecreated, invoiceDate)
			.termname = hdr.Field(Of String)("TermsCode")
			.invoiceno = hdr.Field(Of String)("InvoiceNumber")
			.ponumber = hdr.Field(Of String)("PO")
			.description = hdr.Field(Of String)("Reference")
			' One slot for each detail row plus one per tax account group; ReDim takes the upper
			' bound, hence the -1.
			ReDim .invoiceitems(dtDetail.Rows.Count + sortedTaxMap.Count - 1)
			For i As Integer = 0 To dtDetail.Rows.Count - 1
				Dim dr = dtDetail.Rows(i)
				Dim info As New ACCTivateDimensions() With {
					.CustomerType = hdr.Field(Of String)("CustomerType"),
					.ProductClass = dr.Field(Of String)("ProductClassID"),
					.ProductType = dr.Field(Of String)("ProductType"),
					.User = m_Session.User.LogonID
					}
				.invoiceitems(i) = New Request.lineitem
				With .invoiceitems(i)
					.ItemElementName = Request.ItemChoiceType.glaccountno
					.Item = dr.Field(Of String)("GLAccountNo")
					If CustomersAreDimensions Then .customerid = customerID

					.amount = dr.Field(Of Decimal)("Amount").ToString("0.00")
					.memo = dr.Field(Of String)("ProductID")
					' Only lines with a product get an Intacct item ID. The canonical tbProduct ID
					' is sent as itemid, while the line's own ProductID becomes the memo.
					If Not IsDBNull(dr.Item("GUIDProduct")) Then
						Dim intacctItemID As String = dr.Field(Of String)("CanonicalProductID")
						' Checks the cache first so Intacct is queried only for items not seen
						' before; CheckAndCreateIntacctItem adds the ID to the cache.
						If Not m_IntacctItemCache.Contains(intacctItemID) Then CheckAndCreateIntacctItem(dr.Field(Of Guid)("GUIDProduct"), intacctItemID)
						.itemid = intacctItemID
					End If
				End With
				SetDimensions(.invoiceitems(i), DimView, info, Dimensions)
			Next
			' Tax lines are written after the detail lines, starting at the first index past them.
			Dim j As Integer = dtDetail.Rows.Count
			For Each taxrow In sortedTaxMap
				Dim info As New ACCTivateDimensions() With {
					.User = m_Session.User.LogonID
					}
				.invoiceitems(j) = New Request.lineitem
				With .invoiceitems(j)
					.ItemElementName = Request.ItemChoiceType.glaccountno
					.Item = taxrow.Account
					'Have to allocate the tax amount to the tax rates using the same percentage as the tax rates apply to the total amount of the invoice
					'When every rate is zero, the groups' rates are equal, so each group takes an equal share
					.amount = If(totalRate = 0, hdr.Field(Of Decimal)("SalesTax") / sortedTaxMap.Count, hdr.Field(Of Decimal)("SalesTax") * taxrow.GroupRate / totalRate).ToString("0.00")
					.memo = "Sales tax"
				End With
				SetDimensions(.invoiceitems(j), DimView, info, Dimensions)
				j += 1
			Next
		End With
		req.AppendInvoiceAddQuery(inv)

		result = req.Submit(False)
		If result.status <> "success" Then
			' Only the first error message is shown. Any failure other than the duplicate number
			' below leaves the entry unmarked and TxnID unchanged.
			LogSyncWarning($"Error creating invoice {inv.invoiceno}: {If(result.errormessage Is Nothing, String.Empty, IntacctException.GetIntacctErrorText(result.errormessage(0)))}")
			If result.errormessage IsNot Nothing AndAlso result.errormessage(0).error(0).errorno = "PL01000127" Then
				' Duplicate invoice number in Intacct
				MarkAsSynced(RecordNo, ACCTLog)
			End If
			Return
		Else
			MarkAsSynced(RecordNo, ACCTLog)

			' Update Intacct TxnID in tbInvoice
			cmd = New SqlCommand("UPDATE tbInvoice SET TxnID=@InvoiceKey WHERE GUIDInvoice=@GUIDInvoice", m_cn, Transaction)
			cmd.Parameters.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier).Value = ACCTKey
			' result.Item carries the key of the new Intacct invoice. Storing it in TxnID lets
			' later voids and ownership lookups find the invoice by that key.
			cmd.Parameters.Add("@InvoiceKey", SqlDbType.Int).Value = CInt(result.Item)
			cmd.ExecuteNonQuery()
		End If
	End Sub

	''' <summary>
	''' Asks Intacct whether the item ID exists; any returned data counts as a match and goes into
	''' the cache. Otherwise it creates a Non-Inventory item from the product's description, status
	''' and list price (0 when null). The ID is cached after the create request is submitted.
	''' </summary>
	Private Sub CheckAndCreateIntacctItem(GUIDProduct As Guid, ItemID As String)
		Dim req As IntacctRequest = GetIntacctRequest(False)

		' First check to see if the product is already in Intacct
		req.AppendItemQuery(ItemID)
		Dim result As Response.result = req.Submit(True)
		If result.data IsNot Nothing Then
			m_IntacctItemCache.Add(ItemID)
			Return
		End If

		' It's not. Create the item in Intacct
		Dim item As New Request.create_item()
		' First select the product record
		Dim cmd As New SqlCommand("SELECT COALESCE(ListPrice,0) AS ListPrice,Description,Status FROM Product WHERE GUIDProduct=@GUIDProduct", m_cn, Transaction)
		cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUIDProduct
		Dim da As New SqlDataAdapter(cmd)
		Dim dt As New DataTable
		Dim dr As DataRow
		da.Fill(dt)
		' This exception propagates out of CreateIntacctInvoice and stops the whole invoice push.
		If dt.Rows.Count = 0 Then Throw New ACCTivateException($"Product {GUIDProduct} not found in tbProduct")
		dr = dt.Rows(0)
		With item
			.itemid = ItemID
			' Left keeps the first 100 characters of the description as the item name.
			.name = Left(dr.Field(Of String)("Description"), 100)
			.status = If(dr.Field(Of Boolean)("Status"), "active", "inactive")
			.itemtype = "Non-Inventory"
			.base_price = dr.Field(Of Decimal)("ListPrice").ToString("0.00")
		End With
		req = GetIntacctRequest(True)
		req.AppendCreateItemQuery(item)
		result = req.Submit(True)
		m_IntacctItemCache.Add(ItemID)
	End Sub

	''' <summary>
	''' Deletes the Intacct invoice by key. The entry is marked synced when there is no key, when
	''' the delete succeeds, or when every returned error is one of the two tolerated codes. Any
	''' other error, or a failure with no message, throws and leaves the entry pending.
	''' </summary>
	Private Sub VoidIntacctInvoice(RecordNo As Integer, ACCTLog As Boolean, ACCTKey As Guid?, IntacctKey As String)
		Dim req As IntacctRequest = GetIntacctRequest(True)
		Dim result As Response.result

		If String.IsNullOrEmpty(IntacctKey) Then
			' Intacct key not entered into tbInvoice.TxnID, or tbInvoice doesn't exist. Nothing to delete in Intacct.
		Else
			' We have an Intacct invoice. Delete it.
			req.AppendInvoiceDeleteQuery(IntacctKey, Nothing)
			result = req.Submit(False)
			If result.status <> "success" Then
				If result.errormessage IsNot Nothing Then
					With result.errormessage(0)
						Dim errors As List(Of Response.error) = .error.Cast(Of Response.error).ToList
						For Each kvp As Response.error In errors
							If Not Common.IsIn(kvp.errorno, {"DL03000005", "BL03000057"}) Then
								'DL03000005=Invoice not found. BL03000057=The reference to the payment is not specified
								' If the error isn't one of these, throw an exception
								Throw New IntacctException("Could not delete invoice with key " & IntacctKey, result.errormessage(0))
							End If
						Next
					End With
				Else
					Throw New IntacctException("Could not delete invoice with key " & IntacctKey & ". Intacct did not return an error message.")
				End If
			End If
		End If
		MarkAsSynced(RecordNo, ACCTLog)
	End Sub

	''' <summary>
	''' Fetches one invoice from Intacct by key and copies it locally. When Intacct returns no data,
	''' nothing is copied, but the entry is still marked synced.
	''' </summary>
	Private Sub CopyOneIntacctInvoice(RecordNo As Integer, OwnedByACCT As Boolean, ACCTLog As Boolean, IntacctKey As String)
		Dim req As IntacctRequest = GetIntacctRequest(False)
		req.AppendInvoiceQuery(IntacctKey, Nothing)
		Dim result As Response.result = req.Submit(True)
		If result.data IsNot Nothing Then
			' Only the first returned item is used; the query is for a single key.
			Dim intacctInvoice As Response.invoice = CType(GetResultData(result).Items(0), Response.invoice)
			Dim cmdHeader As SqlCommand = Nothing
			Dim cmdCopyAddresses As SqlCommand = Nothing
			Dim cmdDetail As SqlCommand = Nothing
			GetInvoiceCopyCommands(cmdHeader, cmdCopyAddresses, cmdDetail)
			CopyOneIntacctInvoice(intacctInvoice, OwnedByACCT, cmdHeader, cmdCopyAddresses, cmdDetail)
		End If
		MarkAsSynced(RecordNo, ACCTLog)
	End Sub

	''' <summary>
	''' Inserts the header first, then the addresses, then one detail row per Intacct line item. All
	''' three are tied together by one new GUIDInvoice. The command objects are reused across calls,
	''' so every parameter is set again for each invoice.
	''' </summary>
	Private Sub CopyOneIntacctInvoice(intacctInvoice As Response.invoice, OwnedByACCT As Boolean, cmdHeader As SqlCommand, cmdCopyAddresses As SqlCommand, cmdDetail As SqlCommand)
		' First, add a record to tbInvoice and the related tbBillto and tbShiptoContact records
		' Prepare the query
		cmdHeader.Parameters("@GUIDInvoice").Value = Guid.NewGuid()
		cmdHeader.Parameters("@InvoiceKey").Value = CInt(intacctInvoice.key)
		cmdHeader.Parameters("@InvoiceNumber").Value = intacctInvoice.invoiceno
		cmdHeader.Parameters("@CustomerID").Value = intacctInvoice.customerid
		Dim GUIDCustomer As Guid
		' A customer ID that has no local match is stored with a NULL GUIDCustomer; the ID text
		' itself is still saved.
		If GetCustomerByID(intacctInvoice.customerid, GUIDCustomer) Then cmdHeader.Parameters("@GUIDCustomer").Value = GUIDCustomer Else cmdHeader.Parameters("@GUIDCustomer").Value = DBNull.Value
		cmdHeader.Parameters("@InvoiceDate").Value = ToDateParam(intacctInvoice.datecreated)
		cmdHeader.Parameters("@DatePosted").Value = ToDateParam(intacctInvoice.dateposted)
		cmdHeader.Parameters("@DueDate").Value = ToDateParam(intacctInvoice.datedue)
		Dim GUIDTerms As Guid? = Nothing
		Dim TermsDescription As String = Nothing
		GetACCTGUIDTerms(intacctInvoice.termname, GUIDTerms, TermsDescription)
		' GetACCTGUIDTerms maps the Intacct term name to a local terms GUID and description;
		' either may stay Nothing, which is written as NULL.
		cmdHeader.Parameters("@GUIDTerms").Value = If(GUIDTerms.HasValue, CObj(GUIDTerms.GetValueOrDefault), DBNull.Value)
		cmdHeader.Parameters("@TermsCode").Value = If(intacctInvoice.termname, DBNull.Value)
		cmdHeader.Parameters("@TermsDescription").Value = If(TermsDescription, DBNull.Value)
		cmdHeader.Parameters("@PO").Value = If(intacctInvoice.ponumber, "")

		cmdHeader.Parameters("@Amount").Value = CDec(intacctInvoice.totalamount)
		cmdHeader.Parameters("@AmtPaid").Value = CDec(intacctInvoice.totalpaid)

		' With OwnedByACCT True, as CopyAllIntacctInvoices passes, the invoice is saved with
		' FromOther False and counts as locally owned afterward.
		cmdHeader.Parameters("@FromOther").Value = Not OwnedByACCT
		' If the header command affects no row, the invoice is treated as already present, and its
		' addresses and lines are skipped.
		If cmdHeader.ExecuteNonQuery <= 0 Then
			LogSyncWarning($"CopyOneIntacctInvoice: Invoice with TxnID {intacctInvoice.key} was not copied to Acctivate because it already exists in Acctivate.")
			Return
		End If

		cmdCopyAddresses.Parameters("@GUIDInvoice").Value = cmdHeader.Parameters("@GUIDInvoice").Value
		cmdCopyAddresses.ExecuteNonQuery()
		' Add the details from the Intacct invoice
		For i As Integer = 0 To intacctInvoice.invoiceitems.Length - 1
			With intacctInvoice.invoiceitems(i)
				Dim _
					GUIDProduct As Guid,
					_ProductID As String = "",
					Description As String = "",
					Unit As String = "",
					GUIDTaxCode As Guid?
				cmdDetail.Parameters("@GUIDInvoice").Value = cmdHeader.Parameters("@GUIDInvoice").Value
				cmdDetail.Parameters("@LineNumber").Value = i + 1
				' Intacct lines carry only an amount, so each is stored as quantity 1 with price
				' equal to amount.
				cmdDetail.Parameters("@Quantity").Value = 1
				cmdDetail.Parameters("@Price").Value = .amount
				cmdDetail.Parameters("@Amount").Value = .amount
				cmdDetail.Parameters("@LineTaxAmount").Value = 0
				cmdDetail.Parameters("@LineType").Value = "N" 'All invoices from Intacct must be non-tax; tax will be figured using configured ACCTivate tax rates
				cmdDetail.Parameters("@GUIDProduct").Value = DBNull.Value
				' Integer.Parse throws on a non-numeric item key. An empty key, or no matching
				' product, falls to the GL account branch, which stores the account number as
				' ProductID.
				If .itemkey <> "" AndAlso GetProductByItemKey(Integer.Parse(.itemkey), GUIDProduct, _ProductID, Description, Unit, GUIDTaxCode) Then
					'it's a product
					cmdDetail.Parameters("@ProductID").Value = _ProductID
					cmdDetail.Parameters("@Description").Value = Description
					cmdDetail.Parameters("@Unit").Value = Unit
					cmdDetail.Parameters("@GUIDTaxCode").Value = If(GUIDTaxCode.HasValue, CObj(GUIDTaxCode.GetValueOrDefault), DBNull.Value)
				Else
					cmdDetail.Parameters("@ProductID").Value = .glaccountno
					cmdDetail.Parameters("@Description").Value = ""
					cmdDetail.Parameters("@Unit").Value = ""
					cmdDetail.Parameters("@GUIDTaxCode").Value = DBNull.Value
				End If
				cmdDetail.ExecuteNonQuery()
			End With
		Next
	End Sub
#End Region

	''' <summary>
	''' Lists every Intacct invoice and, only if the list returned data, deletes all local invoices
	''' and details before copying each one in. It ends by recording the invoice sync time.
	''' </summary>
	Public Sub CopyAllIntacctInvoices()
		Dim req As IntacctRequest = GetIntacctRequest(False)
		req.AppendInvoiceListQuery(Nothing)
		Dim result As Response.result = req.Submit(True)
		If result.data Is Nothing Then Return
		Dim invoicelist As List(Of Response.invoice) = GetResultData(result).Items.Cast(Of Response.invoice).ToList
		' Two DELETE statements sent as one batch, clearing both tables.
		Dim cmd As New SqlCommand("DELETE FROM tbInvoice DELETE FROM tbInvoiceDetail", m_cn, Transaction)
		cmd.ExecuteNonQuery()

		' Create the commands for copying the invoices
		Dim CmdInvoice As SqlCommand = Nothing
		Dim CmdCopyAddresses As SqlCommand = Nothing
		Dim CmdInvoiceDetail As SqlCommand = Nothing
		GetInvoiceCopyCommands(CmdInvoice, CmdCopyAddresses, CmdInvoiceDetail)
		' Prepared once because the same three commands are run for every invoice in the list.
		CmdInvoice.Prepare()
		CmdCopyAddresses.Prepare()
		CmdInvoiceDetail.Prepare()

		For Each inv As Response.invoice In invoicelist
			CopyOneIntacctInvoice(inv, True, CmdInvoice, CmdCopyAddresses, CmdInvoiceDetail)
		Next

		UpdateSyncTime("Invoice")
	End Sub

End Class
End Namespace
