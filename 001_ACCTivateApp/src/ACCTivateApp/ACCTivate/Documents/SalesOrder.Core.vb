Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

    ''' <summary>
    ''' The order's state, constructors, loading, saving and identity: the header row (m_Row), its
    ''' detail, lot and payment tables, the optional recordset bridges, and the detail list built
    ''' over them.
    ''' </summary>
    Partial Public Class SalesOrder

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event LookupProductID(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As Guid?, ByRef RecordCount As Integer, ByRef Handled As Boolean)
        Public Event PromptToAddWarehouse(ByVal Sender As Object, ByVal ProductID As String, ByVal WarehouseID As String, ByVal GUIDProduct As Guid, ByVal GUIDWarehouse As Guid, ByVal ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Created As Boolean, ByRef Handled As Boolean)

        Private m_Session As Session
        Private m_Log As DataExchange.Log
        Private m_Row As tbOrdersDataRow
        Private m_SalesOrderDetails As SalesOrderDetails
        Private m_INVLotSerials As InventoryLotSerials
        Private m_PaymentAuthorizationList As PaymentAuthorizationList
        Private m_MultipleBinLocations As Boolean
        Private m_HasUninvoicedPicklist As Boolean?
        Private m_OrderedAmountsInvalidated As Boolean
        Private m_ScheduledAmountsInvalidated As Boolean
        Private m_RaisePropertyChangedEvents As Boolean
        Private ManualUpdatedDate As Boolean
        Friend OrderDiscountPctUnrounded As Double
        Friend ShippingTaxBasis As Decimal
        Friend SchedShippingTaxBasis As Decimal
        Friend OrderBridge As AdoBridge
        Friend DetailBridge As AdoBridge
        Friend LotBridge As AdoBridge
        Friend SalesOrderTable As DataTable
        Friend SalesOrderDetailTable As DataTable
        Friend SalesOrderDetailLotTable As DataTable
        Friend PaymentAuthorizationTable As DataTable
        Private EDIOrdersExTable As DataTable
        Private EDIAdditionalInformationView As DataView
        Private EDIDiscountsAndChargesView As DataView

        ''' <summary>
        ''' When True, a product ID that is not found throws instead of turning the line into a
        ''' note line. Orders loaded for background work set it, since no one is there to fix the
        ''' line.
        ''' </summary>
        Public Property RejectInvalidProductIDs As Boolean

