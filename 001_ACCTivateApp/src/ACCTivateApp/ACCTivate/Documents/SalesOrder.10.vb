' Partial SalesOrder members that expose the order header's status, workflow, terms, class,
' branch, salesperson, date and shipping fields, most of them reading and writing the matching
' member of dl directly. The OrderStatus setter holds the status rules for quotes and orders. It
' can turn a quote into an order, clean up and renumber its lines, and schedule or unschedule
' every detail line. Several properties translate between a readable code and a stored GUID
' through company lookups or SQL queries, and most of them raise a warning for an unknown code.
' The private Set* methods implement ISalesOrder setters by calling the public properties, so any
' logic in those setters runs for interface callers too.
Imports ADODB
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate


Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class SalesOrder
        Implements System.ComponentModel.INotifyPropertyChanged, IBusinessLogicObject, ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder

        Public Property StatusDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.StatusDate
            Get
                Return dl.StatusDate
            End Get
            Set(ByVal Value As Object)
                dl.StatusDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter that goes through the public StatusDate property rather than writing dl
        ''' directly, so it behaves exactly like a normal assignment.
        ''' </summary>
        Private Sub SetStatusDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetStatusDate
            Me.StatusDate = Value
        End Sub

        Public Property OrderStatus() As String Implements ACCTivateAppInterfaces.ISalesOrder.OrderStatus
            Get
                Return dl.OrderStatus
            End Get
            Set(ByVal Value As String)
                Dim OriginalOrderStatus As String
                Dim iLineNumber As Integer
                Dim sd As SalesOrderDetail

                ' Assigning the current status again does nothing: no validation, no rescheduling
                ' and no change to the changed-by user or the status date.
                If dl.OrderStatus <> Value Then

                    ' These guards reject forbidden moves before any state is touched, so a
                    ' rejected assignment leaves OrderType, the lines and the dates unchanged.
                    If OrderType <> "Q" And Value = "Q" Then
                        Throw New ACCTivateWarningException("Cannot change order status to Quote")
                    End If
                    If OrderType = "Q" And Value = "C" Then
                        Throw New ACCTivateWarningException("Cannot change quote status to Completed")
                    End If
                    If OrderType = "Q" And Value = "K" Then
                        Throw New ACCTivateWarningException("Cannot change quote status to Backordered")
                    End If
                    If OrderType = "O" And Value = "?" Then
                        Throw New ACCTivateWarningException("Cannot change sales order status to Rejected")
                    End If


                    ' The old status is captured before anything changes; later it decides whether
                    ' lines are rescheduled or unscheduled (only when it was not blank).
                    OriginalOrderStatus = dl.OrderStatus

                    ' A quote set to S or B becomes an order here. Because OrderType is already
                    ' "O" by the validity check further down, S and B then pass as valid order
                    ' statuses.
                    If OrderType = "Q" AndAlso IsIn(Value, "S", "B") Then

                        'changing from quote to order
                        OrderType = "O"

                        ' Only S (schedule) cleans up the lines; converting with B keeps every
                        ' line and its numbering as it is.
                        If Value = "S" Then 'from quote to order and schedule
                            'remove no-longer-valid lines and renumber the rest
                            iLineNumber = 0
                            ' The index advances only when a line is kept, so kept lines get
                            ' consecutive numbers. For lines A (qty 2), B (qty 0), C (qty 5), A
                            ' becomes 1; when the deleted B leaves SalesOrderDetails, C slides
                            ' into index 1 and becomes 2.
                            Do While iLineNumber < SalesOrderDetails.Count
                                sd = SalesOrderDetails(iLineNumber)
                                ' Lines of type "*" are kept even with a zero quantity; any other
                                ' line with QtyOrdered = 0 is deleted.
                                If sd.LineType <> "*" AndAlso sd.QtyOrdered = 0 Then
                                    sd.Delete()
                                Else
                                    sd.LineNumber = iLineNumber + 1
                                    sd.UsePrimaryWarehouseLocation()
                                    sd.ScheduleLine()
                                    iLineNumber = iLineNumber + 1
                                End If
                            Loop

                            ' The order date is reset to the conversion day, and the requested
                            ' ship date is worked out from it on the next line.
                            Me.OrderDate = Today
                            ' The quoted lead time is added as days to the new order date; a
                            ' QuotedDaysToShip of 10 converted today gives a requested ship date
                            ' ten days from today, because Val reads the leading number of the
                            ' text.
                            Me.RequestedShipDate = DateAdd(DateInterval.Day, Val(CStr2(Me.QuotedDaysToShip)), Me.OrderDate)
                            ' These two clears must stay after the line above, which still reads
                            ' QuotedDaysToShip to build the requested ship date.
                            Me.ShipmentPromisedDate = Nothing
                            Me.QuotedDaysToShip = Nothing
                        End If

                    End If

                    ' Type-specific whitelist: orders accept B, S, X, K, C and quotes accept Q, ?,
                    ' X; anything else raises a plain ACCTivateException rather than a warning.
                    If OrderType = "O" AndAlso Not (IsIn(Value, "B", "S", "X", "K", "C")) Then
                        Throw New ACCTivateException("Invalid status '" & Value & "' for sales order")

                    ElseIf OrderType = "Q" AndAlso Not IsIn(Value, "Q", "?", "X") Then
                        Throw New ACCTivateException("Invalid status '" & Value & "' for sales quote")

                    Else 'valid order status for type

                        ' Every accepted status change flags the scheduled amounts as invalidated,
                        ' whatever the old and new statuses are.
                        ScheduledAmountsInvalidated = True

                        dl.OrderStatus = Value
                        ' The changed-by user and the status time are stamped on each accepted
                        ' change, so any value set earlier through StatusDate is replaced here.
                        dl.StatusChangedBy = Session.User.LogonID
                        dl.StatusDate = Now
                        ' Completed is true for Completed, Cancelled and Rejected, and is
                        ' recomputed from the new status on every change.
                        dl.Completed = Common.IsIn(dl.OrderStatus, "C", "X", "?") 'added ?=rejected as of 8.4.38929

                        ' Line scheduling only follows the change when there was a previous
                        ' status; a first assignment onto a blank status leaves the lines alone.
                        If OriginalOrderStatus <> "" Then
                            If Value = "S" Then

                                ' Every line is scheduled for S. For a quote converted with S, its
                                ' kept lines were already scheduled in the cleanup loop and are
                                ' scheduled again here.
                                For Each sd In SalesOrderDetails
                                    sd.ScheduleLine()
                                Next

                                'on rescheduling an order, set the workflow status to the default workflow status
                                Dim defaultWorkFlowStatus As String = Me.Session.Company.GetOptionStr("OrderProcessing", "DefaultRescheduledWorkflowStatus")
                                ' The company option holds a workflow GUID, and going through the
                                ' GUIDOrderWorkFlowStatus property also stamps the workflow user
                                ' and time. A blank option keeps the current workflow status.
                                If defaultWorkFlowStatus <> "" Then
                                    'Set GUID to default and not the status text
                                    Me.GUIDOrderWorkFlowStatus = defaultWorkFlowStatus
                                End If

                            Else
                                ' Only B clears the workflow status; K, X, C, ? and Q unschedule
                                ' the lines but keep it.
                                If Value = "B" Then
                                    'the workflow status field only applies to scheduled orders, so clear it to prevent
                                    'inappropriate workflow statuses from appearing in reports
                                    Me.GUIDOrderWorkFlowStatus = ""
                                End If

                                'F-12355
                                'unschedule
                                For Each sd In SalesOrderDetails
                                    ' Any accepted status other than S unschedules every detail
                                    ' line, including statuses that close the order.
                                    sd.UnscheduleLine()
                                Next

                            End If
                        End If
                    End If
                End If
            End Set


        End Property

        Public Shared Function StatusTextFromStatus(ByVal OrderStatusCode As String) As String
            Select Case OrderStatusCode
                Case "E" : Return "Entered"
                Case "Q" : Return "Quote"
                Case "?" : Return "Rejected"
                Case "B" : Return "Booked"
                Case "S" : Return "Scheduled"
                Case "K" : Return "Backordered"
                Case "X" : Return "Cancelled"
                Case "C" : Return "Completed"
                Case "A" : Return "Pending Approval"
                Case "I" : Return "Issued"
                Case Else : Return "<unknown>"
            End Select
        End Function

        Public ReadOnly Property StatusText() As String
            Get
                ' Worked out on every read from the current OrderStatus, so it always matches the
                ' stored code.
                Return StatusTextFromStatus(OrderStatus)
            End Get
        End Property

        Public ReadOnly Property StatusChangedBy() As String Implements ACCTivateAppInterfaces.ISalesOrder.StatusChangedBy
            Get
                Return dl.StatusChangedBy
            End Get
        End Property

        'F-10592 Workflow Status Weblink Fields
        'Workflow Status is now being store through its GUID Value
        Public Property GUIDOrderWorkFlowStatus() As String Implements ACCTivateAppInterfaces.ISalesOrder.GUIDOrderWorkFlowStatus
            Get
                Return dl.GUIDOrderWorkFlowStatus
            End Get
            Set(ByVal Value As String)
                ' Each write records the current user and time as the workflow change, even when
                ' the same GUID is assigned again.
                dl.GUIDOrderWorkFlowStatus = Value
                dl.WorkFlowStatusChangedBy = Session.User.LogonID
                dl.WorkFlowStatusDate = DateTime.Now
            End Set
        End Property

        Public Property OrderWorkFlowStatus() As String Implements ACCTivateAppInterfaces.ISalesOrder.OrderWorkFlowStatus
            Get
                ' The readable abbreviation is not stored; it is looked up by GUID on each read,
                ' with single quotes doubled in the query text.
                If dl.GUIDOrderWorkFlowStatus <> "" Then
                    Return Session.Connections.ReturnValue("SELECT Abbreviation FROM tbOrderWorkFlowStatus WHERE GUIDOrderWorkFlowStatus = '" & Replace(dl.GUIDOrderWorkFlowStatus, "'", "''") & "'", Nothing)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                ' The abbreviation is resolved to its GUID; a DBNull result raises a warning and
                ' leaves the stored workflow status unchanged.
                Dim o As Object = Session.Connections.ReturnValue("SELECT GUIDOrderWorkFlowStatus FROM tbOrderWorkFlowStatus WHERE Abbreviation = '" & Common.PrepLIKEString(Value) & "'", Nothing)
                If IsDBNull(o) Then
                    Throw New ACCTivateWarningException("Unknown Order Workflow Status '" & Value & "'")
                End If

                ' Writes dl directly, unlike GUIDOrderWorkFlowStatus, so setting the status by
                ' abbreviation does not update the workflow changed-by user or date.
                dl.GUIDOrderWorkFlowStatus = Common.DBGUIDToString(o)
            End Set
        End Property

        Public Property WorkFlowStatusChangedBy() As String Implements ACCTivateAppInterfaces.ISalesOrder.WorkFlowStatusChangedBy
            Get
                Return dl.WorkFlowStatusChangedBy
            End Get
            Set(ByVal Value As String)
                dl.WorkFlowStatusChangedBy = Value
            End Set
        End Property

        Public Property WorkFlowStatusDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.WorkFlowStatusDate
            Get
                Return dl.WorkFlowStatusDate
            End Get
            Set(ByVal Value As Object)
                dl.WorkFlowStatusDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter routed through WorkFlowStatusDate so it matches a normal property
        ''' assignment.
        ''' </summary>
        Private Sub SetWorkFlowStatusDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetWorkFlowStatusDate
            Me.WorkFlowStatusDate = Value
        End Sub

        Public Property ContractID() As String Implements ACCTivateAppInterfaces.ISalesOrder.ContractID
            Get
                Return dl.ContractID
            End Get
            Set(ByVal Value As String)
                dl.ContractID = Value
            End Set
        End Property

        'Marketplace Integration
        Public Property TermsCodePK() As String Implements ACCTivateAppInterfaces.ISalesOrder.TermsCodePK
            Get
                ' TermsCodePK and GUIDTerms read and write the same stored GUID; they differ only
                ' in that this one is exposed on ISalesOrder.
                Return dl.GUIDTerms
            End Get
            Set(ByVal Value As String)
                dl.GUIDTerms = Value
            End Set
        End Property

        Public Property GUIDTerms() As String
            Get
                Return dl.GUIDTerms
            End Get
            Set(ByVal Value As String)
                dl.GUIDTerms = Value
            End Set
        End Property

        Public Property TermsCode() As String Implements ACCTivateAppInterfaces.ISalesOrder.TermsCode
            Get
                Dim drTerms As DataRow

                ' The terms code is looked up by company from the stored GUID; when no row comes
                ' back the getter returns an empty string rather than failing.
                drTerms = Session.Company.GetTermsCodeFromTermsCodePK(Me.dl.GUIDTerms)

                If drTerms IsNot Nothing Then
                    Return CStr(drTerms("TermsCode"))
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                Dim adrTerms() As DataRow
                Dim dtTerms As DataTable

                dtTerms = Me.Session.Company.TermsCode
                ' The code is filtered from the company's cached terms table rather than queried
                ' from the database. When several rows match, the first one wins.
                adrTerms = dtTerms.Select("TermsCode = '" & Common.PrepLIKEString(Value) & "'")

                ' UBound >= 0 means at least one row matched; otherwise a warning is raised and
                ' the stored terms GUID is kept.
                If Not adrTerms Is Nothing AndAlso UBound(adrTerms) >= 0 Then
                    Me.dl.GUIDTerms = Common.DBGUIDToString(adrTerms(0)("GUIDTerms"))
                Else
                    Throw New ACCTivateWarningException("Unknown terms code '" & Value & "'")
                End If
            End Set
        End Property

        Public Property DiscountType() As String Implements ACCTivateAppInterfaces.ISalesOrder.DiscountType
            Get
                Return dl.DiscountType
            End Get
            Set(ByVal Value As String)
                dl.DiscountType = Value
            End Set
        End Property

        Public Property MarketingCode() As String Implements ACCTivateAppInterfaces.ISalesOrder.MarketingCode
            Get
                Return dl.MarketingCode
            End Get
            Set(ByVal Value As String)
                dl.MarketingCode = Value
            End Set
        End Property

        Public Property PONumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.PONumber
            Get
                Return dl.PO
            End Get
            Set(ByVal Value As String)
                dl.PO = Value
            End Set
        End Property

        Public Property TrackingNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.TrackingNumber
            Get
                Return dl.TrackingNumber
            End Get
            Set(ByVal Value As String)
                dl.TrackingNumber = Value
            End Set
        End Property

        Public Property NextInvoiceNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.NextInvoiceNumber
            Get
                Return dl.NextInvoiceNumber
            End Get
            Set(ByVal Value As String)
                dl.NextInvoiceNumber = Value
            End Set
        End Property

        'Marketplace Integration
        Public Property NextShipmentNumber() As Integer Implements ACCTivateAppInterfaces.ISalesOrder.NextShipmentNumber
            Get
                Return dl.NextShipmentNumber
            End Get
            Set(ByVal Value As Integer)
                dl.NextShipmentNumber = Value
            End Set
        End Property

        'Sales Order OnHand Delivery
        Public Property DeliveredBy() As String Implements ACCTivateAppInterfaces.ISalesOrder.DeliveredBy
            Get
                Return dl.DeliveredBy
            End Get
            Set(ByVal Value As String)
                dl.DeliveredBy = Value
            End Set
        End Property
        Public Property DeliveredTo() As String Implements ACCTivateAppInterfaces.ISalesOrder.DeliveredTo
            Get
                Return dl.DeliveredTo
            End Get
            Set(ByVal Value As String)
                dl.DeliveredTo = Value
            End Set
        End Property
        ''' <summary>
        ''' The Currency marshalling attribute controls how the Decimal is passed to COM callers of
        ''' ISalesOrder.
        ''' </summary>
        Public Property DeliveryMiles() As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.DeliveryMiles
            Get
                Return dl.DeliveryMiles
            End Get
            Set(ByVal Value As Decimal)
                dl.DeliveryMiles = Value
            End Set
        End Property

        'F-10814 Mobile Delivery UI for Sales Orders
        Public Property DeliveryDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.DeliveryDate
            Get
                Return dl.DeliveryDate
            End Get
            Set(ByVal value As Object)
                dl.DeliveryDate = value
            End Set
        End Property
        ''' <summary>
        ''' Not part of ISalesOrder, so only code that uses SalesOrder directly can read or change
        ''' it.
        ''' </summary>
        Public Property LastShipmentDate() As Object
            Get
                Return dl.LastShipmentDate
            End Get
            Set(ByVal value As Object)
                dl.LastShipmentDate = value
            End Set
        End Property
        ''' <summary>
        ''' Interface setter routed through DeliveryDate so it matches a normal property assignment.
        ''' </summary>
        Private Sub SetDeliveryDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetDeliveryDate
            Me.DeliveryDate = Value
        End Sub

        Public Property Reference() As String Implements ACCTivateAppInterfaces.ISalesOrder.Reference
            Get
                Return dl.Reference
            End Get
            Set(ByVal Value As String)
                dl.Reference = Value
            End Set
        End Property

        Public Property Reference2() As String Implements ACCTivateAppInterfaces.ISalesOrder.Reference2
            Get
                Return dl.Reference2
            End Get
            Set(ByVal Value As String)
                dl.Reference2 = Value
            End Set
        End Property

        Public Property GUIDClass() As String Implements ACCTivateAppInterfaces.ISalesOrder.GUIDClass
            Get
                Return dl.GUIDClass
            End Get
            Set(ByVal Value As String)
                dl.GUIDClass = Value
            End Set
        End Property

        Public Property ClassID() As String Implements ACCTivateAppInterfaces.ISalesOrder.ClassID
            Get
                Dim dtClass As DataTable

                ' A blank class GUID returns an empty name without checking the class tracking
                ' option or querying the database.
                If GUIDClass = "" Then Return ""

                ' With class tracking off, the getter returns an empty name even when a class GUID
                ' is stored.
                If Me.Session.Company.GetOptionBool("OrderProcessing", "UseClassTracking") Then
                    dtClass = Session.Connections.ReturnDataTable("SELECT Name FROM tbClass WHERE GUIDClass = '" & Common.PrepLIKEString(Me.GUIDClass) & "'", "tbClass", False)
                    If dtClass.Rows.Count > 0 Then
                        Return CStr(dtClass.Rows(0)("Name"))
                    Else
                        ' A stored GUID with no row in tbClass raises a warning on read instead of
                        ' returning an empty name.
                        Throw New ACCTivateWarningException("Class not found")
                    End If
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                Dim dtClass As DataTable

                ' With class tracking off, the setter ignores the value, so the stored class GUID
                ' stays unchanged and no error is raised.
                If Me.Session.Company.GetOptionBool("OrderProcessing", "UseClassTracking") Then
                    dtClass = Session.Connections.ReturnDataTable("SELECT GUIDClass FROM tbClass WHERE Name = '" & Common.PrepLIKEString(Value) & "'", "tbClass", False)
                    If dtClass.Rows.Count > 0 Then
                        ' The class is stored by the GUID found for the name, through the
                        ' GUIDClass property; an unknown name raises a warning and keeps the old
                        ' GUID.
                        Me.GUIDClass = Common.DBGUIDToString(dtClass.Rows(0)("GUIDClass"))
                    Else
                        Throw New ACCTivateWarningException("Class '" & Value & "' not found")
                    End If
                Else
                    'class tracking off: do nothing
                End If
            End Set
        End Property

#Region " Branch "

        Public Property GUIDBranch As String
            Get
                Return dl.GUIDBranch
            End Get
            Set(ByVal Value As String)
                Dim drBranch As DataRow

                ' Assigning the current branch GUID is a no-op, so no lookup or currency check
                ' runs.
                If Value <> dl.GUIDBranch Then

                    ' A blank value clears the branch without a lookup or currency check.
                    If Value = "" Then
                        dl.GUIDBranch = ""
                    Else
                        drBranch = Session.Company.GetBranchRowFromGUIDBranch(Value)
                        ' An unknown branch raises a plain Exception here, while the currency
                        ' mismatch below raises the warning type.
                        If drBranch Is Nothing Then Throw New Exception("Unknown branch '" & Value & "'.")

                        If Session.Company.IsMulticurrencyEnabled Then
                            ' With multicurrency on, the branch's currency GUID must equal the
                            ' customer's; both are normalized with ToAdodbGuid and compared as
                            ' text.
                            If ToAdodbGuid(drBranch("GUIDCurrency")) & "" <> ToAdodbGuid(Me.GetCustomerGUIDCurrency) & "" Then
                                Throw New ACCTivateWarningException("Branch currency does not match the customer's currency.")
                            End If
                        End If

                        ' The stored value comes from the branch row rather than from the caller's
                        ' text, so the stored GUID takes the row's format.
                        dl.GUIDBranch = IfNull(ToAdodbGuid(drBranch("GUIDBranch")), "", Nothing)
                    End If

                End If
            End Set
        End Property

        Public Property BranchID As String Implements ACCTivateAppInterfaces.ISalesOrder.BranchID
            Get
                ' The branch ID is not stored; it is resolved from the stored GUID through the
                ' company on each read.
                Return Session.Company.GetBranchIDFromGUIDBranch(dl.GUIDBranch)
            End Get
            Set(Value As String)
                ' The ID is mapped to a GUID and then assigned through GUIDBranch, so the
                ' unchanged check, branch lookup and currency check apply to ID assignments too.
                Dim o As Object = ToAdodbGuid(Session.Company.GetGUIDBranchFromBranchID(Value))
                If IsDBNull(o) Then
                    Throw New ACCTivateWarningException(String.Format("Unknown branch ID '{0}'.", Value))
                End If
                Me.GUIDBranch = CStr(o)
            End Set
        End Property

        Public Property JobNumber() As String
            Get
                Return dl.JobNumber
            End Get
            Set(ByVal Value As String)
                dl.JobNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' SalespersonPK and GUIDSalesperson share one stored value; only this one is exposed on
        ''' ISalesOrder.
        ''' </summary>
        Public Property SalespersonPK() As String Implements ACCTivateAppInterfaces.ISalesOrder.SalespersonPK
            Get
                Return dl.GUIDSalesperson
            End Get
            Set(ByVal Value As String)
                dl.GUIDSalesperson = Value
            End Set
        End Property

        Public Property GUIDSalesperson() As String
            Get
                Return dl.GUIDSalesperson
            End Get
            Set(ByVal Value As String)
                dl.GUIDSalesperson = Value
            End Set
        End Property

        Public Property SalespersonID() As String Implements ACCTivateAppInterfaces.ISalesOrder.SalespersonID
            Get
                Dim keyValue As String
                Dim rs As Recordset

                keyValue = dl.GUIDSalesperson
                ' A blank salesperson GUID returns an empty ID without querying.
                If keyValue = "" Then

                    Return ""

                Else

                    ' The ID is read from tbSalespersonInfo by GUID on each access; the Finally
                    ' block closes the recordset even when the Return inside the Try runs.
                    rs = Session.Connections.ReturnDisconnectedReadonlyRS("Select SalespersonID From tbSalespersonInfo Where GUIDSalesperson='" & Common.PrepLIKEString(dl.GUIDSalesperson) & "'")

                    Try

                        If Not rs.EOF Then Return "" & rs.Fields("SalespersonID").Value

                    Finally
                        rs.Close()
                    End Try

                    ' Reached when no salesperson row matches the stored GUID, so an unknown GUID
                    ' reads as an empty ID.
                    Return ""

                End If
            End Get
            Set(ByVal Value As String)

                Dim strGUIDSalesperson As String = ""
                ' Looks up the salesperson GUID for the given ID. Unlike terms, class and branch,
                ' an unknown ID raises no error: the GUID stays empty and that empty value is
                ' stored.
                Dim rs As Recordset = Session.Connections.ReturnDisconnectedReadonlyRS("Select GUIDSalesperson From tbSalespersonInfo Where SalespersonID='" & Common.PrepLIKEString(Value) & "'")

                Try

                    If Not rs.EOF Then strGUIDSalesperson = "" & rs.Fields("GUIDSalesperson").Value

                Finally
                    rs.Close()
                End Try

                'set PK value
                Me.SalespersonPK = strGUIDSalesperson

            End Set
        End Property

        Public Property EnteredBy() As String Implements ACCTivateAppInterfaces.ISalesOrder.EnteredBy
            Get
                Return dl.EnteredBy
            End Get
            Set(ByVal Value As String)
                dl.EnteredBy = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only to SalesOrder callers; it is written only through the ISalesOrder SetEntryDate
        ''' method below.
        ''' </summary>
        Public ReadOnly Property EntryDate() As Date
            Get
                Return dl.EntryDate
            End Get
        End Property

        ''' <summary>
        ''' Writes dl directly, so there is no validation on the value passed in.
        ''' </summary>
        Private Sub SetEntryDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetEntryDate
            'F-9331
            Me.dl.EntryDate = Value
        End Sub

        Private ReadOnly Property UpdatedDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.UpdatedDate
            Get
                Return dl.UpdatedDate
            End Get
        End Property

        ''' <summary>
        ''' Marks the updated date as set by hand before writing it, so the flag is already in place
        ''' once the value is stored.
        ''' </summary>
        Private Sub SetUpdatedDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetUpdatedDate
            'F-9331
            Me.ManualUpdatedDate = True
            Me.dl.UpdatedDate = Value
        End Sub

        'Marketplace
        Public Property RequestedShipDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.RequestedShipDate
            Get
                Return dl.RequestedShipDate
            End Get
            Set(ByVal Value As Object)
                dl.RequestedShipDate = Value
            End Set
        End Property

        'Update 8.4.39049 - Added these fields into Web Wrapper.
        Private Sub SetRequestedShipDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetRequestedShipDate
            ' Interface setter routed through RequestedShipDate so it matches a normal property
            ' assignment.
            Me.RequestedShipDate = Value
        End Sub

        'Update 8.4.39049 - Added these fields into Web Wrapper.
        Public Property QuotedDaysToShip() As Object Implements ACCTivateAppInterfaces.ISalesOrder.QuotedDaysToShip
            Get
                Return dl.QuotedDaysToShip
            End Get
            Set(ByVal Value As Object)
                dl.QuotedDaysToShip = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter routed through QuotedDaysToShip; the value is later read when a quote
        ''' is converted with status S.
        ''' </summary>
        Private Sub SetQuotedDaysToShip(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetQuotedDaysToShip
            Me.QuotedDaysToShip = Value
        End Sub

        Public Property ShipmentPromisedDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.ShipmentPromisedDate
            Get
                Return dl.ShipmentPromisedDate
            End Get
            Set(ByVal Value As Object)
                dl.ShipmentPromisedDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter routed through ShipmentPromisedDate, which quote-to-order conversion
        ''' with S clears.
        ''' </summary>
        Private Sub SetShipmentPromisedDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetShipmentPromisedDate
            Me.ShipmentPromisedDate = Value
        End Sub

        Public Property DontShipAfterDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.DontShipAfterDate
            Get
                Return dl.DontShipAfter
            End Get
            Set(ByVal Value As Object)
                dl.DontShipAfter = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter routed through DontShipAfterDate, which stores it in dl.DontShipAfter.
        ''' </summary>
        Private Sub SetDontShipAfterDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetDontShipAfterDate
            Me.DontShipAfterDate = Value
        End Sub

        Public Property DontShipBeforeDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.DontShipBeforeDate
            Get
                Return dl.DontShipBefore
            End Get
            Set(ByVal Value As Object)
                dl.DontShipBefore = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface setter routed through DontShipBeforeDate, which stores it in
        ''' dl.DontShipBefore.
        ''' </summary>
        Private Sub SetDontShipBeforeDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetDontShipBeforeDate
            Me.DontShipBeforeDate = Value
        End Sub


        Public Property GUIDLocation() As String
            Get
                Return dl.GUIDLocation
            End Get
            Set(ByVal Value As String)

                ' Delegates to ShipToPK so that changing the location also resets the override and
                ' reloads the ship-to defaults.
                Me.ShipToPK = Value

            End Set
        End Property

        Public Property ShipToPK() As String Implements ACCTivateAppInterfaces.ISalesOrder.ShipToPK

            Get
                Return dl.GUIDLocation
            End Get

            Set(ByVal Value As String)

                ' Only a non-Nothing value equal to the stored GUID is skipped; Nothing always
                ' passes on to the update branch.
                If Value IsNot Nothing AndAlso Value = dl.GUIDLocation Then
                    'not changing - do nothing
                Else
                    ' The new location is stored and the override flag cleared before
                    ' SetDefaultsFromShipToRecord(True) runs, so the defaults are applied with the
                    ' override already off.
                    dl.GUIDLocation = Value
                    dl.ShipToOverride = False
                    Me.SetDefaultsFromShipToRecord(True)
                End If

            End Set

        End Property

#End Region

    End Class

End Namespace
