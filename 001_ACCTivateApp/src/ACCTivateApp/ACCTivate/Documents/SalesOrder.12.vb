' Partial SalesOrder members that classify the order's payment method, expose payment,
' credit-approval and hold fields stored in the order row dl, open ADODB customer and ship-to
' recordsets, copy ADODB edits into the ADO.NET tables behind the order, detail and lot bridges,
' and recompute amounts. Payment category is re-derived from the company's payment-method row on
' every read, and the credit-card number accessors branch on it. SyncBridges and SyncOrderDetail
' read each bridge's Recordset and write its DataTable, then rebuild the detail objects. Recompute
' runs the line and order computations in a fixed order and clears the invalidation flags only
' when the amounts are final.
Option Explicit On

Imports ACCTivateApp.AdoDotNetInterop
Imports ACCTivateApp.ACCTivate.Tax
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class SalesOrder
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements IBusinessLogicObject
        Implements ACCTivateAppInterfaces.ISalesOrder


#Region "Enums"

        ''' <summary>
        ''' Maps a payment method name to a category. The credit-card flag wins over any name, and
        ''' "cash" is tested before "check", so a name containing both words gives Cash. For
        ''' example, "" gives None and "Check #" gives Check.
        ''' </summary>
        Private Shared Function PaymentCategory_FromString(ByVal PmtMethod As String, ByVal IsCreditCard As Boolean) As PayCategory
            If IsCreditCard = True Then
                Return PayCategory.CreditCard
            End If
            If Trim(PmtMethod) = "" Then
                Return PayCategory.None
            ElseIf PmtMethod.ContainsThis("cash", True) = True Then
                Return PayCategory.Cash
            ElseIf PmtMethod.ContainsThis("check", True) = True Then
                Return PayCategory.Check
            Else
                Return PayCategory.Check 'this will be wrong if it is EFT or something else
            End If
        End Function

        ''' <summary>
        ''' Value of Payment methods in VELVATRA
        ''' </summary>
        ''' <remarks>
        ''' These values should never change!
        ''' </remarks>
        Private Enum PayMethodsVELVATRA
            PayCYMACC = 1
            PayVELVATRACash = 2
            PayVELVATRACheck = 0
        End Enum

        ''' <summary>
        ''' Converts the stored method code to a category. A value outside the three listed members
        ''' matches no Case and falls through, returning PayCategory's default value.
        ''' </summary>
        Private Shared Function PaymentCategory_FromVELVATRA(ByVal PmtMethod As SalesOrder.PayMethodsVELVATRA) As PayCategory
            Select Case PmtMethod
                Case PayMethodsVELVATRA.PayVELVATRACash
                    Return PayCategory.Cash
                Case PayMethodsVELVATRA.PayVELVATRACheck
                    Return PayCategory.Check
                Case PayMethodsVELVATRA.PayCYMACC
                    Return PayCategory.CreditCard
            End Select
        End Function

        ''' <summary>
        ''' Maps a name to a stored method code through PaymentCategory_FromString, with the
        ''' credit-card flag forced off. "Cash" gives PayVELVATRACash and "EFT" gives
        ''' PayVELVATRACheck. An empty name gives None, which reaches Case Else and so becomes
        ''' PayCYMACC.
        ''' </summary>
        Private Shared Function PaymentMethod_FromString(ByVal PmtMethod As String) As PayMethodsVELVATRA
            Select Case PaymentCategory_FromString(PmtMethod, False)
                Case PayCategory.Check
                    Return PayMethodsVELVATRA.PayVELVATRACheck
                Case PayCategory.Cash
                    Return PayMethodsVELVATRA.PayVELVATRACash
                Case Else
                    Return PayMethodsVELVATRA.PayCYMACC
            End Select
        End Function

#End Region


#Region "Public Interface"

#Region "Payment method fields"


        ''' <summary>
        ''' Gets the payment category for the selected payment method
        ''' </summary>
        ''' <remarks>This key map to the payment method picklist! Never change them or it will break old orders!</remarks>
        Public ReadOnly Property PaymentCategory As PayCategory
            Get
                'This will always get from the transaction record. It always needs to be the current state
                Dim retval As PayCategory
                ' If no payment-method row matches GUIDPaymentMethod, these defaults stay in
                ' place, an empty name with no credit-card flag, and the result is
                ' PayCategory.None.
                Dim PmtMethod As String = ""
                Dim IsCC As Boolean
                Dim dr As DataRow = Nothing

                dr = m_Session.Company.GetPaymentMethodByGUIDPaymentMethod(Me.GUIDPaymentMethod)
                If Not dr Is Nothing Then
                    PmtMethod = Common.CStr2(dr("Name"))
                    IsCC = Common.CBoolean(dr("IsCreditCard"), False, False)
                End If

                retval = PaymentCategory_FromString(PmtMethod, IsCC)

                Return retval
            End Get
        End Property

        ''' <summary>
        ''' could be a credit card or check number depending on payment method.
        ''' </summary>
        Public Property CreditCardNumber As String Implements ISalesOrder.CreditCardNumber
            Get
                ' The branch reads the current payment method, so GUIDPaymentMethod must be set
                ' before this value is written or read. If a card number was saved and the method
                ' is then switched to a check, this getter returns the masked number that the
                ' setter left in CheckNo.
                If PaymentCategory = ACCTivateApp.ACCTivateAppInterfaces.PayCategory.CreditCard Then
                    Return Session.Company.DecryptCreditCardNumber(dl.CCNumber)
                End If
                Return dl.CheckNo
            End Get
            Set(ByVal Value As String)
                If PaymentCategory = ACCTivateApp.ACCTivateAppInterfaces.PayCategory.CreditCard Then
                    ' For a card, the full number is kept only in encrypted form in CCNumber, and
                    ' CheckNo holds the masked copy. Any other method clears CCNumber and stores
                    ' the value as given in CheckNo.
                    dl.CCNumber = Session.Company.EncryptCreditCardNumber(Value)
                    dl.CheckNo = Common.MaskCCNumber(Value)
                Else
                    dl.CCNumber = ""
                    dl.CheckNo = Value
                End If
            End Set
        End Property

        Public Property CreditCardExpirationDate As String Implements ISalesOrder.CreditCardExpirationDate
            Get
                Return dl.CCExpDate
            End Get
            Set(ByVal Value As String)
                dl.CCExpDate = Value
            End Set
        End Property

        Public Property CreditCardName As String Implements ISalesOrder.CreditCardName
            Get
                Return dl.CCName
            End Get
            Set(ByVal Value As String)
                dl.CCName = Value
            End Set
        End Property

        Public Property CreditCardAddress As String Implements ISalesOrder.CreditCardAddress
            Get
                Return dl.CCAddress
            End Get
            Set(ByVal Value As String)
                dl.CCAddress = Value
            End Set
        End Property

        Public Property CreditCardPostalCode As String Implements ISalesOrder.CreditCardPostalCode
            Get
                Return dl.CCPostalCode
            End Get
            Set(ByVal Value As String)
                dl.CCPostalCode = Value
            End Set
        End Property

        Public Property AmtPaid As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ISalesOrder.AmtPaid
            Get
                Return dl.AmtPaid
            End Get
            Set(ByVal Value As Decimal)
                ' Rounded to two decimals with Common.SymArithRound before storage, so the row
                ' never holds more than two places of payment.
                dl.AmtPaid = Common.SymArithRound(Value, 2)
            End Set
        End Property

        Public ReadOnly Property TotalAmount As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ISalesOrder.TotalAmount
            Get
                Return dl.TotalAmount
            End Get
        End Property

        Public Property SubTotal As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ISalesOrder.SubTotal
            Get
                Return dl.SubTotal
            End Get
            Set(ByVal Value As Decimal)
                dl.SubTotal = Value
            End Set
        End Property


        Public Property SalesTax As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ISalesOrder.SalesTax
            Get
                Return dl.SalesTax
            End Get
            Set(ByVal Value As Decimal)
                ' The value is rounded first, and Recompute runs before the comparison so that
                ' dl.SalesTax holds the freshly computed tax. A value equal to that result changes
                ' nothing. Only a different value is stored, marks scheduled amounts stale and
                ' triggers a second Recompute.
                Value = Common.SymArithRound(Value, 2)
                Recompute()
                If dl.SalesTax <> Value Then
                    dl.SalesTax = Value
                    ScheduledAmountsInvalidated = True
                    Recompute()
                End If
            End Set
        End Property

