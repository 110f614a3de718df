Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp
Imports System.Runtime.CompilerServices

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory
	Implements ACCTivateAppInterfaces.IInventory

	''' <summary>
	''' Returns the Lots table for the given product and warehouse.  This table includes lot/serial number and product
	''' information, quantity on hand, and cost.
	''' </summary>
	''' <param name="Session">Current session.</param>
	''' <param name="GUIDProduct">GUID of the product whose lots are selected.</param>
	''' <param name="GUIDWarehouse">GUID of the warehouse whose product lots are selected.  Use an empty string if lots
	''' are not recorded in ACCTivate.</param>
	''' <param name="LotsCmd">Prepared command that selects the lots.</param>
	''' <param name="AsOfDate">Date as of which the table is returned reflecting lot quantity and cost.</param>
	''' <returns>Lots table for this product and warehouse</returns>
	''' <remarks>The DataTable MUST BE DISPOSED BY THE CALLER.</remarks>
	Friend Shared Function GetLotsTable(ByVal Session As ACCTivate.Session, ByVal GUIDProduct As String, _
		ByVal GUIDWarehouse As String, ByVal LotsCmd As SqlClient.SqlCommand, _
		Optional ByVal AsOfDate As Date = #12/31/9999#) As System.Data.DataTable
		' Build the temporary tables
		CreateLastLotReceiptTempTable(Session, GUIDProduct, GUIDWarehouse, AsOfDate)
		LotsCmd.Parameters("@GUIDProduct").Value = ToAdoDotNetGuid(GUIDProduct)
		LotsCmd.Parameters("@GUIDWarehouse").Value = ToAdoDotNetGuid(GUIDWarehouse)
		LotsCmd.Parameters("@AsOfDate").Value = AsOfDate
		' All four parameters are reset on every call because the same prepared command is also
		' reused by GetLotRecord with a single lot.
		LotsCmd.Parameters("@GUIDINVLotSerial").Value = DBNull.Value
		Try
			Return Session.Connections.ReturnDataTable(LotsCmd, "Lots", False)
		Finally
			' #LastReceipt is dropped whether or not the select succeeds, so the next call starts
			' without it.
			Session.Connections.ExecuteADODotNetCommand("DROP TABLE #LastReceipt")
		End Try
	End Function

	''' <summary>
	''' Return lot information for a particular lot
	''' </summary>
	''' <param name="Session">Current session.</param>
	''' <param name="GUIDProduct">Product GUID.</param>
	''' <param name="GUIDWarehouse">Warehouse GUID.</param>
	''' <param name="LotsCmd">Prepared command that selects the lots.</param>
	''' <param name="GUIDINVLotSerial">GUIDINVLotSerial.</param>
	''' <param name="AsOfDate">Date as of which the row is returned reflecting lot quantity and cost.</param>
	''' <returns>A DataRow for the lot, or Nothing if the lot is not found.</returns>
	Friend Shared Function GetLotRecord(ByVal Session As ACCTivate.Session, ByVal GUIDProduct As String, _
		ByVal GUIDWarehouse As String, ByVal LotsCmd As SqlClient.SqlCommand, _
		ByVal GUIDINVLotSerial As String, Optional ByVal AsOfDate As Date = #12/31/9999#) _
		As System.Data.DataRow
		' Build the temporary tables
		CreateLastLotReceiptTempTable(Session, GUIDProduct, GUIDWarehouse, AsOfDate)
		LotsCmd.Parameters("@GUIDProduct").Value = ToAdoDotNetGuid(GUIDProduct)
		LotsCmd.Parameters("@GUIDWarehouse").Value = ToAdoDotNetGuid(GUIDWarehouse)
		LotsCmd.Parameters("@AsOfDate").Value = AsOfDate
		LotsCmd.Parameters("@GUIDINVLotSerial").Value = ToAdoDotNetGuid(GUIDINVLotSerial)
		Try
			Return Session.Connections.ReturnDataRow(LotsCmd, "Lot")
		Finally
			Session.Connections.ExecuteADODotNetCommand("DROP TABLE #LastReceipt")
		End Try
	End Function

	Private Shared Function GetLotNumber(ByVal Session As ACCTivate.Session, ByVal GUIDINVLotSerial As String) As String
		If GUIDINVLotSerial = "" Then
			Return ""
		Else
			' Appending "" turns a null result into an empty string. Quotes are doubled because
			' the GUID is inlined into the SQL.
			Return Session.Connections.ReturnValue("SELECT Number FROM tbINVLotSerial " & _
												   "WHERE GUIDINVLotSerial='" & Replace(GUIDINVLotSerial, "'", "''") & "'", Nothing) & ""
		End If
	End Function

	''' <summary>
	''' Post a balance adjustment with the given registration number to the inventory and general ledgers.
	''' </summary>
	Private Shared Sub PostBalanceAdjustments(
		ByVal Session As Session, ByVal RegNumber As Integer, Optional ByVal Process As BackgroundProcessReporter = Nothing)

		Dim COGS As Decimal
		Dim OnHand As Decimal
		Dim DecimalRounding As Int32
		Dim sSQL As String
		Dim drWhse As DataRow
		Dim rsProduct As New ADODB.Recordset
		Dim rsLoc As New ADODB.Recordset
		Dim rsInvReg As New ADODB.Recordset
		Dim rsInvTrx As New ADODB.Recordset
		Dim rsInvTrxDet As New ADODB.Recordset
		Dim rsLayers As ADODB.Recordset
		Dim rsLayerSplits As ADODB.Recordset
		Dim rsExists As ADODB.Recordset
		Dim bEnableBinLocations As Boolean
		Dim bLocExists As Boolean
		Dim dr As DataRow
		Dim ErrText As String = ""
		Dim LotsCmd As SqlClient.SqlCommand = Nothing
		Dim ProgressTracker As ProgressTracker = If(Process?.ProgressTracker, Nothing)

		' Accumulate the on-hand quantity and amount independently
		Dim QtyOnHand As Object = 0
		Dim AmtOnHand As Object = 0

		DecimalRounding = Session.Company.GetMaxDecimalsForCosts()

		' When the lot/serial check fails, this returns before any transaction is opened, so
		' nothing is posted.
		If Not CheckLotSerials(Session, RegNumber) Then Return

		' This method requires that there be valid locations on the transaction and will throw an error if there is not.
		CheckLocations(Session, RegNumber)

		bEnableBinLocations = MultipleBinLocationsEnabled(Session)
		' Every line is posted in this one transaction. Commit is reached only when all lines
		' finished without an exception.
		Using BeginTransaction As Transaction = Session.Connections.BeginTransaction
			Try ' The outer form of Try is just for getting rid of ADO objects--no exception handling
				' Get INVRegister record
				rsInvReg = INVRegister_Get(Session, CStr(RegNumber))

				' Get INVTransaction record
				If Not INVTransaction_Get(Session, rsInvTrx, CStr(RegNumber), ErrText) Then
					Throw New ACCTivateException(ErrText)
				End If
				drWhse = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsInvTrx.Fields("GUIDWarehouse").Value)
				If drWhse Is Nothing Then
					Throw New ACCTivateException("Warehouse is invalid--cannot post.")
				End If
				'For each transaction line
				If ProgressTracker IsNot Nothing Then ProgressTracker.SetProgress("Posting Balance Adjustments", 0, rsInvTrx.RecordCount, Nothing)
				Do While Not rsInvTrx.EOF
					'Set Posted to INV to True
					rsInvTrx.Fields("PostedToINV").Value = CObj(True)

					'Add detail rows to the transaction
					sSQL = "SELECT * FROM tbINVTransactionDetail " & _
							 "WHERE RegNumber=" & CStr(RegNumber) & _
									" AND TransactionNumber=" & Str(rsInvTrx.Fields("TransactionNumber").Value) & _
							 " ORDER BY TransactionLine,TransactionType DESC"
					rsInvTrxDet = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, _
						ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)

					Do While Not rsInvTrxDet.EOF
						If rsProduct.State = ADODB.ObjectStateEnum.adStateOpen Then
							rsProduct.Close()
						End If
						sSQL = "SELECT * FROM tbProduct WHERE GUIDProduct='" & rsInvTrxDet.Fields("GUIDProduct").Value & "'"
						rsProduct = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, _
							ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, False)

						If rsLoc.State = ADODB.ObjectStateEnum.adStateOpen Then
							rsLoc.Close()
						End If
						sSQL = "SELECT pw.GUIDWHLocation, l.Description AS Location FROM tbProductWarehouse pw " & _
							   "LEFT OUTER JOIN tbWHLocation l ON pw.GUIDWHLocation = l.GUIDWHLocation " & _
							   "WHERE pw.GUIDProduct='" & rsInvTrxDet.Fields("GUIDProduct").Value & _
									"' AND pw.GUIDWarehouse='" & rsInvTrx.Fields("GUIDWarehouse").Value & "'"
						rsLoc = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, _
							ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)
						' A product with no tbProductWarehouse row aborts the whole posting.
						If rsLoc.EOF Then
							Throw New ACCTivateException("Product " & rsInvTrxDet.Fields("ProductID").Value & " is not stocked in warehouse " & _
								Session.Company.GetWarehouseIDFromGUIDWarehouse(rsInvTrx.Fields("GUIDWarehouse").Value) & ".")
						End If

						rsInvTrxDet.Fields("TransactionType").Value = CObj("V")
						rsInvTrxDet.Fields("TransactionDate").Value = rsInvReg.Fields("TransactionDate").Value
						rsInvTrxDet.Fields("TransactionPeriod").Value = rsInvReg.Fields("TransactionPeriod").Value
						rsInvTrxDet.Fields("TransactionYear").Value = rsInvReg.Fields("TransactionYear").Value

						'Set GUIDWarehouse
						rsInvTrxDet.Fields("GUIDWarehouse").Value = rsInvTrx.Fields("GUIDWarehouse").Value

						Select Case CStr(rsProduct.Fields("CostMethod").Value & "")
							Case "F", "L" ' If the product is FIFO or LIFO
								'Get layer to adjust by oldest date available
								rsLayers = GetCostLayersRecordSet(Session, CStr(rsInvTrxDet.Fields("GUIDProduct").Value), _
									CStr(rsInvTrxDet.Fields("GUIDWarehouse").Value), CStr(rsProduct.Fields("CostMethod").Value), _
									CDate(rsInvReg.Fields("TransactionDate").Value))
								If Not rsLayers.EOF Then
									' This recordset serves only as an updatable target for the
									' layer rows added below.
									sSQL = "SELECT * FROM tbINVTransactionDetail WHERE (PKIDINVTransactionDetail = 0)"
									rsLayerSplits = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, _
										ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)
									Do While Not rsLayers.EOF
										'Create new rows for each layer according to quantity and cost available, including lot/loc info
										With rsLayerSplits
											.AddNew()
											' CopyRecord brings over the counted line's lot and
											' location. The fresh GUID keeps the split from
											' sharing the counted line's identity.
											CopyRecord(rsInvTrxDet, rsLayerSplits)
											.Fields("GUIDINVTransactionDetail").Value = GetGUID()
											.Fields("CostLayer").Value = rsLayers.Fields("CostLayer").Value
											' Each split row removes a layer's entire remaining
											' stock. Layer OnHand 5 and Amount 50 give Quantity
											' -5, Amount -50, UnitCost 10. The counted line below
											' then re-enters the counted quantity.
											.Fields("Amount").Value = rsLayers.Fields("Amount").Value * -1
											.Fields("Quantity").Value = rsLayers.Fields("OnHand").Value * -1

											' Avoids dividing by zero for a layer with an amount
											' but no quantity.
											If .Fields("Quantity").Value <> 0 Then
												.Fields("UnitCost").Value = SymArithRound(.Fields("Amount").Value / .Fields("Quantity").Value, DecimalRounding)
											Else
												.Fields("UnitCost").Value = CObj(0)
											End If

											.Fields("PostedTimestamp").Value = CObj(Now) 'Set PostedTimestamp to Now
											.Fields("PostedToINV").Value = CObj(True) 'Set Posted to INV to True
											.Fields("PostedToGL").Value = CObj(Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")) 'Set PostedToGL to !UpdateCYMAGLInventory

											' The warehouse default location is filled in only
											' when bins are enabled and the copied line had none.
											If bEnableBinLocations And IsDBNull(.Fields("GUIDWHLocation").Value) Then
												.Fields("GUIDWHLocation").Value = rsLoc.Fields("GUIDWHLocation").Value
												.Fields("Location").Value = rsLoc.Fields("Location").Value
											End If
											.Update()
										End With
										rsLayers.MoveNext()
									Loop
									rsLayerSplits.Close()
								End If
								rsLayers.Close()
								'Set layer, quantity, amount, unit cost
								rsInvTrxDet.Fields("CostLayer").Value = rsInvTrxDet.Fields("PKIDINVTransactionDetail").Value
								rsInvTrxDet.Fields("Quantity").Value = rsInvTrxDet.Fields("PhysicalCount").Value
								rsInvTrxDet.Fields("Amount").Value = rsInvTrxDet.Fields("ValueDiscrepancy").Value
								rsInvTrxDet.Fields("CostUnit").Value = rsInvTrxDet.Fields("Unit").Value
								CostReceipt(Session, CInt(rsInvReg.Fields("RegNumber").Value), rsInvReg.Fields("TransactionDate").Value, rsInvTrxDet, DecimalRounding, True, Process, False, Nothing)

							Case Else 'Any other cost method
								'Set quantity, amount, unit cost
								GetInventoryOnHand(Session, CStr(rsInvTrxDet.Fields("GUIDProduct").Value),
												   CStr(rsInvTrxDet.Fields("GUIDWarehouse").Value),
												   QtyOnHand, OnHand, DecimalRounding, AmtOnHand,
												   rsInvTrxDet.Fields("TransactionDate").Value, CStr(rsInvTrxDet.Fields("GUIDWHLocation").Value & ""))

								' Set the quantity discrepancy and the value discrepancy from the lot, if any, or from the on-hand totals.
								If Not IsDBNull(rsInvTrxDet.Fields("GUIDINVLotSerial").Value) AndAlso _
												rsInvTrxDet.Fields("GUIDINVLotSerial").Value <> "" Then

									' Prepared once on first use, reused for every lot line, and
									' disposed in the Finally block.
									If LotsCmd Is Nothing Then
										LotsCmd = GetLotsCommand(Session, False)
										LotsCmd.Prepare()
									End If

									dr = GetLotRecord(Session, CStr(rsInvTrxDet.Fields("GUIDProduct").Value), CStr(rsInvTrxDet.Fields("GUIDWarehouse").Value), _
										LotsCmd, CStr(rsInvTrxDet.Fields("GUIDINVLotSerial").Value & ""), CDate(rsInvReg.Fields("TransactionDate").Value))
									If dr Is Nothing Then
										Throw New ACCTivateException("Cannot find lot {0} for product ID {1} in warehouse {2}.".FormatWith(
																	 GetLotNumber(Session, CStr(rsInvTrxDet.Fields("GUIDINVLotSerial").Value & "")).QuotedText("""", False, False),
																	 rsInvTrxDet.Fields("ProductID").AsString(-1).QuotedText("""", False, False),
																	 Session.Company.GetWarehouseIDFromGUIDWarehouse(rsInvTrxDet.Fields("GUIDWarehouse").Value).QuotedText("""", False, False)))

									End If
									' The lot's own on-hand is used here, not the warehouse total.
									' A count of 12 against a lot holding 10 gives Quantity 2.
									rsInvTrxDet.Fields("Quantity").Value = rsInvTrxDet.Fields("PhysicalCount").Value - dr("OnHand")
									rsInvTrxDet.Fields("Amount").Value = rsInvTrxDet.Fields("ValueDiscrepancy").Value - dr("Amount")
									rsInvTrxDet.Fields("CostUnit").Value = rsInvTrxDet.Fields("Unit").Value

								Else
									' A count of 8 against 10 on hand gives Quantity -2. The
									' amount difference is taken from OnHand the same way.
									rsInvTrxDet.Fields("Quantity").Value = rsInvTrxDet.Fields("PhysicalCount").Value - QtyOnHand
									rsInvTrxDet.Fields("Amount").Value = rsInvTrxDet.Fields("ValueDiscrepancy").Value - OnHand
									rsInvTrxDet.Fields("CostUnit").Value = rsInvTrxDet.Fields("Unit").Value
								End If

								' A counted value above OnHand is costed as a receipt. Otherwise
								' it is costed as an issue, and COGS is updated for the line.
								If rsInvTrxDet.Fields("ValueDiscrepancy").Value > OnHand Then ' If new positive layer
									'Call CostReceipt
									CostReceipt(Session, CInt(rsInvReg.Fields("RegNumber").Value), rsInvReg.Fields("TransactionDate").Value, rsInvTrxDet, DecimalRounding, True, Process, False, Nothing)
								Else 'else
									'Call CostTransaction
									CostTransaction(Session, CInt(rsInvReg.Fields("RegNumber").Value), CDate(rsInvReg.Fields("TransactionDate").Value), rsInvTrxDet, DecimalRounding, COGS, False, Nothing, "")
									UpdateCOGS(Session, CStr(rsInvTrxDet.Fields("GUIDINVTransactionDetail").Value), True)
								End If

						End Select

						' This is applied after costing, so the costing calls above see the line's
						' location as it was entered.
						If bEnableBinLocations And _
							CStr(rsInvTrxDet.Fields("GUIDWHLocation").Value & "") = "" Then
							rsInvTrxDet.Fields("GUIDWHLocation").Value = rsLoc.Fields("GUIDWHLocation").Value
							rsInvTrxDet.Fields("Location").Value = rsLoc.Fields("Location").Value
						End If

						' Post the transaction wherein the transaction has GUIDProduct (counted item) and serial and lot info.
						rsInvTrxDet.Fields("PostedTimestamp").Value = CObj(Now)
						rsInvTrxDet.Fields("PostedToINV").Value = CObj(True)
						sSQL = "SELECT [PKIDINVTransactionDetail]" + vbCrLf +
							   "FROM [dbo].[tbINVTransactionDetail]" + vbCrLf +
							   "WHERE [GUIDINVTransactionDetail]=" + Common.QuotedText(CStr(rsInvTrxDet.Fields("GUIDINVTransactionDetail").Value), "'", False, False)
						rsExists = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.CursorLocationEnum.adUseServer, _
							ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, False)
						bLocExists = rsExists.EOF = False
						rsExists.Close()
						' A line whose GUID is no longer found in tbINVTransactionDetail has its
						' pending edits cancelled instead of written.
						If Not bLocExists Then
							rsInvTrxDet.CancelUpdate()
						Else
							rsInvTrxDet.Update()
						End If

						rsInvTrxDet.MoveNext()
					Loop
					rsInvTrxDet.Close()

					'Set Posted to GL in Post This Trx
					rsInvTrx.Fields("PostedToINV").Value = CObj(True)
					' PostedToGL is True only when the UpdateCYMAGLInventory option is off,
					' leaving the GL side pending otherwise. The layer split rows follow the same
					' rule.
					rsInvTrx.Fields("PostedToGL").Value = CObj(Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory"))
					'Set GUIDGLInventoryAccount to the warehouse's inventory account
					rsInvTrx.Fields("GUIDGLInventoryAccount").Value = DBGUIDToString(drWhse("GUIDInventoryAccount"))
					'Set GUIDGLOffsetAccount to the warehouse's adjustment account
					rsInvTrx.Fields("GUIDGLOffsetAccount").Value = DBGUIDToString(drWhse("GUIDAdjustmentAccount"))
					rsInvTrx.Update()
					rsInvTrx.MoveNext()
					If ProgressTracker IsNot Nothing Then ProgressTracker.IncrementProgress(Nothing)
				Loop

				'Save the register entry
				rsInvReg.Update()

			Finally ' Get rid of COM components regardless of source of exception
				CloseRecordset(rsProduct)
				CloseRecordset(rsLoc)
				CloseRecordset(rsInvTrxDet)
				CloseRecordset(rsInvReg)
				CloseRecordset(rsInvTrx)
				If LotsCmd IsNot Nothing Then
					LotsCmd.Dispose()
					LotsCmd = Nothing
				End If
			End Try

			BeginTransaction.Commit()
		End Using

	End Sub

	Shared Function CalcQtyOutstanding(ByVal QtyOrdered As Decimal, ByVal QtyReceived As Decimal) As Decimal
		Dim QtySign As Integer = Math.Sign(QtyOrdered)
		' Keeps the outstanding quantity on the same side of zero as the order and never past it.
		' Ordered 10, received 4 gives 6; received 12 gives 0. Ordered -10, received -4 gives -6.
		' Ordered 0 always gives 0.
		Return QtySign * Math.Max(QtySign * (QtyOrdered - QtyReceived), 0)
	End Function

End Class
End Namespace
