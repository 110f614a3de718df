' Supplies the shared groundwork for importing EDI 850 purchase orders as sales orders; derived
' classes override ProcessMailBox, ProcessFile and the acknowledgement writer to do the actual
' import. ProcessMailBox stores the mailbox Summary. ProcessFile then calls Partner_Set, which
' loads the partner, its 850 settings and the product finders, and reads the duplicate-PO option.
' The lookup helpers (customer key, ship-to address, default warehouse, existing-PO check) all
' filter by m_Partner, so they need Partner_Set to have run first. Progress and messages go out
' through the FoundItem and LogInfo events.
Imports ACCTivateApp.ACCTivate.EDI.EDIExtensions
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Documents
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.EDI
''' <summary>
''' Holds per-partner and per-file state between calls, so one instance should process one file at a
''' time.
''' </summary>
Public Class CustOrders

    '*****************************************************************
    ' Shared Constants
    '*****************************************************************
    Protected Const SIGNATURE_EDI_850 = "H" & vbTab & "850" & vbTab

    '*****************************************************************
    ' Member Variables
    '*****************************************************************
    'Inherited From EDI Processing Class
    Protected m_EDI As EDIShared
    ''' <summary>
    ''' m_User, m_Session and m_EDI are taken from the EDIShared object in the constructor, not from
    ''' the User argument.
    ''' </summary>
    Protected m_User As User
    Protected m_Session As Session
    ''' <summary>
    ''' The current mailbox Summary, set by ProcessMailBox or ProcessFile and passed along with
    ''' every FoundItem event.
    ''' </summary>
    Protected m_Totals As Summary
    ''' <summary>
    ''' m_Partner, m_Transaction and both finders are replaced together by Partner_Set whenever the
    ''' partner ID changes.
    ''' </summary>
    Protected m_Partner As EDIPartner
    Protected m_Transaction As EDITransaction
    Protected m_ProductFinder As ProductFinder
    Protected m_ProductWarehouseFinder As ProductWarehouseFinder
    Protected m_ShipToGUIDWarehouse As String = ""

    ''' <summary>If True, don't check for duplicate PO numbers</summary>
    Protected m_SkipExistingCustomerPOCheck As Boolean = False

    '*****************************************************************
    ' Events
    '*****************************************************************
    Public Event FoundItem(Totals As Summary)

    Public Event LogInfo(Message As String,
                         EntryType As Log.EntryType)

    '*****************************************************************
    ' Constructors
    '*****************************************************************
    Public Sub New(User As User,
                   EDIShared As EDIShared)
        '***
        ' Store session information
        '***
        m_User = EDIShared.User
        m_EDI = EDIShared
        m_Session = m_EDI.Session
    End Sub


    '*****************************************************************
    ' Protected Functions
    '*****************************************************************
    Protected Sub RaiseFoundEvent()
        ' Reports the running Summary to listeners after an item has been handled.
        RaiseEvent FoundItem(m_Totals)
    End Sub


    '*****************************************************************
    ' Protected Functions
    '*****************************************************************
    Protected Sub RaiseLogEvent(Message As String,
                                EntryType As Log.EntryType)
        ' Lets derived classes send log messages out through the LogInfo event.
        RaiseEvent LogInfo(Message, EntryType)
    End Sub


    '*****************************************************************
    ' Public Functions
    '*****************************************************************
    Public Overridable Function ProcessMailBox(Totals As Summary) As Boolean
        ' Keeps the totals even when the transaction is not an 850, so later calls see the current
        ' mailbox.
        m_Totals = Totals
        ' Returns True only for 850 transactions; derived overrides can use this to skip other
        ' mailbox types.
        Return (m_Totals.Box.TransactionID = "850")
    End Function


    '*****************************************************************
    ' Protected Functions
    '*****************************************************************
    Protected Sub MakeInfo(ByRef Ref As String,
                           Desc As String,
                           Value As String)
        ' A Nothing value adds nothing, not even the description.
        If Value Is Nothing Then Return

        ' Starts a new line only when Ref already holds text; an empty string that is not Nothing
        ' still gets a leading newline. Example: Ref Nothing, then ("PO: ","1"), then ("Ship:
        ' ","A") gives "PO: 1" then "Ship: A" on the next line.
        If Ref IsNot Nothing Then Ref = Ref & Environment.NewLine
        Ref = Ref & Desc & Value
    End Sub


    ''' <summary>
    ''' Reads a split PO1 line as qualifier/value pairs after the fixed fields. Example:
    ''' {"H","850","PO","1","5","EA","BP","123","UP","456"} yields BP→123 and UP→456. If a qualifier
    ''' repeats, its first value is kept. An unpaired last element is ignored.
    ''' </summary>
    Protected Function ExtractProductQualifiers(ByRef PO1Line() As String) As Hashtable
        Dim hash As New Hashtable

        ' start at 6, skip H, 850, PONumber, lineref, qty, units
        For i = 6 To UBound(PO1Line) - 1 Step 2
            If Not hash.Contains(PO1Line.Item(i)) Then
                hash.Add(PO1Line.Item(i), PO1Line.Item(i + 1))
            End If
        Next
        Return hash
    End Function


    '*****************************************************************
    ' Decides whether to get a warehouse or not
    ' for a purchase-order line, an order line for a product that
    ' uses specific costing needs a warehouse
    '*****************************************************************
    Protected Function WarehouseRequired(LineType As String,
                                         CostMethod As String) As Boolean
        ' Line types "P" and "S" always need a warehouse. Type "C" needs one only when the cost
        ' method is "S", so ("C","S") gives True and ("C","A") gives False.
        Return LineType.IsIn({"P", "S"}) OrElse (LineType = "C" AndAlso CostMethod = "S")
    End Function


    ''' <summary>
    ''' Switches all partner-dependent state. Calling it again with the current partner ID does
    ''' nothing, so the ship-to warehouse cache and the finders survive.
    ''' </summary>
    Protected Sub Partner_Set(PartnerID As String)

        Try
            '***
            ' Don't do anything if it's already the current one
            '***
            If m_Partner IsNot Nothing AndAlso
                PartnerID = m_Partner.PartnerID Then
                ' Returning here keeps m_ShipToWarehouses, which the code below clears.
                Return
            End If

            '***
            ' Pull in the partner information
            '***
            m_ShipToWarehouses = Nothing
            ' The warehouse cache is cleared just above, before the new partner loads, because its
            ' keys are location IDs that belong to a single partner.
            m_Partner = m_EDI.Partner(PartnerID)
            If m_Partner Is Nothing Then
                Throw New ACCTivateException("Partner " & PartnerID.QuotedText & " not found.")
            End If
            ' All later settings, such as ProductSearchOrder, come from the partner's 850
            ' transaction record.
            m_Transaction = m_Partner.TransactionInfo("850")

            Dim ProductSearchOrder As String = m_Transaction("ProductSearchOrder")
            ' With no search order configured, products are matched only on ProductID against the
            ' @EDI_BP value.
            ProductSearchOrder = ProductSearchOrder.IfEmpty("ProductID=@EDI_BP")

            Dim ProductSelectClause As String = "p.GUIDProduct" &
             ",p.ProductID" &
             ",p.AlternateProductID" &
             ",pc.CustomerProductID" &
             ",p.UPC" &
             ",p.Description" &
             ",p.GUIDProductClass" &
             ",p.Length" &
             ",p.Weight" &
             ",p.InventoryControlType" &
             ",p.SalesCategory" &
             ",p.MaintainInventoryType" &
             ",p.CostMethod" &
             ",p.Status" &
             ",p.Discontinued"
            ' The column list decides which product fields the finder returns to derived classes.
            m_ProductFinder = New ProductFinder(m_Session, ProductSearchOrder, ProductSelectClause)
            m_ProductWarehouseFinder = New ProductWarehouseFinder(m_Session.Connections.ConnectionADODB)

        Catch ex As Exception
            Throw

        End Try
    End Sub


    ''' <summary>
    ''' Returns "" rather than Nothing when no customer matches. Alternate-ID partners match the
    ''' customer's AlternateCustomerId and its default ship location; other partners match the ship
    ''' location's LocationID.
    ''' </summary>
    Protected Function GetCustomerPK(Connections As Connections,
                                     ShipToLocationID As String) As String
        '*****************************************************************
        ' given a shipping location, returns the PK, if any for the
        '    customer (partner), or Nothing, if order can't be 
        '    attributed to a customer
        '*****************************************************************

        Dim CustomerPK As String = ""

        '***
        ' If the shipping location is registered, get its information
        '***
        Dim SQL As String = ""
        SQL = "SELECT [CustomerPK]=cs.GUIDCustomer" &
              " FROM tbCustomerShip AS cs INNER JOIN tbCustomerInfo AS ci ON ci.GUIDCustomer=cs.GUIDCustomer" &
              " WHERE ci.GUIDPartner=" & m_Partner.GUIDPartnerAsString.DBQuote &
                If(m_Partner.StoreAsAlternateCustID,
                   " AND ci.AlternateCustomerId=" & ShipToLocationID.DBQuote(True) &
                      " AND cs.[Default]=1",
                   " AND cs.LocationID=" & ShipToLocationID.DBQuote(True)) &
              " ORDER BY cs.Status DESC"
        ' Sorting by Status descending means the first row, the one used, is the highest-status
        ' match when several locations share the ID.
        Dim tempRS = Connections.ReturnDisconnectedReadonlyRS(SQL)

        '***
        ' If it wasn't there, stop here
        '***
        If tempRS.HasRecords(True) Then
            CustomerPK = String_IfNull(tempRS.Fields("CustomerPK").Value, "")
        End If
        ResetRS(tempRS)
        Return CustomerPK
    End Function


    ''' <summary>
    ''' Returns Nothing, and logs a warning, when the location cannot be found. Any exception during
    ''' the lookup counts as not found.
    ''' </summary>
    Protected Function GetShipToInformation(Connections As Connections,
                                            GUIDCustomer As String,
                                            LocationID As String) As ShipToInformation
        Dim CustomerShipRow As tbCustomerShipDataRow
        Dim CustomerShipToInfoRow As tbCustomerShipToInfoDataRow

        '***
        ' If the shippint location is registered, get its information
        '***
        Try
            ' For alternate-ID partners, GUIDCustomer is not used. The location is found from the
            ' customer's AlternateCustomerID and its default ship location, and only the first row
            ' is taken.
            If m_Partner.StoreAsAlternateCustID Then
                Dim CustShipCommand As SqlCommand = SQLCommand_CreateWithParameters(
                                   "SELECT GUIDLocation FROM tbCustomerShip AS cs" &
                                            " INNER JOIN tbCustomerInfo AS ci ON cs.GUIDCustomer=ci.GUIDCustomer" &
                                            " WHERE ci.AlternateCustomerID=@LocationID" &
                                                  " AND ci.GUIDPartner=@GUIDPartner" &
                                                  " AND cs.[Default]=1",
                                   {New SqlParameter("@LocationID", SqlDbType.VarChar, 41) With {.Value = LocationID}, New SqlParameter("@GUIDPartner", m_Partner.GUIDPartner)},
                                   False)
                Dim CustomerShipTable As DataTable = Connections.ReturnDataTable(CustShipCommand, "CustomerShip", False)
                If CustomerShipTable.Rows.Count > 0 Then
                    CustomerShipRow = tbCustomerShipDataRow.OpenByGUIDLocation(Connections,
                                                   Common.ToGuid(CustomerShipTable.Rows(0).Item(0)).AsString)
                Else
                    CustomerShipRow = Nothing
                End If
            Else
                CustomerShipRow = tbCustomerShipDataRow.OpenByGUIDCustomerLocationID(Connections,
                                                                       GUIDCustomer,
                                                                       LocationID)
            End If
        Catch ex As Exception
            CustomerShipRow = Nothing
        End Try

        '***
        ' If it wasn't there, stop here
        '***
        If CustomerShipRow Is Nothing Then
            RaiseLogEvent("Location ID " & LocationID & " not found",
                           Log.EntryType.WarningNote)
            Return Nothing
        End If

        '***
        ' Add the ship-to information
        '***
        Try
            ' A missing or failing ship-to info row does not stop the result; the address is still
            ' returned, just without a distribution-center value.
            CustomerShipToInfoRow = tbCustomerShipToInfoDataRow.OpenByGUIDLocation(Connections,
                                                      CustomerShipRow.GUIDLocation)
        Catch ex As Exception
            CustomerShipToInfoRow = Nothing
        End Try

        Return FillInShipToInformation(CustomerShipRow, CustomerShipToInfoRow)
    End Function


    ''' <summary>
    ''' Copies the address columns. DistributionCenterID is set only when a ship-to info row exists:
    ''' "" when that row is flagged as a distribution center, otherwise its GUIDDistributionCenter.
    ''' </summary>
    Protected Function FillInShipToInformation(tbCustomerShip As tbCustomerShipDataRow,
                                               tbCustomerShipToInfo As tbCustomerShipToInfoDataRow) As ShipToInformation
        Dim ShipToData As New ShipToInformation
        With tbCustomerShip
            ShipToData.LocationID = .LocationID
            ShipToData.Address1 = .Address1
            ShipToData.Address2 = .Address2
            ShipToData.Address3 = .Address3
            ShipToData.Address4 = .Address4
            ShipToData.City = .City
            ShipToData.State = .State
            ShipToData.ZIP = .Zip
            ShipToData.Country = .Country
        End With

        If tbCustomerShipToInfo IsNot Nothing Then
            With tbCustomerShipToInfo
                ShipToData.DistributionCenterID = IIf(.IsDistributionCenter,
                                                      "",
                                                      .GUIDDistributionCenter)
            End With
        End If

        Return ShipToData
    End Function


    ''' <summary>
    ''' Same as GetShipToInformation, but looks the location up directly by its GUID, with no
    ''' partner filter and no log message when it is missing.
    ''' </summary>
    Protected Function ShipToInformation_FromLocation(Connections As Connections,
                                                      GUIDLocation As String) As ShipToInformation
        Dim tbCustomerShip As tbCustomerShipDataRow
        Dim tbCustomerShipToInfo As tbCustomerShipToInfoDataRow

        '***
        ' If the shipping location is registered, get its information
        '***
        Try
            tbCustomerShip = tbCustomerShipDataRow.OpenByGUIDLocation(Connections,
                                                    GUIDLocation)
        Catch ex As Exception
            tbCustomerShip = Nothing
        End Try

        '***
        ' If it wasn't there, stop here
        '***
        If tbCustomerShip Is Nothing Then Return Nothing

        '***
        ' Copy the ship-to information
        '***
        Try
            tbCustomerShipToInfo = tbCustomerShipToInfoDataRow.OpenByGUIDLocation(Connections,
                                                         tbCustomerShip.GUIDLocation)
        Catch ex As Exception
            tbCustomerShipToInfo = Nothing
        End Try

        Return FillInShipToInformation(tbCustomerShip, tbCustomerShipToInfo)
    End Function


    ''' <summary>
    ''' Returns "" when the check is switched off, the PO or customer key is empty, or no other
    ''' order matches. Otherwise it returns a warning message.
    ''' </summary>
    Protected Function CheckForExistingCustomerPO(CustID As String,
                                                  CustPK As String,
                                                  PO As String,
                                                  SO As String) As String

        CheckForExistingCustomerPO = ""

        If m_SkipExistingCustomerPOCheck OrElse PO.IsEmpty Then Return ""

        If CustPK.IsEmpty Then Return ""

        Dim TempResult As DataTable

        ' Excludes the order being processed (SO) and orders with status 'X', so re-importing the
        ' same order does not warn about itself.
        Using TempCommand As New SqlCommand($"SELECT [OrderNumber] FROM [tbOrders] WHERE [PO]=@PO AND {NameOf(tbOrdersDataRow.GUIDCustomer)}=@CustPK AND [OrderNumber]<>@OrderNumber AND OrderStatus<>'X'")
            TempCommand.Parameters.AddWithValue("@PO", PO)
            TempCommand.Parameters.AddWithValue("@CustPK", CustPK)
            TempCommand.Parameters.AddWithValue("@OrderNumber", SO)
            TempResult = m_Session.Connections.ReturnDataTable(TempCommand, "Orders", False)
        End Using

        If TempResult.Rows.Count = 0 Then
            'No need to check
        ElseIf TempResult.Rows.Count < 5 Then
            Dim SalesOrderList As List(Of String) = TempResult.Rows.Cast(Of DataRow).Select(Function(row) row.Field(Of String)(NameOf(SalesOrder.OrderNumber))).ToList
            If SalesOrderList.Count > 1 Then
                ' Joins all but the last with commas and adds the last with "and". Three orders A,
                ' B and C give "A, B and C".
                CheckForExistingCustomerPO = String.Join(", ", SalesOrderList.Take(SalesOrderList.Count - 1)) & " and " & SalesOrderList.Last
            Else
                CheckForExistingCustomerPO = SalesOrderList(0)
            End If
            CheckForExistingCustomerPO = "{0} {1} {2} already been entered with PONumber {3} for {4}.".FormatWith("Sales order".ToPlural(TempResult.Rows.Count, False), CheckForExistingCustomerPO, "has".ToPlural(TempResult.Rows.Count, False), PO, CustID)
        Else
            CheckForExistingCustomerPO = "{0} have been entered with PONumber {1} for {2}.".FormatWith("sales order".ToPlural(TempResult.Rows.Count, True), PO, CustID)
        End If

        Return CheckForExistingCustomerPO
    End Function


    ''' <summary>
    ''' A cache of default warehouse GUIDs keyed by location ID. It is cleared by Partner_Set on a
    ''' partner change, and a Nothing entry records a location already checked with no warehouse.
    ''' </summary>
    Private m_ShipToWarehouses As Hashtable     'holds defaults for each location (after splitting it's randomized!)
    Protected Function GetShipToWarehouse(Connections As Connections,
                                          LocationID As String) As String

        '***
        ' Initialize values for split SOs
        '***
        If m_ShipToWarehouses Is Nothing Then
            m_ShipToWarehouses = New Hashtable
        ElseIf m_ShipToWarehouses.ContainsKey(LocationID) Then
            ' A cached location, including a cached "not found", returns at once without a query.
            Return m_ShipToWarehouses(LocationID)
        End If

        '***
        ' See if this ship-to location has a past warehouse
        '***
        Dim SQL As String
        ' TOP 1 without an ORDER BY gives whichever matching ship-to info row the server returns
        ' first.
        SQL = "SELECT TOP 1 csi.GUIDWarehouse" &
              " FROM tbCustomerShipToInfo AS csi" &
                  " INNER JOIN tbCustomerShip AS cs ON cs.GUIDLocation=csi.GUIDLocation" &
                  " INNER JOIN tbCustomerInfo AS ci ON ci.GUIDCustomer=cs.GUIDCustomer" &
              " WHERE ci.GUIDPartner=" & m_Partner.GUIDPartnerAsString.DBQuote &
              If(m_Partner.StoreAsAlternateCustID,
              " AND ci.AlternateCustomerId=" & LocationID.DBQuote(True),
              " AND cs.LocationID=" & LocationID.DBQuote(True))

        'get just a disconnected rs so it's not in the globalsession cache
        Dim RS As ADODB.Recordset = Nothing

        Try
            RS = Connections.ReturnDisconnectedReadonlyRS(SQL)
            ' Caches the raw value with nulls turned into Nothing, but returns it as a string with
            ' nulls turned into "".
            If RS.HasRecords() Then
                'add to hash table
                m_ShipToWarehouses.Add(LocationID, NothingIfNull(RS.Fields("GUIDWarehouse").Value))
                Return String_IfNull(RS.Fields("GUIDWarehouse").Value, "")
            End If

            'put it in the hash as "not found"
            m_ShipToWarehouses.Add(LocationID, Nothing)
            ' Caching Nothing stops repeated queries for locations that have no warehouse.
            Return Nothing     'DoesNotExist

        Finally
            ' The recordset is reset in the Finally block on every path, including the early
            ' returns.
            ResetRS(RS)

        End Try
    End Function


    ''' <summary>
    ''' Returns how many customers are linked to the current partner. When there is at least one,
    ''' CustID and CustomerPK are set from the first by CustID order; otherwise both ByRef arguments
    ''' are left unchanged.
    ''' </summary>
    Protected Function Partners_CountOf(ByRef CustID As String,
                                        ByRef CustomerPK As String) As Integer
        '***
        ' Check to see if the partner is registered
        '***
        Dim SQL As String
        SQL = "SELECT c.CustID,c.GUIDCustomer AS CustomerPK" &
              " FROM tbCustomer AS c INNER JOIN tbCustomerInfo AS ci ON ci.GUIDCustomer=c.GUIDCustomer " &
                                         "WHERE ci.GUIDPartner={0} ORDER BY c.CustID".FormatWith(m_Partner.GUIDPartnerAsString.DBQuote)
        Dim ReturnValue As Integer = 0
        Dim tempRS As ADODB.Recordset = m_Session.Connections.ReturnDisconnectedReadonlyRS(SQL)
        If tempRS.HasRecords() Then
            CustID = tempRS.Fields("CustID").AsString
            CustomerPK = tempRS.Fields("CustomerPK").AsString
            ReturnValue = tempRS.RecordCount
        End If
        ResetRS(tempRS)
        Return ReturnValue
    End Function


    ''' <summary>
    ''' The base version writes nothing and returns False; derived classes override it to write
    ''' acknowledgements.
    ''' </summary>
    Protected Overridable Function WriteEDIOrderFunctionalAcknowledgements(FullName As String) As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Needs m_Totals to be set, either through this Totals argument or by an earlier
    ''' ProcessMailBox. The partner ID is read from it.
    ''' </summary>
    Public Overridable Function ProcessFile(FullName As String,
                                            Optional Totals As Summary = Nothing) As Boolean
        If Totals IsNot Nothing Then
            m_Totals = Totals
        End If

        Partner_Set(m_Totals.Box.PartnerID)

        ' The duplicate-PO check is skipped only when the company's WarnDuplicateCustomerPO option
        ' is false.
        m_SkipExistingCustomerPOCheck = m_Session.Company.GetOptionBool("OrderProcessing", "WarnDuplicateCustomerPO").IsFalse

        Return True
    End Function


    ''' <summary>
    ''' A plain holder for a ship-to address taken from tbCustomerShip, plus the distribution center
    ''' from tbCustomerShipToInfo.
    ''' </summary>
    Protected Class ShipToInformation
        Public LocationID As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public City As String
        Public State As String
        Public ZIP As String
        Public Country As String
        Public IsDistributionCenter As String
        Public DistributionCenterID As Object
        ''' <summary>
        ''' Clears the order's address before copying, so fields left empty here stay blank instead
        ''' of keeping old values. LocationID and the distribution-center fields are not copied.
        ''' </summary>
        Public Sub CopyToOrder(Order As SalesOrder)
            Order.ShipToOverride = True
            Order.ShipToAddress.Clear()
            Order.ShipToAddress1 = Address1
            Order.ShipToAddress2 = Address2
            Order.ShipToAddress3 = Address3
            Order.ShipToAddress4 = Address4
            Order.ShipToCity = City
            Order.ShipToState = State
            Order.ShipToZip = ZIP
            Order.ShipToCountry = Country
        End Sub
    End Class

    ''' <summary>
    ''' Records where a quantity of one order line goes: the detail GUIDs, the location, and the
    ''' line reference on the EDI document.
    ''' </summary>
    Public Class OrderDestination
        Public Property GUIDSalesOrderDetail As String
        Public Property GUIDOrderDetail As String
        Public Property LocationID As String
        Public Property Quantity As String
        Public Property LineRef As Integer
    End Class

End Class
End Namespace
