' Imports tab-delimited customer purchase orders (850 transactions) from a trading partner's
' mailbox folder and turns them into sales orders. ProcessMailBox scans the folder and passes each
' file whose opening text matches the 850 signature and the mailbox's partner ID to ProcessFile.
' ProcessFile reads the file line by line. An "H" row starts a new order through FillOrderHeader,
' and each "I" row adds a line through SalesOrderDetailFromEDIPurchaseOrderLine. The previous
' order is handed to WriteOrder when the next valid header arrives or when the file ends. State
' shared across these calls includes m_Totals counters, the UOM flags read once per file, and
' m_ShipToGUIDWarehouse, which is set by each header and read by that order's lines. When an error
' stops a file after some orders were written, WriteFailedTransactionFile saves the unprocessed
' lines to a "_skipped_" file.
Namespace ACCTivateApp.ACCTivate.EDI

	''' <summary>
	''' Contains the enumerated columns for a Customer PO (CustomerPO) tab-delimited EDI document. <para>
	''' </para>
	''' </summary>
	Partial Public Class CustOrders_TabDelimited : Inherits CustOrders

		''' <summary>
		''' Read from the transaction option "IgnoreUOM" at the start of each ProcessFile. When
		''' True, the detail UOM column is ignored entirely, including for the price unit.
		''' </summary>
		Private m_bIgnoreUOM As Boolean
		''' <summary>
		''' Read from the "SetPriceUnit" option for each file. It is only consulted when a UOM is
		''' applied, and then it also makes the UOM the line's price unit.
		''' </summary>
		Private m_bSetPriceUnit As Boolean

		Public Sub New(User As User, EDIShared As EDIShared)
			MyBase.New(User, EDIShared)
		End Sub

		''' <summary>
		''' Each value is the zero-based index of a column in a tab-split header row.
		''' MIN_NUM_COLUMNS is assigned 5, so it shares that value with InvoiceNumber, and ARAccount
		''' continues at 6. It is compared with the array's upper bound, so a header needs at least
		''' 6 columns (indexes 0 to 5). NumberOfColumns (56) is used to pad short rows.
		''' </summary>
		Private Enum Hdr As Integer
			'Header
			RowType ' 0
			TransactionType ' 1
			AccountingID ' 2
			CustomerPO ' 3
			PODate ' 4
			InvoiceNumber ' 5
			MIN_NUM_COLUMNS = 5
			ARAccount ' 6

			ShipToName ' 7
			ShipToAddress1 ' 8
			ShipToAddress2 ' 9
			ShipToCity ' 10
			ShipToState ' 11
			ShipToZip ' 12
			ShipToCountry ' 13

			StoreNumber ' 14

			BillToName ' 15
			BillToAddress1 ' 16
			BillToAddress2 ' 17
			BillToCity ' 18
			BillToState ' 19
			BillToZip ' 20
			BillToCountry ' 21

			BillToCode ' 22

			ShipVia ' 23
			ShipDate ' 24
			TermsCode ' 25
			Note ' 26
			ProductGroup ' 27
			DepartmentNumber ' 28
			MarkForCode ' 29
			CancelDate ' 30
			DoNotShipBefore ' 31
			DoNotShipAfter ' 32

			AllowancePercent1 ' 33
			AllowanceAmount1 ' 34
			AllowancePercent2 ' 35
			AllowanceAmount2 ' 36
			AllowancePercent3 ' 37
			AllowanceAmount3 ' 38
			Undefined1 ' 39
			ShipToLocationID ' 40
			MerchandiseTypeCode ' 41
			ContactName ' 42
			ContactPhone ' 43
			ContactFax ' 44
			ContactEmail ' 45

			ShipToAttention     ' 46
			SalesPerson         ' 47
			RequestedBy         ' 48
			ApprovedBy          ' 49
			CustomerContactName ' 50

			Reference           ' 51
			Reference2          ' 52
			JobReference        ' 53

			SpecialInstructions ' 54
			ShippingInstructions        ' 55

			NumberOfColumns ' 56
		End Enum

		''' <summary>
		''' Zero-based column indexes of a detail row. MIN_NUM_COLUMNS equals ItemRetailPrice (9),
		''' so a detail row needs at least 10 columns. NumberOfColumns (14) is the padded length.
		''' </summary>
		Private Enum Det As Integer
			'Detail
			RowType ' 0
			LineNumber ' 1
			VendorProductID ' 2
			BuyerProductID ' 3
			UPC ' 4
			Description ' 5
			Quantity ' 6
			UOM ' 7
			UnitPrice ' 8
			ItemRetailPrice ' 9
			MIN_NUM_COLUMNS = 9
			ItemAllowanceAmount ' 10
			ItemAllowancePercent ' 11
			Reference ' 12
			SpecialInstructions ' 13
			NumberOfColumns ' 14
		End Enum

		''' <summary>
		''' Returns False without scanning when the base check fails or the mailbox format is not
		''' "TAB". Returns True once the folder has been scanned, whatever the outcome of each file.
		''' </summary>
		Public Overrides Function ProcessMailBox(Totals As Summary) As Boolean
			Dim sFullName As String
			Dim sName As String

			If Not MyBase.ProcessMailBox(Totals) Then Return False
			If Totals.Box.FileFormat.IsNotEqual("TAB", True) Then Return False


			With m_Totals.Box
				' Find all files in the specified path with the specified pattern.
				If IO.Directory.Exists(.MailBoxPath) Then
					' Dir with a pattern starts the enumeration and Dir() with no arguments
					' continues it. A Dir call with a new pattern anywhere inside the loop would
					' restart it.
					sName = Dir(.FullPath(False), FileAttribute.Normal)
					Do While sName.IsNotEmpty
						' Each file gets a fresh Summary built from the same box, SummaryOf and
						' WriteToDatabase setting, so its counts and IDs are reported per file.
						m_Totals = New Summary(m_Totals.Box, sName, m_Totals.SummaryOf, m_Totals.WriteToDatabase)
						sFullName = m_Totals.FullPath()
						' Only the signature plus 16 more characters are read. The file is
						' accepted only if it starts with SIGNATURE_EDI_850 and the text after it,
						' up to the first tab, equals the partner ID (case-insensitive). A partner
						' ID longer than those 16 characters cannot match.
						Dim initial As String = EDIShared.File_ReadCharacters(sFullName, SIGNATURE_EDI_850.Length + 16)
						If initial.VBLeft(SIGNATURE_EDI_850.Length).IsEqual(SIGNATURE_EDI_850, True) AndAlso initial.Substring(SIGNATURE_EDI_850.Length).SplitAt(vbTab, False, False, True).LeftHalf.IsEqual(.PartnerID, True) Then
							RaiseFoundEvent()
							ProcessFile(sFullName, Nothing)
						Else
							' Name mangled or wrong custOrders for this mailbox or some other kind of EDI doc and file type
						End If
						sName = Dir()
					Loop
					Return True
				Else
					RaiseLogEvent("failure", DataExchange.Log.EntryType.ErrorNote)
					RaiseLogEvent("Could not find directory: " & .MailBoxPath.QuotedText("""", False, False) & ".", DataExchange.Log.EntryType.ErrorNote)
					Return False
				End If
			End With
		End Function

		''' <summary>
		''' Returns True when the whole file is read without an exception. Rows that fail validation
		''' are only logged and skipped.
		''' </summary>
		Public Overrides Function ProcessFile(FullName As String, Optional Totals As Summary = Nothing) As Boolean
			MyBase.ProcessFile(FullName, Totals)

			m_bIgnoreUOM = m_Transaction.Option_IsTrue("IgnoreUOM")
			m_bSetPriceUnit = m_Transaction.Option_IsTrue("SetPriceUnit")

			' Set total lines to be processed
			m_Totals.TotalLines = EDIShared.File_CountLines(FullName)

			' badTran collects the raw lines not yet written to the database. After each order is
			' written it is reset to the header line that follows, so on failure it holds the
			' unwritten order's lines for the skipped file.
			Dim tmp As String = ""
			Dim badTran As String = ""
			Dim currentLines() As String = Nothing
			Dim result As Boolean
			' The reader stays open across the loop. Its position after an exception lets
			' WriteFailedTransactionFile copy the lines not yet read.
			Dim sin As New System.IO.StreamReader(FullName, System.Text.Encoding.UTF8)
			Try
				m_Totals.LineNumber = 0

				Dim orders As SalesOrdersTabDelim = Nothing
				Dim order As SalesOrderTabDelim = Nothing

				' Maps each detail's GUIDOrderDetail to its raw column array, so WriteOrder can
				' recover BuyerProductID and UPC. It is cleared at every new header so it only
				' holds the current order's lines.
				Dim hashDet As New Hashtable
				' orderExists is False after a rejected header, which makes the following "I" rows
				' be skipped. The previous order object is kept and still written at the next
				' valid header or at the end of the file.
				Dim orderExists As Boolean = False
				Dim numLines As Integer = 0
				Do
					tmp = sin.ReadLine
					If tmp Is Nothing Then Exit Do

					badTran = badTran & vbCrLf & tmp
					m_Totals.LineNumber += 1
					' VB's Split returns one empty element for an empty line, so a blank line
					' falls to Case Else and is logged as an unknown line type.
					currentLines = Split(tmp, vbTab)

					Select Case currentLines(0)
						Case "H"
							' Headers are checked in this order: column count, transaction type
							' "850", then the partner ID in AccountingID matched against the
							' mailbox's partner.
							If currentLines.GetUpperBound(0) < Hdr.MIN_NUM_COLUMNS Then
								RaiseLogEvent("{0} in header record at line number {1}.".FormatWith("Data contains too few columns", m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
								orderExists = False
							ElseIf currentLines(1).IsNotEqual("850", True) Then
								RaiseLogEvent("Non-matching transaction type ({0}) found at line number {1}.".FormatWith(currentLines(1).Trim, m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
								orderExists = False
							ElseIf m_Totals.Box.PartnerID.IsNotEqual(currentLines(Hdr.AccountingID).Trim, True) Then
								RaiseLogEvent("Non-matching Partner ({0}) found at line number {1}.".FormatWith(currentLines(Hdr.AccountingID).Trim, m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
								orderExists = False
							ElseIf currentLines(1).IsEqual("850", True) Then
								' The order collected so far is finished before the new header is
								' used. It is written only when writing to the database, but it is
								' always counted in ItemCount and LineCount.
								If order IsNot Nothing Then
									If m_Totals.WriteToDatabase Then
										WriteOrder(order, hashDet, m_Session.Connections)
										badTran = tmp
									End If

									m_Totals.ItemCount += 1
									m_Totals.LineCount += numLines
									numLines = 0
								End If
								orderExists = True

								' A new order collection is created for each header.
								' FillOrderHeader must run before any detail row, because it sets
								' the customer filter and the warehouse the details depend on.
								orders = New SalesOrdersTabDelim(m_Session)
								order = orders.CreateSalesOrder
								FillOrderHeader(order, currentLines)
								hashDet.Clear()
							Else
								RaiseLogEvent("{0} in header record at line number {1}.".FormatWith("Invalid data", m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
								orderExists = False
							End If
						Case "I"
							' A detail row is only used when it has enough columns and follows an
							' accepted header.
							If currentLines.GetUpperBound(0) < Det.MIN_NUM_COLUMNS Then
								RaiseLogEvent("{0} in detail record at line number {1}.".FormatWith("Data contains too few columns", m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
							ElseIf orderExists AndAlso order IsNot Nothing Then
								Dim DetailEx As SalesOrderDetailTabDelim = SalesOrderDetailFromEDIPurchaseOrderLine(order, currentLines)
								hashDet(DetailEx.GUIDOrderDetail) = currentLines
								numLines += 1
							ElseIf orderExists.IsFalse Then
								RaiseLogEvent("{0} in detail record at line number {1}.".FormatWith("Skipping item (outside of order record)", m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
							Else
								RaiseLogEvent("{0} in detail record at line number {1}.".FormatWith("Invalid data", m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
							End If
						Case Else
							RaiseLogEvent("Unknown/invalid line type found at line number {0}".FormatWith(m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
					End Select
					RaiseLogEvent("", DataExchange.Log.EntryType.InformationNote)
				Loop
				' The last order is written only when nothing has failed. The reader is closed
				' before EDIFile_MoveToHistory because the open file could not be moved otherwise.
				' This path and WriteFailedTransactionFile are the only places the file is moved
				' to history.
				If order IsNot Nothing Then
					If m_Totals.WriteToDatabase AndAlso m_Totals.Failed.IsFalse Then
						WriteOrder(order, hashDet, m_Session.Connections)
						sin.Close()
						EDIShared.EDIFile_MoveToHistory(FullName, "", "")
					End If

					m_Totals.ItemCount += 1
					m_Totals.LineCount += numLines
					numLines = 0
				End If
				RaiseLogEvent("success", DataExchange.Log.EntryType.InformationNote)
				result = True

			Catch ex As Exception
				' If the remaining lines were saved, the exception is logged only as a warning
				' plus "success", but the result is still False.
				If WriteFailedTransactionFile(sin, FullName, badTran) = True Then
					RaiseLogEvent(ex.SimpleStack, DataExchange.Log.EntryType.WarningNote)
					RaiseLogEvent("success", DataExchange.Log.EntryType.InformationNote)
					result = False
				Else
					RaiseLogEvent(ex.SimpleStack, DataExchange.Log.EntryType.ErrorNote)
					RaiseLogEvent("failure", DataExchange.Log.EntryType.InformationNote)
					result = False
				End If
			Finally
				sin.Close()
			End Try

			Return result
		End Function

		''' <summary>
		''' Does nothing and returns False unless orders are being written and at least one order
		''' was already counted. Otherwise the skipped file would duplicate the whole input.
		''' </summary>
		Private Function WriteFailedTransactionFile(InputFile As System.IO.StreamReader, FullName As String, FailedTran As String) As Boolean
			If Not (m_Totals.WriteToDatabase AndAlso m_Totals.ItemCount > 0) Then Return False
			Try
				Dim FailedFullPath As String = ""
				Dim sout As System.IO.StreamWriter
				Dim NumberOfSkippedTransactions As Integer
				Dim PathAndFile As LeftRight

				' Inserts "_skipped_" and a sortable timestamp, with spaces replaced by
				' underscores, before the extension. For example, "po.txt" becomes
				' "po_skipped_<timestamp>.txt".
				PathAndFile = FullName.SplitAt(".", True, False, True)
				FailedFullPath = PathAndFile.LeftHalf.ConcatThis("_skipped_").ConcatThis(Now.AsSortableString(True, True).ReplaceThis(" ", "_")).ConcatThis(".").ConcatThis(PathAndFile.RightHalf)
				PathAndFile = Nothing
				sout = New System.IO.StreamWriter(FailedFullPath, False, System.Text.Encoding.UTF8)

				' Wrapping in CRLF lets a header on the first line count as well. For example,
				' badTran "H…" & vbCrLf & "I…" contains one LF followed by "H", which gives 1.
				NumberOfSkippedTransactions = (vbCrLf & FailedTran & vbCrLf).CountOf(vbLf & "H", True)
				' The leading vbCrLf that badTran starts with is trimmed so the skipped file does
				' not begin with a blank line.
				sout.WriteLine(FailedTran.TrimCharacters(vbCrLf, True, True, True, True))

				Dim sTmp As String
				' Copies every unread line and counts each one starting with "H" as another
				' skipped transaction.
				Do While InputFile.EndOfStream.IsFalse
					sTmp = InputFile.ReadLine
					If sTmp Is Nothing Then Exit Do

					If sTmp.Length > 0 AndAlso sTmp.Substring(0, 1).IsEqual("H", True) Then NumberOfSkippedTransactions += 1
					sout.WriteLine(sTmp)
				Loop
				sout.Close()
				' The input is closed here so the original file can be moved to history.
				' ProcessFile's Finally closes it again afterwards.
				InputFile.Close()
				EDIShared.EDIFile_MoveToHistory(FullName, "", "")

				m_Totals.NodeMessage = "Processing of file stopped, remaining {0} saved in file {1} for further processing.".FormatWith(m_Totals.SummaryOf.ToPlural(NumberOfSkippedTransactions, True), IO.Path.GetFileName(FailedFullPath).QuotedText("""", False, False))
				Return True
			Catch ex As Exception
				Return False
			End Try
		End Function

		''' <summary>
		''' Looks up the customer from the ship-to location (store number) first, then falls back to
		''' the partner's customers through Partners_CountOf. Exactly one partner customer is
		''' accepted silently. None, or several when a location was given, logs a "could not find"
		''' message: an error if no partner customer ID came back, otherwise a warning naming the
		''' default. Several without a location logs the "more than one" warning.
		''' </summary>
		Protected Function CustomerPK(Connections As Connections, ShipToLocationID As String) As String
			Dim Result As String = ""

			If ShipToLocationID.IsNotEmpty Then Result = GetCustomerPK(Connections, ShipToLocationID)
			If Result.IsEmpty Then
				Dim PartnerCustomerID As String = ""
				Dim NumberOfCustomers As Integer = Partners_CountOf(PartnerCustomerID, Result)

				If NumberOfCustomers = 1 Then
					' action taken handles this condition at bottom of block
				ElseIf NumberOfCustomers = 0 Or (NumberOfCustomers > 1 And ShipToLocationID.IsNotEmpty) Then
					' Only happens if not a valid store number and not a valid default customer
					RaiseLogEvent("Could not find Customer for EDI Location (Store Number) {0}{1}".FormatWith(ShipToLocationID.QuotedText("""", False, False), If(PartnerCustomerID.IsEmpty,
																												 " and no Customer found for PartnerID {0}.".FormatWith(m_Partner.PartnerID.QuotedText("""", False, False)),
																												 ", defaulting to {0}.".FormatWith(PartnerCustomerID.QuotedText("""", False, False)))),
								  If(PartnerCustomerID.IsEmpty, DataExchange.Log.EntryType.ErrorNote, DataExchange.Log.EntryType.WarningNote))
				Else
					RaiseLogEvent("More than one customer found for the trading partner." & " Defaulting to {0}.".FormatWith(PartnerCustomerID.QuotedText("""", False, False)), DataExchange.Log.EntryType.WarningNote)
				End If
			End If

			' The product searches for this order's detail lines are filtered by this customer.
			' This is why each header must be processed before its lines.
			m_ProductFinder.CustomerPK = Result ' sets the row filter for custom defined searches
			Return Result
		End Function

		''' <summary>
		''' Fills an order from a header row: ship-to source and warehouse, bill-to, ship via,
		''' dates, allowances and references. It ends with a duplicate-PO check.
		''' </summary>
		Private Sub FillOrderHeader(Order As SalesOrderTabDelim, Cols() As String)
			Dim strPODate As String

			Order.OriginType = "E"
			Order.OriginID = m_Partner.PartnerID

			' Pads the row to 56 entries so every Hdr index is valid. The padded entries are
			' Nothing, and VB compares Nothing equal to "" in the checks below. Cols is ByVal, so
			' the caller's array is left unchanged.
			If Cols.Length < Hdr.NumberOfColumns Then ReDim Preserve Cols(Hdr.NumberOfColumns - 1)

			strPODate = Item(Cols, Hdr.PODate)
			Order.OrderDate = strPODate.EDIDateToDate("", Today)
			' A non-empty PO date that is not a valid EDI date is still converted, and the
			' resulting order date is logged so it can be checked.
			If strPODate.IsNotEmpty AndAlso strPODate.IsValidEDIDate.IsFalse Then RaiseLogEvent("Invalid date encountered at line number {0} on PO {1}, {2} was converted to {3}.".FormatWith(m_Totals.LineNumber, Item(Cols, Hdr.CustomerPO).QuotedText("""", False, False), strPODate.QuotedText("""", False, False), Order.OrderDate.ToShortDateString.QuotedText("""", False, False)), DataExchange.Log.EntryType.WarningNote)

			Order.StoreLocation = Cols(Hdr.StoreNumber)
			Order.CustomerPK = CustomerPK(Order.Session.Connections, Order.StoreLocation)
			If Cols(Hdr.CustomerPO).IsNotEmpty Then Order.PONumber = Cols(Hdr.CustomerPO)

			' RequestedShipDate is only set from a valid EDI date, so an invalid one leaves the
			' order's value unchanged.
			If Cols(Hdr.ShipDate).IsValidEDIDate Then Order.RequestedShipDate = Item(Cols, Hdr.ShipDate).EDIDateToDate("", Nothing)

			Dim HasFileAddress As Boolean = False
			' The ship-to comes from the first source that applies: an address in the file (when
			' ShipToAddress1 is present), a lookup by ShipToLocationID, or a lookup by store
			' number. Only the store lookup can be redirected to a distribution center.
			Dim ShipToInfo As ShipToInformation = Nothing
			' Validate ship-to address using:
			If Cols(Hdr.ShipToAddress1).IsNotEmpty Then
				'   * Provided address information
				HasFileAddress = True
				ShipToInfo = New ShipToInformation
				If Cols(Hdr.ShipToLocationID).IsNotEmpty Then
					ShipToInfo.LocationID = Cols(Hdr.ShipToLocationID)
				ElseIf Order.StoreLocation.IsNotEmpty Then
					ShipToInfo.LocationID = Order.StoreLocation
				End If
				' The ship-to name takes the first address line and the file's address lines shift
				' down by one, so Address4 is blanked.
				ShipToInfo.Address1 = Cols(Hdr.ShipToName)
				ShipToInfo.Address2 = Cols(Hdr.ShipToAddress1)
				ShipToInfo.Address3 = Cols(Hdr.ShipToAddress2)
				ShipToInfo.Address4 = ""
				ShipToInfo.City = Cols(Hdr.ShipToCity)
				ShipToInfo.State = Cols(Hdr.ShipToState)
				ShipToInfo.ZIP = Cols(Hdr.ShipToZip)
				ShipToInfo.Country = Cols(Hdr.ShipToCountry)
			ElseIf Cols(Hdr.ShipToLocationID).IsNotEmpty Then
				'   * Existing location
				ShipToInfo = GetShipToInformation(Order.Session.Connections, Order.CustomerPK, Cols(Hdr.ShipToLocationID))
			ElseIf Order.StoreLocation.IsNotEmpty Then
				'   * Existing store location
				ShipToInfo = GetShipToInformation(Order.Session.Connections, Order.CustomerPK, Order.StoreLocation)

				Dim found As Boolean = ShipToInfo IsNot Nothing
				Dim DistributionCenterID As String = ""
				If found Then DistributionCenterID = CStr2(ShipToInfo.DistributionCenterID)
				' When the transaction option ShipToDistributionCenter is on and the store's
				' location has a distribution center ID, the distribution center's address
				' replaces the store's.
				If m_Transaction.ShipToDistributionCenter AndAlso DistributionCenterID.IsNotEmpty Then
					ShipToInfo = ShipToInformation_FromLocation(Order.Session.Connections, DistributionCenterID)
				End If
			End If
			If ShipToInfo IsNot Nothing Then
				Dim bLogEvent As Boolean = False
				' Lop off a ship-to location-ID that isn't being used  to store ship-to addresses 
				If m_Partner.StoreAsAlternateCustID.IsFalse AndAlso ShipToInfo.LocationID.IsNotEmpty Then
					If Order.CustomerPK.IsNotEmpty Then
						Order.ShipToID = ShipToInfo.LocationID
					End If
					bLogEvent = Order.ShipToID.IsEmpty
				End If
				If bLogEvent Then RaiseLogEvent("Location {0} not found for customer {1}".FormatWith(ShipToInfo.LocationID.QuotedText("""", False, False), Order.CustomerID.IfEmpty("<not found>:{0}".FormatWith(Cols(Hdr.ShipToName))).Wrap("()")), DataExchange.Log.EntryType.WarningNote)

				' Only an address read from the file is copied onto the order. Looked-up addresses
				' only supply the location ID.
				If HasFileAddress Then ShipToInfo.CopyToOrder(Order)
			Else
				RaiseLogEvent("PO {0} does not have a ship-to address, a ship-to location ID, or a store ID".FormatWith(Cols(Hdr.CustomerPO)), DataExchange.Log.EntryType.WarningNote)
			End If
			' The warehouse used by this order's detail lines is chosen from ShipToID, then the
			' store number, then the location ID column. It is cleared when none is present.
			If Order.ShipToID.IsNotEmpty Then
				m_ShipToGUIDWarehouse = GetShipToWarehouse(Order.Session.Connections, Order.ShipToID)
			ElseIf Order.StoreLocation.IsNotEmpty Then
				m_ShipToGUIDWarehouse = GetShipToWarehouse(Order.Session.Connections, Order.StoreLocation)
			ElseIf Cols(Hdr.ShipToLocationID).IsNotEmpty Then
				m_ShipToGUIDWarehouse = GetShipToWarehouse(Order.Session.Connections, Cols(Hdr.ShipToLocationID))
			Else
				m_ShipToGUIDWarehouse = Nothing
			End If

			' Sold-to is replaced only when at least one bill-to column (indexes 15 to 21) has
			' text. It is cleared first, then filled from the non-empty columns with the same
			' name-first shift as the ship-to.
			Dim bHasBillTo As Boolean = False
			For iCol As Integer = Hdr.BillToName To Hdr.BillToCountry
				If Cols(iCol).IsNotEmpty Then
					bHasBillTo = True
					Exit For
				End If
			Next
			If bHasBillTo Then
				Order.SoldToAddress.Clear()
				If Cols(Hdr.BillToName) <> "" Then
					Order.SoldToName = Cols(Hdr.BillToName)
					Order.SoldToAddress1 = Cols(Hdr.BillToName)
				End If
				If Cols(Hdr.BillToAddress1) <> "" Then Order.SoldToAddress2 = Cols(Hdr.BillToAddress1)
				If Cols(Hdr.BillToAddress2) <> "" Then Order.SoldToAddress3 = Cols(Hdr.BillToAddress2)
				If Cols(Hdr.BillToCity) <> "" Then Order.SoldToCity = Cols(Hdr.BillToCity)
				If Cols(Hdr.BillToState) <> "" Then Order.SoldToState = Cols(Hdr.BillToState)
				If Cols(Hdr.BillToZip) <> "" Then Order.SoldToZip = Cols(Hdr.BillToZip)
				If Cols(Hdr.BillToCountry) <> "" Then Order.SoldToCountry = Cols(Hdr.BillToCountry)
			End If

			If Cols(Hdr.Note) <> "" Then Order.Comment = Cols(Hdr.Note)

			If Cols(Hdr.ShipVia).IsNotEmpty Then
				' A ship via that the company does not know leaves the order's existing value in
				' place. The warning names that value as the default.
				Dim matchingShipVia As DataRow = Order.Session.User.Company.GetShipViaRowFromShipVia(Cols(Hdr.ShipVia))
				If matchingShipVia IsNot Nothing Then
					Order.ShipVia = Cols(Hdr.ShipVia)
				Else
					Dim sMsg As String = "The requested ShipVia {0} does not exist in Jaltalor.  This order will use the default {1} instead."
					RaiseLogEvent(sMsg.FormatWith(Cols(Hdr.ShipVia).QuotedText("""", False, False), Order.ShipVia.QuotedText("""", False, False)), DataExchange.Log.EntryType.WarningNote)
				End If
			End If

			Order.ProductGroup = Cols(Hdr.ProductGroup)
			Order.DepartmentNumber = Cols(Hdr.DepartmentNumber)
			Order.MarkForCode = Cols(Hdr.MarkForCode)
			Order.CancelDate = Cols(Hdr.CancelDate)
			If Cols(Hdr.DoNotShipBefore).IsValidEDIDate Then Order.DontShipBeforeDate = Item(Cols, Hdr.DoNotShipBefore).EDIDateToDate("", Nothing)
			If Cols(Hdr.DoNotShipAfter).IsValidEDIDate Then Order.DontShipAfterDate = Cols(Hdr.DoNotShipAfter).EDIDateToDate("", Nothing)

			' Bit i (1, 2 or 4) marks allowance slot i. Percent i is read from column 33+2i and
			' amount i from column 34+2i. Non-numeric values are logged as errors and zero values
			' are ignored, so neither sets a bit.
			Dim bitCurrent As Integer = &H1
			Dim bitsNonEmptyPercent As Integer = &H0
			Dim bitsNonEmptyAmount As Integer = &H0
			For iLoop As Integer = 0 To 2
				Dim sCurrentPercent As String = Cols(Hdr.AllowancePercent1 + (iLoop * 2))
				If sCurrentPercent <> "" Then
					If Not IsNumeric(sCurrentPercent) Then
						RaiseLogEvent("Allowance {0} {1} on PO {2} is not numeric: {3}".FormatWith("percentage", (iLoop + 1), Cols(Hdr.CustomerPO), sCurrentPercent), DataExchange.Log.EntryType.ErrorNote)
					ElseIf CDec(sCurrentPercent) <> 0 Then
						bitsNonEmptyPercent = bitsNonEmptyPercent Or bitCurrent
						Order.AllowancePercent(iLoop) = CDec(sCurrentPercent)
					End If
				End If

				Dim sCurrentAmount As String = Cols(Hdr.AllowanceAmount1 + (iLoop * 2))
				If sCurrentAmount <> "" Then
					If Not IsNumeric(sCurrentAmount) Then
						RaiseLogEvent("Allowance {0} {1} on PO {2} is not numeric: {3}".FormatWith("amount", (iLoop + 1), Cols(Hdr.CustomerPO), sCurrentAmount), DataExchange.Log.EntryType.ErrorNote)
					ElseIf CDec(sCurrentAmount) <> 0 Then
						bitsNonEmptyAmount = bitsNonEmptyAmount Or bitCurrent
						Order.AllowanceAmount(iLoop) = CDec(sCurrentAmount)
					End If
				End If

				bitCurrent = bitCurrent * 2
			Next
			' Finds the slots that have a percentage but no amount. These are dropped only when
			' some slot has an amount. For example, percent1=5 with amount2=10 gives percent bits
			' 1 and amount bits 2, so AllowancePercent(0) is zeroed and logged. With no amounts at
			' all, the percentages are kept.
			Dim bitsPercentNoAmount = bitsNonEmptyPercent And Not bitsNonEmptyAmount
			If bitsNonEmptyAmount <> 0 AndAlso bitsPercentNoAmount <> 0 Then ' If there any amounts and this exists any ...
				bitCurrent = &H1
				For iLoop As Integer = 0 To 2
					If (bitsPercentNoAmount And bitCurrent) <> 0 Then
						Dim MsgFmt As String = "Allowance {1} on PO {0} for {2} percent has no associated dollar amount. The allowance will be ignored."
						RaiseLogEvent(MsgFmt.FormatWith(Cols(Hdr.CustomerPO), iLoop + 1, Cols(Hdr.AllowancePercent1 + (iLoop * 2))), DataExchange.Log.EntryType.ErrorNote)
						Order.AllowancePercent(iLoop) = 0
					End If
					bitCurrent = bitCurrent * 2
				Next
			End If

			' Amounts take priority. Amounts of 10 and 5 give a "$" discount of 15. Percentages of
			' 2 and 3 with no amounts give a "%" discount of 5.
			Dim cumulativeAllowancePercent As Decimal = Order.AllowancePercent(0) + Order.AllowancePercent(1) + Order.AllowancePercent(2)
			Dim cumulativeAllowanceAmount As Decimal = Order.AllowanceAmount(0) + Order.AllowanceAmount(1) + Order.AllowanceAmount(2)

			If cumulativeAllowanceAmount <> 0 Then
				Order.DiscountAmount = cumulativeAllowanceAmount
				Order.DiscountType = "$"
			ElseIf cumulativeAllowancePercent <> 0 Then
				Order.InvoiceDiscountPercent = cumulativeAllowancePercent
				Order.DiscountType = "%"
			End If

			Order.MerchandiseTypeCode = Cols(Hdr.MerchandiseTypeCode)
			Order.ContactName = Cols(Hdr.ContactName)
			Order.ContactPhoneNumber = Cols(Hdr.ContactPhone)
			Order.ContactFax = Cols(Hdr.ContactFax)
			Order.ContactEMailAddress = Cols(Hdr.ContactEmail)
			' These fields are cut to 30 characters (JobNumber to 20) before being stored.
			If Cols(Hdr.ShipToAttention) <> "" Then Order.ShipToAttention = Cols(Hdr.ShipToAttention).VBLeft(30)
			If Cols(Hdr.Reference) <> "" Then Order.Reference = Cols(Hdr.Reference).VBLeft(30)
			If Cols(Hdr.Reference2) <> "" Then Order.Reference2 = Cols(Hdr.Reference2).VBLeft(30)
			If Cols(Hdr.JobReference) <> "" Then Order.JobNumber = Cols(Hdr.JobReference).VBLeft(20)

			Order.SpecialInstructions = Cols(Hdr.SpecialInstructions)
			Order.ShippingInstructions = Cols(Hdr.ShippingInstructions)

			' A matching existing customer PO only produces a warning, and the order is still
			' imported.
			Dim sMessage As String = CheckForExistingCustomerPO(Order.CustomerID, Order.CustomerPK, Order.PONumber, Order.OrderNumber)
			If sMessage.IsNotEmpty Then RaiseLogEvent(sMessage, DataExchange.Log.EntryType.WarningNote)

		End Sub

		''' <summary>
		''' Builds one order line from a detail row. A product is looked up by the vendor ID, buyer
		''' ID and UPC that are present. A line with no match becomes type "N", with the first
		''' non-empty UPC, vendor or buyer ID as its product ID. Expected warehouse and UOM errors
		''' become warnings. Other errors are rethrown and abort the file in ProcessFile.
		''' </summary>
		Private Function SalesOrderDetailFromEDIPurchaseOrderLine(SalesOrder As SalesOrderTabDelim, Cols() As String) As SalesOrderDetailTabDelim
			Dim Params As New Hashtable
			Dim result As SalesOrderDetailTabDelim
			Dim bFound As Boolean = False

			If Cols.Length < Det.NumberOfColumns Then ReDim Preserve Cols(Det.NumberOfColumns - 1)
			result = SalesOrder.CreateSalesOrderDetail

			' A non-numeric PO line number is stored as DBNull rather than raising an error.
			If IsNumeric(Cols(Det.LineNumber)) Then
				result.POLineNumber = CInt(Cols(Det.LineNumber))
			Else
				result.POLineNumber = DBNull.Value
			End If
			If Cols(Det.VendorProductID).IsNotEmpty Then Params("VP") = Cols(Det.VendorProductID)
			If Cols(Det.BuyerProductID).IsNotEmpty Then Params("BP") = Cols(Det.BuyerProductID)
			If Cols(Det.UPC).IsNotEmpty Then Params("UP") = Cols(Det.UPC)

			Dim bMultipleMatches As Boolean = False
			' Only non-empty identifiers become search keys ("VP", "BP", "UP"). bMultipleMatches
			' is used later to word the not-found message.
			Dim rec As ADODB.Recordset = m_ProductFinder.Search(Params, bMultipleMatches)
			If rec.HasRecords(False, False) Then
				bFound = True
				result.ProductID = rec.Fields("ProductID").AsString(-1S)
				' The "{0}" placeholder is left in the header text so each warning below can fill
				' in its own ending.
				Dim ProductHeader As String = "The product {0} on line {1} {2}.".FormatWith(rec.Fields("ProductID").AsString(-1S).QuotedText("""", False, False), m_Totals.LineNumber, "{0}")
				If result.GUIDWarehouse.IsEmpty AndAlso WarehouseRequired(result.LineType, rec.Fields("CostMethod").AsString(-1S)) Then
					RaiseLogEvent(ProductHeader.FormatWith("is not stocked in any warehouse"), DataExchange.Log.EntryType.WarningNote)
				End If
				If CBoolean(rec.Fields("Status").AsString(-1S), False, False).IsFalse Then RaiseLogEvent(ProductHeader.FormatWith("is inactive"), DataExchange.Log.EntryType.WarningNote)
				If CBoolean(rec.Fields("Discontinued").AsString(-1S), False, False) Then RaiseLogEvent(ProductHeader.FormatWith("has been discontinued"), DataExchange.Log.EntryType.WarningNote)
			Else
				result.LineType = "N"
				result.ProductID = Cols(Det.UPC).IfEmpty(Cols(Det.VendorProductID)).IfEmpty(Cols(Det.BuyerProductID))
			End If

			' Applies to unmatched lines and to matched products whose line type is "N". Both get
			' a price unit factor of 1 with type "S".
			If result.LineType = "N" Then
				' Staple Mode override
				result.PriceUnitFactor = 1
				result.PriceUnitFactorType = "S"

				If bFound = False Then
					Dim sb As New Text.StringBuilder(If(bMultipleMatches, "Multiple matches found", "Could not find match") & " for product: ")
					For Each sFieldName As String In Params.Keys
						sb.Append("{0}={1}, ".FormatWith(sFieldName, Params(sFieldName)))
					Next
					' Removes the trailing ", " after the last key. With no keys, it removes ": "
					' instead, giving "Could not find match for product at line number 7."
					sb.Remove(sb.Length - 2, 2)
					sb.Append(" at line number {0}.".FormatWith(m_Totals.LineNumber))
					RaiseLogEvent(sb.ToString, DataExchange.Log.EntryType.WarningNote)
				End If
			End If

			' The header's warehouse is applied only to lines with a product GUID that are not
			' type "D". A "not stocked in warehouse" error becomes a warning without its final
			' character, and anything else is rethrown.
			If m_ShipToGUIDWarehouse.IsNotEmpty AndAlso result.GUIDProduct.IsNotEmpty AndAlso result.LineType.IsNotEqual("D", True) Then
				Try
					result.GUIDWarehouse = m_ShipToGUIDWarehouse
				Catch ex As Exception
					Dim Msg As String = ex.Message
					If Msg.ContainsThis("not stocked in warehouse", True) Then
						RaiseLogEvent(Msg.VBLeft(Msg.Length - 1) & " at line number {0}".FormatWith(m_Totals.LineNumber), DataExchange.Log.EntryType.WarningNote)
					Else
						Throw
					End If
				End Try
			End If
			If IsNumeric(Cols(Det.Quantity)) Then
				Try
					' When the quantity is rejected for an assortment's top-level line, the error
					' is logged and the line is returned early. It then has no UOM, price,
					' description or allowances.
					result.DisplayQtyOrdered = CDec(Cols(Det.Quantity))
				Catch ex As Exception
					If ex.Message.ContainsThis("scheduled qty on top-level line of assortment.", True) Then
						RaiseLogEvent("{0} on product {1}.  Is this product a Kit containing an Assortment?".FormatWith(ex.Message.VBLeft(ex.Message.Length - 1), result.ProductID), DataExchange.Log.EntryType.ErrorNote)
						Return result
					Else
						Throw
					End If
				End Try
			End If
			If Cols(Det.UOM).IsNotEmpty AndAlso Not m_bIgnoreUOM Then
				Try
					result.DisplayUnit = Cols(Det.UOM)
				Catch ex As Exception
					RaiseUOMError(result, "Display", Cols(Det.UOM))
				End Try
				If m_bSetPriceUnit Then
					Try
						result.PriceUnit = Cols(Det.UOM)
					Catch ex As Exception
						RaiseUOMError(result, "Price", Cols(Det.UOM))
					End Try
				End If
			End If

			' A numeric unit price replaces the product's price and sets PriceCode to "-". A
			' non-numeric one leaves the default price.
			If IsNumeric(Cols(Det.UnitPrice)) Then
				result.Price = Val(Cols(Det.UnitPrice))
				result.PriceCode = "-"
			End If

			If Cols(Det.Description) <> "" Then result.Description = Cols(Det.Description)

			result.ListPrice = Cols(Det.ItemRetailPrice)
			' The line allowance amount becomes a percentage of price times quantity. For example,
			' price 10, quantity 5 and allowance 5 give 500 / 50 = 10 percent. The percentage
			' column only sets the discount when no amount is given. Non-numeric values make CDec
			' throw, which aborts the file.
			If Item(Cols, Det.ItemAllowanceAmount).IsNotEmpty Then
				result.POLineAllowanceAmount = CDec(Cols(Det.ItemAllowanceAmount))
				Dim lineExtension As Decimal = CDec2(result.Price, 1) * CDec2(result.QtyOrdered, 1)
				If lineExtension <> 0 Then result.LineDiscountPct = (result.POLineAllowanceAmount * 100) / lineExtension
			End If
			If Item(Cols, Det.ItemAllowancePercent).IsNotEmpty Then
				result.POLineAllowancePercent = CDec(Cols(Det.ItemAllowancePercent))
				If Item(Cols, Det.ItemAllowanceAmount).IsEmpty Then result.LineDiscountPct = result.POLineAllowancePercent
			End If

			If Item(Cols, Det.Reference).IsNotEmpty Then result.Reference = Cols(Det.Reference).VBLeft(30)
			If Item(Cols, Det.SpecialInstructions).IsNotEmpty Then result.SpecialInstructions = Cols(Det.SpecialInstructions)

			Return result
		End Function

		''' <summary>
		''' Saves the order and its EDI records in one transaction: the order itself, one
		''' tbEDIOrderDetailEx row per line, then tbEDITransactionSet,
		''' tbEDIPurchaseOrderTransactionSet and tbEDIOrdersEx, all sharing a new
		''' GUIDTransactionSet. TableName records the current step for the error message.
		''' </summary>
		Private Sub WriteOrder(SalesOrder As SalesOrderTabDelim, OrderLinesEx As Hashtable, Connections As Connections)
			Dim TableName As String = ""
			Try
				Using tx As Transaction = Connections.BeginTransaction()

					SalesOrder.GUIDTransactionSet = GetGUID()
					SalesOrder.Update(False)

					' FirstID is set only by the first order of the file. LastID is seeded from it
					' and then moved to this order's number just before the commit.
					m_Totals.FirstID = m_Totals.FirstID.IfEmpty(SalesOrder.OrderNumber)
					m_Totals.LastID = m_Totals.LastID.IfEmpty(m_Totals.FirstID)

					TableName = "tbEDIOrderDetailEx"
					For Each detail As SalesOrderDetailTabDelim In SalesOrder.SalesOrderDetails
						'	tbEDIOrderDetailEx		insert one row for each row in SalesOrder.SalesOrderDetail with values (.Price, .QtyOrdered, SalesOrderDetail.GUIDOrderDetail)
						Dim tbEDIOrderDetailExRow As New Tables.tbEDIOrderDetailExDataRow
						With tbEDIOrderDetailExRow
							.Price = detail.Price
							.QtyOrdered = detail.QtyOrdered
							.GUIDOrderDetail = detail.GUIDOrderDetail
							' The raw columns stored by ProcessFile under the line's
							' GUIDOrderDetail supply the buyer product ID and UPC, which the
							' detail object does not carry.
							.BuyerProductID = DirectCast(OrderLinesEx(detail.GUIDOrderDetail), String())(Det.BuyerProductID)
							.ProductDescription = detail.Description
							.UPCProductID = DirectCast(OrderLinesEx(detail.GUIDOrderDetail), String())(Det.UPC)
							.LineNumber = String_IfNull(detail.POLineNumber, String.Empty)
							Connections.ExecuteADODotNetCommand(.GenerateUpdateStatement(False))
						End With
					Next
					TableName = "tbEDITransactionSet"
					Dim tbEDITransactionSetRow As New Tables.tbEDITransactionSetDataRow
					With tbEDITransactionSetRow
						.GUIDTransactionSet = SalesOrder.GUIDTransactionSet
						' One serial number from "TCSerial" is used as the interchange, group and
						' transaction set control numbers.
						.InterchangeControlNumber = EDIShared.GetNextSerialNumber(m_Session, "TCSerial", "")
						.GroupControlNumber = .InterchangeControlNumber
						.TransactionSetControlNumber = .InterchangeControlNumber.ToString
						.TransactionSetIdentifierCode = "850"
						.ImplementationConventionReference = "TCTab:1.0"
						Connections.ExecuteADODotNetCommand(.GenerateUpdateStatement(False))
					End With
					TableName = "tbEDIPurchaseOrderTransactionSet"
					Dim tbEDIPurchaseOrderTransactionSetRow As New Tables.tbEDIPurchaseOrderTransactionSetDataRow
					With tbEDIPurchaseOrderTransactionSetRow
						.GUIDTransactionSet = SalesOrder.GUIDTransactionSet
						.PONumber = SalesOrder.PONumber
						.PODate = SalesOrder.OrderDate
						.TermsDescription = SalesOrder.TermsDescription
						Connections.ExecuteADODotNetCommand(.GenerateUpdateStatement(False))
					End With
					TableName = "tbEDIOrdersEx"
					Dim tbEDIOrdersExRow As New Tables.tbEDIOrdersExDataRow
					With tbEDIOrdersExRow
						.GUIDOrder = SalesOrder.GUIDOrder
						.GUIDTransactionSet = SalesOrder.GUIDTransactionSet
						.GUIDPartner = m_Partner.GUIDPartnerAsString
						.PODate = SalesOrder.OrderDate
						.PONumber = SalesOrder.PONumber
						.BuyerName = SalesOrder.SoldToAddress1
						.RequestedShipDate = SalesOrder.RequestedShipDate
						.StoreLocation = SalesOrder.StoreLocation
						Connections.ExecuteADODotNetCommand(.GenerateUpdateStatement(False))
					End With

					m_Totals.LastID = SalesOrder.OrderNumber

					tx.Commit()
				End Using
			Catch ex As Exception
				' An empty TableName means the failure came before the detail rows, during the
				' order update. The wrapped exception carries the step name and stack, and reaches
				' ProcessFile's Catch, where it stops the file.
				If TableName.IsEmpty Then
					TableName = "Error updating {0}".FormatWith(m_Totals.SummaryOf)
				ElseIf TableName.StartsWithThis("tbEDI", True) Then
					TableName = "Error writing {0}".FormatWith(TableName)
				Else
					' Just get on with it
				End If
				TableName = "{0}:{1}".FormatWith(TableName, ex.SimpleStack)

				Throw New Exception(TableName, ex)
			End Try
		End Sub

		''' <summary>
		''' Logs a rejected display or price UOM. The PriceUnit the line already has is reported as
		''' the value used instead.
		''' </summary>
		Private Sub RaiseUOMError(Result As SalesOrderDetailTabDelim, UOMType As String, BadUOM As String)
			RaiseLogEvent("Bad {0} UOM.  No match found for {1} on {2}, on line {3}.  Using {4} instead.".FormatWith(UOMType, BadUOM.QuotedText("""", False, False), Result.ProductID.QuotedText("""", False, False), m_Totals.LineNumber, Result.PriceUnit.QuotedText("""", False, False)), DataExchange.Log.EntryType.WarningNote)
		End Sub

	End Class
End Namespace