#Region "Constructors"
        ''' <summary>
        ''' A new order of type O, entered now by the session's user.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            Me.New(Session, CType(Nothing, DataTable))
        End Sub

        ''' <summary>
        ''' A new order whose header row is added to the given table, so several orders can share
        ''' one table (see SalesOrders). With no table, one is built with the company's custom
        ''' fields.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal SalesOrderTable As DataTable)
            If SalesOrderTable Is Nothing Then
                SalesOrderTable = tbOrdersDataRow.NewTable(Session)
                Session.Company.AddCustomFields(SalesOrderTable, "")
            End If
            Dim Row As New tbOrdersDataRow(SalesOrderTable)
            Row.GUIDOrder = GetGUID()
            Row.OrderNumber = ""
            Init(Session, Row.DataRow, tbOrderDetailDataRow.NewTable(), tbOrderDetailLotDataRow.NewTable(), tbCreditCardAuthorizationDataRow.NewTable(), Nothing)
            m_Row.EntryDate = Now()
            m_Row.EnteredBy = Session.User.LogonID
            m_Row.OrderDate = Today
            m_Row.RequestedShipDate = m_Row.OrderDate
            m_Row.SoldToOverride = False
            m_Row.ShipToOverride = False
            m_Row.DiscountType = "%"
            m_Row.ExchangeRate = 1D
            OrderType = "O"
        End Sub

        ''' <summary>
        ''' Loads a saved order by its GUID (ByGUID True) or by its order number. An unknown order
        ''' throws; LoadOrder returns Nothing instead.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal OrderPK As String, ByVal ByGUID As Boolean)
            Dim GUIDOrder As Object = FindGUIDOrder(Session, OrderPK, ByGUID)
            If GUIDOrder Is Nothing Then Throw New ACCTivateException("Sales order " & OrderPK & " not found.")
            Dim Comm As New SqlCommand
            Comm.CommandText = "SELECT * FROM tbOrders WHERE GUIDOrder = @GUIDOrder" _
                & " SELECT * FROM tbOrderDetail WHERE GUIDOrder = @GUIDOrder" _
                & " SELECT * FROM tbOrderDetailLot WHERE GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM tbOrderDetail WHERE GUIDOrder = @GUIDOrder)" _
                & " SELECT * FROM tbCreditCardAuthorization WHERE GUIDOrder = @GUIDOrder" _
                & " SELECT * FROM tbINVLotSerial WHERE GUIDINVLotSerial IN (SELECT ol.GUIDINVLotSerial FROM tbOrderDetailLot AS ol INNER JOIN tbOrderDetail AS od ON od.GUIDOrderDetail = ol.GUIDOrderDetail WHERE od.GUIDOrder = @GUIDOrder)"
            Comm.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
            Dim DS As DataSet = Session.Connections.ReturnDataSet(Comm, New String() {"tbOrders", "tbOrderDetail", "tbOrderDetailLot", "tbCreditCardAuthorization", "tbINVLotSerial"}, False)
            Session.Company.AddCustomFields(DS.Tables("tbOrders"), "")
            Init(Session, DS.Tables("tbOrders").Rows(0), DS.Tables("tbOrderDetail"), DS.Tables("tbOrderDetailLot"), DS.Tables("tbCreditCardAuthorization"), DS.Tables("tbINVLotSerial"))
            LoadEDITables(GUIDOrder)
        End Sub

        ''' <summary>
        ''' Wraps the host's recordsets. Each is bridged to a DataTable, so changes made on either
        ''' side reach the other (see SetSyncDirection and SyncBridges).
        ''' </summary>
        <CLSCompliant(False)>
        Public Sub New(ByVal Session As Session, ByVal rsOrder As ADODB.Recordset, ByVal rsOrderDetail As ADODB.Recordset, ByVal rsOrderDetailLot As ADODB.Recordset, Optional ByVal RecordsetUtilities As Object = Nothing, Optional ByVal rsPayment As ADODB.Recordset = Nothing)
            OrderBridge = New AdoBridge(rsOrder, RecordsetUtilities)
            DetailBridge = New AdoBridge(rsOrderDetail, RecordsetUtilities)
            LotBridge = New AdoBridge(rsOrderDetailLot, RecordsetUtilities)
            Dim PaymentTable As DataTable = If(rsPayment Is Nothing, tbCreditCardAuthorizationDataRow.NewTable(), New AdoBridge(rsPayment, RecordsetUtilities).DataTable)
            Init(Session, OrderBridge.DataTable.Rows(0), DetailBridge.DataTable, LotBridge.DataTable, PaymentTable, Nothing)
            LoadEDITables(ToAdoDotNetGuid(m_Row.GUIDOrder))
        End Sub

        Private Sub Init(ByVal Session As Session, ByVal OrderRow As DataRow, ByVal DetailTable As DataTable, ByVal LotTable As DataTable, ByVal PaymentTable As DataTable, ByVal LotSerialTable As DataTable)
            m_Session = Session
            m_Row = New tbOrdersDataRow(OrderRow)
            SalesOrderTable = OrderRow.Table
            SalesOrderDetailTable = DetailTable
            SalesOrderDetailLotTable = LotTable
            PaymentAuthorizationTable = PaymentTable
            m_MultipleBinLocations = Session.Company.IsMultipleBinLocationsEnabled
            m_INVLotSerials = If(LotSerialTable Is Nothing, New InventoryLotSerials(Session), New InventoryLotSerials(Session, LotSerialTable))
            m_SalesOrderDetails = New SalesOrderDetails(Me)
            m_PaymentAuthorizationList = New PaymentAuthorizationList(Me)
        End Sub

        ''' <summary>
        ''' The EDI extension row and its header-level ("P") additional information and
        ''' allowances. Orders that did not come in by EDI have none, and the views stay Nothing.
        ''' </summary>
        Private Sub LoadEDITables(ByVal GUIDOrder As Object)
            Dim Comm As New SqlCommand
            Comm.CommandText = "SELECT * FROM tbEDIOrdersEx WHERE GUIDOrder = @GUIDOrder" _
                & " SELECT eai.* FROM tbEDIAdditionalInformation AS eai INNER JOIN tbEDIOrdersEx AS oex ON eai.GUIDLink = oex.GUIDTransactionSet AND eai.InformationType = 'P' WHERE oex.GUIDOrder = @GUIDOrder" _
                & " SELECT edc.* FROM tbEDIDiscountsAndCharges AS edc INNER JOIN tbEDIOrdersEx AS oex ON edc.GUIDLink = oex.GUIDTransactionSet AND edc.InformationType = 'P' WHERE oex.GUIDOrder = @GUIDOrder"
            Comm.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = GUIDOrder
            Dim DS As DataSet = Session.Connections.ReturnDataSet(Comm, New String() {"tbEDIOrdersEx", "tbEDIAdditionalInformation", "tbEDIDiscountsAndCharges"}, False)
            EDIOrdersExTable = DS.Tables("tbEDIOrdersEx")
            If EDIOrdersExTable.Rows.Count = 0 Then Exit Sub
            EDIAdditionalInformationView = New DataView(DS.Tables("tbEDIAdditionalInformation"), "", "ID", DataViewRowState.CurrentRows)
            EDIDiscountsAndChargesView = New DataView(DS.Tables("tbEDIDiscountsAndCharges"), "", "Code", DataViewRowState.CurrentRows)
        End Sub

        Private Shared Function FindGUIDOrder(ByVal Session As Session, ByVal OrderPK As String, ByVal ByGUID As Boolean) As Object
            Dim Comm As New SqlCommand
            If ByGUID Then
                If Not IsGUID(OrderPK) Then Return Nothing
                Comm.CommandText = "SELECT GUIDOrder FROM tbOrders WHERE GUIDOrder = @OrderPK"
                Comm.Parameters.Add("@OrderPK", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(OrderPK)
            Else
                Comm.CommandText = "SELECT GUIDOrder FROM tbOrders WHERE OrderNumber = @OrderPK"
                Comm.Parameters.Add("@OrderPK", SqlDbType.VarChar).Value = If(OrderPK, "")
            End If
            Return NothingIfNull(Session.Connections.ReturnValue(Comm, Nothing))
        End Function

        ''' <summary>
        ''' Returns Nothing when no order has this key. Server-side loads reject unknown product
        ''' IDs (see RejectInvalidProductIDs).
        ''' </summary>
        Public Shared Function LoadOrder(ByVal Session As Session, ByVal OrderPK As String, Optional ByVal ByGUID As Boolean = True, Optional ByVal serverSide As Boolean = False) As SalesOrder
            If FindGUIDOrder(Session, OrderPK, ByGUID) Is Nothing Then Return Nothing
            Dim Order As New SalesOrder(Session, OrderPK, ByGUID)
            Order.RejectInvalidProductIDs = serverSide
            Return Order
        End Function

        ''' <summary>
        ''' A document for the business activity's billable time: its lines with an employee
        ''' (GUIDEmployee) that are not yet on an order. The customer is the activity's primary
        ''' reference.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function OpenTimeFromIssue(ByVal Session As Session, ByVal GUIDIssue As String, Optional ByVal Details As ADODB.Recordset = Nothing) As SalesOrder
            Return OpenFromIssue(Session, GUIDIssue, Details, "NOT GUIDEmployee IS NULL")
        End Function

        ''' <summary>
        ''' As OpenTimeFromIssue, for the activity's materials: its lines without an employee.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Function OpenMaterialsFromIssue(ByVal Session As Session, ByVal GUIDIssue As String, Optional ByVal Details As ADODB.Recordset = Nothing) As SalesOrder
            Return OpenFromIssue(Session, GUIDIssue, Details, "GUIDEmployee IS NULL")
        End Function

        Private Shared Function OpenFromIssue(ByVal Session As Session, ByVal GUIDIssue As String, ByVal Details As ADODB.Recordset, ByVal DetailFilter As String) As SalesOrder
            Dim Order As New SalesOrder(Session)
            Order.m_GUIDIssue = GUIDIssue
            Dim Comm As New SqlCommand("SELECT GUIDLink FROM tbIssueXref WHERE GUIDIssue = @GUIDIssue AND PrimaryReference = 1")
            Comm.Parameters.Add("@GUIDIssue", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDIssue)
            Dim GUIDCustomer As Object = NothingIfNull(Session.Connections.ReturnValue(Comm, Nothing))
            If GUIDCustomer IsNot Nothing Then Order.CustomerPK = ToAdodbGuid(GUIDCustomer)
            If Details Is Nothing Then
                Comm = New SqlCommand("SELECT * FROM tbOrderDetail WHERE GUIDIssue = @GUIDIssue AND GUIDOrder IS NULL AND " & DetailFilter _
                    & " SELECT * FROM tbOrderDetailLot WHERE GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM tbOrderDetail WHERE GUIDIssue = @GUIDIssue AND GUIDOrder IS NULL AND " & DetailFilter & ")")
                Comm.Parameters.Add("@GUIDIssue", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDIssue)
                Dim DS As DataSet = Session.Connections.ReturnDataSet(Comm, New String() {"tbOrderDetail", "tbOrderDetailLot"}, False)
                Order.SalesOrderDetailTable = DS.Tables("tbOrderDetail")
                Order.SalesOrderDetailLotTable = DS.Tables("tbOrderDetailLot")
            Else
                Order.DetailBridge = New AdoBridge(Details)
                Order.SalesOrderDetailTable = Order.DetailBridge.DataTable
            End If
            Order.RebuildOrderDetails()
            Order.m_OrderedAmountsInvalidated = True
            Return Order
        End Function
#End Region

#Region "Identity"
        Public ReadOnly Property Session As Session
            Get
                Return m_Session
            End Get
        End Property

        Public Property Log As DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return m_Log
            End Get
            Set(ByVal Value As DataExchange.Log)
                m_Log = Value
            End Set
        End Property

        Public ReadOnly Property DataRow As DataRow Implements IBusinessLogicObject.DataRow
            Get
                Return m_Row.DataRow
            End Get
        End Property

        Public ReadOnly Property GUIDOrder As String
            Get
                Return m_Row.GUIDOrder
            End Get
        End Property

        Private m_GUIDIssue As String = ""
        ''' <summary>
        ''' Set only on documents opened from a business activity. Their lines are tied to the
        ''' activity rather than to an order.
        ''' </summary>
        Public ReadOnly Property GUIDIssue As String
            Get
                Return m_GUIDIssue
            End Get
        End Property

        Public Property OrderNumber As String
            Get
                Return m_Row.OrderNumber
            End Get
            Set(ByVal Value As String)
                m_Row.OrderNumber = Value
            End Set
        End Property

        Public Property OrderDate As Object
            Get
                Return m_Row.OrderDate
            End Get
            Set(ByVal Value As Object)
                m_Row.OrderDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Changing the customer clears the ship-to and both overrides, then reloads the
        ''' customer's defaults and contact.
        ''' </summary>
        Public Property CustomerPK As String
            Get
                Return m_Row.GUIDCustomer
            End Get
            Set(ByVal Value As String)
                If Value = m_Row.GUIDCustomer Then Return
                m_Row.GUIDCustomer = Value
                m_Row.GUIDLocation = ""
                m_Row.ShipToOverride = False
                m_Row.SoldToOverride = False
                OrderedAmountsInvalidated = True
                SetDefaultsFromShipToRecord(True, True)
            End Set
        End Property

        Public Property GUIDCustomer As String
            Get
                Return CustomerPK
            End Get
            Set(ByVal Value As String)
                CustomerPK = Value
            End Set
        End Property

        Public Property CustomerID As String
            Get
                If m_Row.GUIDCustomer = "" Then Return ""
                Return Customer.GetCustomerIDFromGUIDCustomer(Session, ToAdoDotNetGuid(m_Row.GUIDCustomer))
            End Get
            Set(ByVal Value As String)
                ' Nothing or "" leaves the order without a customer.
                If Value = "" Then
                    CustomerPK = ""
                    Return
                End If
                Dim NewGUIDCustomer As Object = Customer.GetGUIDCustomerFromCustomerID(Session, Value)
                If NewGUIDCustomer Is Nothing Then Throw New ACCTivateWarningException("Unknown customer ID '" & Value & "'")
                CustomerPK = ToAdodbGuid(NewGUIDCustomer)
            End Set
        End Property

        Public Property GUIDCustomerType As String
            Get
                Return m_Row.GUIDCustomerType
            End Get
            Set(ByVal Value As String)
                m_Row.GUIDCustomerType = Value
            End Set
        End Property

        ''' <summary>
        ''' The tax service's entity use code of the order's customer type ("" when none).
        ''' </summary>
        Friend ReadOnly Property TaxExemptEntityUseCode As String
            Get
                If GUIDCustomerType = "" Then Return ""
                Dim Comm As New SqlCommand("SELECT TaxExemptEntityUseCode FROM tbCustomerTypeInfo WHERE GUIDCustomerType = @GUIDCustomerType")
                Comm.Parameters.Add("@GUIDCustomerType", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDCustomerType)
                Return CStr2(Session.Connections.ReturnValue(Comm, Nothing))
            End Get
        End Property

        Public Property OriginType As String
            Get
                Return m_Row.OriginType
            End Get
            Set(ByVal Value As String)
                m_Row.OriginType = Value
            End Set
        End Property

        Public Property OriginID As String
            Get
                Return m_Row.OriginID
            End Get
            Set(ByVal Value As String)
                m_Row.OriginID = Value
            End Set
        End Property

        Public ReadOnly Property ExchangeRate As Decimal
            Get
                Return m_Row.ExchangeRate
            End Get
        End Property

        Friend ReadOnly Property MultipleBinLocations As Boolean
            Get
                Return m_MultipleBinLocations
            End Get
        End Property

        Friend ReadOnly Property INVLotSerials As InventoryLotSerials
            Get
                Return m_INVLotSerials
            End Get
        End Property

        Public ReadOnly Property PaymentAuthorizationList As PaymentAuthorizationList
            Get
                Return m_PaymentAuthorizationList
            End Get
        End Property
