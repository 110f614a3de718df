' Copies Intacct product items and customer payments into the ACCTivate SQL tables and provides
' lookup and command-building helpers for invoice copying. Every helper query runs on m_cn inside
' Transaction, and per-instance caches (terms, product types, units, customer and invoice GUIDs)
' avoid repeated lookups. CopyItems replaces all products and rebuilds product types and units
' through GetACCTProductType and GetACCTUOM. SyncPayments_Full fetches payments through
' GetPaymentListDT, which also stores m_objPaymentList. The sync then calls InsertPaymentAux,
' which reads that list, so the fetch must happen first.
Option Strict On

Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.IntacctXML
Imports ACCTivateApp.ACCTivate.IntacctXML.Response

Namespace ACCTivateApp.ACCTivate
Partial Public Class Intacct
	Implements IIntacct

#Region "Invoice Items"

	''' <summary>
	''' Builds three parameterised commands bound to m_cn and Transaction and hands them back
	''' through ByRef; no parameter values are set, so the caller fills and executes them per
	''' invoice, header first.
	''' </summary>
	Private Sub GetInvoiceCopyCommands(ByRef cmdHeader As SqlClient.SqlCommand, ByRef cmdCopyAddresses As SqlClient.SqlCommand, ByRef cmdDetail As SqlClient.SqlCommand)
		' The IF NOT EXISTS guard on TxnID makes re-copying an invoice a no-op; SubTotal and
		' TotalAmount both take @Amount, while SalesTax and DiscountAmount are fixed at 0 and Type
		' at 'O'.
		cmdHeader = New SqlClient.SqlCommand("IF NOT EXISTS(SELECT * FROM tbInvoice WHERE TxnID=@InvoiceKey) " & _
			"INSERT INTO tbInvoice (GUIDInvoice,TxnID,InvoiceNumber,Type,GUIDCustomer,CustomerID,InvoiceDate,DatePosted,DueDate,GUIDTerms,TermsCode,TermsDescription,PO,SubTotal,SalesTax,TotalAmount,DiscountAmount,AmtPaid,FromOther) " & _
			"VALUES(@GUIDInvoice,@InvoiceKey,@InvoiceNumber,'O',@GUIDCustomer,@CustomerID,@InvoiceDate,@DatePosted,@DueDate,@GUIDTerms,@TermsCode,@TermsDescription,@PO,@Amount,0,@Amount,0,@AmtPaid,@FromOther)", m_cn, Transaction)
		With cmdHeader.Parameters
			.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier)
			.Add("@InvoiceKey", SqlDbType.Int)
			.Add("@InvoiceNumber", SqlDbType.VarChar, 20)
			.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier)
			.Add("@CustomerID", SqlDbType.VarChar, 41)
			.Add("@InvoiceDate", SqlDbType.DateTime)
			.Add("@DatePosted", SqlDbType.DateTime)
			.Add("@DueDate", SqlDbType.DateTime)
			.Add("@GUIDTerms", SqlDbType.UniqueIdentifier)
			.Add("@TermsCode", SqlDbType.VarChar, 31)
			.Add("@TermsDescription", SqlDbType.VarChar, 31)
			.Add("@PO", SqlDbType.VarChar, 25)
			.Add("@Amount", SqlDbType.Money)
			.Add("@AmtPaid", SqlDbType.Money)
			.Add("@FromOther", SqlDbType.Bit)
		End With

		' Must run after the header insert because it updates by GUIDInvoice; bill-to comes from
		' the customer, ship-to from the customer's default ship address, and the LEFT JOIN leaves
		' ship-to columns NULL rather than skipping the invoice when no default exists.
		cmdCopyAddresses = New SqlClient.SqlCommand("UPDATE i SET " & _
			"BillToName=LEFT(c.CompanyName,41),BillToAddress1=c.Address,BillToAddress2=c.Address2,BillToAddress3=c.Address3,BillToAddress4=c.Address4, " & _
			"BillToCity=c.City,BillToState=c.State,BillToZip=c.Zip,BillToCountry=c.Country, " & _
			"GUIDLocation=cs.GUIDLocation,ShipToAttn=cs.Attn,ShipToAddress1=cs.Address1,ShipToAddress2=cs.Address2,ShipToAddress3=cs.Address3,ShipToAddress4=cs.Address4, " & _
			"ShipToCity=cs.City,ShipToState=cs.State,ShipToZip=cs.Zip,ShipToCountry=cs.Country " & _
			"FROM tbInvoice AS i INNER JOIN tbCustomer AS c ON c.GUIDCustomer=i.GUIDCustomer LEFT JOIN tbCustomerShip AS cs ON cs.GUIDCustomer=c.GUIDCustomer AND cs.[Default]=1 " & _
			"WHERE i.GUIDInvoice=@GUIDInvoice", m_cn, Transaction)
		With cmdCopyAddresses.Parameters
			.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier)
		End With

		' One @Quantity fills ordered, invoiced and shipped with backordered 0, and
		' Unit/Price/Amount also fill their Display columns, so a line such as 3 at 2.50 stores 3,
		' 3, 3, 0 and 7.50 in both amount columns.
		cmdDetail = New SqlClient.SqlCommand("INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail,GUIDInvoice,LineType,LineNumber,GUIDProduct,ProductID,Description,QtyOrdered,QtyInvoiced,QtyShipped,QtyBackordered,Unit,DisplayUnit,GUIDTaxCode,Price,DisplayPrice,Amount,DisplayAmount,LineTaxAmount) " & _
 		   "VALUES(NEWID(),@GUIDInvoice,@LineType,@LineNumber,@GUIDProduct,@ProductID,@Description,@Quantity,@Quantity,@Quantity,0,@Unit,@Unit,@GUIDTaxCode,@Price,@Price,@Amount,@Amount,@LineTaxAmount)", m_cn, Transaction)
		With cmdDetail.Parameters
			.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier)
			.Add("@LineType", SqlDbType.Char, 1)
			.Add("@LineNumber", SqlDbType.Int)
			.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
			.Add("@ProductID", SqlDbType.VarChar, 159)
			.Add("@Description", SqlDbType.VarChar, 4095)
			' Precision and scale must be set explicitly for Decimal parameters; 19,7 keeps
			' fractional quantities and prices such as 0.3333333.
			With .Add("@Quantity", SqlDbType.Decimal)
				.Precision = 19
				.Scale = 7
			End With
			.Add("@Unit", SqlDbType.VarChar, 5)
			With .Add("@Price", SqlDbType.Decimal)
				.Precision = 19
				.Scale = 7
			End With
			.Add("@GUIDTaxCode", SqlDbType.UniqueIdentifier)
			.Add("@Amount", SqlDbType.Money)
			.Add("@LineTaxAmount", SqlDbType.Money)
		End With
	End Sub

	''' <summary>
	''' Terms cache loaded on the first GetACCTGUIDTerms call and kept for the instance's lifetime,
	''' so terms added to tbTermsCode later are not seen.
	''' </summary>
	Private m_dtTerms As DataTable
	Private m_dvTerms As DataView
	Private Sub GetACCTGUIDTerms(ByVal TermsName As String, ByRef GUIDTerms As Guid?, ByRef TermsDescription As String)
		Dim idx As Integer
		If m_dtTerms Is Nothing Then
			Dim cmd = New SqlClient.SqlCommand("SELECT * FROM tbTermsCode", m_cn, Transaction)
			Dim da = New SqlClient.SqlDataAdapter(cmd)
			m_dtTerms = New DataTable()
			da.Fill(m_dtTerms)
			' Sorting on TermsCode is required because DataView.Find searches the sort key.
			m_dvTerms = New DataView(m_dtTerms, "", "TermsCode", DataViewRowState.CurrentRows)
		End If
		' Find returns -1 when no TermsCode matches, in which case both outputs are set to
		' Nothing.
		idx = m_dvTerms.Find(TermsName)
		If Not idx < 0 Then
			GUIDTerms = CType(m_dvTerms(idx)("GUIDTerms"), Guid)
			TermsDescription = CStr(m_dvTerms(idx)("Description"))
		Else
			GUIDTerms = Nothing
			TermsDescription = Nothing
		End If
	End Sub

	''' <summary>
	''' Returns False when no customer has that CustID, leaving GUIDCustomer untouched; only the
	''' first matching row is read.
	''' </summary>
	Private Function GetCustomerByID(ByVal CustomerID As String, ByRef GUIDCustomer As Guid) As Boolean
		Dim cmd = New SqlClient.SqlCommand("SELECT GUIDCustomer FROM tbCustomer WHERE CustID=@CustID", m_cn, Transaction)
		cmd.Parameters.Add("@CustID", SqlDbType.VarChar, 41).Value = CustomerID
		Using dr = cmd.ExecuteReader
			If Not dr.Read Then Return False
			GUIDCustomer = dr.GetGuid(0)
		End Using
		Return True
	End Function

	Private Function GetProductByItemKey(ByVal ItemKey As Integer, ByRef GUIDProduct As Guid, ByRef ProductID As String, ByRef Description As String, ByRef SalesUnit As String, ByRef SalesGUIDTaxCode As Guid?) As Boolean
		' COALESCE turns NULL text columns into empty strings so the GetString calls below never
		' meet DBNull; the tax code stays nullable and is handled separately.
		Dim cmd = New SqlClient.SqlCommand("SELECT GUIDProduct,COALESCE(ProductID,'') AS ProductID,COALESCE(Description,'') AS Description,COALESCE(SalesUnit,'') AS SalesUnit,SalesGUIDTaxCode FROM tbProduct WHERE ItemKey=@ItemKey", m_cn, Transaction)
		cmd.Parameters.Add("@ItemKey", SqlDbType.Int).Value = ItemKey
		Using dr = cmd.ExecuteReader
			If Not dr.Read Then Return False
			GUIDProduct = dr.GetGuid(0)
			ProductID = dr.GetString(1)
			Description = dr.GetString(2)
			SalesUnit = dr.GetString(3)
			' The CType to Guid? gives If() a nullable result type, so a NULL column yields a
			' Guid? with no value instead of a default Guid.
			SalesGUIDTaxCode = If(dr.IsDBNull(4), Nothing, CType(dr.GetGuid(4), Guid?))
		End Using
		Return True
	End Function

#End Region

#Region "Product Items"

	''' <summary>
	''' Replaces the whole product list: if Intacct returns no data nothing is deleted, otherwise
	''' every product and product type is removed and re-inserted with fresh GUIDs.
	''' </summary>
	Public Sub CopyItems()
		Dim objIntacctRequest = GetIntacctRequest(False)
		objIntacctRequest.AppendItemListQuery()
		Dim objResult = objIntacctRequest.Submit(True)
		If objResult.data Is Nothing Then
			Exit Sub
		End If
		Dim Items = GetResultData(objResult).Items.Cast(Of icitem).ToList

		' Remove the old items
		Dim cmd = New SqlClient.SqlCommand("DELETE FROM tbProduct DELETE FROM tbProductType", m_cn, Transaction)
		cmd.ExecuteNonQuery()
		' Clearing the type cache after emptying tbProductType forces GetACCTProductType to insert
		' the types again.
		m_ProductTypeDict = Nothing

		' Get the new defaults
		Dim objProductClass As Guid
		' TOP 1 without ORDER BY picks an arbitrary existing class, and that one class is assigned
		' to every imported product.
		cmd = New SqlClient.SqlCommand("SELECT TOP 1 GUIDProductClass FROM tbProductClass", m_cn, Transaction)
		Dim o As Object = cmd.ExecuteScalar
		If o Is Nothing Then
			objProductClass = Nothing
		Else
			objProductClass = CType(o, Guid)
		End If

		cmd = New SqlClient.SqlCommand("INSERT INTO tbProduct " & _
		  "(GUIDProduct,ItemKey,ProductID,Description,AltDescription,GUIDProductClass,CostMethod,AssemblyType,InventoryControlType," & _
		  "MaintainInventoryType,Unit,SalesUnit,PurchaseUnit,PackageUnit,UPC,ProductType,SalesGUIDTaxCode,PurchaseGUIDTaxCode,Note,UpdatedDate,Status) " & _
		  "VALUES(@GUIDProduct,@ItemKey,@ProductID,@Description,@AltDescription,@GUIDProductClass,@CostMethod,@AssemblyType,@InventoryControlType," & _
		  "@MaintainInventoryType,@Unit,@SalesUnit,@PurchaseUnit,@PackageUnit,@UPC,@ProductType,@GUIDTaxCode,@GUIDTaxCode,@Note,@UpdatedDate,@Status)", m_cn, Transaction)
		With cmd.Parameters
			.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
			.Add("@ItemKey", SqlDbType.Int)
			.Add("@ProductID", SqlDbType.VarChar, 30)
			.Add("@Description", SqlDbType.VarChar, 4095)
			.Add("@AltDescription", SqlDbType.VarChar, 4095)
			.Add("@GUIDProductClass", SqlDbType.UniqueIdentifier)
			.Add("@CostMethod", SqlDbType.Char, 1)
			.Add("@AssemblyType", SqlDbType.Char, 1)
			.Add("@InventoryControlType", SqlDbType.Char, 1)
			.Add("@MaintainInventoryType", SqlDbType.Int)
			.Add("@Unit", SqlDbType.VarChar, 5)
			.Add("@SalesUnit", SqlDbType.VarChar, 5)
			.Add("@PurchaseUnit", SqlDbType.VarChar, 5)
			.Add("@PackageUnit", SqlDbType.VarChar, 5)
			.Add("@UPC", SqlDbType.VarChar, 50)
			.Add("@ProductType", SqlDbType.VarChar, 8)
			.Add("@GUIDTaxCode", SqlDbType.UniqueIdentifier)
			.Add("@Note", SqlDbType.Text, 65536)
			.Add("@UpdatedDate", SqlDbType.DateTime)
			.Add("@Status", SqlDbType.Bit)
		End With
		' The insert is prepared once and reused for every item, only its parameter values
		' changing per loop.
		cmd.Prepare()

		' One generator per run supplies codes for product lines first met during this run.
		Dim sg = New SequenceGenerator()
		For Each objItem In Items
			cmd.Parameters("@GUIDProduct").Value = Guid.NewGuid()
			' Integer.Parse throws on a non-numeric recordno, which stops the loop part-way.
			cmd.Parameters("@ItemKey").Value = Integer.Parse(objItem.recordno)
			cmd.Parameters("@ProductID").Value = objItem.itemid
			cmd.Parameters("@Description").Value = objItem.itemname
			cmd.Parameters("@AltDescription").Value = objItem.extdescription

			cmd.Parameters("@GUIDProductClass").Value = objProductClass
			' Unrecognised cost methods map to an empty code.
			cmd.Parameters("@CostMethod").Value = IntacctCostMethodToACCTivate(objItem.costmethod)
			cmd.Parameters("@AssemblyType").Value = " "
			cmd.Parameters("@InventoryControlType").Value = "S"
			cmd.Parameters("@MaintainInventoryType").Value = IntacctItemTypeToACCTivate(objItem.itemtype)
			cmd.Parameters("@UPC").Value = objItem.upc

			With cmd.Parameters("@ProductType")
				Dim ProductTypeValue As Object = GetACCTProductType(objItem.productlineid, sg)
				' A parameter whose Value is Nothing is not sent, so a blank product line is
				' stored as DBNull to get NULL.
				If ProductTypeValue Is Nothing Then ProductTypeValue = DBNull.Value
				.Value = ProductTypeValue
			End With

			cmd.Parameters("@Unit").Value = GetACCTUOM(objItem.standardunit)
			cmd.Parameters("@SalesUnit").Value = GetACCTUOM(objItem.salesunit)
			cmd.Parameters("@PurchaseUnit").Value = GetACCTUOM(objItem.purchasingunit)
			' The package unit mirrors the purchase unit.
			cmd.Parameters("@PackageUnit").Value = cmd.Parameters("@PurchaseUnit").Value
			' @GUIDTaxCode fills both the sales and purchase tax code columns, so every imported
			' product gets the default non-taxable code for both.
			cmd.Parameters("@GUIDTaxCode").Value = m_DefaultNonTaxableTaxCode

			cmd.Parameters("@Note").Value = objItem.note
			cmd.Parameters("@UpdatedDate").Value = ToDate(objItem.whenmodified)
			' Only an exact "active" status gives an active product; any other text, including
			' different casing, stores false.
			cmd.Parameters("@Status").Value = (objItem.status = "active")
			cmd.ExecuteNonQuery()

		Next

	End Sub

	''' <summary>
	''' Maps Intacct cost-method names to one-letter codes; anything else gives "".
	''' </summary>
	Private Function IntacctCostMethodToACCTivate(ByVal IntacctCM As String) As String
		Select Case IntacctCM
			Case "Standard"
				Return "S"
			Case "Average"
				Return "A"
			Case "FIFO"
				Return "F"
			Case "LIFO"
				Return "L"
			Case Else
				Return ""
		End Select
	End Function


	''' <summary>
	''' Only "Inventory" items are marked as maintained inventory (1); every other item type gives
	''' 0.
	''' </summary>
	Private Function IntacctItemTypeToACCTivate(ByVal IntacctIT As String) As Integer
		Select Case IntacctIT
			Case "Inventory"
				Return 1
		End Select
		Return 0
	End Function

	''' <summary>
	''' Gives each distinct product line a generated code, inserting its tbProductType row on first
	''' sight; for example lines "A", "B", "A" insert two types and the third item reuses A's code,
	''' while "A" and "a" are distinct keys.
	''' </summary>
	Private Function GetACCTProductType(ByVal IntacctProductLineID As String, ByVal seqGen As SequenceGenerator) As String
		If m_ProductTypeDict Is Nothing Then m_ProductTypeDict = New Dictionary(Of String, String)
		' In VB, Nothing = "" is True, so a missing product line also returns Nothing and inserts
		' no type.
		If IntacctProductLineID = "" Then Return Nothing
		If Not m_ProductTypeDict.ContainsKey(IntacctProductLineID) Then
			Dim ACCTID = seqGen.GetNext()
			m_ProductTypeDict.Add(IntacctProductLineID, ACCTID)

			Dim cmd = New SqlClient.SqlCommand("INSERT INTO tbProductType (ProductType,Description,Active) VALUES(@ProductType,@Description,1)", m_cn, Transaction)
			With cmd.Parameters
				.AddWithValue("@ProductType", ACCTID)
				.AddWithValue("@Description", IntacctProductLineID)
			End With
			cmd.ExecuteNonQuery()
		End If
		Return m_ProductTypeDict(IntacctProductLineID)
	End Function

	''' <summary>
	''' Registers each unit once per instance as its own base unit with factor 1; the set ignores
	''' case, so "EA" then "ea" inserts only the first, but each call returns the text it was given.
	''' </summary>
	Private Function GetACCTUOM(ByVal UOM As String) As String
		If m_SeenUOMs Is Nothing Then m_SeenUOMs = New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase)
		' Blank or missing units return "" and insert no row.
		If UOM = "" Then Return ""
		If Not m_SeenUOMs.Contains(UOM) Then
			m_SeenUOMs.Add(UOM)

			Dim cmd = New SqlClient.SqlCommand("INSERT INTO tbProductUnit (BaseUnit,Unit,Factor,FactorBasis,Active,Discrete) VALUES(@Unit,@Unit,1,'S',1,1)", m_cn, Transaction)
			With cmd.Parameters
				.Add("@Unit", SqlDbType.VarChar, 5).Value = UOM
			End With
			cmd.ExecuteNonQuery()
		End If
		Return UOM
	End Function


#End Region

#Region "Payments Items"

	''' <summary>
	''' Runs one two-way payment sync and records the sync time only when everything succeeds; any
	''' exception is kept in m_LastException and rethrown.
	''' </summary>
	Public Function SyncPayments_Full() As Boolean
		m_LastException = Nothing
		Try
			Using su = New IntacctSyncProgressUpdater(m_Session.User, "CustomerPayment")
				su.Start(-1)
				Dim CutoffDate = su.CutoffDate

				' Must precede the Sync call because it fills m_objPaymentList, which
				' InsertPaymentAux reads.
				Dim dt = GetPaymentListDT(CutoffDate)

				' Get the ACCT data
				Dim dtACCT = New DataTable()
				Using sdt = New SyncDT(m_Session)
					' The query runs on the SyncDT connection rather than m_cn because the
					' #ACCTIDs and #OtherIDs temp tables exist only in that connection's session.
					Dim cn = sdt.Connection
					If ValidSqlDate(CutoffDate) Then
						sdt.CreateACCTIDTable("tbCustomerPayment", "GUIDCustomerPayment", "TxnID", "", "TimeModified", CutoffDate, 8)
						sdt.CreateOtherIDTable(dt, Nothing, "TxnID")
					End If

					Dim cmdGet = New SqlClient.SqlCommand("SELECT GUIDCustomerPayment,GUIDCustomer,TxnID,TotalAmount,TxnDate,RefNumber,TimeModified FROM tbCustomerPayment", cn)
					' With a valid cutoff only changed or Intacct-referenced payments are loaded;
					' otherwise the whole table is loaded.
					If ValidSqlDate(CutoffDate) Then cmdGet.CommandText &= " WHERE GUIDCustomerPayment IN (SELECT GUID FROM #ACCTIDs WHERE GUID IS NOT NULL) OR TxnID IN (SELECT OtherID FROM #OtherIDs)"
					Dim da = New SqlClient.SqlDataAdapter(cmdGet)

					' The builder generates the insert, update and delete commands used by
					' da.Update, and FillSchema supplies the key information those commands need.
					Dim cb = New SqlClient.SqlCommandBuilder(da)
					da.FillSchema(dtACCT, SchemaType.Source)
					da.Fill(dtACCT)

					' Sync 
					sdt.Sync(Of Integer)(dtACCT, dt, "CustomerPayment", "tbCustomerPayment", "GUIDCustomerPayment", "TxnID", "", "TimeModified", SyncDT.SyncDirection.Both, True, "", SyncDT.SyncOptions.None, AddressOf InsertPaymentAux, Nothing)

					' Writes back the changes Sync made to dtACCT, so it must follow Sync.
					da.Update(dtACCT)

					SubmitIntacctPayments(dt)
				End Using
			End Using
			Me.UpdateSyncTime("CustomerPayment")
			Return True
		Catch ex As Exception
			m_LastException = ex
			Throw
		End Try
	End Function

	''' <summary>
	''' Sync callback that links a newly inserted payment to its invoices by finding the Intacct
	''' payment whose key matches the row's TxnID and inserting one "P" link row per applied item.
	''' </summary>
	Private Sub InsertPaymentAux(ByVal rowACCT As DataRowView, ByVal rowOther As DataRowView)
		Dim TxnID = CInt(rowOther("TxnID"))
		For Each objPayment In m_objPaymentList
			If CInt(objPayment.key) = TxnID Then
				Dim cmd = New SqlClient.SqlCommand("INSERT INTO tbCustomerPaymentInvoice " & _
					"(GUIDCustomerPaymentInvoice,GUIDCustomerPayment,GUIDInvoice,PaymentAmount,LinkType) " & _
					"VALUES(NEWID(),@GUIDCustomerPayment,@GUIDInvoice,@PaymentAmount,@LinkType)", m_cn, Transaction)
				With cmd.Parameters
					.Add("@GUIDCustomerPayment", SqlDbType.UniqueIdentifier).Value = rowACCT("GUIDCustomerPayment")
					.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier)
					.Add("@PaymentAmount", SqlDbType.Money)
					.Add("@LinkType", SqlDbType.VarChar, 1)
				End With
				If objPayment.arpaymentitems IsNot Nothing Then
					For Each objAppliedItem In objPayment.arpaymentitems
						cmd.Parameters("@GUIDInvoice").Value = GetGUIDInvoice(CInt(objAppliedItem.invoicekey))
						cmd.Parameters("@PaymentAmount").Value = CDec(objAppliedItem.amount)
						cmd.Parameters("@LinkType").Value = "P"
						' A Guid? with no value boxes to Nothing, so this detects invoices not
						' present in tbInvoice; those items are skipped with a debug message
						' instead of inserted.
						If cmd.Parameters("@GUIDInvoice").Value Is Nothing Then
							Debug.WriteLine(String.Format("Could not find invoice {0}", objAppliedItem.invoicekey))
						Else
							cmd.ExecuteNonQuery()
						End If
					Next
				End If
				' Only the first payment with the matching key is processed.
				Exit For
			End If
		Next
	End Sub

	Private Sub SubmitIntacctPayments(ByVal dtIntacct As DataTable)
	End Sub

	''' <summary>
	''' Returns an empty list rather than Nothing when Intacct returns no data, so callers can
	''' iterate the result directly.
	''' </summary>
	Public Function GetPaymentList(ByVal CutoffDate As Date) As List(Of arpayment)
		Dim objIntacctRequest = GetIntacctRequest(False)
		objIntacctRequest.AppendPaymentListQuery(CutoffDate)
		Dim objResult = objIntacctRequest.Submit(True)
		If objResult.data Is Nothing Then
			Return New List(Of arpayment)
		End If
		Return GetResultData(objResult).Items.Cast(Of arpayment).ToList
	End Function

	''' <summary>
	''' Builds a table with the same column names as tbCustomerPayment so SyncDT can match it
	''' against the ACCTivate rows; _Status and _GUIDCustomerPayment are added but left unset here.
	''' </summary>
	Public Function GetPaymentListDT(ByVal CutoffDate As Date) As DataTable
		m_objPaymentList = GetPaymentList(CutoffDate)

		Dim dt = New DataTable()
		With dt.Columns
			.Add("GUIDCustomer", GetType(Guid))
			.Add("TxnID", GetType(Integer))
			.Add("TotalAmount", GetType(Decimal))
			.Add("TxnDate", GetType(Date))
			.Add("RefNumber", GetType(String)).MaxLength = 100
			.Add("TimeModified", GetType(Date))
			.Add("_Status", GetType(Integer))

			.Add("_GUIDCustomerPayment", GetType(Guid))
		End With

		For Each objPayment In m_objPaymentList
			Dim dr = dt.NewRow()
			With objPayment
				' Boxing a Guid? with no value gives Nothing, so If() falls back to DBNull for
				' customers not found in tbCustomer.
				dr("GUIDCustomer") = If(CType(GetGUIDCustomer(.customerid), Object), DBNull.Value)
				dr("TxnID") = .key
				dr("TotalAmount") = CDec(.paymentamount)
				dr("TxnDate") = ToDate(.datereceived)
				dr("RefNumber") = .refid
				dr("TimeModified") = ToDate(.whenmodified)
			End With
			dt.Rows.Add(dr)
		Next

		Return dt
	End Function

	Private m_dictCustomerGuidsFromIDs As Dictionary(Of String, Guid)
	''' <summary>
	''' Caches only successful lookups, so an unknown CustID queries the database again on each
	''' call; keys are compared case-sensitively.
	''' </summary>
	Private Function GetGUIDCustomer(ByVal CustID As String) As Guid?
		If m_dictCustomerGuidsFromIDs Is Nothing _
		Then m_dictCustomerGuidsFromIDs = New Dictionary(Of String, Guid)
		If m_dictCustomerGuidsFromIDs.ContainsKey(CustID) Then
			Return m_dictCustomerGuidsFromIDs(CustID)
		Else
			Dim cmd = New SqlClient.SqlCommand("SELECT GUIDCustomer FROM tbCustomer WHERE CustID=@CustID", m_cn, Transaction)
			cmd.Parameters.Add("@CustID", SqlDbType.VarChar, 100).Value = CustID
			Using dr = cmd.ExecuteReader
				If dr.Read Then
					Dim NewGUID = dr.GetGuid(0)
					m_dictCustomerGuidsFromIDs.Add(CustID, NewGUID)
					Return NewGUID
				End If
			End Using
			Return Nothing
		End If
	End Function

	Private m_GuidInvoicesFromOtherKeys As Dictionary(Of Integer, Guid)
	''' <summary>
	''' Same caching as GetGUIDCustomer, keyed by the Intacct invoice key stored in tbInvoice.TxnID;
	''' misses return Nothing and are not cached.
	''' </summary>
	Private Function GetGUIDInvoice(ByVal InvoiceKey As Integer) As Guid?
		If m_GuidInvoicesFromOtherKeys Is Nothing _
		Then m_GuidInvoicesFromOtherKeys = New Dictionary(Of Integer, Guid)
		If m_GuidInvoicesFromOtherKeys.ContainsKey(InvoiceKey) Then
			Return m_GuidInvoicesFromOtherKeys(InvoiceKey)
		Else
			Dim cmd = New SqlClient.SqlCommand("SELECT GUIDInvoice FROM tbInvoice WHERE TxnID=@InvoiceKey", m_cn, Transaction)
			cmd.Parameters.Add("@InvoiceKey", SqlDbType.Int).Value = InvoiceKey
			Using dr = cmd.ExecuteReader
				If dr.Read Then
					Dim NewGUID = dr.GetGuid(0)
					m_GuidInvoicesFromOtherKeys.Add(InvoiceKey, NewGUID)
					Return NewGUID
				End If
			End Using
			Return Nothing
		End If
	End Function

#End Region

End Class
End Namespace
