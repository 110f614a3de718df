Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.Mobile
	Public Class Order
		''' <summary>
		''' Returns a new Sales Order ready to start entering lines for insertion.
		''' </summary>
		''' <param name="Session"></param>
		''' <param name="CustomerID">Optional - Can be passed nothing or a valid CustomerID</param>
		''' <returns></returns>
		Public Shared Function GetNewOrderForOrderEntry(ByVal Session As Session, ByVal CustomerID As String) As DataSet
			Dim Order As New SalesOrder(Session)

			' CustomerID must be assigned before the salesperson check, because the check reads
			' Order.SalespersonPK from the document after the customer is set. The parameter may
			' be Nothing or a valid ID, as the summary says.
			Order.CustomerID = CustomerID

			' A user restricted to one salesperson gets the same "not found" message for another
			' salesperson's customer as for a missing one. With no CustomerID the check is skipped
			' entirely.
			If Session.User.RestrictBySalesperson Then
				If CustomerID <> "" Then
					If Order.SalespersonPK <> Session.User.SalespersonPK Then
						Throw New ACCTivateException("Customer ID '" & CustomerID & "' not found.")
					End If
				End If
			End If

			' The document's table is cloned and renamed "Orders" so the client gets the same
			' table name that GetOrderForOrderEntry and SubmitOrder use for the header.
			Dim OrderTable As DataTable = DataTableClone(Order.DataRow.Table)
			OrderTable.TableName = "Orders"

			Dim OrderDataSet As New DataSet("Orders")
			OrderDataSet.Tables.Add(OrderTable)

			' This hand-built table has exactly the lot columns that SubmitOrder reads.
			' GUIDOrderDetail is the sort key its LotView searches on. No OrderDetail table is
			' added here, yet SubmitOrder reads one named "OrderDetail" from the dataset it
			' receives.
			Dim OrderDetailLotTable As New DataTable("OrderDetailLot")
			OrderDetailLotTable.Columns.Add("GUIDOrderDetail", GetType(Guid))
			OrderDetailLotTable.Columns.Add("LotNumber", GetType(String))
			OrderDetailLotTable.Columns.Add("Quantity", GetType(Decimal))
			OrderDetailLotTable.Columns.Add("Location", GetType(String))
			OrderDetailLotTable.Columns.Add("ExpirationDate", GetType(Date))
			OrderDetailLotTable.Columns.Add("Reference", GetType(String))
			OrderDetailLotTable.Columns.Add("Specification", GetType(String))
			OrderDataSet.Tables.Add(OrderDetailLotTable)

			Dim Command As New SqlCommand
			' WHERE 1 = 0 returns the tbNotes schema with no rows. The client therefore gets an
			' empty notes table, and SubmitOrder turns any rows the client adds to it into order
			' notes.
			Command.CommandText =
				"SELECT GUIDNotes, Note, ReminderDate, AssignedTo, DateAdded, AddedBy " &
				"FROM tbNotes " &
				"WHERE 1 = 0"

			Dim NotesTable = Session.Connections.ReturnDataTable(Command, "tbNotes", False)

			OrderDataSet.Tables.Add(NotesTable)
			Return OrderDataSet
		End Function

		''' <summary>
		''' Loads an existing order for editing with Picking = False. Only top-level product lines
		''' (LineType 'P', ComponentLevel 0) are returned, limited to WarehouseID, or from every
		''' warehouse when WarehouseID is empty. No table relations are added on this path.
		''' </summary>
		Public Shared Function GetOrderForOrderEntry(
			ByVal Session As Session,
			ByVal OrderNumber As String,
			ByVal WarehouseID As String,
			ByVal OrderDetailColumns As String,
			ByVal OrderDetailLotColumns As String) As DataSet

			Dim OrderDataSet As DataSet = GetOrderDataSet(Session, OrderDetailColumns, OrderDetailLotColumns, False, WarehouseID, GetGUIDOrderFromOrderNumber(Session, OrderNumber))

			If Session.User.RestrictBySalesperson Then
				' An empty Orders table and a salesperson mismatch raise the same error. The "&
				' """ turns a DBNull conversion result into an empty string so the comparison can
				' run. Unrestricted users get the dataset back even when it has no order row.
				If OrderDataSet.Tables("Orders").Rows.Count = 0 OrElse DBGUIDToString(OrderDataSet.Tables("Orders").Rows(0)("GUIDSalesperson")) & "" <> Session.User.SalespersonPK Then
					Throw New ACCTivateException("Order '" & OrderNumber & "' not found.")
				End If
			End If


			Return OrderDataSet
		End Function

		''' <summary>
		''' Reconciles the client's order dataset with the stored SalesOrder inside one transaction.
		''' Lines are reconciled for the given warehouse only: lines missing from the client are
		''' deleted, matching lines are updated, and new client lines are created. Lots are then
		''' reconciled per lot-controlled line, and added notes are stored. Printing happens after
		''' commit. Returns the document's order number.
		''' </summary>
		Public Shared Function SubmitOrder(
			ByVal Session As Session,
			ByVal LogonID As String,
			ByVal WarehouseID As String,
			ByVal GUIDOrder As Object,
			ByVal Order As DataSet,
			ByVal Reserved As DataSet,
			ByVal CustomerID As String,
			ByVal PrintOrder As Boolean) As String

			' Bin-location handling needs both the company's MultipleBinLocations option and the
			' MPBL license. Without both, the client's Location column is ignored for lines.
			Dim InventoryMPBLEnabled As Boolean =
				Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso
				Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.MPBL)

			Dim OrderTable As DataTable = Order.Tables("Orders")
			' Only the first Orders row is read. The client dataset is expected to carry exactly
			' one order header, and an empty Orders table makes Rows(0) raise an exception.
			Dim OrderRow As DataRow = OrderTable.Rows(0)
			Dim OrderDetailTable As DataTable = Order.Tables("OrderDetail")
			Dim LotTable As DataTable = Order.Tables("OrderDetailLot")

			' Sorting the view by GUIDOrderDetail lets FindRows return every lot row belonging to
			' one detail line in a single lookup.
			Dim LotView As New DataView(LotTable, "", "GUIDOrderDetail", DataViewRowState.CurrentRows)
			Dim LotDict As Dictionary(Of String, DataRow)

			' Indexes the client's detail rows by GUID. Entries are removed as existing document
			' lines claim them, so whatever is left after the reconcile loop is the set of new
			' lines to create. A repeated GUIDOrderDetail in the client table makes Add throw.
			Dim RowByGUIDOrderDetail As New Dictionary(Of Guid, DataRow)
			For Each Row As DataRow In OrderDetailTable.Rows
				RowByGUIDOrderDetail.Add(Row("GUIDOrderDetail"), Row)
			Next

			Dim GUIDWarehouse As Guid = Session.Company.GetGUIDWarehouseFromWarehouseID(WarehouseID)
			' The warehouse GUID is also kept as a string because OrderDetail.GUIDWarehouse is
			' compared and assigned as a string below.
			Dim Warehouse As String = "" & DBGUIDToString(GUIDWarehouse)

			' Maps a document line's GUID string to the GUID the client used in its lot rows. For
			' existing lines both are the same GUID. For new lines the document's newly created
			' GUID maps to the client's own GUID, which is how client lots find the new line
			' later.
			Dim NewToCurrentMap As New Dictionary(Of String, Guid)

			Dim OrderDocument As SalesOrder

			' Everything up to Commit runs inside the transaction begun on the session's
			' connections. Any exception thrown here, including the "not found" checks, leaves the
			' Using block without reaching Commit.
			Using Transaction As Transaction = Session.Connections.BeginTransaction
				' A missing GUIDOrder creates a new order. Otherwise the existing order is loaded
				' by its GUID string.
				If GUIDOrder Is Nothing Then
					OrderDocument = New SalesOrder(Session)
				Else
					OrderDocument = New SalesOrder(Session, DBGUIDToString(GUIDOrder), True)
				End If

				' The customer is reassigned only when it differs ignoring case, so a change of
				' letter case alone does not touch the document's customer.
				If LCase(OrderDocument.CustomerID) <> LCase(CustomerID) Then
					OrderDocument.CustomerID = CustomerID
				End If

				' The same salesperson rule as GetNewOrderForOrderEntry. It runs after the
				' customer assignment, so it judges the salesperson the document holds for the
				' submitted customer.
				If Session.User.RestrictBySalesperson Then
					If CustomerID <> "" Then
						If OrderDocument.SalespersonPK <> Session.User.SalespersonPK Then
							Throw New ACCTivateException("Customer ID '" & CustomerID & "' not found.")
						End If
					End If
				End If

				' Prefixing "" converts DBNull from the client row into an empty string before
				' assignment.
				OrderDocument.Comment = "" & OrderRow("Comment")
				OrderDocument.SpecialInstructions = "" & OrderRow("SpecialInstructions")
				OrderDocument.ShippingInstructions = "" & OrderRow("ShippingInstructions")
				OrderDocument.SoldToOverride = OrderRow("SoldToOverride")
				OrderDocument.ShipToOverride = OrderRow("ShipToOverride")

				' Address fields are copied only when the matching override flag is set. Otherwise
				' the document keeps its own addresses and the client's address columns are
				' ignored.
				If OrderDocument.SoldToOverride Then
					OrderDocument.SoldToAddress1 = "" & OrderRow("SoldToAddress1")
					OrderDocument.SoldToAddress2 = "" & OrderRow("SoldToAddress2")
					OrderDocument.SoldToAddress3 = "" & OrderRow("SoldToAddress3")
					OrderDocument.SoldToAddress4 = "" & OrderRow("SoldToAddress4")
					OrderDocument.SoldToCity = "" & OrderRow("SoldToCity")
					OrderDocument.SoldToState = "" & OrderRow("SoldToState")
					OrderDocument.SoldToZip = "" & OrderRow("SoldToZip")
					OrderDocument.SoldToCountry = "" & OrderRow("SoldToCountry")
				End If

				If OrderDocument.ShipToOverride Then
					OrderDocument.ShipToAddress1 = "" & OrderRow("ShipToAddress1")
					OrderDocument.ShipToAddress2 = "" & OrderRow("ShipToAddress2")
					OrderDocument.ShipToAddress3 = "" & OrderRow("ShipToAddress3")
					OrderDocument.ShipToAddress4 = "" & OrderRow("ShipToAddress4")
					OrderDocument.ShipToAttention = "" & OrderRow("ShipToAttn")
					OrderDocument.ShipToCity = "" & OrderRow("ShipToCity")
					OrderDocument.ShipToState = "" & OrderRow("ShipToState")
					OrderDocument.ShipToZip = "" & OrderRow("ShipToZip")
					OrderDocument.ShipToCountry = "" & OrderRow("ShipToCountry")
				End If

				Dim OrderDetails As SalesOrderDetails = OrderDocument.SalesOrderDetails()

				Dim OrderDetailRow As DataRow

				' A is advanced only when a line is kept or skipped. After OrderDetail.Delete the
				' index stays put, relying on the deleted line leaving OrderDetails so that the
				' next line moves into position A.
				Dim A As Integer = 0
				Do While A < OrderDetails.Count()
					Dim OrderDetail = OrderDetails(A)

					' Only product lines ('P') in the submitted warehouse are reconciled. Lines of
					' other types or other warehouses are left untouched, and they get no
					' NewToCurrentMap entry, so their lots are not reconciled either.
					If OrderDetail.GUIDWarehouse = Warehouse Then
						If OrderDetail.LineType = "P" Then
							' The document holds the GUID as a string, so it is parsed into a Guid
							' to match the dictionary keys taken from the client's Guid column.
							If Not RowByGUIDOrderDetail.TryGetValue(New Guid(OrderDetail.GUIDOrderDetail), OrderDetailRow) Then
								OrderDetailRow = Nothing
							End If
							If OrderDetailRow Is Nothing Then
								' An existing line that the client no longer sends is deleted from
								' the document.
								OrderDetail.Delete()
							Else
								' The product is reassigned only when it differs ignoring case,
								' mirroring the customer check above.
								If LCase(OrderDetail.ProductID) <> LCase(OrderDetailRow("Product")) Then
									OrderDetail.ProductID = OrderDetailRow("Product")
								End If
								' A DBNull price, price unit, price code or display unit leaves
								' the document's current value in place rather than clearing it.
								If Not IsDBNull(OrderDetailRow("Price")) Then
									OrderDetail.Price = OrderDetailRow("Price")
								End If
								If Not IsDBNull(OrderDetailRow("PriceUnit")) Then
									OrderDetail.PriceUnit = OrderDetailRow("PriceUnit")
								End If
								If Not IsDBNull(OrderDetailRow("PriceCode")) Then
									OrderDetail.PriceCode = OrderDetailRow("PriceCode")
								End If
								If Not IsDBNull(OrderDetailRow("DisplayUnit")) Then
									OrderDetail.DisplayUnit = OrderDetailRow("DisplayUnit")
								End If
								If InventoryMPBLEnabled Then
									' The string is built before the DBNull test so that the
									' client row can be rewritten with "" when Location was null.
									' A bin location is looked up only when the client sent one.
									Dim Location As String = "" & OrderDetailRow("Location")
									If Not IsDBNull(OrderDetailRow("Location")) Then
										OrderDetail.GUIDWHLocation = "" & DBGUIDToString(Session.Company.GetGUIDWHLocation(GUIDWarehouse, Location, True))
									End If
									OrderDetailRow("Location") = Location
								End If
								' The quantity is set in display units, after DisplayUnit has been
								' applied above.
								OrderDetail.DisplayQtyOrdered = OrderDetailRow("Quantity")

								' For an existing line the key and value are the same GUID, in
								' string and ADO.NET Guid form, so the lot pass can look up client
								' lots by the same identifier.
								NewToCurrentMap.Add(OrderDetail.GUIDOrderDetail, ToAdoDotNetGuid(OrderDetail.GUIDOrderDetail))

								' Removing the claimed row keeps the following creation pass from
								' adding it again as a new line.
								RowByGUIDOrderDetail.Remove(OrderDetailRow("GUIDOrderDetail"))
								A += 1
							End If
						Else
							A += 1
						End If
					Else
						A += 1
					End If
				Loop

				' Rows still present in RowByGUIDOrderDetail had no matching document line, so
				' each one becomes a new product line in the submitted warehouse.
				For Each OrderDetailRow In OrderDetailTable.Rows
					If RowByGUIDOrderDetail.ContainsKey(OrderDetailRow("GUIDOrderDetail")) Then
						Dim OrderDetail As SalesOrderDetail = OrderDocument.CreateSalesOrderDetail()

						OrderDetail.LineType = "P"
						OrderDetail.ProductID = OrderDetailRow("Product")
						OrderDetail.GUIDWarehouse = Warehouse
						If Not IsDBNull(OrderDetailRow("Price")) Then
							OrderDetail.Price = OrderDetailRow("Price")
						End If
						If Not IsDBNull(OrderDetailRow("PriceUnit")) Then
							OrderDetail.PriceUnit = OrderDetailRow("PriceUnit")
						End If
						If Not IsDBNull(OrderDetailRow("PriceCode")) Then
							OrderDetail.PriceCode = OrderDetailRow("PriceCode")
						End If
						If Not IsDBNull(OrderDetailRow("DisplayUnit")) Then
							OrderDetail.DisplayUnit = OrderDetailRow("DisplayUnit")
						End If
						OrderDetail.DisplayQtyOrdered = OrderDetailRow("Quantity")

						' Links the newly created line's GUID back to the client's GUID, because
						' the client's lot rows reference the client's GUID.
						NewToCurrentMap.Add(OrderDetail.GUIDOrderDetail, OrderDetailRow("GUIDOrderDetail"))
					End If
				Next

				For Each OrderDetail In OrderDocument.SalesOrderDetails
					' Only lines whose InventoryControlType is "L", "#" or "N" carry lots. Other
					' lines skip lot handling entirely.
					If OrderDetail.InventoryControlType = "L" Or OrderDetail.InventoryControlType = "#" Or OrderDetail.InventoryControlType = "N" Then
						Dim LotViews As DataRowView() = Nothing

						If NewToCurrentMap.ContainsKey(OrderDetail.GUIDOrderDetail) Then
							' FindRows returns an empty array rather than Nothing when no lots
							' match. A mapped line with no client lot rows therefore has every
							' existing lot deleted by the loop below.
							LotViews = LotView.FindRows(NewToCurrentMap(OrderDetail.GUIDOrderDetail))
						End If

						' LotViews stays Nothing only for lines absent from NewToCurrentMap (other
						' warehouses or line types), so their lots are left as stored.
						If Not (LotViews Is Nothing) Then
							LotDict = New Dictionary(Of String, DataRow)

							For Each LotRowView As DataRowView In LotViews
								If Not IsDBNull(LotRowView("LotNumber")) Then
									' Keys are lower-cased lot numbers, so matching is
									' case-insensitive. Two client lot rows with the same lot
									' number on one line make Add throw. Rows with a null lot
									' number are not indexed.
									LotDict.Add(LCase(LotRowView("LotNumber")), LotRowView.Row)
								End If
							Next

							' A is reused with the same delete-without-advance pattern as the line
							' loop: a deleted lot lets the next lot move into index A.
							A = 0
							Do While A < OrderDetail.SalesOrderDetailLots.Count
								Dim OrderDetailLot As SalesOrderDetailLot = OrderDetail.SalesOrderDetailLots(A)
								' An existing lot whose number the client still sends takes the
								' client's non-null values. The lot number is rewritten too, so
								' the stored casing follows the client.
								If LotDict.ContainsKey(LCase(OrderDetailLot.LotNumber)) Then
									OrderDetailRow = LotDict(LCase(OrderDetailLot.LotNumber))
									If Not IsDBNull(OrderDetailRow("LotNumber")) Then
										OrderDetailLot.LotNumber = OrderDetailRow("LotNumber")
									End If
									If Not IsDBNull(OrderDetailRow("Location")) Then
										OrderDetailLot.Location = OrderDetailRow("Location")
									End If
									If Not IsDBNull(OrderDetailRow("Quantity")) Then
										OrderDetailLot.Quantity = OrderDetailRow("Quantity")
									End If
									If Not IsDBNull(OrderDetailRow("ExpirationDate")) Then
										OrderDetailLot.ExpirationDate = OrderDetailRow("ExpirationDate")
									End If
									If Not IsDBNull(OrderDetailRow("Reference")) Then
										OrderDetailLot.Reference = OrderDetailRow("Reference")
									End If
									If Not IsDBNull(OrderDetailRow("Specification")) Then
										OrderDetailLot.Specification = OrderDetailRow("Specification")
									End If

									' The matched entry is removed so that only unclaimed client
									' lots remain for the creation pass.
									LotDict.Remove(LCase(OrderDetailLot.LotNumber))
									A += 1
								Else
									' A stored lot that the client did not send is deleted.
									OrderDetailLot.Delete()
								End If
							Loop

							' Client lots left in LotDict had no stored counterpart, so a new lot
							' is created for each of them on this line.
							For Each LotRowView As DataRowView In LotViews
								If Not IsDBNull(LotRowView("LotNumber")) Then
									If LotDict.ContainsKey(LCase(LotRowView("LotNumber"))) Then
										Dim OrderDetailLot As SalesOrderDetailLot = OrderDetail.CreateSalesOrderDetailLot()
										If Not IsDBNull(LotRowView("LotNumber")) Then
											OrderDetailLot.LotNumber = LotRowView("LotNumber")
										End If
										If Not IsDBNull(LotRowView("Location")) Then
											OrderDetailLot.Location = LotRowView("Location")
										End If
										If Not IsDBNull(LotRowView("Quantity")) Then
											OrderDetailLot.Quantity = LotRowView("Quantity")
										End If
										If Not IsDBNull(LotRowView("ExpirationDate")) Then
											OrderDetailLot.ExpirationDate = LotRowView("ExpirationDate")
										End If
										If Not IsDBNull(LotRowView("Reference")) Then
											OrderDetailLot.Reference = LotRowView("Reference")
										End If
										If Not IsDBNull(LotRowView("Specification")) Then
											OrderDetailLot.Specification = LotRowView("Specification")
										End If
									End If
								End If
							Next
						End If
					End If
				Next

				' Saves the document's header, line and lot changes before the notes are added,
				' all within the same transaction.
				OrderDocument.Update(False)

				Dim NoteRow2 As DataRow
				For Each NoteRow2 In Order.Tables("tbNotes").Rows
					' Only rows the client added become notes. Modified or deleted note rows are
					' ignored. A null ReminderDate becomes today and a null AssignedTo becomes an
					' empty string. Each note is linked to the order with type "O".
					If NoteRow2.RowState = DataRowState.Added Then
						Note.AddNote(
							Session,
							StringToDBGUID(OrderDocument.GUIDOrder),
							"O",
							NoteRow2("DateAdded"),
							Session.User.LogonID,
							DefaultIfNull(Of Date)(NoteRow2("ReminderDate"), Today()),
							DefaultIfNull(NoteRow2("AssignedTo"), ""),
							NoteRow2("Note")
						)
					End If
				Next
				' Commit comes before printing, so a printing failure cannot roll back the saved
				' order.
				Transaction.Commit()
			End Using

			If PrintOrder Then
				' The report to print comes from the Handheld/OrderReportID option. When it is
				' empty nothing is printed and the Printed flag is not set.
				Dim PackSlip As String = Session.Company.GetOptionStr("Handheld", "OrderReportID")

				If PackSlip <> "" Then
					PrintReport(Session, PackSlip, New String() {OrderDocument.OrderNumber})
					' The order is marked printed only after PrintReport returns, and outside the
					' committed transaction.
					SetOrderAsPrinted(Session, New Guid(OrderDocument.GUIDOrder))
				End If
			End If

			Return OrderDocument.OrderNumber
		End Function

		''' <summary>
		''' Sets tbOrders.Printed = 1 for the order. GUIDOrder is bound as a uniqueidentifier
		''' parameter, so it must be a Guid or a value convertible to one.
		''' </summary>
		Public Shared Sub SetOrderAsPrinted(ByVal Session As Session, ByVal GUIDOrder As Object)
			Dim UpdateCommand As New Data.SqlClient.SqlCommand()

			UpdateCommand = _
				New SqlClient.SqlCommand("Update tbOrders Set Printed=1 Where GUIDOrder=@GUIDOrder")
			UpdateCommand.Parameters.Add("@GUIDOrder", System.Data.SqlDbType.UniqueIdentifier).Value = GUIDOrder
			Session.Connections.ExecuteADODotNetCommand(UpdateCommand)
		End Sub


		''' <summary>
		''' This function prints the packing list for the order.
		''' </summary>
		''' <param name="Session">The current session.</param>
		''' <param name="GUIDOrder">The GUID of the order to be printed.</param>
		''' <remarks></remarks>
		Public Shared Sub PrintPackingList(ByVal Session As Session, ByVal GUIDOrder As Guid)
			' Prints the fixed "PackList" report for the order's number. An unknown GUID passes an
			' empty order number, because GetOrderNumberFromGUIDOrder returns "" when no row
			' matches.
			PrintReport(Session, "PackList", New Object() {GetOrderNumberFromGUIDOrder(Session, GUIDOrder)})
		End Sub

		''' <summary>
		''' This function prints the specified number of shipping labels for the order.
		''' </summary>
		''' <param name="Session">The current session.</param>
		''' <param name="GUIDOrder">The GUID of the order to be printed.</param>
		''' <param name="Count">The number of labels to be printed.</param>
		''' <remarks></remarks>
		Public Shared Sub PrintShippingLabels(ByVal Session As Session, ByVal GUIDOrder As Guid, ByVal Count As Integer)
			' Same lookup as PrintPackingList, but for the "PickShipLabel" report, with Count
			' passed to PrintReport as the number of copies.
			PrintReport(Session, "PickShipLabel", New Object() {GetOrderNumberFromGUIDOrder(Session, GUIDOrder)}, Count)
		End Sub

		''' <summary>
		''' This function returns the SQL for the Get Orders To Pick queries.  We use the same SQL for both the header query and the all details query.
		''' </summary>
		''' <param name="ACCTivateUser">The user context</param>
		''' <param name="GUIDOrder">The GUID of the order we're interested in - if specified we exclude all other orders.</param>
		''' <param name="GUIDBranch">The GUID of the branch whose orders we're retrieving</param>
		''' <param name="GUIDRoute">The GUID of the route whose orders we're retrieving.- Optional.</param>
		''' <param name="RequestedShipDate">Only orders whose COALESCE(ShipmentPromisedDate, RequestedShipDate) is before this date should be retrieved.</param>
		''' <param name="WorkflowStatusCodes">A list of workflow status codes</param>
		''' <param name="IncludePickedByAnyone">Whether to include orders being picked by anyone.</param>
		''' <param name="Filter">The additional filter to limit the returned datasets</param>
		''' <param name="OrderBy">The columns to order by</param>
		''' <param name="Skip">rows to skip</param>
		''' <param name="Count">number of rows to return</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Shared Function GetOrdersToPickSqlCommand(
			ByVal ACCTivateUser As User,
			ByVal GUIDOrder As Guid?,
			ByVal GUIDBranch As Guid?,
			ByVal GUIDRoute As Guid?,
			ByVal RequestedShipDate As Date,
			ByVal WorkflowStatusCodes As String,
			ByVal IncludePickedByAnyone As Boolean,
			ByVal IncludeNullRoute As Boolean,
			ByVal Filter As String,
			ByVal OrderBy As String,
			ByVal Skip As Integer,
			ByVal Count As Integer) As SqlClient.SqlCommand

			Dim Command As New SqlClient.SqlCommand

			' Both lead times come from OrderProcessing options and default to 0 days.
			Dim DaysBeforeDontShipDateToStartPicking As Integer
			Dim DaysBeforeRequestedShipDateToStartPicking As Integer
			Dim WorkFlowStatusExpression As String

			DaysBeforeDontShipDateToStartPicking =
			 ACCTivateUser.Company.GetOptionInt("OrderProcessing", "DaysBeforeDontShipDateToStartPicking", 0)
			DaysBeforeRequestedShipDateToStartPicking =
			 ACCTivateUser.Company.GetOptionInt("OrderProcessing", "DaysBeforeRequestedShipDateToStartPicking", 0)
			' The time part is stripped so the date arithmetic below works on whole days.
			RequestedShipDate = RequestedShipDate.Date
			WorkFlowStatusExpression = GetOrderWorkFlowStatusWhereClause(WorkflowStatusCodes)
			' Including "R" in the codes also admits orders that have no workflow status but have
			' OrderStatus 'S'. Because SQL applies AND before OR, "RP" yields (status Is Null And
			' OrderStatus = 'S') Or (WorkFlowStatus In ('R', 'P')).
			If InStr(WorkflowStatusCodes, "R") <> 0 Then
				If WorkFlowStatusExpression <> "" Then
					WorkFlowStatusExpression =
					 "(tbOrders.GUIDOrderWorkFlowStatus Is Null And tbOrders.OrderStatus = 'S' Or (" & WorkFlowStatusExpression & "))"
				End If
			End If
			If WorkFlowStatusExpression <> "" Then
				WorkFlowStatusExpression = " And " & WorkFlowStatusExpression
			End If

			' Unless all pickers are wanted, an order is kept when it is unassigned, assigned to
			' this user, has no workflow status, or has a status other than 'I'. Only orders in
			' 'I' held by someone else are excluded. AddWithValue receives a Type here, but that
			' value is immediately replaced by the user's LogonID.
			If Not IncludePickedByAnyone Then
				WorkFlowStatusExpression =
				 WorkFlowStatusExpression &
				 " And (tbOrders.BeingPickedBy Is NULL Or tbOrders.BeingPickedBy = @BeingPickedBy Or tbOrderWorkFlowStatus.WorkFlowStatus Is NULL Or tbOrderWorkFlowStatus.WorkFlowStatus <> 'I')"
				Command.Parameters.AddWithValue("@BeingPickedBy", GetType(String)).Value = ACCTivateUser.LogonID
			End If

			Command.CommandText = "SELECT "
			' RequestedShipDate is aliased from COALESCE(ShipmentPromisedDate, RequestedShipDate),
			' and SoldToName is aliased to CompanyName, so Filter and OrderBy in the outer query
			' work on those aliases.
			Command.CommandText =
			 Command.CommandText &
			 "GUIDOrder, OrderNumber, GUIDBranch, GUIDRoute, StopNumber," &
			 "tbOrders.GUIDOrderWorkFlowStatus, Coalesce(ShipmentPromisedDate, RequestedShipDate) As RequestedShipDate," &
			 "tbOrders.SoldToName AS CompanyName, BeingPickedBy," &
			 "tbOrderWorkFlowStatus.Description As WorkFlowStatusDescription, tbWorkFlowStatus.SortOrder As WorkFlowStatusSortOrder," &
			 "tbOrders.CreditApprovedBy, tbOrders.GUIDCustomer " &
			 "FROM tbOrders " &
			 "LEFT JOIN tbOrderWorkFlowStatus ON tbOrders.GUIDOrderWorkFlowStatus=tbOrderWorkFlowStatus.GUIDOrderWorkFlowStatus " &
			 "LEFT JOIN tbWorkFlowStatus ON tbOrderWorkFlowStatus.WorkFlowStatus=tbWorkFlowStatus.WorkFlowStatus " &
			 "WHERE Completed = 0 AND OrderStatus = 'S' AND " &
			 "COALESCE(ShipmentPromisedDate, RequestedShipDate) < @RequestedShipDate AND " &
			 "(DontShipBefore IS NULL OR DontShipBefore < @DontShipBefore) AND " &
			 "(DontShipAfter IS NULL OR DontShipAfter >= @Today)" & WorkFlowStatusExpression
			Command.CommandType = CommandType.Text

			' The cutoff is the day after RequestedShipDate plus the lead time, and the test is a
			' strict less-than. With date D and a lead time of 2 the cutoff is D+3, so orders due
			' on D+2 at any time of day are included.
			Command.Parameters.Add("@RequestedShipDate", SqlDbType.DateTime).Value =
			 DateAdd(DateInterval.Day, DaysBeforeRequestedShipDateToStartPicking + 1, RequestedShipDate)
			' DontShipBefore works the same way from today. With a lead time of 0, orders whose
			' don't-ship-before falls on today qualify and tomorrow's do not. DontShipAfter must
			' be today or later.
			Command.Parameters.Add("@DontShipBefore", SqlDbType.DateTime).Value =
			 DateAdd(DateInterval.Day, DaysBeforeDontShipDateToStartPicking + 1, Date.Today)
			Command.Parameters.Add("@Today", SqlDbType.DateTime).Value = Date.Today

			If GUIDBranch IsNot Nothing Then
				Command.CommandText = Command.CommandText & " And GUIDBranch = @GUIDBranch"
				Command.Parameters.Add("@GUIDBranch", SqlDbType.UniqueIdentifier).Value = GUIDBranch
			End If

			' A given route restricts to that route. With no route, orders lacking a route are
			' excluded unless IncludeNullRoute is set.
			If GUIDRoute IsNot Nothing Then
				Command.CommandText = Command.CommandText & " And GUIDRoute = @GUIDRoute"
				Command.Parameters.Add("@GUIDRoute", SqlDbType.UniqueIdentifier).Value = GUIDRoute
			ElseIf Not IncludeNullRoute Then
				Command.CommandText = Command.CommandText & " And NOT GUIDRoute IS NULL"
			End If

			If GUIDOrder IsNot Nothing Then
				Command.CommandText = Command.CommandText & " And GUIDOrder = @GUIDOrder"
				Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
			End If

			' The default order is the aliased RequestedShipDate, then OrderNumber.
			If OrderBy = "" Then OrderBy = "RequestedShipDate, OrderNumber"

			' The query is wrapped as subquery "sq" so Filter and OrderBy can refer to the aliased
			' columns. TOP Skip + Count fetches enough rows to cover the requested page; for Skip
			' 20 and Count 10 that is TOP 30. A negative Count drops TOP and returns every row.
			Command.CommandText =
				"SELECT " &
				If(Count >= 0, "TOP " & Skip + Count, "") &
				" * " &
				"FROM (" & Command.CommandText & ")" &
				" AS sq" &
				If(Filter <> "", " WHERE (" & Filter & ")", "") &
				If(OrderBy <> "", " ORDER BY " & OrderBy, "")

			Return Command
		End Function

		''' <summary>
		''' Runs the picking query, removes orders of customers with a credit status unless each
		''' order carries its own credit approval, and then returns either the headers or a merged
		''' picking dataset for every remaining order.
		''' </summary>
		Public Shared Function GetOrdersToPick(
			ByVal Session As Session,
			ByVal HeadersOnly As Boolean,
			ByVal GUIDOrder As Guid?,
			ByVal GUIDBranch As Guid?,
			ByVal GUIDRoute As Guid?,
			ByVal RequestedShipDate As Date,
			ByVal WorkflowStatusCodes As String,
			ByVal IncludePickedByAnyone As Boolean,
			ByVal IncludeNullRoute As Boolean,
			ByVal Filter As String,
			ByVal OrderBy As String,
			ByVal Skip As Integer,
			ByVal Count As Integer) As DataSet

			Dim Command As New sqlClient.sqlCommand
			Dim Dataset As DataSet

			Dim ApprovedCredit As New Hashtable
			Dim CreditRow As DataRow

			' This one is al lot easier than the Allocation of inventory module because there is no adding, deleting or modifying rows;
			' instead, we just throw away orders with unapproved credit if the customer has Orders on Credit Hold status.  Deleting
			' rows from the table works fine with no need to send DeletedRows to the desktop.  Furthermore, we don't care about the
			' desktop returning us the information necessary to amend the last record versioned table, which is one hell of an advantage
			' by itself.

			Command =
				GetOrdersToPickSqlCommand(
					Session.User,
					GUIDOrder,
					GUIDBranch,
					GUIDRoute,
					RequestedShipDate,
					WorkflowStatusCodes,
					IncludePickedByAnyone,
					IncludeNullRoute,
					Filter,
					OrderBy,
					Skip,
					Count)
			' Skip and Count are handed to ReturnDataSet along with the TOP-limited command.
			Dataset = Session.Connections.ReturnDataSet(Command, "Orders", Skip, Count, False)

			Dim CreditCommand As SqlClient.SqlCommand

			Dim ApprovedCredits As DataView

			' The view is sorted by GUIDCustomer so FindRows can fetch every order of one
			' customer.
			ApprovedCredits = New DataView(Dataset.Tables("Orders"), "", "GUIDCustomer", DataViewRowState.CurrentRows)

			' One prepared command runs on the session's connection and transaction and is
			' re-executed for each customer with a new @Customer value.
			CreditCommand =
				New SqlClient.SqlCommand("SELECT CreditStatus FROM CustomerCreditStatus WHERE GUIDCustomer = @Customer AND CreditStatus <> ''", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)

			CreditCommand.Parameters.Add("@Customer", SqlDbType.UniqueIdentifier)
			CreditCommand.Prepare()

			' Collects each customer that has at least one order without CreditApprovedBy. The
			' Hashtable keys deduplicate customers, so the credit query runs once per customer.
			For Each CreditRow In Dataset.Tables("Orders").Rows
				If "" & CreditRow("CreditApprovedBy") = "" And Not IsDBNull(CreditRow("GUIDCustomer")) Then
					ApprovedCredit(CreditRow("GUIDCustomer")) = True
				End If
			Next

			Dim KeyID As Object
			Dim View() As DataRowView
			Dim CreditStatus As DataTable

			For Each KeyID In ApprovedCredit.Keys
				CreditCommand.Parameters("@Customer").Value = KeyID

				CreditStatus = ReturnDataTable(CreditCommand, "CustomerCreditStatus", False)

				' Any non-empty credit status for the customer removes that customer's unapproved
				' orders. Orders carrying a CreditApprovedBy value stay.
				If CreditStatus.Rows.Count() > 0 Then
					View = ApprovedCredits.FindRows(KeyID)

					For Each ViewRow As DataRowView In View
						If "" & ViewRow.Row("CreditApprovedBy") = "" Then
							ViewRow.Row.Delete()
						End If
					Next
				End If
			Next

			' AcceptChanges removes the deleted rows physically, so the client never receives rows
			' in the Deleted state.
			Dataset.AcceptChanges()

			' If headersOnly, we return the order headers with sort order already set (because we sort based upon column)
			' If not, we create a dataset with all of the details and return it.
			If Not HeadersOnly Then
				Dim PickedDataSet As DataSet = Nothing
				For Each row As DataRow In Dataset.Tables("Orders").Rows
					' Each order's picking dataset is merged into the first one. HandheldTicket is
					' removed from the accumulated set before each merge, so only the newest copy
					' of that unfiltered table remains instead of duplicate rows.
					Dim theDataSet As DataSet = GetOrderPickingDatasetFromGUIDOrder(Session, row("GUIDOrder"))
					If PickedDataSet Is Nothing Then
						PickedDataSet = theDataSet
					Else
						PickedDataSet.Tables.Remove("HandheldTicket")
						PickedDataSet.Merge(theDataSet)
					End If
				Next
				' With no orders left, a call with a null GUID still returns every table with its
				' schema, just without order rows.
				If PickedDataSet Is Nothing Then
					PickedDataSet = GetOrderPickingDatasetFromGUIDOrder(Session, Nothing)
				End If
				' Merged per-order sets can repeat the same product cross-reference. ProductAlt is
				' rebuilt into an empty clone keyed by GUIDProduct and AltProductID, keeping one
				' row per pair.
				Dim MergeSource As DataTable = PickedDataSet.Tables("ProductAlt")
				PickedDataSet.Tables.Remove(MergeSource)
				Dim MergeTarget = MergeSource.Clone()
				PickedDataSet.Tables.Add(MergeTarget)
				Dim MergeIndex As New DataView(MergeTarget, "", "GUIDProduct, AltProductID", DataViewRowState.CurrentRows)

				' A lower rank wins: "P" is 1, primary ALT 2, primary UPC 3, other ALT 4, other
				' UPC 5. An unknown type ranks 0 and so beats all of them.
				Dim RankXReferenceType = Function(Row As DataRow) As Integer
					                         Dim XrefType As String = CStr2(Row("XrefType"))
					                         Dim Primary As Boolean = CBoolean(Row("Primary"), False, False)
					                         Select Case UCase(XrefType)
						                         Case "P"
							                         Return 1
						                         Case "ALT"
							                         Return If(Primary, 2, 4)
						                         Case "UPC"
							                         Return If(Primary, 3, 5)
						                         Case Else
							                         Return 0
					                         End Select
				                         End Function
				For Each Row As DataRow In MergeSource.Rows
					Dim index = MergeIndex.Find(New Object() {Row("GUIDProduct"), Row("AltProductID")})
					Dim r_missing = (index < 0)
					' A row replaces the kept one only when its rank is strictly lower. A
					' non-primary UPC (5) followed by a primary ALT (2) for the same ID ends as
					' the ALT row; ties keep the first row seen.
					Dim r_preferable = (index >= 0) AndAlso (RankXReferenceType(Row) < RankXReferenceType(MergeIndex(index).Row))
					Dim r As DataRow = Nothing
					If r_missing Then
						r = MergeTarget.NewRow()
					ElseIf r_preferable Then
						r = MergeIndex(index).Row
					End If
					' A preferable row is overwritten in place. A missing one is filled first and
					' added only afterwards, since it is new.
					If r IsNot Nothing Then
						r("GUIDProduct") = Row("GUIDProduct")
						r("ProductID") = Row("ProductID")
						r("AltProductID") = Row("AltProductID")
						r("XrefType") = Row("XrefType")
						r("Primary") = Row("Primary")

						If r_missing Then
							MergeTarget.Rows.Add(r)
						End If
					End If
				Next
				' The rebuilt table is accepted so its rows reach the client as unchanged.
				MergeTarget.AcceptChanges()
				Return PickedDataSet
			Else
				Return Dataset
			End If

		End Function

		Private Shared Function GetOrderDataSet(
			ByVal Session As Session,
			ByVal OrderDetailColumns As String,
			ByVal OrderDetailLotColumns As String,
			ByVal Picking As Boolean,
			ByVal WarehouseID As String,
			ByVal GUIDOrder As Guid?) As DataSet

			Dim Source As String
			Dim Sources As New List(Of String)
			Dim Command As SqlCommand
			Dim Dataset As DataSet

			Source = ""

			Sources.Add("Orders")
			' The two __Print columns are zero placeholders. The client sets them, and
			' SubmitOrderPickingDataset reads them to decide what to print after saving.
			Dim OrdersColumns As String = "o.*, GUIDRoute, StopNumber, 0 AS __PrintPackingListCount,0 AS __PrintShippingLabelCount, " & _
				"owfs.Description As WorkFlowStatusDescription,wfs.SortOrder As WorkFlowStatusSortOrder"
			Source =
				"SELECT " & OrdersColumns & " " &
				"FROM Orders AS o " &
				"LEFT JOIN tbOrderWorkFlowStatus AS owfs On o.GUIDOrderWorkFlowStatus = owfs.GUIDOrderWorkFlowStatus " &
				"LEFT JOIN tbWorkFlowStatus AS wfs On owfs.WorkFlowStatus = wfs.WorkFlowStatus " &
				"WHERE GUIDOrder = @GUIDOrder"

			Sources.Add("OrderDetail")

			' @Details holds the chosen line GUIDs once, and the OrderDetail, ProductAlt and
			' OrderDetailLot queries all reuse it.
			Source = Source & " DECLARE @Details TABLE (GUIDOrderDetail UNIQUEIDENTIFIER, InventoryControlType VARCHAR(1) NULL) INSERT INTO @Details"
			If Picking Then
				' Picking takes lines with a scheduled quantity or any component line, excluding
				' line types 'C' and 'D'.
				Source = Source & " SELECT GUIDOrderDetail, od.InventoryControlType FROM tbOrderDetail od LEFT JOIN Product p ON p.GUIDProduct = od.GUIDProduct WHERE GUIDOrder = @GUIDOrder AND (QtyScheduled > 0 OR ComponentLevel > 0) AND LineType <> 'C' AND LineType <> 'D'"
			Else
				' Order entry takes top-level product lines. When @WarehouseID is NULL they come
				' from every warehouse.
				Source = Source & " SELECT GUIDOrderDetail, InventoryControlType FROM tbOrderDetail od LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = od.GUIDWarehouse WHERE GUIDOrder = @GUIDOrder AND LineType = 'P' AND ComponentLevel = 0 AND (WarehouseID = @WarehouseID OR @WarehouseID IS NULL)"
			End If

			' OrderDetailColumns is supplied by the caller and must name columns from these joined
			' sources. Rows come back ordered by ComponentLevel, LineNumber and SubLineNumber.
			Source =
				Source &
				" SELECT " & OrderDetailColumns & " " &
				"FROM OrderDetail LEFT OUTER JOIN " &
				"Product ON " &
				"Product.GUIDProduct = OrderDetail.GUIDProduct LEFT OUTER JOIN tbProductWarehouse ON OrderDetail.GUIDProduct = tbProductWarehouse.GUIDProduct AND OrderDetail.GUIDWarehouse = tbProductWarehouse.GUIDWarehouse " &
				"LEFT OUTER JOIN tbWarehouse AS w ON OrderDetail.GUIDWarehouse = w.GUIDWarehouse " &
				"LEFT OUTER JOIN tbWHLocation ON tbWHLocation.GUIDWHLocation = OrderDetail.GUIDWHLocation " &
				"WHERE GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM @Details) " &
				"ORDER BY ComponentLevel, LineNumber, SubLineNumber"

			Sources.Add("ProductAlt")
			' The UNION ALL adds each product's own ProductID as a primary 'P' cross-reference, so
			' every product has at least that row and a scan can match either ID. DISTINCT drops
			' exact repeats.
			Source =
				Source &
				" SELECT DISTINCT p.GUIDProduct, p.ProductID, pa.AltProductID, pa.XrefType, pa.[Primary]" &
				" FROM tbOrderDetail od" &
				" INNER JOIN tbProduct p" &
				" ON p.GUIDProduct = od.GUIDProduct" &
				" LEFT JOIN (SELECT GUIDProduct, AltProductID, XrefType, [Primary] FROM tbProductAlt" &
				" UNION ALL SELECT GUIDProduct, ProductID AS AltProductID, 'P' AS XrefType, 1 AS [Primary] FROM tbProduct) pa" &
				" ON pa.GUIDProduct = p.GUIDProduct" &
				" WHERE od.GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM @Details)"

			Sources.Add("OrderDetailLot")

			' Only lots not yet invoiced (GUIDInvoiceDetail IS NULL) are returned.
			Source =
				Source &
				" SELECT " & OrderDetailLotColumns & " " &
				"FROM tbOrderDetailLot odl " &
				"INNER JOIN tbOrderDetail od ON od.GUIDOrderDetail = odl.GUIDOrderDetail " &
				"LEFT JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = odl.GUIDINVLotSerial " &
				"LEFT JOIN tbWHLocation ON tbWHLocation.GUIDWHLocation = odl.GUIDWHLocation " &
				"WHERE GUIDInvoiceDetail IS NULL AND odl.GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM @Details)"

			Sources.Add("tbNotes")
			Source = Source & " SELECT GUIDNotes, Note, ReminderDate, AssignedTo, DateAdded, AddedBy " &
							  "FROM tbNotes " &
							  "WHERE GUIDLink = @GUIDOrder"

			' The HandheldTicket query has no order filter, so every picking dataset carries the
			' same rows. GetOrdersToPick relies on this when it drops the table before merging.
			If Picking Then
				Sources.Add("HandheldTicket")
				Source = Source & " SELECT * FROM tbHandheldTicket WHERE ModuleID = 'OrderPicking'"
			End If

			Command = New SqlClient.SqlCommand

			' A missing GUIDOrder binds as NULL and matches no order, which yields empty tables
			' with their schemas. An empty WarehouseID binds as NULL, and only the non-picking
			' line query uses it.
			Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = NullIfNothing(GUIDOrder)
			Command.Parameters.Add("@WarehouseID", SqlDbType.VarChar).Value = NullIf(WarehouseID, "")

			Command.CommandText = Source

			Dataset = Session.Connections.ReturnDataSet(Command, Sources.ToArray(), False)

			If Picking Then
				Dim Orders As DataTable = Dataset.Tables("OrderDetail")
				' SortView processes lines by ascending ComponentLevel, and Lines is a GUID index
				' of the rows still current. A deleted parent therefore disappears from Lines
				' before its children are examined, and removal cascades down the levels.
				Dim SortView As New DataView(Orders, "", "ComponentLevel", DataViewRowState.CurrentRows)
				Dim Lines As New DataView(Orders, "", "GUIDOrderDetail", DataViewRowState.CurrentRows)
				Dim Row As DataRow
				Dim A As Integer
				Dim Deleted As Boolean

				A = 0
				Do While A < SortView.Count
					Row = SortView(A).Row
					Deleted = False

					If Not IsDBNull(Row("GUIDParentOrderDetail")) Then
						' A component whose parent line is absent from the set is dropped, for
						' example when the parent had no scheduled quantity.
						If Lines.Find(Row("GUIDParentOrderDetail")) < 0 Then
							' A is not advanced after a delete, because CurrentRows views drop
							' deleted rows and the next row moves into index A.
							Row.Delete()
							Deleted = True
						End If
					End If

					If Not Deleted Then
						' Components are indented two spaces per level. A level-2 component shows
						' four spaces before its ProductID.
						Row("DisplayProductID") = Space(CInt2(Row("ComponentLevel")) * 2) & Row("ProductID")
						A = A + 1
					End If
				Loop

				' AcceptChanges purges the deleted rows and makes the computed DisplayProductID
				' count as unchanged. SubmitOrderPickingDataset acts only on Modified detail rows,
				' so server-side edits must not look like client edits.
				Orders.AcceptChanges()

				' SortOrder values are computed, then accepted for the same reason as above.
				SetPickingSortOrder(Orders)
				Orders.AcceptChanges()

				' These relations link order to lines, parent line to component lines, and line to
				' lots. Adding a relation also creates constraints, so every child value must have
				' a parent row in the set.
				Dataset.Relations.Add(Dataset.Tables("Orders").Columns("GUIDOrder"), Dataset.Tables("OrderDetail").Columns("GUIDOrder"))
				Dataset.Relations.Add(Dataset.Tables("OrderDetail").Columns("GUIDOrderDetail"), Dataset.Tables("OrderDetail").Columns("GUIDParentOrderDetail"))
				Dataset.Relations.Add(Dataset.Tables("OrderDetail").Columns("GUIDOrderDetail"), Dataset.Tables("OrderDetailLot").Columns("GUIDOrderDetail"))
			End If

			Return Dataset
		End Function

		''' <summary>
		''' Compares two values that may be DBNull. Two DBNulls are equal, one DBNull against a
		''' value is unequal, and two values are compared with late-bound "=".
		''' </summary>
		Private Shared Function IsEqual(ByVal A As Object, ByVal B As Object) As Boolean
			If IsDBNull(A) Or IsDBNull(B) Then
				Return IsDBNull(A) And IsDBNull(B)
			Else
				Return A = B
			End If
		End Function

		''' <summary>
		''' Numbers the children of GUIDParentOrderDetail depth-first, giving each child the next
		''' SortOrder and recursing into its components before moving to the next sibling. Top lines
		''' A and B, with A having A1 and A2, become A=0, A1=1, A2=2, B=3. SortOrder is ByRef so the
		''' counter carries through the recursion.
		''' </summary>
		Private Shared Sub SetPickingSortOrderB(
			ByVal SortedLines As DataView,
			ByVal RowIndexByGUIDParentOrderDetail As Hashtable,
			ByVal GUIDParentOrderDetail As Object,
			ByRef SortOrder As Integer)

			Dim Index As Integer

			' A parent missing from the index has no children, which ends the recursion.
			If RowIndexByGUIDParentOrderDetail.Contains(GUIDParentOrderDetail) Then
				Index = CInt(RowIndexByGUIDParentOrderDetail(GUIDParentOrderDetail))

				' SortedLines groups rows by GUIDParentOrderDetail, so a parent's children are
				' contiguous from the indexed start. The loop stops at the first row that belongs
				' to another parent.
				Do While Index < SortedLines.Count()
					If IsEqual(SortedLines(Index)("GUIDParentOrderDetail"), GUIDParentOrderDetail) Then
						SortedLines(Index)("SortOrder") = SortOrder
						SortOrder = SortOrder + 1
						SetPickingSortOrderB(SortedLines, RowIndexByGUIDParentOrderDetail, SortedLines(Index)("GUIDOrderDetail"), SortOrder)
					Else
						Exit Do
					End If

					Index = Index + 1
				Loop
			End If
		End Sub

		''' <summary>
		''' Siblings are ordered by ProductID, then Location, then LineNumber and SubLineNumber. The
		''' pick sequence within a parent therefore follows product and location rather than line
		''' order.
		''' </summary>
		Private Shared Sub SetPickingSortOrder(ByVal OrderDetails As DataTable)
			Dim SortOrder As Integer
			Dim SortedLines As DataView
			Dim RowIndexByGUIDParentOrderDetail As New Hashtable
			Dim Index As Integer

			SortedLines =
				New DataView(
					OrderDetails,
					"",
					"GUIDParentOrderDetail, ProductID, Location, LineNumber, SubLineNumber",
					DataViewRowState.CurrentRows)

			' Records the first view position of each parent GUID. DBNull.Value is a single shared
			' instance, so it works as the key for top-level lines.
			For Index = 0 To SortedLines.Count() - 1
				With SortedLines(Index)
					If Not RowIndexByGUIDParentOrderDetail.Contains(.Item("GUIDParentOrderDetail")) Then
						RowIndexByGUIDParentOrderDetail(.Item("GUIDParentOrderDetail")) = Index
					End If
				End With
			Next

			SortOrder = 0
			' Starting from DBNull numbers the top-level lines first. Rows whose parent is not in
			' the table are never reached, but GetOrderDataSet has already deleted those.
			SetPickingSortOrderB(SortedLines, RowIndexByGUIDParentOrderDetail, DBNull.Value, SortOrder)
		End Sub

		Public Shared Function GetOrderWorkFlowStatusList(ByVal Session As Session, ByVal Columns As String) As DataSet
			' Returns the requested columns of every workflow status ordered by Abbreviation.
			' Columns is inserted into the SQL text as given.
			Return Session.Connections.ReturnDataSet("Select " & Columns & " From tbOrderWorkFlowStatus Order By Abbreviation", "OrderWorkFlowStatus", False)
		End Function

		''' <summary>
		''' Treats each character of WorkflowStatusCodes as one status code and skips single quotes.
		''' "IP" becomes "tbOrderWorkFlowStatus.WorkFlowStatus In ('I', 'P')". An empty or all-quote
		''' string returns "" so callers add no filter, and repeated codes are kept.
		''' </summary>
		Private Shared Function GetOrderWorkFlowStatusWhereClause(ByVal WorkflowStatusCodes As String) As String
			Dim WorkFlowStatusList As String
			Dim A As Integer
			Dim Code As String

			WorkFlowStatusList = ""
			For A = 1 To Len(WorkflowStatusCodes)
				Code = Mid(WorkflowStatusCodes, A, 1)
				If Code = "'" Then
					Continue For
				End If
				If WorkFlowStatusList <> "" Then
					WorkFlowStatusList = WorkFlowStatusList & ", "
				End If
				WorkFlowStatusList = WorkFlowStatusList & "'" & Code & "'"
			Next

			If WorkFlowStatusList <> "" Then
				WorkFlowStatusList = "tbOrderWorkFlowStatus.WorkFlowStatus In (" & WorkFlowStatusList & ")"
			End If

			Return WorkFlowStatusList
		End Function

		Public Shared Function GetOrderWorkFlowStatusList(
			ByVal Session As Session,
			ByVal Columns As String,
			ByVal WorkflowStatusCodes As String) As DataSet
			Dim Command As New sqlClient.sqlCommand
			Dim OrderWorkFlowStatusWhereClause As String = GetOrderWorkFlowStatusWhereClause(WorkflowStatusCodes)
			' With no codes there is no WHERE clause, and every status is returned.
			If OrderWorkFlowStatusWhereClause <> "" Then
				OrderWorkFlowStatusWhereClause = "Where " & OrderWorkFlowStatusWhereClause
			End If
			Command.CommandText = "Select " & Columns & " From tbOrderWorkFlowStatus " & OrderWorkFlowStatusWhereClause & " Order By Abbreviation"
			Return Session.Connections.ReturnDataSet(Command, "OrderWorkFlowStatus", False)
		End Function


		' Return Order Workflow Status record identified by GUID
		Public Shared Function GetOrderWorkFlowStatus(
			ByVal Session As Session,
			ByVal GUIDOrderWorkFlowStatus As Guid,
			ByVal Columns As String) As DataSet

			Dim Command As New SqlClient.SqlCommand
			Dim Dataset As DataSet

			Command.CommandText = "Select " & Columns & " From tbOrderWorkFlowStatus Where GUIDOrderWorkFlowStatus=@GUIDOrderWorkFlowStatus"
			Command.Parameters.Add("@GUIDOrderWorkFlowStatus", SqlDbType.UniqueIdentifier).Value = GUIDOrderWorkFlowStatus
			Dataset = Session.Connections.ReturnDataSet(Command, "OrderWorkFlowStatus", False)
			Return Dataset
		End Function

		''' <summary>
		''' Returns the status code of the first matching row. It expects the GUID to exist, since
		''' with no row Rows(0) raises an exception.
		''' </summary>
		Private Shared Function GetOrderWorkFlowStatus(ByVal Session As Session, ByVal GUIDOrderWorkFlowStatus As Guid) As String
			Dim Row As DataRow
			Dim Table As DataTable

			Dim Dataset As DataSet = GetOrderWorkFlowStatus(Session, GUIDOrderWorkFlowStatus, "*")
			Table = Dataset.Tables(0)
			Row = Table.Rows(0)
			Return Row("WorkFlowStatus")
		End Function


		''' <summary>
		''' Indexes a line and all of its nested subcomponents by GUID. Keys go through
		''' StringToDBGUID so that lookups with the Guid values read from dataset rows find them.
		''' </summary>
		Private Shared Sub CreateGUIDOrderDetailIndex(
			ByVal SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail,
			ByVal Index As Hashtable)

			Index(StringToDBGUID(SalesOrderDetail.GUIDOrderDetail)) = SalesOrderDetail

			For Each SalesOrderDetailSubcomponent As ACCTivate.Documents.SalesOrderDetail In SalesOrderDetail.Subcomponents
				CreateGUIDOrderDetailIndex(SalesOrderDetailSubcomponent, Index)
			Next
		End Sub


		''' <summary>
		''' Builds the line index over the whole order, including subcomponents at every depth.
		''' </summary>
		Private Shared Function CreateGUIDOrderDetailIndex(
			ByVal SalesOrder As ACCTivate.Documents.SalesOrder) As Hashtable

			Dim Index As New Hashtable

			For Each SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail In SalesOrder.SalesOrderDetails
				CreateGUIDOrderDetailIndex(SalesOrderDetail, Index)
			Next

			Return Index
		End Function


		''' <summary>
		''' Indexes the lots of a line and of all its nested subcomponents by lot GUID, converted
		''' the same way as line keys.
		''' </summary>
		Private Shared Sub CreateGUIDOrderDetailLotIndex(
			ByVal SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail,
			ByVal Index As Hashtable)

			For Each SalesOrderDetailLot As ACCTivate.Documents.SalesOrderDetailLot In SalesOrderDetail.SalesOrderDetailLots
				Index(StringToDBGUID(SalesOrderDetailLot.GUIDOrderDetailLot)) = SalesOrderDetailLot
			Next

			For Each SalesOrderDetailSubcomponent As ACCTivate.Documents.SalesOrderDetail In SalesOrderDetail.Subcomponents
				CreateGUIDOrderDetailLotIndex(SalesOrderDetailSubcomponent, Index)
			Next
		End Sub


		Private Shared Function CreateGUIDOrderDetailLotIndex(
			ByVal SalesOrder As ACCTivate.Documents.SalesOrder) As Hashtable

			Dim Index As New Hashtable

			For Each SalesOrderDetail As ACCTivate.Documents.SalesOrderDetail In SalesOrder.SalesOrderDetails
				CreateGUIDOrderDetailLotIndex(SalesOrderDetail, Index)
			Next

			Return Index
		End Function


		''' <summary>
		''' Applies a picking dataset back to each order it holds. Detail quantities, weights and
		''' locations are updated, and lot rows are added, changed or deleted. Each order runs in
		''' its own transaction and is printed after its commit. Orders and lines cannot be added or
		''' deleted through this path.
		''' </summary>
		Public Shared Sub SubmitOrderPickingDataset(ByVal Session As Session, ByVal PickedDataSet As DataSet)
			' Implements the submission of an order picking dataset.
			Dim OrderDetailIndex As Hashtable
			Dim OrderLotIndex As Hashtable

			Dim OrderTable As DataTable = PickedDataSet.Tables("Orders")
			Dim OrderRow As DataRow

			Dim OrderDetailTable As DataTable = PickedDataSet.Tables("OrderDetail")
			' The view includes Deleted rows so that client deletions can be detected and rejected
			' below. It is sorted by ComponentLevel so parent lines come before their components.
			Dim OrderDetailView As New DataView(
				OrderDetailTable,
				"",
				"ComponentLevel",
				DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
			Dim OrderDetailRow As DataRowView
			Dim OrderDetailRow2 As DataRow
			Dim OrderDetail As ACCTivate.Documents.SalesOrderDetail

			Dim OrderDetailLotTable As DataTable = PickedDataSet.Tables("OrderDetailLot")
			Dim OrderDetailLotRow As DataRow

			Dim OrderGUID As Guid
			Dim OldOrderWorkFlowStatusGUID As Guid
			Dim OldOrderWorkFlowStatusString As String

			Dim A As Integer

			Dim PrintPackingList As Boolean
			Dim PrintShippingLabels As Integer

			Dim NoteTable As DataTable = PickedDataSet.Tables("tbNotes")

			Dim UseMultipleBinLocations As Boolean

			UseMultipleBinLocations =
			 Session.Company.GetOptionBool("Inventory", "MultipleBinLocations")

			' A transaction per order means an error on a later order leaves the earlier orders
			' committed.
			For A = 0 To OrderTable.Rows.Count() - 1
				Using Transaction As Transaction = Session.Connections.BeginTransaction()
					Dim Order As SalesOrder

					' The print flags are reset per order, so an unchanged order commits nothing
					' and prints nothing.
					PrintPackingList = False
					PrintShippingLabels = 0

					OrderRow = OrderTable.Rows(A)

					If OrderRow.RowState() = DataRowState.Added Then
						Throw New ACCTivateException("Cannot create orders using the order picking module")
					End If

					If OrderRow.RowState() = DataRowState.Deleted Then
						Throw New ACCTivateException("Cannot delete orders using the order picking module")
					End If

					If OrderRow.RowState() = DataRowState.Modified Then
						OrderGUID = OrderRow("GUIDOrder")

						' The status is read from the row's current version, the value as the
						' client left it. When it is 'P', the quantity transfer below applies.
						If IsDBNull(OrderRow("GUIDOrderWorkFlowStatus")) Then
							OldOrderWorkFlowStatusString = ""
						Else
							OldOrderWorkFlowStatusGUID = OrderRow("GUIDOrderWorkFlowStatus")

							OldOrderWorkFlowStatusString = GetOrderWorkFlowStatus(Session, OldOrderWorkFlowStatusGUID)
						End If

						' The stored order is reloaded by GUID, and the client's values are
						' applied on top of it.
						Order = New SalesOrder(Session, "" & DBGUIDToString(OrderGUID), True)

						If Not IsDBNull(OrderRow("GUIDOrderWorkFlowStatus")) Then
							Order.GUIDOrderWorkFlowStatus = DBGUIDToString(OldOrderWorkFlowStatusGUID)
						End If

						Order.WorkFlowStatusChangedBy = "" & OrderRow("WorkFlowStatusChangedBy")
						Order.WorkFlowStatusDate = OrderRow("WorkFlowStatusDate")
						Order.SpecialInstructions = "" & OrderRow("SpecialInstructions")
						Order.ShippingInstructions = OrderRow("ShippingInstructions")

						' This index covers only this order's lines. Detail rows of other orders
						' in the dataset find Nothing and are skipped, but their Added or Deleted
						' state is still rejected during each order's pass.
						OrderDetailIndex = CreateGUIDOrderDetailIndex(Order)

						For Each OrderDetailRow In OrderDetailView
							OrderDetailRow2 = OrderDetailRow.Row

							If OrderDetailRow2.RowState() = DataRowState.Added Then
								Throw New ACCTivateException("Cannot create order details using the order picking module")
							End If

							If OrderDetailRow2.RowState() = DataRowState.Deleted Then
								Throw New ACCTivateException("Cannot delete order details using the order picking module")
							End If

							If OrderDetailRow2.RowState() = DataRowState.Modified Then
								OrderDetail = OrderDetailIndex(OrderDetailRow2("GUIDOrderDetail"))

								If OrderDetail IsNot Nothing Then

									' Under status 'P' the picked count moves into QtyScheduled
									' and QtyPicked is reset to 0. Otherwise the picked count is
									' stored as QtyPicked, with null treated as 0.
									If OldOrderWorkFlowStatusString = "P" Then
										' Transfer to scheduled
										OrderDetail.QtyScheduled = ZeroIfNull(OrderDetailRow2("QtyPicked"))
										OrderDetail.QtyPicked = 0
									Else
										OrderDetail.QtyPicked = ZeroIfNull(OrderDetailRow2("QtyPicked"))
									End If

									OrderDetail.Weight = NothingIfNull(OrderDetailRow2("Weight"))

									If UseMultipleBinLocations Then
										' The location is resolved against the row's own
										' GUIDWarehouse. The normalized string, "" for null, is
										' written back to the row.
										Dim Location As String = "" & OrderDetailRow2("Location")
										OrderDetail.GUIDWHLocation = "" &
										  DBGUIDToString(
										   Session.Company.GetGUIDWHLocation(OrderDetailRow2("GUIDWarehouse"), Location, True))
										OrderDetailRow2("Location") = Location
									End If

								End If
							End If
						Next

						OrderLotIndex = CreateGUIDOrderDetailLotIndex(Order)

						' Added lots attach to their line only if that line belongs to this order.
						' Modified lots are found by their own GUID. Deleted rows need the
						' Original version because a deleted row's current values cannot be read.
						' Unchanged rows are skipped.
						For Each OrderDetailLotRow In OrderDetailLotTable.Rows
							Dim OrderDetail2 As ACCTivate.Documents.SalesOrderDetail = Nothing
							Dim OrderDetailLot2 As ACCTivate.Documents.SalesOrderDetailLot = Nothing

							If OrderDetailLotRow.RowState() = DataRowState.Added Then
								OrderDetail2 = OrderDetailIndex(OrderDetailLotRow("GUIDOrderDetail"))
								If OrderDetail2 IsNot Nothing Then
									OrderDetailLot2 = OrderDetail2.CreateSalesOrderDetailLot()
								End If
							ElseIf OrderDetailLotRow.RowState() = DataRowState.Modified Then
								OrderDetailLot2 = OrderLotIndex(OrderDetailLotRow("GUIDOrderDetailLot"))
							ElseIf OrderDetailLotRow.RowState() = DataRowState.Deleted Then
								OrderDetailLot2 =
								 OrderLotIndex(OrderDetailLotRow("GUIDOrderDetailLot", DataRowVersion.Original))
								If OrderDetailLot2 IsNot Nothing Then
									OrderDetailLot2.Delete()
									' The lot is set to Nothing after Delete so the field copy
									' below does not run on a deleted lot.
									OrderDetailLot2 = Nothing
								End If
							End If

							If OrderDetailLot2 IsNot Nothing Then
								' Null client values become "", 0 or Nothing, so this path clears
								' fields rather than keeping stored values the way SubmitOrder
								' does.
								OrderDetailLot2.LotNumber = "" & OrderDetailLotRow("LotNumber")
								OrderDetailLot2.Location = "" & OrderDetailLotRow("Location")
								OrderDetailLot2.Quantity = ZeroIfNull(OrderDetailLotRow("Quantity"))
								OrderDetailLot2.ExpirationDate = NothingIfNull(OrderDetailLotRow("ExpirationDate"))
								OrderDetailLot2.Reference = "" & OrderDetailLotRow("Reference")
								OrderDetailLot2.Specification = "" & OrderDetailLotRow("Specification")
								OrderDetailLot2.Weight = ZeroIfNull(OrderDetailLotRow("Weight"))
							End If
						Next

						Order.Update(False)

						' The packing-list count is stored in a Boolean, so any non-zero count
						' prints one packing list. The label count keeps its number and is passed
						' on as the copy count.
						PrintPackingList = FalseIfNull(OrderRow("__PrintPackingListCount"))
						PrintShippingLabels = ZeroIfNull(OrderRow("__PrintShippingLabelCount"))

					End If

					Transaction.Commit()

					If PrintPackingList Then
						' Printing runs after Commit and uses the GUID read from this order's row.
						Mobile.Order.PrintPackingList(Session, OrderGUID)
					End If

					If PrintShippingLabels > 0 Then
						Mobile.Order.PrintShippingLabels(Session, OrderGUID, PrintShippingLabels)
					End If
				End Using
			Next
		End Sub

		''' <summary>
		''' Packs the values captured by SetOrderWorkFlowStatus into a one-row "tbOrder" table. The
		''' order's GUID goes into the OldGUIDOrder column.
		''' </summary>
		Private Shared Function CreateOldOrderWorkFlowStatusRecord(
			ByVal GUIDOrder As Object,
			ByVal OldGUIDOrderWorkFlowStatus As Object,
			ByVal OldWorkFlowStatusChangedBy As Object,
			ByVal OldWorkFlowStatusDate As Object,
			ByVal OldPickedBy As Object,
			ByVal NewWorkFlowStatusDate As Object) As DataSet

			Dim Dataset As New DataSet()
			Dim Table As New DataTable()

			Table.TableName = "tbOrder"
			Table.Columns.Add("OldGUIDOrder", GetType(System.Guid))
			Table.Columns.Add("OldGUIDOrderWorkFlowStatus", GetType(System.Guid))
			Table.Columns.Add("OldWorkFlowStatusChangedBy", GetType(String))
			Table.Columns.Add("OldWorkFlowStatusDate", GetType(Date))
			Table.Columns.Add("OldPickedBy", GetType(String))
			Table.Columns.Add("NewWorkFlowStatusDate", GetType(Date))

			Table.Rows.Add(New Object() {GUIDOrder, OldGUIDOrderWorkFlowStatus, OldWorkFlowStatusChangedBy, OldWorkFlowStatusDate, OldPickedBy, NewWorkFlowStatusDate})

			Dataset.Tables.Add(table)

			Return Dataset
		End Function

		''' <summary>
		''' This function sets the specified order's workflow status.
		''' </summary>
		''' <param name="Session">The current session context.</param>
		''' <param name="LogonID">The current user's logon id.</param>
		''' <param name="GUIDOrder">The GUID of the order to be changed.</param>
		''' <param name="GUIDOrderWorkFlowStatus">The GUID of the new order workflow status (shouldn't be Nothing)</param>
		''' <returns>A dataset with the previous workflow status values if the order's workflow status changed, Nothing otherwise</returns>
		''' <remarks></remarks>
		Public Shared Function SetOrderWorkFlowStatus(
			ByVal Session As Session,
			ByVal LogonID As String,
			ByVal GUIDOrder As Guid,
			ByVal GUIDOrderWorkFlowStatus As Object,
			ByVal WorkflowStatusDateIsOnOrBeforeThisDate As Object) As DataSet

			Dim Command As New SqlClient.SqlCommand
			Dim Table As String

			' One UPDATE both reads and writes. In T-SQL, "@var = column" in a SET list takes the
			' column's pre-update value, so the Old outputs hold what was there before.
			' BeingPickedBy becomes LogonID only when the new status code is 'I', and is cleared
			' otherwise.
			Table = "UPDATE tbOrders SET @OldGUIDOrderWorkFlowStatus = GUIDOrderWorkFlowStatus, GUIDOrderWorkFlowStatus = @GUIDOrderWorkFlowStatus, @OldWorkFlowStatusChangedBy = WorkFlowStatusChangedBy, WorkFlowStatusChangedBy = @WorkFlowStatusChangedBy, @OldWorkFlowStatusDate = WorkFlowStatusDate, WorkFlowStatusDate = @WorkFlowStatusDate, @OldBeingPickedBy = BeingPickedBy, BeingPickedBy = CASE WHEN (SELECT WorkFlowStatus FROM tbOrderWorkFlowStatus WHERE GUIDOrderWorkFlowStatus = @GUIDOrderWorkFlowStatus) = 'I' THEN @BeingPickedBy ELSE NULL END WHERE GUIDOrder = @GUIDOrder"
			' With a date given, only an order whose stored WorkflowStatusDate is on or before it
			' is changed. Otherwise no row is affected and the method returns Nothing.
			If WorkflowStatusDateIsOnOrBeforeThisDate IsNot Nothing Then
				Table = Table & " AND WorkflowStatusDate <= @WorkflowStatusDateIsOnOrBeforeThisDate"
				Command.Parameters.Add("@WorkflowStatusDateIsOnOrBeforeThisDate", SqlDbType.DateTime).Value =
				 WorkflowStatusDateIsOnOrBeforeThisDate
			End If

			Command.CommandText = Table
			Command.CommandType = CommandType.Text

			Command.Parameters.Add("@OldGUIDOrderWorkFlowStatus", SqlDbType.UniqueIdentifier).Direction =
			 ParameterDirection.Output
			' A Nothing status binds as NULL, which clears the order's workflow status.
			Command.Parameters.Add("@GUIDOrderWorkFlowStatus", SqlDbType.UniqueIdentifier).Value =
			 If(GUIDOrderWorkFlowStatus, DBNull.Value)
			Command.Parameters.Add("@OldWorkFlowStatusChangedBy", SqlDbType.VarChar).Direction = ParameterDirection.Output
			' String output parameters need an explicit Size. Both are sized to 5 characters.
			Command.Parameters("@OldWorkFlowStatusChangedBy").Size = 5
			Command.Parameters.Add("@WorkFlowStatusChangedBy", SqlDbType.VarChar).Value = LogonID
			Command.Parameters.Add("@OldWorkFlowStatusDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
			Command.Parameters.Add("@WorkFlowStatusDate", SqlDbType.DateTime).Value = Now
			Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
			Command.Parameters.Add("@OldBeingPickedBy", SqlDbType.VarChar).Direction = ParameterDirection.Output
			Command.Parameters("@OldBeingPickedBy").Size = 5
			Command.Parameters.Add("@BeingPickedBy", SqlDbType.VarChar).Value = LogonID

			' The command runs on the session's current connection and transaction, so committing
			' is left to the caller.
			Command.Connection = Session.Connections.ConnectionADODotNet
			Command.Transaction = Session.Connections.TransactionADODotNet

			If Command.ExecuteNonQuery() > 0 Then
				Dim OldGUIDOrderWorkFlowStatus As Object
				Dim OldWorkFlowStatusChangedBy As Object
				Dim OldWorkFlowStatusDate As Object
				Dim OldPickedBy As Object
				Dim WorkFlowStatusDate As Object

				OldGUIDOrderWorkFlowStatus = Command.Parameters("@OldGUIDOrderWorkFlowStatus").Value
				OldWorkFlowStatusChangedBy = Command.Parameters("@OldWorkFlowStatusChangedBy").Value
				OldWorkFlowStatusDate = Command.Parameters("@OldWorkFlowStatusDate").Value
				OldPickedBy = Command.Parameters("@OldBeingPickedBy").Value
				' The new date is read back from the input parameter, giving the same Now value
				' that was written to the row.
				WorkFlowStatusDate = Command.Parameters("@WorkFlowStatusDate").Value

				Return CreateOldOrderWorkFlowStatusRecord(
					GUIDOrder,
					OldGUIDOrderWorkFlowStatus,
					OldWorkFlowStatusChangedBy,
					OldWorkFlowStatusDate,
					OldPickedBy,
					WorkFlowStatusDate)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' This function returns the requested columns of the Orders record of a particular order.
		''' </summary>
		''' <param name="Session">The current session context.</param>
		''' <param name="GUIDOrder">The GUID of the order to be retrieved.</param>
		''' <remarks></remarks>
		Private Shared Function GetOrdersRecord(
			ByVal Session As Session,
			ByVal GUIDOrder As Guid,
			ByVal Columns As String) As DataSet

			Dim Command As New SqlClient.SqlCommand
			Dim Dataset As DataSet

			' Columns comes from the caller and is inserted into the SQL text as given.
			Command.CommandText = "SELECT " & Columns & " FROM Orders WHERE GUIDOrder=@GUIDOrder"
			Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
			Dataset = Session.Connections.ReturnDataSet(Command, "Orders", False)
			Return Dataset
		End Function

		''' <summary>
		''' Defines the picking column lists and loads the order with Picking = True. A null GUID
		''' returns empty tables with the full picking schema.
		''' </summary>
		Public Shared Function GetOrderPickingDatasetFromGUIDOrder(
		 ByVal Session As Session,
		 ByVal GUIDOrder As Guid?) As DataSet

			Dim UseMultipleBinLocations As Boolean
			Dim LocationExpression As String

			UseMultipleBinLocations =
				Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") And Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.MPBL)

			' With bin locations the line's own bin description is shown. Otherwise the product's
			' location in that warehouse is shown.
			If UseMultipleBinLocations Then
				LocationExpression = "OrderDetail.GUIDWHLocation, (SELECT Description FROM tbWHLocation WHERE GUIDWHLocation = OrderDetail.GUIDWHLocation) AS Location"
			Else
				LocationExpression = "tbProductWarehouse.Location"
			End If

			' SortOrder 0 and DisplayProductID '' are placeholders that GetOrderDataSet fills.
			Dim OrdersColumns As String =
			 "GUIDOrder, 0 AS SortOrder, " &
			 "LineNumber, " &
			 "SubLineNumber, " &
			 "ComponentLevel, " &
			 "ComponentQuantity, " &
			 "OrderDetail.GUIDProduct, " &
			 "OrderDetail.ProductID, " &
			 "'' As DisplayProductID, " &
			 "QtyScheduled, " &
			 "CASE WHEN Product.InventoryControlType IN ('#', 'L', 'N') THEN (SELECT COALESCE(SUM(Quantity), 0) AS QtyPicked FROM tbOrderDetailLot WHERE tbOrderDetailLot.GUIDOrderDetail = OrderDetail.GUIDOrderDetail AND tbOrderDetailLot.GUIDInvoiceDetail IS NULL) ELSE QtyPicked END AS QtyPicked, " &
			 "QtyOrdered, " &
			 "DisplayQtyScheduled, " &
			 "CASE WHEN Product.InventoryControlType IN ('#', 'L', 'N') THEN (SELECT COALESCE(SUM(Quantity), 0) AS QtyPicked FROM tbOrderDetailLot WHERE tbOrderDetailLot.GUIDOrderDetail = OrderDetail.GUIDOrderDetail AND tbOrderDetailLot.GUIDInvoiceDetail IS NULL) ELSE QtyPicked END / CASE DisplayUnitFactor WHEN 0 THEN 1 ELSE DisplayUnitFactor END AS DisplayQtyPicked, " &
			 "DisplayQtyOrdered, " &
			 "OrderDetail.Unit, " &
			 "DisplayUnit, " &
			 "DisplayUnitFactor, " &
			 "GUIDOrderDetail, " &
			 "GUIDParentOrderDetail, " &
			 "w.WarehouseID AS Warehouse, " &
			 "OrderDetail.GUIDWarehouse, " &
			 "OrderDetail.InventoryControlType, " &
			 "LineType, " &
			 "OrderDetail.Description, " &
			 LocationExpression & ", " &
			 "Product.ShipCompleteLots, " &
			 "Product.UPC, " &
			 "Product.AlternateProductID, " &
			 "(SELECT CASE WHEN Count(VariableQuantity) > 0 THEN 1 ELSE 0 END AS VariableQuantity FROM tbProductComponent WHERE ComponentGUIDProduct = OrderDetail.GUIDProduct AND GUIDProduct = (SELECT GUIDProduct FROM tbOrderDetail WHERE GUIDOrderDetail = OrderDetail.GUIDParentOrderDetail) AND VariableQuantity <> 0) AS VariableQuantity, " &
			 "Product.AssemblyType, " &
			 " (SELECT pu.FactorBasis FROM tbProductUnit pu WHERE BaseUnit = OrderDetail.Unit AND Unit = OrderDetail.PriceUnit) AS PriceFactorBasis, " &
			 "OrderDetail.Weight, " &
			 "OrderDetail.PriceUnit"

			' Lot locations follow the same option: the bin description with bin locations, or the
			' lot's own location otherwise.
			Dim OrderDetailLotColumns As String =
			  "GUIDOrderDetailLot, GUIDOrder, odl.GUIDOrderDetail, Number AS LotNumber, Quantity, " &
			  If(UseMultipleBinLocations, "tbWHLocation.Description AS Location", "ls.Location") &
			  ", ls.ExpirationDate, ls.Reference, ls.Specification, odl.Weight"

			Return GetOrderDataSet(
			 Session, OrdersColumns, OrderDetailLotColumns, True, "", GUIDOrder)
		End Function

		Public Shared Function GetOrderPickingDataset(
		 ByVal Session As Session,
		 ByVal OrderNumber As String) As DataSet

			' Resolves the order number to a GUID first, using the session's transaction.
			Return GetOrderPickingDatasetFromGUIDOrder(Session, GetGUIDOrderFromOrderNumber(Session, OrderNumber))

		End Function

		''' <summary>
		''' Returns open ('O') or 'B' picklists in the warehouse that nobody holds or that this user
		''' holds, oldest first.
		''' </summary>
		Public Shared Function GetPicklistsByWarehouse(ByVal Session As Session, ByVal GUIDWarehouse As Guid) As DataTable
			Dim Command As New SqlClient.SqlCommand
			Dim Source As String

			Source =
			 " SELECT * FROM Picklist" &
			 " WHERE GUIDWarehouse = @GUIDWarehouse" &
			 " AND (COALESCE(BeingPickedBy, '') = '' OR BeingPickedBy = @BeingPickedBy)" &
			 " AND PicklistStatus IN ('O', 'B')" &
			 " ORDER BY CreatedDate"
			Command = New SqlClient.SqlCommand(Source)
			Command.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = GUIDWarehouse
			Command.Parameters.Add("@BeingPickedBy", SqlDbType.VarChar, 3).Value = Session.User.LogonID
			Return Session.Connections.ReturnDataTable(Command, "Picklist", False)
		End Function

		''' <summary>
		''' Runs one batch that picks the oldest picklist matching WhereClause and claims it for
		''' this user when it is unheld or already theirs. It then returns the picklist, its orders,
		''' details, lots, lot/serial records and product IDs. The SELECTs do not depend on the
		''' claim succeeding, so a picklist held by someone else is still returned unchanged.
		''' </summary>
		Private Shared Function GetPicklistByWhereClause(
		 ByVal Session As Session,
		 ByVal WhereClause As String) As DataSet
			Dim Command As SqlClient.SqlCommand
			Dim Source As String

			Command = New SqlClient.SqlCommand
			' WhereClause is inserted into the SQL text as given. When nothing matches,
			' @GUIDPicklist stays NULL and every result set comes back empty.
			Source =
				" DECLARE @GUIDPicklist UNIQUEIDENTIFIER" &
				" SELECT @GUIDPicklist = (" &
				"SELECT TOP 1 GUIDPicklist FROM Picklist" &
				" WHERE " & WhereClause &
				" ORDER BY CreatedDate)" &
				" DECLARE @GUIDProducts TABLE (GUIDProduct UNIQUEIDENTIFIER NOT NULL)" &
				" INSERT INTO @GUIDProducts(GUIDProduct)" &
				" SELECT od.GUIDProduct" &
				" FROM tbOrderDetail od" &
				" WHERE od.GUIDOrderDetail IN (" &
				"SELECT GUIDOrderDetail FROM tbPicklistDetail" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" AND NOT GUIDProduct IS NULL" &
				")" &
				" UPDATE tbPicklist SET" &
				" PicklistStatus = @PicklistStatus" &
				", BeingPickedBy = @BeingPickedBy" &
				", BeingPickedDate = @BeingPickedDate" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" AND (COALESCE(BeingPickedBy, '') = '' OR BeingPickedBy = @BeingPickedBy)" &
				Picklist.GetUpdateGUIDOrderWorkFlowStatusSQL(Session, True, False, True, "B") &
				" SELECT * FROM Picklist" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" SELECT * FROM PicklistOrder" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" ORDER BY Sequence" &
				" SELECT * FROM PicklistDetail" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" ORDER BY Sequence" &
				" SELECT * FROM PicklistDetailLot" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				" ORDER BY LotNumber" &
				" SELECT * FROM tbINVLotSerial" &
				" WHERE GUIDINVLotSerial IN (" &
				"SELECT GUIDINVLotSerial FROM tbPicklistDetailLot" &
				" WHERE GUIDPicklist = @GUIDPicklist" &
				")" &
				" SELECT * FROM ( " &
				"SELECT GUIDProduct, 'P' AS XrefType, 1 AS [Primary], ProductID AS [ID], 1 AS Priority FROM tbProduct p WHERE GUIDProduct IN (SELECT GUIDProduct FROM @GUIDProducts) " &
				"UNION ALL " &
				"SELECT GUIDProduct, XrefType, [Primary], AltProductID AS [ID], CASE XrefType WHEN 'UPC' THEN 2 WHEN 'ALT' THEN 3 END AS Priority FROM tbProductAlt pa WHERE GUIDProduct IN (SELECT GUIDProduct FROM @GUIDProducts) AND GUIDLink IS NULL " &
				"UNION ALL " &
				"SELECT GUIDProduct, 'V' AS XrefType, [Preferred] AS [Primary], VendorProductID AS [ID], 3 AS Priority FROM tbProductSupplier ps WHERE GUIDProduct IN (SELECT GUIDProduct FROM @GUIDProducts) " &
				") IDs" &
				" ORDER BY [Priority], [Primary] DESC"
			Command = New SqlClient.SqlCommand(Source)
			Command.Parameters.Add("@GUIDOrderWorkFlowStatus", SqlDbType.VarChar, 1).Value = "{C805B689-57BD-4386-B122-D460B9D06B25}"
			Command.Parameters.Add("@PicklistStatus", SqlDbType.VarChar, 1).Value = "B"
			Command.Parameters.Add("@BeingPickedBy", SqlDbType.VarChar, 3).Value = Session.User.LogonID
			Command.Parameters.Add("@BeingPickedDate", SqlDbType.DateTime).Value = Now
			' The names pair in order with the six SELECTs listed in the batch, and tbINVLotSerial
			' rows arrive as "InventoryLotSerial". The ProductID set combines product, UPC, ALT
			' and vendor IDs, ordered by Priority with primary entries first. Alternates with a
			' GUIDLink are excluded.
			Return Session.Connections.ReturnDataSet(Command, New String() {"Picklist", "PicklistOrder", "PicklistDetail", "PicklistDetailLot", "InventoryLotSerial", "ProductID"}, False)
		End Function

		Public Shared Function GetPicklistByGuid(
		 ByVal Session As Session,
		 ByVal GUIDPicklist As Guid) As DataSet

			Return GetPicklistByWhereClause(Session, "GUIDPicklist = " & DBQuote(GUIDPicklist.ToString("B"), False))
		End Function

		Public Shared Function GetPicklistByID(
		 ByVal Session As Session,
		 ByVal PicklistID As String) As DataSet

			Return GetPicklistByWhereClause(Session, "PicklistID = " & DBQuote(PicklistID, True))
		End Function

		Public Shared Function GetPicklistByWarehouse(
		 ByVal Session As Session,
		 ByVal GUIDWarehouse As Guid) As DataSet

			' The WHERE clause filters on warehouse alone, with no status or holder condition. The
			' oldest picklist in the warehouse is selected, while the claim still succeeds only
			' when it is unheld or already this user's.
			Return GetPicklistByWhereClause(Session, "GUIDWarehouse = " & DBQuote(GUIDWarehouse.ToString("B"), False))
		End Function

		''' <summary>
		''' Pairs the source and destination columns that share a name. Columns found in only one
		''' table are ignored.
		''' </summary>
		Protected Class ColumnMap
			Inherits List(Of ColumnMap.ColumnMapping)

			Public Class ColumnMapping
				Public SrcColumn As DataColumn
				Public DestColumn As DataColumn

				Public Sub New(ByVal SrcColumn As DataColumn, ByVal DestColumn As DataColumn)
					Me.SrcColumn = SrcColumn
					Me.DestColumn = DestColumn
				End Sub
			End Class

			Public Sub New(ByVal Src As DataTable, ByVal Dest As DataTable)
				Dim SrcColumn As DataColumn

				For Each SrcColumn In Src.Columns()
					If Dest.Columns().Contains(SrcColumn.ColumnName) Then
						Me.Add(New ColumnMapping(SrcColumn, Dest.Columns(SrcColumn.ColumnName)))
					End If
				Next
			End Sub

			''' <summary>
			''' Copies only the paired columns. Destination-only columns keep their values, which
			''' are defaults for a new row.
			''' </summary>
			Public Sub Copy(ByVal SrcRow As DataRow, ByVal DestRow As DataRow)
				For Each Mapping In Me
					DestRow(Mapping.DestColumn) = SrcRow(Mapping.SrcColumn)
				Next
			End Sub
		End Class

		''' <summary>
		''' Applies a client table's changes to a server-loaded copy by primary key. Deletions match
		''' on the original key, and added or modified rows update the matching row or insert a new
		''' one. Unchanged client rows are ignored, so the server's values stand for them.
		''' </summary>
		Protected Shared Sub MergeChanges(
		 ByVal Src As DataTable,
		 ByVal Dest As DataTable,
		 ByVal PK As String)

			Dim View As New DataView(Dest, "", PK, DataViewRowState.CurrentRows)
			Dim Map As New ColumnMap(Src, Dest)
			Dim SrcRow As DataRow
			Dim DestRow As DataRow
			Dim ViewRow As DataRow
			Dim DeleteList As New List(Of DataRow)
			Dim IsAdded As Boolean

			For Each SrcRow In Src.Rows()
				If SrcRow.RowState() = DataRowState.Deleted Then
					' A deleted row's key must be read from its Original version.
					ViewRow = View.FindRow(SrcRow(PK, DataRowVersion.Original))
					If ViewRow IsNot Nothing Then
						DeleteList.Add(ViewRow)
					End If
				ElseIf SrcRow.RowState() = DataRowState.Added OrElse SrcRow.RowState() = DataRowState.Modified Then
					' A client row marked Added whose key already exists on the server updates
					' that row instead of creating a duplicate.
					DestRow = View.FindRow(SrcRow(PK))

					IsAdded = False

					If DestRow Is Nothing Then
						DestRow = Dest.NewRow()
						IsAdded = True
					End If

					Map.Copy(SrcRow, DestRow)
					If IsAdded Then
						Dest.Rows.Add(DestRow)
					End If
				End If
			Next

			' Deletes are deferred to the end because the CurrentRows view would drop deleted rows
			' while lookups are still running.
			For Each DeleteRow As DataRow In DeleteList
				DeleteRow.Delete()
			Next
		End Sub

		''' <summary>
		''' Returns the set of picklist GUIDs that have any added, modified or deleted row in
		''' Picklist, PicklistDetail or PicklistDetailLot. The Dictionary is used only as a set.
		''' </summary>
		Protected Shared Function GetModifiedPicklists(
			ByVal PicklistData As DataSet) As Dictionary(Of Guid, Boolean)
			Dim Tables() As String = New String() {"Picklist", "PicklistDetail", "PicklistDetailLot"}
			Dim ModifiedPicklists As New Dictionary(Of Guid, Boolean)

			For Each Table In Tables
				Dim ADataTable As DataTable = PicklistData.Tables(Table)
				For Each ARow As DataRow In ADataTable.Rows
					If ARow.RowState = DataRowState.Added Then
						ModifiedPicklists(ARow.Field(Of Guid)("GUIDPicklist")) = True
					ElseIf ARow.RowState = DataRowState.Modified Then
						ModifiedPicklists(ARow.Field(Of Guid)("GUIDPicklist")) = True
					ElseIf ARow.RowState = DataRowState.Deleted Then
						ModifiedPicklists(ARow.Field(Of Guid)("GUIDPicklist", DataRowVersion.Original)) = True
					End If
				Next
			Next

			Return ModifiedPicklists
		End Function

		''' <summary>
		''' Releases each picklist that the client modified, or that is unheld or held by this user.
		''' It then reloads the server's copies, merges the client's changes into them, prunes
		''' unreferenced lot/serial rows and saves everything in one transaction.
		''' </summary>
		Public Shared Sub SubmitPicklist(
		 ByVal Session As Session,
		 ByVal PicklistData As DataSet)
			Dim Tables() As String =
			  New String() {
			   "Picklist",
			   "PicklistDetail",
			   "PicklistDetailLot",
			   "PicklistOrder",
			   "InventoryLotSerial"
			  }
			Dim PKs() As String =
			  New String() {
			   "GUIDPicklist",
			   "GUIDPicklistDetail",
			   "GUIDPicklistDetailLot",
			   "GUIDPicklistOrder",
			   "GUIDINVLotSerial"
			  }

			Dim PicklistTable As DataTable = PicklistData.Tables("Picklist")
			Dim InvLotSerTable As DataTable = PicklistData.Tables("InventoryLotSerial")
			Dim ModifiedPicklists As Dictionary(Of Guid, Boolean) = GetModifiedPicklists(PicklistData)

			Using Transaction As Transaction = Session.Connections.BeginTransaction()
				For Each row As DataRow In PicklistTable.Rows()
					Dim GUIDPicklist As Guid = row.Field(Of Guid)("GUIDPicklist")
					Dim BeingPickedBy As String = CStr2(row("BeingPickedBy"))

					' The test reduces to: modified, or no holder, or held by this user (ignoring
					' case). Only an unmodified picklist held by someone else keeps its hold. A
					' released picklist goes from 'B' back to 'O'.
					If Not (Not ModifiedPicklists.ContainsKey(GUIDPicklist) AndAlso BeingPickedBy <> "") OrElse String.Equals(BeingPickedBy, Session.User.LogonID, StringComparison.InvariantCultureIgnoreCase) Then
						If CStr2(row("PicklistStatus")) = "B" Then
							row("PicklistStatus") = "O"
						End If
						row("BeingPickedBy") = DBNull.Value
						row("BeingPickedDate") = DBNull.Value
					End If
				Next

				' The IN lists hold each distinct GUID once. When there are no lot/serial GUIDs
				' the list is "()", and the query below switches to 1 = 0.
				Dim PicklistInClause As String = "( " &
				  Join(UniqueValues(Of Guid)(PicklistTable, "GUIDPicklist").Map(Of String)(Function(X) DBQuote(ToStringGuid(X), False)), ", ") &
				  " )"
				Dim InvLotSerInClause As String = "(" &
				  Join(UniqueValues(Of Guid)(InvLotSerTable, "GUIDINVLotSerial").Map(Of String)(Function(X) DBQuote(ToStringGuid(X), False)), ", ") &
				  ")"

				' load what the server believes
				' reloading unmodified records actually provides some measure of protection
				' when a user's session may be stale in some way e.g. multiple users figure out
				' that a particular picklist should be shared by both users to handle the workload
				' and record their progress along the way
				Dim Command As New SqlClient.SqlCommand
				Command.CommandText =
	  " SELECT * FROM tbPicklist" &
	  " WHERE GUIDPicklist IN " & PicklistInClause &
	  " SELECT * FROM tbPicklistDetail" &
	  " WHERE GUIDPicklist IN " & PicklistInClause &
	  " SELECT * FROM tbPicklistDetailLot" &
	  " WHERE GUIDPicklist IN " & PicklistInClause &
	  " SELECT * FROM tbPicklistOrder" &
	  " WHERE GUIDPicklist IN " & PicklistInClause &
	  " SELECT * FROM tbINVLotSerial" &
	  " WHERE " & (If(InvLotSerInClause <> "()", "GUIDINVLotSerial IN " & InvLotSerInClause, "1 = 0"))
				Dim BestToCurrent As DataSet = Session.Connections.ReturnDataSet(Command.CommandText, Tables, False)
				Dim A As Integer
				' Tables and PKs are parallel arrays, so each table is merged on the key at the
				' same position.
				For A = 0 To Tables.Count() - 1
					MergeChanges(PicklistData.Tables(Tables(A)), BestToCurrent.Tables(Tables(A)), PKs(A))
				Next

				' remove lot/serial records that no picklist detail lot refers to
				Dim LotSerIDs As New Dictionary(Of Guid, Boolean)
				' Collects the lot/serial GUIDs still referenced by detail lots that are not
				' marked deleted.
				For Each _PostInvLotSerRow As DataRow In BestToCurrent.Tables("PicklistDetailLot").Rows
					If _PostInvLotSerRow.MarkedAsDeleted Then
						Continue For
					End If
					Dim _GUIDINVLotSerial As Object = _PostInvLotSerRow("GUIDINVLotSerial")
					If Not IsDBNull(_GUIDINVLotSerial) AndAlso Not LotSerIDs.ContainsKey(_GUIDINVLotSerial) Then
						LotSerIDs.Add(_GUIDINVLotSerial, True)
					End If
				Next
				Dim PostInvLotSerToDelete As New List(Of DataRow)
				For Each _PostInvLotSerRow As DataRow In BestToCurrent.Tables("InventoryLotSerial").Rows
					If _PostInvLotSerRow.MarkedAsDeleted Then
						Continue For
					End If
					Dim _GUIDINVLotSerial As Object = _PostInvLotSerRow("GUIDINVLotSerial")
					If Not LotSerIDs.ContainsKey(_GUIDINVLotSerial) Then
						PostInvLotSerToDelete.Add(_PostInvLotSerRow)
					End If
				Next
				' Delete followed by AcceptChanges removes the row from the table without leaving
				' a Deleted state. No delete statement is generated for it, and it is simply left
				' out of the update.
				For Each _PostInvLotSerRowToDelete As DataRow In PostInvLotSerToDelete
					_PostInvLotSerRowToDelete.Delete()
					_PostInvLotSerRowToDelete.AcceptChanges()
				Next

				' generate update statements for all records (not just posted data)
				Dim sqls As New ArrayList
				ACCTivate.Tables.tbINVLotSerialDataRow.GenerateUpdateStatementsForTable(BestToCurrent.Tables("InventoryLotSerial"), sqls, False)
				Session.Connections.ExecuteADODotNetCommands(sqls, True)
				BestToCurrent.Tables("InventoryLotSerial").AcceptChanges()

				For Each row As DataRow In PicklistTable.Rows()
					' Each picklist is rebuilt from the merged data and saved inside the same
					' transaction.
					Dim picklist As New Picklist(Session, BestToCurrent, row("GUIDPicklist"))
					picklist.Update()
				Next

				Transaction.Commit()
			End Using
		End Sub

		''' <summary>
		''' Deletes the order header, then its lots, then its lines, all on the session's
		''' transaction. The lots must be deleted before the lines because their delete finds them
		''' through tbOrderDetail rows for the order.
		''' </summary>
		Public Shared Sub RemoveOrder(ByVal Session As Session, ByVal GUIDOrder As Guid)
			Dim DeleteCommand As New SqlClient.SqlCommand("Delete from tbOrders Where GUIDOrder = @GUIDOrder")

			DeleteCommand.Connection = Session.Connections.ConnectionADODotNet
			DeleteCommand.Transaction = Session.Connections.TransactionADODotNet

			DeleteCommand.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder

			DeleteCommand.ExecuteNonQuery()

			DeleteCommand = New SqlClient.SqlCommand("Delete from tbOrderDetailLot Where tbOrderDetailLot.GUIDOrderDetail IN (Select GUIDOrderDetail from tbOrderDetail Where GUIDOrder = @GUIDOrder)")

			DeleteCommand.Connection = Session.Connections.ConnectionADODotNet
			DeleteCommand.Transaction = Session.Connections.TransactionADODotNet

			DeleteCommand.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder

			DeleteCommand.ExecuteNonQuery()

			DeleteCommand =
			  New SqlClient.SqlCommand(
				"Delete from tbOrderDetail Where GUIDOrder = @GUIDOrder")

			DeleteCommand.Connection = Session.Connections.ConnectionADODotNet
			DeleteCommand.Transaction = Session.Connections.TransactionADODotNet

			DeleteCommand.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder

			DeleteCommand.ExecuteNonQuery()
		End Sub


		Public Shared Function GetOrderDataSet(
				ByVal Session As Session,
				ByVal GUIDOrder As Guid,
				ByVal OrdersSource As String,
				ByVal OrderDetailSource As String,
				ByVal OrderDetailLotSource As String) As DataSet
			Dim Command As New SqlClient.SqlCommand
			Dim Dataset As DataSet

			' The three view or table names are inserted into the SQL inside brackets. Each result
			' set is filtered by GUIDOrder and named in the order given.
			Command.CommandText =
				  "SELECT * FROM [" & OrdersSource & "] WHERE GUIDOrder=@GUIDOrder" &
				  " SELECT * FROM [" & OrderDetailSource & "] WHERE GUIDOrder=@GUIDOrder ORDER BY LineNumber" &
				  " SELECT * FROM [" & OrderDetailLotSource & "] WHERE GUIDOrder=@GUIDOrder ORDER BY LotNumber"
			Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
			Dataset = Session.Connections.ReturnDataSet(Command, New String() {"Orders", "OrderDetail", "OrderDetailLot"}, False)

			' set relations
			Dataset.Relations.Add(Dataset.Tables("Orders").Columns("GUIDOrder"), Dataset.Tables("OrderDetail").Columns("GUIDOrder"))
			Dataset.Relations.Add(Dataset.Tables("Orders").Columns("GUIDOrder"), Dataset.Tables("OrderDetailLot").Columns("GUIDOrder"))
			Dataset.Relations.Add(Dataset.Tables("OrderDetail").Columns("GUIDOrderDetail"), Dataset.Tables("OrderDetail").Columns("GUIDParentOrderDetail"))
			Dataset.Relations.Add(Dataset.Tables("OrderDetail").Columns("GUIDOrderDetail"), Dataset.Tables("OrderDetailLot").Columns("GUIDOrderDetail"))

			Return Dataset
		End Function

		Public Shared Function GetGUIDOrderFromOrderNumber(
		 ByVal Session As Session,
		 ByVal OrderNumber As String) As Guid
			Dim Command As New SqlClient.SqlCommand

			Command.CommandText = "Select GUIDOrder From tbOrders Where OrderNumber = @OrderNumber"

			Command.Connection = Session.Connections.ConnectionADODotNet
			Command.Transaction = Session.Connections.TransactionADODotNet

			Command.Parameters.Add("@OrderNumber", SqlDbType.VarChar).Value = OrderNumber

			' ExecuteScalar returns the first column of the first row. With repeated order
			' numbers, the first one the server returns is used.
			Return Command.ExecuteScalar()
		End Function

		Public Shared Function GetOrderNumberFromGUIDOrder(ByVal Session As Session, ByVal GUIDOrder As Guid) As String
			Dim Dataset As DataSet
			Dim Table As DataTable

			Dataset = GetOrdersRecord(Session, GUIDOrder, "OrderNumber")

			Table = Dataset.Tables(0)

			' Returns "" unless exactly one row matches.
			If Table.Rows.Count() = 1 Then
				Return Table.Rows(0)("OrderNumber")
			End If

			Return ""
		End Function
	End Class
End Namespace