#End Region

#Region "Details"
        Public ReadOnly Property SalesOrderDetails As SalesOrderDetails
            Get
                Return m_SalesOrderDetails
            End Get
        End Property

        ''' <summary>
        ''' Every line, each followed by its components at every depth.
        ''' </summary>
        Public ReadOnly Property SalesOrderDetailsWithComponents As List(Of SalesOrderDetail)
            Get
                Dim Result As New List(Of SalesOrderDetail)
                AddWithComponents(Result, SalesOrderDetails)
                Return Result
            End Get
        End Property

        Private Shared Sub AddWithComponents(ByVal Result As List(Of SalesOrderDetail), ByVal Details As SalesOrderDetails)
            For Each Detail As SalesOrderDetail In Details
                Result.Add(Detail)
                AddWithComponents(Result, Detail.Subcomponents)
            Next
        End Sub

        Public Function CreateSalesOrderDetail() As SalesOrderDetail
            OrderedAmountsInvalidated = True
            Return SalesOrderDetails.CreateSalesOrderDetail(Nothing)
        End Function

        Protected Friend Overridable Function InstantiateSalesOrderDetail(ByVal ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetail
            Return New SalesOrderDetail(Me, ParentSalesOrderDetail)
        End Function

        Protected Friend Overridable Function InstantiateSalesOrderDetailFromRow(ByVal ParentSalesOrderDetail As SalesOrderDetail, ByVal Row As DataRow, ByVal Index As SalesOrderDetail.DetailIndex) As SalesOrderDetail
            Return New SalesOrderDetail(Me, ParentSalesOrderDetail, Row, Index)
        End Function

        Private Sub RebuildOrderDetails()
            m_SalesOrderDetails = New SalesOrderDetails(Me)
            NotifyPropertyChanged("SalesOrderDetails")
        End Sub

        ''' <summary>
        ''' One past the highest line number in use, so a new line goes to the end.
        ''' </summary>
        Friend Function NextLineNumber() As Integer
            Dim Highest As Integer = 0
            For Each Detail As SalesOrderDetail In SalesOrderDetails
                If Detail.LineNumber > Highest Then Highest = Detail.LineNumber
            Next
            Return Highest + 1
        End Function

        Friend Sub NotifyLookupProductID(ByVal Detail As SalesOrderDetail, ByRef ProductID As String, ByRef GUIDProduct As Guid?, ByRef RecordCount As Integer, ByRef Handled As Boolean)
            RaiseEvent LookupProductID(Detail, ProductID, GUIDProduct, RecordCount, Handled)
        End Sub

        ''' <summary>
        ''' Asks the host whether the product may be added to the warehouse. Handled tells the
        ''' line that a prompt was shown and Created that the warehouse was added.
        ''' </summary>
        Friend Sub RaisePromptToAddWarehouseEvent(ByVal Detail As SalesOrderDetail, ByVal LineType As String, ByVal ProductID As String, ByVal GUIDProduct As Guid, ByVal GUIDWarehouse As Guid?, ByVal ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Handled As Boolean, ByRef Created As Boolean)
            Dim WarehouseRow As DataRow = Session.Company.GetWarehouseRowFromGUIDWarehouse(ToStringGuid(GUIDWarehouse.Value))
            Dim WarehouseID As String = If(WarehouseRow Is Nothing, "", CStr2(WarehouseRow("WarehouseID")))
            RaiseEvent PromptToAddWarehouse(Detail, ProductID, WarehouseID, GUIDProduct, GUIDWarehouse.Value, ProductWarehouseRecordCount, Cancel, Created, Handled)
        End Sub

        ''' <summary>
        ''' Leaves a warehouse already chosen. Otherwise takes the order branch's default: the
        ''' special-order default for S lines, the order default for the others.
        ''' </summary>
        Friend Sub GetDefaultGUIDWarehouseFromBranch(ByRef GUIDWarehouse As Guid?, ByVal LineType As String)
            If GUIDWarehouse.HasValue OrElse GUIDBranch = "" Then Exit Sub
            Dim Branch As tbBranchDataRow = tbBranchDataRow.OpenByGUIDBranch(Session.Connections, GUIDBranch)
            If Branch Is Nothing Then Exit Sub
            Dim Result As String = If(LineType = "S" AndAlso Branch.GUIDSpecialOrderDefaultWarehouse <> "", Branch.GUIDSpecialOrderDefaultWarehouse, Branch.GUIDOrderDefaultWarehouse)
            If Result <> "" Then GUIDWarehouse = ToNullableGuid(Result)
        End Sub

        ''' <summary>
        ''' Whether a pick list of this order is open: not cancelled, not invoiced, and with
        ''' something picked. Read once per order.
        ''' </summary>
        Friend ReadOnly Property HasUninvoicedPicklist As Boolean
            Get
                If Not m_HasUninvoicedPicklist.HasValue Then
                    Dim Comm As New SqlCommand("SELECT COUNT(*) FROM PicklistOrder WHERE GUIDOrder = @GUIDOrder AND PicklistStatus <> 'X' AND GUIDInvoice IS NULL AND NothingPicked = 0")
                    Comm.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDOrder)
                    m_HasUninvoicedPicklist = CInt2(Session.Connections.ReturnValue(Comm, Nothing)) > 0
                End If
                Return m_HasUninvoicedPicklist.Value
            End Get
        End Property

        Friend Function IsGUIDTaxCodeTaxable(ByVal GUIDTaxCode As String) As Boolean
            If GUIDTaxCode = "" Then Return False
            Dim TaxCodeRow As DataRow = Session.Company.GetTaxCodeFromGUIDTaxCode(GUIDTaxCode)
            Return TaxCodeRow IsNot Nothing AndAlso tbTaxCodeDataRow.FromDataRow(TaxCodeRow).Taxable
        End Function
