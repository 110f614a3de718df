' Part of the sales order class that copies customer and ship-to defaults onto the order and
' controls changes to order type, order status and workflow status. SetDefaultsFromShipToRecord
' reopens the cached customer records and reads clones of their recordsets to fill tax, ship-to,
' instruction, terms, branch, discount, shipping and route fields. Setting OrderType adjusts the
' status through SetDefaultOrderStatus. Setting OrderStatus validates the change, can turn a quote
' into an order, and schedules or unschedules the detail lines. Rejected changes go through
' WarningException, and workflow status is checked against the current order status before it is
' stored with user and time stamps.
Imports System.ComponentModel
Imports System.Web.Caching
Imports ADODB
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.DataExchange.TradingPartners
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports MarketplaceWebService.Model
Imports System.Security.Cryptography
Imports ACCTivateApp.ACCTivate.Renumbering
Imports DevExpress.XtraEditors.Controls

Namespace ACCTivateApp.ACCTivate.Documents

	Partial Public Class SalesOrder
		Implements INotifyPropertyChanged
		Implements IBusinessLogicObject
		Implements ISalesOrder

		''' <summary>
		''' The previous customer records are closed only when the customer or ship-to changed, but
		''' they are reopened on every call. The four recordsets are cloned so this method has its
		''' own cursors, and the clones are closed in the Finally block.
		''' </summary>
		Private Sub SetDefaultsFromShipToRecord(ByVal CustomerPKOrShipToPKChanged As Boolean, ByVal UpdateContactInfo As Boolean)
			If CustomerPKOrShipToPKChanged Then
				If m_CurrentCustomerRecords IsNot Nothing Then m_CurrentCustomerRecords.Close()
			End If
			m_CurrentCustomerRecords = OpenCustomerRecords()
			Dim rsCustomer As Recordset = m_CurrentCustomerRecords.rsCustomer.Clone(-1)
			Dim rsCustomerInfo As Recordset = m_CurrentCustomerRecords.rsCustomerInfo.Clone(-1)
			Dim rsShip As Recordset = m_CurrentCustomerRecords.rsShip.Clone(-1)
			Dim rsShipInfo As Recordset = m_CurrentCustomerRecords.rsShipInfo.Clone(-1)
			Try
				' An empty customer returns early, and the Finally block still closes the clones.
				If CustomerPK = "" Then Return

				RefreshSoldToFromCustomerRecords

				' VAT companies take the tax code from the ship-to, but only when the customer or
				' ship-to changed. Other companies take the customer's tax code, but only when the
				' order has none yet.
				If Session.Company.IsVAT Then
					If CustomerPKOrShipToPKChanged AndAlso (rsShip.EOF = False AndAlso IsDBNull(rsShip.Fields("GUIDTaxCode").Value) = False) Then
						TaxCodePK = rsShip.Fields("GUIDTaxCode").Value
					End If
				Else
					If TaxCodePK = "" AndAlso IsDBNull(rsCustomer.Fields("GUIDTaxCode").Value) = False Then TaxCodePK = rsCustomer.Fields("GUIDTaxCode").Value
				End If
				If ShipToOverride = False Then
					If rsShip.RecordCount Then
						' Location is copied only when no ship-to is chosen, so an existing
						' ship-to keeps its location.
						If ShipToPK = "" Then
							m_Row.GUIDLocation = "" & rsShip.Fields("GUIDLocation").Value
						End If
						RefreshShipToFromCustomerRecords()
						TaxCategoryPK = "" & rsShip.Fields("GUIDTaxCategory").Value
						' Falls back to the company's DefaultTaxCategory option when the ship-to
						' row has no tax category.
						If TaxCategoryPK = "" Then
							Dim DefaultTaxCategory As String = Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCategory")
							If DefaultTaxCategory <> "" And TaxCategoryPK = "" Then TaxCategoryPK = DefaultTaxCategory
						End If
					Else
						If ShipToPK = "" Then m_Row.GUIDLocation = ""
						If TaxCategoryPK = "" Then TaxCategoryPK = ""
						RefreshShipToFromCustomerRecords()
					End If
				Else
					If ShipToPK = "" Then ShipToPK = ""
					If TaxCategoryPK = "" Then TaxCategoryPK = ""
				End If
				' Concatenating with "" turns a DBNull field into an empty string rather than
				' failing the string assignment.
				Comment = "" & Common.ValueOrDefault(rsShipInfo, "Comment", "")

				ShippingInstructions = "" & Common.ValueOrDefault(rsShipInfo, "ShippingInstructions", "")
				SpecialInstructions = "" & Common.ValueOrDefault(rsShipInfo, "SpecialInstructions", "")
				SalespersonPK = "" & rsCustomer.Fields("GUIDSalesperson").Value
				TermsCodePK = IIf(IsDBNull(rsCustomer.Fields("GUIDTerms").Value), "", rsCustomer.Fields("GUIDTerms").Value)
				If Not rsCustomerInfo.EOF Then
					' Branch is overwritten only by a non-empty customer branch, so the order's
					' current branch otherwise stays.
					Dim GUIDBranch_ As String = "" & rsCustomerInfo.Fields("GUIDBranch").Value
					If GUIDBranch_ <> "" Then GUIDBranch = GUIDBranch_
				End If
				m_Row.GUIDCustomerType = "" & rsCustomer.Fields("GUIDCustomerType").Value

				If Not rsShipInfo.EOF Then
					JobNumber = "" & rsShipInfo.Fields("DefaultJobNumber").Value
				End If
				If Not rsCustomerInfo.EOF Then
					' Discount is copied only when the customer has a trade discount; a null
					' leaves the current percentage.
					If Not IsDBNull(rsCustomerInfo.Fields("TradeDiscountPct").Value) Then InvoiceDiscountPercent = rsCustomerInfo.Fields("TradeDiscountPct").Value
				End If
				If DiscountType = "" Then DiscountType = "%"

				' ShipVia and FOB each fall back separately to the company OrderProcessing
				' defaults. This happens when the ship-to value is blank or there is no ship-to
				' info row.
				If rsShipInfo.RecordCount Then
					If rsShipInfo.Fields("ShipVia").Value & "" = "" Then
						ShipVia = Session.Company.GetOptionStr("OrderProcessing", "DefaultShipVia")
					Else
						ShipVia = "" & rsShipInfo.Fields("ShipVia").Value
					End If
					If rsShipInfo.Fields("FOB").Value & "" = "" Then
						FOB = Session.Company.GetOptionStr("OrderProcessing", "DefaultFOB")
					Else
						FOB = "" & rsShipInfo.Fields("FOB").Value
					End If
				Else
					ShipVia = Session.Company.GetOptionStr("OrderProcessing", "DefaultShipVia")
					FOB = Session.Company.GetOptionStr("OrderProcessing", "DefaultFOB")
				End If
				' Route and stop are refreshed only when the customer or ship-to changed, so later
				' refreshes keep the existing values.
				If CustomerPKOrShipToPKChanged Then
					If Not rsShipInfo.EOF Then
						' The two lines below are critical to make billing route work
						m_Row.GUIDRoute = CStr(rsShipInfo.Fields("GUIDRoute").Value & "")
						m_Row.StopNumber = Common.NothingIfNull(rsShipInfo.Fields("StopNumber").Value)
					End If
				End If

				If UpdateContactInfo Then
					' Set contact info from shipto
					SetContactToDefault()
				End If
			Finally
				' Only the clones are closed; the recordsets held in m_CurrentCustomerRecords stay
				' open for later use.
				rsCustomer.Close()
				rsShip.Close()
				rsCustomerInfo.Close()
				rsShipInfo.Close()
			End Try
		End Sub

		Public ReadOnly Property CustomerTypePK() As String Implements ISalesOrder.CustomerTypePK
			Get
				Return m_Row.GUIDCustomerType
			End Get
		End Property

		Public Property OrderType() As String Implements ISalesOrder.OrderType
			Get
				Return m_Row.Type
			End Get
			Set(ByVal Value As String)
				' Upper-casing makes "q" equal "Q". Setting the current type returns before
				' validation, so the status is not reset.
				Value = Value.ToUpper
				If Value = m_Row.Type Then Return

				If Not Value.IsIn("O", "Q", "C", "S") Then Throw New ACCTivateWarningException("Unknown order type '" & Value & "'")

				' Converting a quote to an order goes through the OrderStatus setter, which
				' validates S against the new type and schedules the lines. When this is reached
				' from that setter's own quote conversion, the nested call stores S first, and
				' then the outer setter continues.
				If OrderType = "Q" AndAlso Value = "O" Then
					m_Row.Type = Value
					OrderStatus = "S"
				Else
					m_Row.Type = Value
					SetDefaultOrderStatus()
				End If
			End Set
		End Property

		''' <summary>
		''' Brings the status and workflow in line with the current order type, filling a blank
		''' status with a default.
		''' </summary>
		Private Sub SetDefaultOrderStatus()
			Select Case OrderType
				Case "O"
					If OrderStatus = "" Then
						' The company's default status applies only to orders without an order
						' number; otherwise the status becomes S.
						If Session.Company.GetOptionStr("OrderProcessing", "DefaultOrderStatus") <> "" And OrderNumber = "" Then OrderStatus = Session.Company.GetOptionStr("OrderProcessing", "DefaultOrderStatus") Else OrderStatus = "S"
					End If
					If OrderStatus = "B" Then
						GUIDOrderWorkFlowStatus = m_Session.Company.DefaultBookedWorkflowStatus
					ElseIf OrderStatus = "S" Then
						GUIDOrderWorkFlowStatus = m_Session.Company.DefaultWorkflowStatus
					End If
				Case "Q"
					' Quotes turn blank, S or B statuses into Q and clear any workflow status.
					If OrderStatus.IsIn("", "S", "B") Then OrderStatus = "Q"
					GUIDOrderWorkFlowStatus = ""
				Case "C"
					If OrderStatus.IsIn("", "B") Then OrderStatus = "S"
					GUIDOrderWorkFlowStatus = ""
				Case "S"
					If OrderStatus = "" Then OrderStatus = "S"
					If OrderStatus = "B" Then
						GUIDOrderWorkFlowStatus = m_Session.Company.DefaultBookedWorkflowStatus
					ElseIf OrderStatus = "S" Then
						GUIDOrderWorkFlowStatus = m_Session.Company.DefaultWorkflowStatus
					End If
			End Select
		End Sub

		''' <summary>
		''' Throws when no Log is attached. Otherwise it records a warning and returns, and callers
		''' then skip the change without an error.
		''' </summary>
		Protected Sub WarningException(ByVal Message As String)
			If Log Is Nothing Then
				Throw New ACCTivateWarningException(Message)
			Else
				Log.LogNote(Message, DataExchange.Log.EntryType.WarningNote)
			End If
		End Sub

		''' <summary>
		''' Returns an empty string when the change is allowed and a message when it is refused. It
		''' throws for a code that is invalid for the type. The order of checks matters: an order
		''' set to "R" gets a message, but an order set to "Z" throws.
		''' </summary>
		Function ValidateOrderStatusChange(ByVal Value As String) As String
			Value = UCase(Value)
			If m_Row.OrderStatus = Value Then Return ""

			If OrderType <> "Q" AndAlso Value = "Q" Then Return "Cannot change order status to Quote"
			If OrderType = "Q" AndAlso Value = "C" Then Return "Cannot change quote status to Completed"
			If OrderType = "Q" AndAlso Value = "K" Then Return "Cannot change quote status to Backordered"
			If OrderType = "O" AndAlso Value = "R" Then Return "Cannot change sales order status to Rejected"
			If OrderType = "O" AndAlso Common.IsIn(Value, "B", "S", "X", "K", "C") = False Then Throw New ACCTivateException("Invalid status '" & Value & "' for sales order")
			If OrderType = "Q" AndAlso Value.IsIn("Q", "R", "X", "S", "B") = False Then Throw New ACCTivateException("Invalid status '" & Value & "' for sales quote")

			' Cancelling looks for order lines tied to purchase order lines whose purchase order
			' is not cancelled. Only line type D blocks the cancel, and its line number is
			' reported.
			If OrderType.IsIn("O", "S") AndAlso Value.IsIn("X") Then
				Dim Sql As String = "SELECT od.LineType, od.LineNumber FROM tbOrderDetail AS od INNER JOIN tbPODetail AS pd ON od.GUIDPODetail = pd.GUIDPODetail INNER JOIN tbPO AS p ON p.GUIDPO = pd.GUIDPO WHERE od.GUIDOrder = " & DBQuote(GUIDOrder) & " AND p.POStatus <> " & DBQuote("X")
				Dim LineItems As DataTable = Session.Connections.ReturnDataTable(Sql, "tbOrderDetail")

				For Each LineItem As DataRow In LineItems.Rows
					Select Case Common.CStr2(LineItem("LineType"))
						Case "S"
						Case "D"
							Return "This order cannot be cancelled because a purchase order has already been created for line " & LineItem("LineNumber")
						Case Else
					End Select
				Next

			End If

			Return ""
		End Function

		Public Property OrderStatus() As String Implements ISalesOrder.OrderStatus
			Get
				Return m_Row.OrderStatus
			End Get
			Set(ByVal Value As String)
				' An unchanged status returns early, so the status date and user are not
				' restamped.
				Value = Value.ToUpper
				If m_Row.OrderStatus = Value Then Return
				Dim ValidationError As String = ValidateOrderStatusChange(Value)
				If ValidationError <> "" Then
					WarningException(ValidationError)
					Return
				End If

				Dim PreviousStatus As String = m_Row.OrderStatus
				' A quote moved to S or B is converted to an order first.
				If OrderType = "Q" AndAlso Value.IsIn("S", "B") Then
					OrderType = "O"
					If Value = "S" Then
						' Clear out dates and discard quote lines that have qty ordered of zero
						Dim i = 0
						' The index advances only for kept lines, which are renumbered from 1 and
						' rescheduled.
						Do While i < SalesOrderDetails.Count
							Dim SalesOrderDetail As SalesOrderDetail = SalesOrderDetails(i)
							If SalesOrderDetail.LineType <> "*" AndAlso SalesOrderDetail.QtyOrdered = 0 Then
								SalesOrderDetail.Delete()
							Else
								SalesOrderDetail.LineNumber = i + 1
								SalesOrderDetail.UsePrimaryWarehouseLocation()
								SalesOrderDetail.ScheduleLine()
								i += 1
							End If
						Loop
						OrderDate = Today
						' The requested ship date is today plus the quoted days: 7 gives today
						' plus 7. A blank value gives Val of 0, which is today.
						RequestedShipDate = DateAdd(DateInterval.Day, Val(Common.CStr2(QuotedDaysToShip)), OrderDate)
						ShipmentPromisedDate = Nothing
						QuotedDaysToShip = Nothing
					End If
				End If

				ScheduledAmountsInvalidated = True
				m_Row.OrderStatus = Value
				m_Row.StatusChangedBy = Session.User.LogonID
				m_Row.StatusDate = Now()
				' Completed is true only for statuses C, X and R.
				m_Row.Completed = Common.IsIn(m_Row.OrderStatus, "C", "X", "R")


				' Lines are not scheduled or unscheduled when the previous status was blank, as on
				' a first assignment.
				If PreviousStatus <> "" Then
					If Value = "S" Then
						For Each li As SalesOrderDetail In SalesOrderDetails
							li.ScheduleLine()
						Next
						' The company's rescheduled workflow status is used if set. Otherwise the
						' current workflow is kept if valid, and replaced with the default if not.
						Dim wfs1 As String = Session.Company.DefaultRescheduledWorkflowStatus
						If wfs1 <> "" Then
							GUIDOrderWorkFlowStatus = wfs1
						Else
							If IsValidGUIDOrderWorkFlowStatus(GUIDOrderWorkFlowStatus) = False Then GUIDOrderWorkFlowStatus = Session.Company.DefaultWorkflowStatus
						End If
					Else
						' Any status other than S unschedules every line. B also applies the
						' booked workflow status when the company has one.
						If Value = "B" Then
							Dim workflowstatus As String = Session.Company.DefaultBookedWorkflowStatus
							If workflowstatus <> "" Then GUIDOrderWorkFlowStatus = workflowstatus
						End If
						For Each li As SalesOrderDetail In SalesOrderDetails
							li.UnscheduleLine()
						Next
					End If
				End If
			End Set
		End Property
		''' <summary>
		''' Matching is case-sensitive, and any unrecognised code returns "&lt;unknown&gt;".
		''' </summary>
		Public Shared Function StatusTextFromStatus(ByVal OrderStatusCode As String) As String
			Select Case OrderStatusCode
				Case "E"
					Return "Entered"
				Case "Q"
					Return "Quote"
				Case "R"
					Return "Rejected"
				Case "B"
					Return "Booked"
				Case "S"
					Return "Scheduled"
				Case "K"
					Return "Backordered"
				Case "X"
					Return "Cancelled"
				Case "C"
					Return "Completed"
				Case "A"
					Return "Pending Approval"
				Case "I"
					Return "Issued"
				Case Else
					Return "<unknown>"
			End Select
		End Function

		Public ReadOnly Property StatusText() As String Implements ISalesOrder.StatusText
			Get
				Return SalesOrder.StatusTextFromStatus(OrderStatus)
			End Get
		End Property

		''' <summary>
		''' Nothing happens for type C, an order with no branch, or statuses R, X or C. An order
		''' already at S has its lines rescheduled directly, because the status setter returns early
		''' for an unchanged value.
		''' </summary>
		Public Sub Schedule()
			If OrderType = "C" OrElse GUIDBranch = "" Then Exit Sub
			If OrderStatus.IsIn("R", "X", "C") Then Exit Sub
			If OrderType = "Q" Then
				' Converting the type from Q to O sets status S, which schedules all lines.
				OrderType = "O"
			ElseIf OrderType.IsIn("S", "O") AndAlso OrderStatus = "S" Then
				For Each li As SalesOrderDetail In SalesOrderDetails
					li.ScheduleLine()
				Next
			Else
				OrderStatus = "S" ' This will schedule all lines
			End If
		End Sub

		Public Property LostBusinessCode() As String Implements ISalesOrder.LostBusinessCode
			Get
				Return m_Row.LostBusinessCode
			End Get
			Set(ByVal Value As String)
				m_Row.LostBusinessCode = Value
			End Set
		End Property

		Public Property LostBusinessComment() As String Implements ISalesOrder.LostBusinessComment
			Get
				Return m_Row.LostBusinessComment
			End Get
			Set(ByVal Value As String)
				m_Row.LostBusinessComment = Value
			End Set
		End Property

		Public Property StatusDate() As Object
			Get
				Return m_Row.StatusDate
			End Get
			Set(ByVal Value As Object)
				m_Row.StatusDate = Value
			End Set
		End Property

		''' <summary>
		''' Explicit interface member that exposes the status date read-only; the interface sets it
		''' through ISalesOrder_SetStatusDate.
		''' </summary>
		Private ReadOnly Property ISalesOrder_StatusDate() As Object Implements ISalesOrder.StatusDate
			Get
				Return StatusDate
			End Get
		End Property

		Private Sub ISalesOrder_SetStatusDate(ByVal Value As Object) Implements ISalesOrder.SetStatusDate
			StatusDate = Value
		End Sub

		Public ReadOnly Property StatusChangedBy() As String Implements ISalesOrder.StatusChangedBy
			Get
				Return m_Row.StatusChangedBy
			End Get
		End Property

		''' <summary>
		''' Maps the GUID to a workflow code through the company and checks it against the order
		''' status. For example, status B allows only code "O", and status S allows the listed
		''' codes. Type C may also clear the workflow at status S, which gives an empty code.
		''' </summary>
		Function ValidateGUIDOrderWorkFlowStatusChange(ByVal Value As String) As String
			Dim ws As String = m_Session.Company.GetWorkFlowStatusFromGUIDOrderWorkFlowStatus(Value)

			If OrderType = "Q" Then
				If ws <> "" Then Return "Cannot set workflow status on Quotes."
				Return ""
			End If

			Select Case OrderStatus
				Case "Q"
					If ws <> "" Then Return "Cannot set workflow status on Quotes."
				Case "B"
					If ws <> "O" Then Return "Cannot set workflow status due to current order status."
				Case "C"
					If ws <> "C" Then Return "Cannot set workflow status due to current order status."
				Case "X"
					If ws <> "/" Then Return "Cannot set workflow status due to current order status."
				Case "K"
					If ws <> "B" Then Return "Cannot set workflow status due to current order status."
				Case "S"
					If Common.IsIn(ws, "X", "N", "D", "R", "I", "H", "P", "K", "S") = False Then
						If OrderType = "C" AndAlso ws = "" Then Return ""
						Return "Cannot set workflow status due to current order status."
					End If
			End Select

			Return ""
		End Function

		Public Property GUIDOrderWorkFlowStatus() As String Implements ISalesOrder.GUIDOrderWorkFlowStatus
			Get
				Return m_Row.GUIDOrderWorkFlowStatus
			End Get
			Set(ByVal Value As String)
				' The comparison ignores case, so a value differing only in case skips validation
				' and stamping.
				If String.Equals(Value, m_Row.GUIDOrderWorkFlowStatus, StringComparison.InvariantCultureIgnoreCase) = False Then
					Dim ValidationError As String = ValidateGUIDOrderWorkFlowStatusChange(Value)
					If ValidationError <> "" Then
						WarningException(ValidationError)
						Return
					End If
					m_Row.GUIDOrderWorkFlowStatus = Value
					m_Row.WorkFlowStatusChangedBy = Session.User.LogonID
					m_Row.WorkFlowStatusDate = Date.Now
				End If
			End Set
		End Property
	End Class
End Namespace