#End Region

#Region " Credit Approval Info - refactored VELVATRA 3.5/CAS 1.0 (cm1 conversion)"

        Public Property CreditApprovedBy As String Implements ISalesOrder.CreditApprovedBy
            Get
                Return dl.CreditApprovedBy
            End Get
            Set(ByVal Value As String)
                dl.CreditApprovedBy = Value
            End Set
        End Property

        Public Property CreditApprovalDate() As Object
            Get
                Return dl.CreditApprovalDate
            End Get
            Set(ByVal Value As Object)
                dl.CreditApprovalDate = Value
            End Set
        End Property

        ''' <summary>
        ''' ISalesOrder exposes the approval date as read-only with a separate setter method. Both
        ''' members forward to the public Object property, so the interface and class callers share
        ''' one field.
        ''' </summary>
        Private ReadOnly Property ISalesOrder_CreditApprovalDate As Object Implements ISalesOrder.CreditApprovalDate
            Get
                Return Me.CreditApprovalDate
            End Get
        End Property

        Private Sub ISalesOrder_SetCreditApprovalDate(ByVal Value As Object) Implements ISalesOrder.SetCreditApprovalDate
            Me.CreditApprovalDate = Value
        End Sub

#End Region

#Region "Hold Things"

        Public Property ManualHold As Boolean Implements ISalesOrder.ManualHold
            Get
                Return dl.ManualHold
            End Get
            Set(ByVal Value As Boolean)
                dl.ManualHold = Value
            End Set
        End Property
        Public Property HoldReleasedBy As String Implements ISalesOrder.HoldReleasedBy
            Get
                Return dl.HoldReleasedBy
            End Get
            Set(ByVal Value As String)
                dl.HoldReleasedBy = Value
            End Set
        End Property

        Public Property HoldReleasedDate() As Object
            Get
                Return dl.HoldReleasedDate
            End Get
            Set(ByVal Value As Object)
                dl.HoldReleasedDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Interface pair that forwards to HoldReleasedDate, mirroring the credit-approval date
        ''' members.
        ''' </summary>
        Private ReadOnly Property ISalesOrder_HoldReleasedDate As Object Implements ISalesOrder.HoldReleasedDate
            Get
                Return Me.HoldReleasedDate
            End Get
        End Property

        Private Sub ISalesOrder_SetHoldReleasedDate(ByVal Value As Object) Implements ISalesOrder.SetHoldReleasedDate
            Me.HoldReleasedDate = Value
        End Sub

        Public Property PickTicketPrinted As Boolean
            Get
                Return dl.PickTicketPrinted
            End Get
            Set(ByVal Value As Boolean)
                dl.PickTicketPrinted = Value
            End Set
        End Property

#End Region

#End Region

#Region "Adodb / ADO.Net Methods"

        ''' <summary>
        ''' Holds the customer, ship-to, ship-to info and customer info recordsets opened together
        ''' by OpenCustomerRecords.
        ''' </summary>
        Public Class CustomerRecords
            Public rsCustomer As ADODB.Recordset
            Public rsShip As ADODB.Recordset
            Public rsShipInfo As ADODB.Recordset
            Public rsCustomerInfo As ADODB.Recordset

            ''' <summary>
            ''' Closes each recordset only when it exists and is not already closed. It can
            ''' therefore run on a partly filled instance, as the failure path of
            ''' OpenCustomerRecords does.
            ''' </summary>
            Public Sub Close()
                If Not rsCustomer Is Nothing Then
                    If rsCustomer.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        rsCustomer.Close()
                    End If
                End If
                If Not rsShip Is Nothing Then
                    If rsShip.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        rsShip.Close()
                    End If
                End If
                If Not rsShipInfo Is Nothing Then
                    If rsShipInfo.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        rsShipInfo.Close()
                    End If
                End If
                If Not rsCustomerInfo Is Nothing Then
                    If rsCustomerInfo.State <> ADODB.ObjectStateEnum.adStateClosed Then
                        rsCustomerInfo.Close()
                    End If
                End If
            End Sub
        End Class

        Private Overloads Function OpenCustomerRecords() As CustomerRecords
            Return OpenCustomerRecords(Me.CustomerPK, Me.ShipToPK)
        End Function

        Friend Function OpenShipInfoRS() As ADODB.Recordset
            Return Me.OpenShipInfoRS(Me.CustomerPK, Me.ShipToPK)
        End Function

        ''' <summary>
        ''' CustID only decides whether to query. An empty CustID yields "1=0", an empty recordset
        ''' with the table's columns. A known customer with no ship-to key is queried with the zero
        ''' GUID literal. Single quotes in ShipToPK are doubled before it is inlined.
        ''' </summary>
        Friend Function OpenShipInfoRS(ByVal CustID As String, ByVal ShipToPK As String) As ADODB.Recordset
            Dim SQLWhere As String
            If CustID <> "" Then
                SQLWhere = "GUIDLocation = '" & IIf(ShipToPK <> "", Replace(ShipToPK, "'", "''"), "{00000000-0000-0000-0000-000000000000}") & "'"
            Else
                SQLWhere = "1=0"
            End If
            Dim sql As String = "SELECT * FROM tbCustomerShipToInfo Where " & SQLWhere

            Return Session.Connections.ReturnRS(sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)
        End Function

        ''' <summary>
        ''' Opens four recordsets in sequence. Customer and customer info are selected by
        ''' GUIDCustomer. The ship-to is the given location, or the customer's [Default]=1 row when
        ''' ShipToPK is empty. The ship-to info follows the GUIDLocation of the first ship-to row
        ''' found. Without a customer, every query uses "1=0".
        ''' </summary>
        Private Overloads Function OpenCustomerRecords(ByVal CustID As String, ByVal ShipToPK As String) As CustomerRecords
            Dim SQLWhere As String

            Dim SQLWhereShip As String
            Dim SQLWhereCustomerInfo As String

            Dim crs As New CustomerRecords
            Try
                If CustID <> "" Then
                    SQLWhere = "GUIDCustomer = '" & Common.PrepLIKEString(CustID) & "'"
                Else
                    SQLWhere = "1=0"
                End If
                Dim sql As String = "SELECT * FROM tbCustomer Where " & SQLWhere

                crs.rsCustomer = Session.Connections.ReturnRS(sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)

                If CustID <> "" And ShipToPK <> "" Then
                    SQLWhereShip = "GUIDCustomer = '" & Common.PrepLIKEString(CustID) & "' AND GUIDLocation='" & Replace(ShipToPK, "'", "''") & "'"
                ElseIf CustID <> "" And ShipToPK = "" Then
                    SQLWhereShip = "GUIDCustomer = '" & Common.PrepLIKEString(CustID) & "' AND [Default]=1"
                Else
                    SQLWhereShip = "1=0"
                End If

                sql = "SELECT * FROM tbCustomerShip Where " & SQLWhereShip
                crs.rsShip = Session.Connections.ReturnRS(sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)

                If CustID <> "" Then
                    SQLWhereCustomerInfo = "GUIDCustomer = '" & Common.PrepLIKEString(CustID) & "'"
                Else
                    SQLWhereCustomerInfo = "1=0"
                End If

                sql = "SELECT * FROM tbCustomerInfo Where " & SQLWhereCustomerInfo
                crs.rsCustomerInfo = Session.Connections.ReturnRS(sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, False)
                ' When no ship-to row exists, the ship-info recordset is still opened empty, so
                ' callers always receive four non-null recordsets.
                With crs
                    If .rsShip.EOF Then
                        .rsShipInfo = OpenShipInfoRS("", "")
                    Else
                        .rsShipInfo = OpenShipInfoRS(CustID, CStr(.rsShip.Fields("GUIDLocation").Value))
                    End If
                End With
            Catch ex As Exception
                ' Any recordsets already opened before the failure are closed before the exception
                ' is rethrown unchanged.
                crs.Close()
                Throw
            End Try
            Return crs
        End Function

        Private m_CurrentCustomerRecords As CustomerRecords
        ''' <summary>
        ''' Opens the customer records on first use and then caches them. Later calls return the
        ''' same instance without querying again.
        ''' </summary>
        Friend Function GetCurrentCustomerRecords() As CustomerRecords
            If m_CurrentCustomerRecords Is Nothing Then m_CurrentCustomerRecords = OpenCustomerRecords()
            Return m_CurrentCustomerRecords
        End Function


        ''' <summary>
        ''' Returns Nothing when multicurrency is off. When it is on, a found customer row supplies
        ''' its GUIDCurrency, which may itself be null. An empty GUIDCustomer or a missing row falls
        ''' back to the company's home currency.
        ''' </summary>
        Private Function GetCustomerGUIDCurrency() As Guid?
            If Session.Company.IsMulticurrencyEnabled Then
                If GUIDCustomer <> "" Then
                    Dim crs As CustomerRecords = GetCurrentCustomerRecords()
                    If crs.rsCustomer.RecordCount > 0 Then
                        Return Common.ToNullableGuid(crs.rsCustomer.Fields("GUIDCurrency").Value)
                    End If
                End If
                Return Session.Company.GUIDHomeCurrency
            Else
                Return Nothing
            End If
        End Function

        Private Function FindPaymentMethod(ByVal ACCTivateUser As User, ByVal GUIDPaymentMethod As String) As ADODB.Recordset
            ' An empty key is replaced with a GUID-formatted literal, so the adGUID parameter
            ' always receives a value in GUID form.
            If GUIDPaymentMethod & "" = "" Then GUIDPaymentMethod = "{00000000-0000-0000-0000-000000000000}"
            Dim c As New ADODB.Command
            c.CommandText = "Select * from tbPaymentMethod Where GUIDPaymentMethod = ?"
            c.Parameters.Append(c.CreateParameter("GUIDPaymentMethod", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDPaymentMethod))
            Return Session.Connections.ReturnDisconnectedReadonlyRS(c)
        End Function


        ''' <summary>
        ''' Applies the same direction flags to each bridge that exists and skips any that are
        ''' Nothing.
        ''' </summary>
        Public Sub SetSyncDirection(ByVal AdodbToAdoDotNet As Boolean, ByVal AdoDotNetToAdodb As Boolean)
            If Not Me.OrderBridge Is Nothing Then Me.OrderBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)
            If Not Me.DetailBridge Is Nothing Then Me.DetailBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)
            If Not Me.LotBridge Is Nothing Then Me.LotBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)
        End Sub

        Public Sub SetDefaults()
            Recompute()
        End Sub

        ' Syncing is simply moving data from adodb to adoDotNet.
        Private Sub SyncBridges(Optional ByVal GUIDOrderDetails As System.Collections.ArrayList = Nothing) Implements ISalesOrder.SyncBridges
            If Not OrderBridge Is Nothing Then
                If Not OrderBridge.Compare Then
                    dl = New ACCTivate.Tables.tbOrdersDataRow(OrderBridge.DataTable.Rows(0))
                End If
            End If
            If GUIDOrderDetails Is Nothing Then
                Dim rebuildDetails As Boolean = False
                If Not DetailBridge Is Nothing Then
                    If Not DetailBridge.Compare Then
                        rebuildDetails = True
                    End If
                End If
                If Not LotBridge Is Nothing Then
                    If Not LotBridge.Compare Then
                        rebuildDetails = True
                    End If
                End If
                If rebuildDetails Then RebuildOrderDetails()

            Else
                If GUIDOrderDetails.Count > 0 Then
                    For Each GUIDOrderDetail As String In GUIDOrderDetails
                        SyncOrderDetail(GUIDOrderDetail)
                    Next
                    RebuildOrderDetails()
                End If
            End If
            UpdateTaxPercentText()
        End Sub

        ''' <summary>
        ''' Removes a detail's descendants from the ADO.NET tables. Each child is first recursed
        ''' into, so grandchildren and their lots go before the child. Afterwards the lot rows of
        ''' this detail are deleted. The detail row itself is left for the caller.
        ''' </summary>
        Private Sub DeleteDataTableSubrecords(ByVal GUIDOrderDetail As Guid)
            Dim drs As DataRow()
            If Not DetailBridge Is Nothing Then
                drs = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                If Not drs Is Nothing AndAlso UBound(drs) >= 0 Then
                    Dim dr As DataRow
                    For Each dr In drs
                        DeleteDataTableSubrecords(dr("GUIDOrderDetail"))
                        dr.Delete()
                    Next
                End If
            End If

            If Not LotBridge Is Nothing Then
                drs = LotBridge.DataTable.Select("GUIDOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                If Not drs Is Nothing AndAlso UBound(drs) >= 0 Then
                    Dim dr As DataRow
                    For Each dr In drs
                        dr.Delete()
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Makes one detail, its child details and its lots in the ADO.NET tables match the ADODB
        ''' recordsets. Each call works on its own clone of the bridge recordset. Recursive calls
        ''' therefore change filters on their own clone, and the caller's filter and position stay
        ''' as they were.
        ''' </summary>
        Private Sub SyncOrderDetail(ByVal GUIDOrderDetail As String)
            Dim odGuid As Guid = GUIDOrderDetail.ToAdoDotNetGuid()
            Dim dr As DataRow, drs As DataRow()
            Dim rs As ADODB.Recordset, rsLot As ADODB.Recordset
            Dim GUIDDetailLot As Guid

            If Not DetailBridge Is Nothing Then
                rs = DetailBridge.Recordset.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                rs.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"
                If Not rs.BOF And Not rs.EOF Then
                    ' A detail present in ADODB is located through its bookmark. Otherwise the
                    ' DataTable is searched by GUID, which finds rows that exist only on the
                    ' ADO.NET side.
                    dr = DetailBridge.FindDataRow(rs.Bookmark)
                Else
                    drs = DetailBridge.DataTable.Select("GUIDOrderDetail = '" & odGuid.ToString & "'")
                    dr = If(drs Is Nothing OrElse UBound(drs) < 0, Nothing, drs(0))
                End If
                ' The detail is gone from ADODB but still in the DataTable, so its subtree, lots
                ' and row are deleted there and nothing further is synced.
                If rs.BOF And rs.EOF And Not dr Is Nothing Then
                    DeleteDataTableSubrecords(odGuid)
                    dr.Delete()
                    rs.Close()
                    Exit Sub
                End If
                DetailBridge.SyncRecord(rs, dr)

                'process subrecords
                rs.Filter = "GUIDParentOrderDetail = '" & GUIDOrderDetail & "'"
                If rs.RecordCount > 0 Then
                    rs.MoveFirst()
                    Do Until rs.EOF
                        SyncOrderDetail(rs.Fields("GUIDOrderDetail").Value)
                        rs.MoveNext()
                    Loop
                End If


                ' Children that remain only in the DataTable are recursed into as well. In that
                ' call they miss the ADODB filter and reach the deletion branch above.
                drs = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & odGuid.ToString & "'")
                If Not drs Is Nothing AndAlso UBound(drs) >= 0 Then
                    Dim rw As DataRow
                    For Each rw In drs
                        rs.Filter = "GUIDOrderDetail = '" & Common.ToAdodbGuid(rw("GUIDOrderDetail")) & "'"
                        If rs.RecordCount = 0 Then
                            SyncOrderDetail(Common.ToAdodbGuid(rw("GUIDOrderDetail")))
                        End If
                    Next
                End If

                rs.Close()
            End If
            If Not LotBridge Is Nothing Then
                rsLot = LotBridge.Recordset.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                'first delete any subrecords that are in .net but not in adodb
                drs = LotBridge.DataTable.Select("GUIDOrderDetail = '" & odGuid.ToString & "'")
                If Not drs Is Nothing AndAlso UBound(drs) >= 0 Then
                    Dim rw As DataRow
                    For Each rw In drs
                        rsLot.Filter = "GUIDOrderDetailLot = '" & Common.ToAdodbGuid(rw("GUIDOrderDetailLot")) & "'"
                        If rsLot.RecordCount = 0 Then rw.Delete()
                    Next
                End If
                rsLot.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"

                If rsLot.RecordCount > 0 Then
                    rsLot.MoveFirst()
                    Do Until rsLot.EOF
                        GUIDDetailLot = Common.ToAdoDotNetGuid(rsLot.Fields("GUIDOrderDetailLot").Value)
                        drs = LotBridge.DataTable.Select("GUIDOrderDetailLot = '" & GUIDDetailLot.ToString & "'")
                        ' dr is Nothing for a lot that exists only in ADODB, and SyncRecord
                        ' receives it as is.
                        dr = If(drs Is Nothing OrElse UBound(drs) < 0, Nothing, drs(0))
                        LotBridge.SyncRecord(rsLot, dr)
                        rsLot.MoveNext()
                    Loop
                End If
                rsLot.Close()
            End If
        End Sub

        ''' <summary>
        ''' The steps depend on one another in order. Subtotals feed the discountable sums, the
        ''' discount percent feeds the line discounts and tax bases, and those feed the line tax.
        ''' The Finally block still computes totals, terms, display values and the tax code if a
        ''' line step throws, and the exception then propagates without clearing the flags.
        ''' </summary>
        Public Sub Recompute(Optional ByVal NoWebserviceCalls As Boolean = False) Implements ISalesOrder.Recompute
            Dim calculator As ITaxCalculator = Tax.Operations.OpenTaxCalculator(Session, TaxCategoryID, NoWebserviceCalls) 'fetch this early in case there is a webservice call
            Try
                ComputeLineSubtotals()
                ComputeUnroundedDiscountPercent()
                ComputeLineDiscountsAndTaxBases()
                ComputeLineTax(calculator)
            Finally
                ComputeSalesOrderTotals()
                ComputeTerms()
                ComputeDisplayValues()
                SetTaxCodeFromAmounts(calculator)
            End Try
            ' Both flags are cleared only when web-service calls were allowed or the default
            ' calculator was in use. A recompute that skipped the service with another calculator
            ' leaves the amounts marked stale.
            If NoWebserviceCalls = False OrElse TypeOf calculator Is DefaultTaxCalculator Then
                m_OrderedAmountsInvalidated = False
                m_ScheduledAmountsInvalidated = False
            End If
        End Sub

        Private Sub ComputeLineSubtotals()
            For Each dtl As SalesOrderDetail In SalesOrderDetails
                dtl.ComputeSubtotals()
            Next
        End Sub

        ''' <summary>
        ''' For a "$" discount the percent is derived from the order's discountable total. For
        ''' example, 10 off 300 gives 3.3333…, stored as 3.33, while the unrounded value is kept for
        ''' the line discounts. A zero amount or a zero discountable total gives 0. For any other
        ''' discount type, the stored percent is used directly.
        ''' </summary>
        Private Sub ComputeUnroundedDiscountPercent()
            If dl.DiscountType = "$" Then
                If dl.DiscountAmount <> 0 Then
                    Dim discountableAmountSum As Decimal = 0.0D
                    Dim schedDiscountableAmountSum As Decimal = 0.0D
                    For Each dtl As SalesOrderDetail In SalesOrderDetails
                        discountableAmountSum += dtl.DiscountableAmount
                        schedDiscountableAmountSum += dtl.SchedDiscountableAmount
                    Next

                    If discountableAmountSum <> 0.0D Then
                        OrderDiscountPctUnrounded = dl.DiscountAmount / discountableAmountSum * 100D
                    Else
                        OrderDiscountPctUnrounded = 0#
                    End If

                    dl.InvoiceDiscountPct = Common.SymArithRound(OrderDiscountPctUnrounded, 2)
                Else
                    OrderDiscountPctUnrounded = 0
                    dl.InvoiceDiscountPct = 0
                End If
            Else
                OrderDiscountPctUnrounded = dl.InvoiceDiscountPct
            End If

        End Sub

        Private Sub ComputeLineDiscountsAndTaxBases()
            For Each dtl As SalesOrderDetail In SalesOrderDetails
                dtl.ComputeDiscountAndTaxBases()
            Next
        End Sub


        ''' <summary>
        ''' With no calculator it returns at once, without refreshing the tax text. With a
        ''' calculator other than the default, each line's Taxable flag follows whether that line
        ''' received nonzero tax, and the order is taxable if any line is. Flags are written only
        ''' when they differ. The default calculator leaves all Taxable flags unchanged.
        ''' </summary>
        Private Sub SetTaxCodeFromAmounts(ByVal TaxCalculator As ITaxCalculator)
            If TaxCalculator Is Nothing Then Return
            If Not TypeOf TaxCalculator Is DefaultTaxCalculator Then
                Dim Result As Boolean
                For Each dtl As SalesOrderDetail In SalesOrderDetails
                    If dtl.LineTaxAmount <> 0.0D Then Result = True
                    If dtl.Taxable <> (dtl.LineTaxAmount <> 0.0D) Then dtl.Taxable = (dtl.LineTaxAmount <> 0.0D)
                Next
                If Taxable <> Result Then Taxable = Result
            End If
            UpdateTaxPercentText()
        End Sub


#End Region

    End Class
End Namespace