#End Region

#Region "Amounts"
        ''' <summary>
        ''' Set when prices, quantities, lines or the ship-to change, so the next Recompute
        ''' recalculates tax on the ordered amounts.
        ''' </summary>
        Public Property OrderedAmountsInvalidated As Boolean
            Get
                Return m_OrderedAmountsInvalidated
            End Get
            Set(ByVal Value As Boolean)
                m_OrderedAmountsInvalidated = Value
                If Value Then m_ScheduledAmountsInvalidated = True
            End Set
        End Property

        Public Property ScheduledAmountsInvalidated As Boolean
            Get
                Return m_ScheduledAmountsInvalidated
            End Get
            Set(ByVal Value As Boolean)
                m_ScheduledAmountsInvalidated = Value
            End Set
        End Property
#End Region

#Region "Customer defaults"
        ''' <summary>
        ''' Copies the customer's name and address into the sold-to, unless the sold-to is
        ''' overridden.
        ''' </summary>
        Private Sub RefreshSoldToFromCustomerRecords()
            If m_Row.SoldToOverride Then Exit Sub
            Dim rs As ADODB.Recordset = m_CurrentCustomerRecords.rsCustomer
            If rs.EOF Then Exit Sub
            m_Row.SoldToName = CStr2(rs.Fields("FullName").Value)
            m_Row.SoldToAddress1 = CStr2(rs.Fields("Address").Value)
            m_Row.SoldToAddress2 = CStr2(rs.Fields("Address2").Value)
            m_Row.SoldToAddress3 = CStr2(rs.Fields("Address3").Value)
            m_Row.SoldToAddress4 = CStr2(rs.Fields("Address4").Value)
            m_Row.SoldToCity = CStr2(rs.Fields("City").Value)
            m_Row.SoldToState = CStr2(rs.Fields("State").Value)
            m_Row.SoldToZip = CStr2(rs.Fields("Zip").Value)
            m_Row.SoldToCountry = CStr2(rs.Fields("Country").Value)
        End Sub

        ''' <summary>
        ''' Copies the ship-to location into the order's ship-to, unless it is overridden. With no
        ''' location the ship-to is blanked. The tax on the ordered amounts follows the address.
        ''' </summary>
        Private Sub RefreshShipToFromCustomerRecords()
            If m_Row.ShipToOverride Then Exit Sub
            Dim rs As ADODB.Recordset = m_CurrentCustomerRecords.rsShip
            Dim Value As Func(Of String, String) = Function(Name As String) If(rs.EOF, "", CStr2(rs.Fields(Name).Value))
            m_Row.ShipToDescription = Value("LocationName")
            m_Row.ShipToAttn = Value("Attn")
            m_Row.ShipToAddress1 = Value("Address1")
            m_Row.ShipToAddress2 = Value("Address2")
            m_Row.ShipToAddress3 = Value("Address3")
            m_Row.ShipToAddress4 = Value("Address4")
            m_Row.ShipToCity = Value("City")
            m_Row.ShipToState = Value("State")
            m_Row.ShipToZip = Value("Zip")
            m_Row.ShipToCountry = Value("Country")
            OrderedAmountsInvalidated = True
        End Sub

        ''' <summary>
        ''' The contact becomes the first one in the contact list, which is the ship-to's or
        ''' customer's own. With an empty list the contact is left as it is.
        ''' </summary>
        Private Sub SetContactToDefault()
            Dim FirstRecord As ADODB.Recordset = ContactRS.Clone(ADODB.LockTypeEnum.adLockUnspecified)
            Try
                If FirstRecord.HasRecords(True, False) Then
                    ContactName = CStr2(FirstRecord.Fields("ContactName").Value)
                    ContactPhoneNumber = CStr2(FirstRecord.Fields("Phone").Value)
                    ContactFax = CStr2(FirstRecord.Fields("FAX").Value)
                    ContactEMailAddress = CStr2(FirstRecord.Fields("EMail").Value)
                End If
            Finally
                FirstRecord.Close()
            End Try
        End Sub

        ''' <summary>
        ''' A hold counts as released once both who released it and when are recorded, and a
        ''' released order is no longer on manual hold.
        ''' </summary>
        Private Sub RecheckHoldStatus()
            If m_Row.ManualHold AndAlso m_Row.HoldReleasedBy <> "" AndAlso Not IsNothing(NothingIfNull(m_Row.HoldReleasedDate)) Then m_Row.ManualHold = False
        End Sub

        ''' <summary>
        ''' The order's hold: the customer's credit status with this order's unpaid amount (0 none,
        ''' 1 over limit, 2 overdue, 3 credit hold; a manual hold counts as 3). 0 when nothing holds
        ''' it; for a paid-up order the status itself (1 holds nothing, 2 and 3 are covered by the
        ''' prepayment); else 4 plus the status (5 to 7, a credit hold).
        ''' </summary>
        Public ReadOnly Property HoldStatus As Integer
            Get
                Dim Status As Integer = If(ManualHold, 3, Math.Max(0, CInt(Customer.GetCustomerCreditStatus(Session, GUIDCustomer, TotalAmount - AmtPaid, GUIDOrder))))
                If Status = 0 OrElse AmtPaid >= TotalAmount Then Return Status
                Return 4 + Status
            End Get
        End Property
#End Region

#Region "IBusinessLogicObject"
        Private Sub IBusinessLogicObject_Update() Implements IBusinessLogicObject.Update
            Update()
        End Sub
        Public ReadOnly Property InDatabase As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return m_Row.InDatabase
            End Get
        End Property

        Public ReadOnly Property MarkedAsDeleted As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return m_Row.MarkedAsDeleted
            End Get
        End Property

        Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
            Common.SetProperty(Me, PropertyName, Value, m_Row.DataRow.Table.Columns(PropertyName), Converter)
        End Sub

        Friend Sub NotifyPropertyChanged(ByVal PropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
        End Sub

        ''' <summary>
        ''' Marks the order and all of its lines and payments for deletion; Update removes them. An
        ''' order with invoices cannot be deleted.
        ''' </summary>
        Public Sub Delete() Implements IBusinessLogicObject.Delete
            If HasInvoices Then Throw New ACCTivateWarningException("Order " & OrderNumber & " has invoices and cannot be deleted.")
            While SalesOrderDetails.Count > 0
                SalesOrderDetails(SalesOrderDetails.Count - 1).Delete()
            End While
            For Each Payment As PaymentAuthorization In PaymentAuthorizationList.ToList()
                Payment.Delete()
            Next
            m_Row.MarkAsDeleted()
        End Sub

        ''' <summary>
        ''' A new order takes the next SalesOrder number here. Lot serial records come first and
        ''' the header before its lines, except on delete, when the lines go first. A document
        ''' opened from a business activity has no header: only its lines are saved.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
            If Not m_Row.MarkedAsDeleted Then
                m_INVLotSerials.GenerateUpdateStatements(Statements)
                If GUIDIssue = "" Then
                    If m_Row.OrderNumber = "" Then m_Row.OrderNumber = GetNextNumber(Session, "SalesOrder")
                    If Not ManualUpdatedDate Then m_Row.UpdatedDate = Now()
                    m_Row.UpdatedBy = Session.User.LogonID
                    Statements.Add(m_Row.GenerateUpdateStatement(False))
                End If
            End If
            SalesOrderDetails.GenerateUpdateStatements(Statements)
            PaymentAuthorizationList.GenerateUpdateStatements(Statements)
            If m_Row.MarkedAsDeleted AndAlso GUIDIssue = "" Then Statements.Add(m_Row.GenerateUpdateStatement(False))
        End Sub

        ''' <summary>
        ''' Saves the order in one transaction. With serverSide (AcceptChanges in subclasses) the
        ''' tables then take the saved values as their original ones, so the same object can be
        ''' saved again.
        ''' </summary>
        Public Overridable Sub Update(Optional ByVal serverSide As Boolean = False)
            If Not m_Row.MarkedAsDeleted AndAlso (m_OrderedAmountsInvalidated OrElse m_ScheduledAmountsInvalidated) Then Recompute()
            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            Session.Connections.ExecuteADODotNetCommands(Statements, True)
            If serverSide Then
                For Each Table As DataTable In {SalesOrderTable, SalesOrderDetailTable, SalesOrderDetailLotTable, PaymentAuthorizationTable}
                    Table.AcceptChanges()
                Next
            End If
        End Sub
#End Region

    End Class

End Namespace
