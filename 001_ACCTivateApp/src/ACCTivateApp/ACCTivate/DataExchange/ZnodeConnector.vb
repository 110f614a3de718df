' Links the application to an online store's WCF web services for orders, inventory, accounts and
' catalog. It downloads unflagged orders and single customer accounts into XML files, and uploads
' stock levels and shipment tracking. The constructor builds one shared WSHttpBinding and four
' service clients from the connector's Template URL and credentials. Every public operation then
' runs under a lock on MonitorObject, so only one operation uses the clients at a time. Each
' web-service call sits in the same retry loop: on any exception, all four clients are rebuilt
' through ResetConnections and the call is repeated, for up to five attempts in total.
Imports System.ServiceModel
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports ACCTivateApp.ACCTivate.ZnodeAccount
Imports ACCTivateApp.ACCTivate.ZnodeCatalog
Imports ACCTivateApp.ACCTivate.ZnodeInventory
Imports ACCTivateApp.ACCTivate.ZnodeOrder
Imports System.ServiceModel.Channels
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.DataExchange
''' <summary>
''' Each Implements clause exposes one capability to callers that hold the base connector type. The
''' public method carrying the matching Implements clause provides that capability.
''' </summary>
Public Class ZnodeConnector
    Inherits ShoppingCartConnector
    Implements IDownloadCustomer
    Implements IDownloadOrdersByDateRange
    Implements IUploadInventory
    Implements IUploadShipments

    ''' <summary>
    ''' Lock object taken by every public operation, by Cancel and by Close. New String creates a
    ''' distinct instance rather than an interned literal, so no other connector or code can contend
    ''' for this lock.
    ''' </summary>
    Private MonitorObject As New String(" "c, 1)
    ''' <summary>
    ''' Built once in the constructor and reused on every client rebuild, so its security and size
    ''' settings apply to all four services.
    ''' </summary>
    Private m_Binding As WSHttpBinding
    ''' <summary>
    ''' Set by Cancel before it takes the lock and pulses it.
    ''' </summary>
    Private m_Cancel As Boolean
    ''' <summary>
    ''' The four clients are always replaced together by ResetConnections and set to Nothing
    ''' together by CloseConnections. Apart from the constructor, they are only touched while
    ''' MonitorObject is held.
    ''' </summary>
    Private m_OrderService As ZnodeOrder.OrderClient
    Private m_InventoryService As ZnodeInventory.InventoryClient
    Private m_AccountService As ZnodeAccount.AccountClient
    Private m_CatalogService As ZnodeCatalog.CatalogClient


    Public Sub New(State As ConnectorState)
        MyBase.New(State)
        m_Binding = NewWebserviceBinding()
        ' The clients exist from construction on, so an operation can be called without a separate
        ' open step.
        ResetConnections()
    End Sub


    ''' <summary>
    ''' WCF's Close throws on a faulted channel. Such a client is aborted instead, and each field is
    ''' always set to Nothing, so a reset can go on after a failed call.
    ''' </summary>
    Private Sub CloseConnections()

        If m_OrderService IsNot Nothing Then
            Try
                m_OrderService.Close()
            Catch ex As Exception
                m_OrderService.Abort()
            Finally
                m_OrderService = Nothing
            End Try
        End If

        If m_AccountService IsNot Nothing Then
            Try
                m_AccountService.Close()
            Catch ex As Exception
                m_AccountService.Abort()
            Finally
                m_AccountService = Nothing
            End Try
        End If

        If m_InventoryService IsNot Nothing Then
            Try
                m_InventoryService.Close()
            Catch ex As Exception
                m_InventoryService.Abort()
            Finally
                m_InventoryService = Nothing
            End Try
        End If

        If m_CatalogService IsNot Nothing Then
            Try
                m_CatalogService.Close()
            Catch ex As Exception
                m_CatalogService.Abort()
            Finally
                m_CatalogService = Nothing
            End Try
        End If

    End Sub

    Private Sub ResetConnections()
        ' Closing first discards any channel left faulted by the failed call that triggered the
        ' reset. A faulted WCF client cannot carry further calls.
        CloseConnections()
        m_OrderService = New ZnodeOrder.OrderClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "order.svc/Order")))
        ' The credentials are copied onto each new client, so every rebuild in a retry loop picks
        ' up the current Template username and password.
        m_OrderService.ClientCredentials.Windows.ClientCredential.UserName = Template.Username
        m_OrderService.ClientCredentials.Windows.ClientCredential.Password = Template.Password

        m_InventoryService = New ZnodeInventory.InventoryClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "inventory.svc/Inventory")))
        m_InventoryService.ClientCredentials.Windows.ClientCredential.UserName = Template.Username
        m_InventoryService.ClientCredentials.Windows.ClientCredential.Password = Template.Password

        m_AccountService = New ZnodeAccount.AccountClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "account.svc/Account")))
        m_AccountService.ClientCredentials.Windows.ClientCredential.UserName = Template.Username
        m_AccountService.ClientCredentials.Windows.ClientCredential.Password = Template.Password

        m_CatalogService = New ZnodeCatalog.CatalogClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "catalog.svc/Catalog")))
        m_CatalogService.ClientCredentials.Windows.ClientCredential.UserName = Template.Username
        m_CatalogService.ClientCredentials.Windows.ClientCredential.Password = Template.Password
    End Sub

    Private Function NewWebserviceBinding() As ServiceModel.WSHttpBinding
        Dim Result = New ServiceModel.WSHttpBinding()
        ' Message security with Windows credentials authenticates each SOAP message itself, using
        ' the username and password set in ResetConnections.
        Result.Security.Mode = SecurityMode.Message
        Result.Security.Message.ClientCredentialType = MessageCredentialType.Windows
        ' 100 * 1024 * 1024 = 104,857,600 bytes. WCF's default limit of 65,536 bytes would reject
        ' a large order list or product response.
        Result.MaxReceivedMessageSize = 100 * 1024 * 1024
        Return Result
    End Function

    ''' <summary>
    ''' Fetches not-yet-downloaded orders in a date window, then looks up a tax class for each
    ''' distinct SKU through the catalog service. It writes every order and its lines to
    ''' TempDirectory\OutBasename.xml, with the tax class attached to each line.
    ''' </summary>
    Public Sub DownloadOrders(StartOrderDate As Date?, EndOrderDate As Date?, OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders

        Dim ZnodeOrders As ZnodeOrder.OrderCollection = Nothing, retrying As Boolean, RetryCount As Integer

        ' The lock is held for the whole download and file write, so Cancel and Close wait until
        ' the XML file is complete.
        SyncLock Me.MonitorObject

            ' With no end date the window runs one year past now. If the start is later than now,
            ' it runs one year past the start instead: a start three months ahead gives an end
            ' fifteen months ahead.
            If Not EndOrderDate.HasValue Then
                EndOrderDate = Now()
                If StartOrderDate.HasValue AndAlso StartOrderDate > EndOrderDate Then EndOrderDate = StartOrderDate
                EndOrderDate = EndOrderDate.Value.AddYears(1)
            End If

            RetryCount = 0
            ' Retry pattern used for every service call here. A failure sets retrying, counts the
            ' attempt and rebuilds all clients. The fifth failure rethrows the original exception
            ' after that rebuild, so a caller sees at most five attempts.
            Do
                retrying = False
                Try
                    ' Only orders whose download flag is NotDownloaded are requested. Both date
                    ' bounds are passed through; StartOrderDate may still be Nothing.
                    ZnodeOrders = m_OrderService.GetOrdersByStatus(Nothing, ZnodeOrder.OrderOrderDownloadFlag.NotDownloaded, StartOrderDate,
                        EndOrderDate, Nothing)

                Catch ex As Exception
                    retrying = True
                    RetryCount += 1
                    ResetConnections()
                    If RetryCount = 5 Then Throw
                End Try
            Loop While retrying

            ' In-memory cache of SKU to tax class, filled in a first pass over all order lines so
            ' the XML pass below needs no further service calls.
            Dim OrderlineDatatable As New DataTable()
            OrderlineDatatable.Columns.Add("SKU", GetType(String))
            OrderlineDatatable.Columns.Add("TaxClassId", GetType(Integer))
            ' Sorting the view by SKU is what lets Find and FindRows search it. Find returns -1
            ' when the SKU has no row.
            Dim TaxClassIdView As New DataView(OrderlineDatatable, "", "SKU", DataViewRowState.CurrentRows)

            Dim Row As DataRow
            For Each WebOrder As ZnodeOrder.Order In ZnodeOrders
                For Each Orderline As ZnodeOrder.OrderLineItem In WebOrder.OrderLineItems
                    ' In VB, a Nothing string compares equal to "", so both null and empty SKUs
                    ' skip the catalog lookup. A SKU already in the view is never fetched twice.
                    If Orderline.SKU <> "" AndAlso TaxClassIdView.Find(Orderline.SKU) < 0 Then
                        Dim CatalogProducts As ProductList = Nothing
                        RetryCount = 0
                        Do
                            retrying = False
                            Try
                                CatalogProducts = m_CatalogService.GetProductBySku(Orderline.SKU)
                            Catch ex As Exception
                                retrying = True
                                RetryCount += 1
                                ResetConnections()
                                If RetryCount = 5 Then Throw
                            End Try
                        Loop While retrying

                        ' Only the first matching product is used. If no product matches, or its
                        ' TaxClassId is Nothing, no row is added, so the same SKU is queried again
                        ' each time it recurs.
                        If CatalogProducts.ProductCollection.Count > 0 Then
                            Dim CatalogProduct As ZnodeCatalog.Product = CatalogProducts.ProductCollection(0)
                            If CatalogProduct.TaxClassId IsNot Nothing Then
                                Row = OrderlineDatatable.NewRow()
                                Row("SKU") = Orderline.SKU
                                Row("TaxClassId") = CatalogProduct.TaxClassId
                                OrderlineDatatable.Rows.Add(Row)
                            End If
                        End If
                    End If
                Next
            Next


            ' XmlTextWriter with a file name creates or overwrites the file. No WriteStartDocument
            ' is called, so the file has no XML declaration and starts at the Orders root.
            Using Out As XmlWriter = New XmlTextWriter(TempDirectory & "\" & OutBasename & ".xml", System.Text.Encoding.UTF8)

                Out.WriteStartElement("Orders")

                ' Second pass over the same collection fetched above, now writing one Order
                ' element per order in service order.
                For Each WebOrder As ZnodeOrder.Order In ZnodeOrders
                    Out.WriteStartElement("Order")

                    Out.WriteElementString("AccountId", WebOrder.AccountId)
                    Out.WriteElementString("AdditonalInstructions", WebOrder.AdditonalInstructions)
                    Out.WriteElementString("BillingCity", WebOrder.BillingCity)
                    Out.WriteElementString("BillingCompanyName", WebOrder.BillingCompanyName)
                    Out.WriteElementString("BillingCountryCode", WebOrder.BillingCountryCode)
                    Out.WriteElementString("BillingEmailId", WebOrder.BillingEmailId)
                    Out.WriteElementString("BillingFirstName", WebOrder.BillingFirstName)
                    Out.WriteElementString("BillingLastName", WebOrder.BillingLastName)
                    Out.WriteElementString("BillingPhoneNumber", WebOrder.BillingPhoneNumber)
                    Out.WriteElementString("BillingPostalCode", WebOrder.BillingPostalCode)
                    Out.WriteElementString("BillingStateCode", WebOrder.BillingStateCode)
                    Out.WriteElementString("BillingStreet", WebOrder.BillingStreet)
                    Out.WriteElementString("BillingStreet1", WebOrder.BillingStreet1)
                    Out.WriteElementString("CouponCode", WebOrder.CouponCode)
                    Out.WriteElementString("Custom1", WebOrder.Custom1)
                    Out.WriteElementString("Custom2", WebOrder.Custom2)
                    Out.WriteElementString("Custom3", WebOrder.Custom3)
                    ' Nullable numeric fields go through DefaultIfNull with an empty-string
                    ' fallback; string fields are written directly.
                    Out.WriteElementString("DiscountAmount", DefaultIfNull(WebOrder.DiscountAmount, ""))
                    Out.WriteElementString("GST", DefaultIfNull(WebOrder.GST, ""))
                    Out.WriteElementString("HST", DefaultIfNull(WebOrder.HST, ""))
                    Out.WriteElementString("OrderDate", FormatDate(WebOrder.OrderDate))
                    Out.WriteElementString("OrderId", WebOrder.OrderId)
                    Out.WriteElementString("OrderStateId", DefaultIfNull(WebOrder.OrderStateId, ""))
                    Out.WriteElementString("PaymentSettingId", DefaultIfNull(WebOrder.PaymentSettingId, ""))
                    Out.WriteElementString("PaymentStatusId", DefaultIfNull(WebOrder.PaymentStatusId, ""))
                    Out.WriteElementString("PaymentTypeId", DefaultIfNull(WebOrder.PaymentTypeId, ""))
                    Out.WriteElementString("PortalId", WebOrder.PortalId)
                    Out.WriteElementString("PromoDescription", WebOrder.PromoDescription)
                    Out.WriteElementString("PST", DefaultIfNull(WebOrder.PST, ""))
                    Out.WriteElementString("PurchaseOrderNumber", WebOrder.PurchaseOrderNumber)
                    ' The order-level ReturnDate element appears only when a date exists, so the
                    ' element set can differ between orders.
                    If WebOrder.ReturnDate.HasValue Then Out.WriteElementString("ReturnDate", FormatDate(WebOrder.ReturnDate))
                    Out.WriteElementString("SalesTax", DefaultIfNull(WebOrder.SalesTax, ""))
                    Out.WriteElementString("ShipCity", WebOrder.ShipCity)
                    Out.WriteElementString("ShipCompanyName", WebOrder.ShipCompanyName)
                    ' ShipDate and TrackingNumber come from OrderShipping, and both elements are
                    ' left out when an order has no shipping record.
                    If WebOrder.OrderShipping IsNot Nothing Then Out.WriteElementString("ShipDate", FormatDate(WebOrder.OrderShipping.ShipDate))
                    Out.WriteElementString("ShipEmailId", WebOrder.ShipEmailId)
                    Out.WriteElementString("ShipFirstName", WebOrder.ShipFirstName)
                    Out.WriteElementString("ShipLastName", WebOrder.ShipLastName)
                    Out.WriteElementString("ShipPhoneNumber", WebOrder.ShipPhoneNumber)
                    Out.WriteElementString("ShippingCost", DefaultIfNull(WebOrder.ShippingCost, ""))
                    Out.WriteElementString("ShippingId", DefaultIfNull(WebOrder.ShippingId, ""))
                    Out.WriteElementString("ShipPostalCode", WebOrder.ShipPostalCode)
                    Out.WriteElementString("ShipStateCode", WebOrder.ShipStateCode)
                    Out.WriteElementString("ShipStreet", WebOrder.ShipStreet)
                    Out.WriteElementString("ShipStreet1", WebOrder.ShipStreet1)
                    Out.WriteElementString("StoreName", WebOrder.StoreName)
                    Out.WriteElementString("SubTotal", DefaultIfNull(WebOrder.SubTotal, ""))
                    Out.WriteElementString("TaxCost", DefaultIfNull(WebOrder.TaxCost, ""))
                    Out.WriteElementString("Total", DefaultIfNull(WebOrder.Total, ""))
                    If WebOrder.OrderShipping IsNot Nothing Then Out.WriteElementString("TrackingNumber", WebOrder.OrderShipping.TrackingNumber)
                    Out.WriteElementString("TransactionId", WebOrder.TransactionId)
                    Out.WriteElementString("VAT", DefaultIfNull(WebOrder.VAT, ""))

                    ' One OrderLine element per line item, nested inside its Order element.
                    For Each orderline As ZnodeOrder.OrderLineItem In WebOrder.OrderLineItems
                        Out.WriteStartElement("OrderLine")

                        Out.WriteElementString("AutoGeneratedTracking", orderline.AutoGeneratedTracking)
                        Out.WriteElementString("Description", orderline.Description)
                        Out.WriteElementString("DiscountAmount", DefaultIfNull(orderline.DiscountAmount, ""))
                        Out.WriteElementString("DownloadLink", orderline.DownloadLink)
                        Out.WriteElementString("GST", DefaultIfNull(orderline.GST, ""))
                        Out.WriteElementString("HST", DefaultIfNull(orderline.HST, ""))
                        Out.WriteElementString("Name", orderline.Name)
                        Out.WriteElementString("OrderId", orderline.OrderId)
                        Out.WriteElementString("OrderLineItemId", orderline.OrderLineItemId)
                        Out.WriteElementString("ParentOrderLineItemId", DefaultIfNull(orderline.ParentOrderLineItemId, ""))
                        Out.WriteElementString("PaymentStatusId", DefaultIfNull(orderline.PaymentStatusId, ""))
                        Out.WriteElementString("Price", DefaultIfNull(orderline.Price, ""))
                        Out.WriteElementString("ProductNum", orderline.ProductNum)
                        Out.WriteElementString("PromoDescription", orderline.PromoDescription)
                        Out.WriteElementString("PST", DefaultIfNull(orderline.PST, ""))
                        Out.WriteElementString("Quantity", orderline.Quantity)
                        ' Unlike the order-level ReturnDate, the line-level ReturnDate and
                        ' ShipDate elements are always written through FormatDate.
                        Out.WriteElementString("ReturnDate", FormatDate(orderline.ReturnDate))
                        Out.WriteElementString("SalesTax", DefaultIfNull(orderline.SalesTax, ""))
                        Out.WriteElementString("ShipDate", FormatDate(orderline.ShipDate))
                        Out.WriteElementString("ShipmentId", DefaultIfNull(orderline.ShipmentId, ""))
                        Out.WriteElementString("ShippingCost", DefaultIfNull(orderline.ShippingCost, ""))
                        Out.WriteElementString("SKU", orderline.SKU)
                        ' If(orderline.SKU, "") keeps FindRows from receiving a null key. An empty
                        ' SKU never has a row, because the first pass skipped it. At most one row
                        ' exists per SKU, because of the Find check in the first pass.
                        Dim Rows As DataRowView() = TaxClassIdView.FindRows(If(orderline.SKU, ""))
                        Dim TaxclassId As Integer?
                        ' UBound of an empty array is -1, so this branch runs only when a cached
                        ' tax class exists for the SKU.
                        If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                            ' The cell is read as Object and converted to Integer? by late
                            ' binding.
                            TaxclassId = Rows(0)("TaxClassId")
                        Else
                            TaxclassId = Nothing
                        End If
                        Out.WriteElementString("TaxClassId", DefaultIfNull(TaxclassId, ""))
                        Out.WriteElementString("VAT", DefaultIfNull(orderline.VAT, ""))
                        Out.WriteElementString("Weight", DefaultIfNull(orderline.Weight, ""))

                        Out.WriteEndElement()
                    Next

                    Out.WriteEndElement()

                Next

                ' Closes the Orders root. Ending the Using block disposes the writer, which
                ' flushes and releases the file.
                Out.WriteEndElement()

            End Using
        End SyncLock
    End Sub


    ''' <summary>
    ''' Sends the on-hand quantity for each SKU in ProductAvailability to the store in a single
    ''' batch call. The table must have "SKU" and "Quantity" columns.
    ''' </summary>
    Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory

        Dim Inventories As New InventoryCollection()
        Dim Inventory As New ZnodeInventory.Inventory()

        SyncLock Me.MonitorObject

            ' One Inventory per row. Math.Floor rounds toward negative infinity, so 7.9 becomes 7
            ' and -0.5 becomes -1.
            For Each Row As DataRow In ProductAvailability.Rows
                ' Build the list of inventory items to send to the store
                Inventory = New ZnodeInventory.Inventory()
                Inventory.Sku = Row("SKU")

                ' Znode doesn't handle fractional quantities, ever
                Inventory.QuantityOnHand = Math.Floor(Row("Quantity"))

                Inventories.Add(Inventory)
            Next

            ' Post the inventory in one lump to the web service
            Dim RetryCount As Integer = 0, retrying As Boolean
            ' The whole collection goes in one call, so each retry resends every SKU, not only the
            ' ones that failed.
            Do
                retrying = False
                Try
                    m_InventoryService.UpdateProductQuantitiesBySku(Inventories)
                Catch ex As Exception
                    retrying = True
                    RetryCount += 1
                    ResetConnections()
                    If RetryCount = 5 Then Throw
                End Try
            Loop While retrying

        End SyncLock
    End Sub

    ''' <summary>
    ''' Marks each listed order as Shipped one call at a time, then sends all tracking numbers and
    ''' ship dates in one batch. The rows need WebOrderNumber, TrackingNumber and ShipmentDate
    ''' columns.
    ''' </summary>
    Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments

        Dim ShippingTrackingCollection As New ZnodeOrder.ShippingTrackingCollection()
        Dim ShippingTracking As ZnodeOrder.ShippingTracking

        SyncLock Me.MonitorObject
            For Each Row As DataRow In TrackingNumbers.Orders.Rows
                ShippingTracking = New ZnodeOrder.ShippingTracking()
                ShippingTracking.OrderId = Row("WebOrderNumber")
                ' Left caps the tracking number at 1024 characters: a 1500-character value keeps
                ' its first 1024, and shorter values pass unchanged.
                ShippingTracking.TrackingNumber = Left(Row("TrackingNumber") & "", 1024)
                ShippingTracking.ShipDate = Row("ShipmentDate")
                ShippingTrackingCollection.Add(ShippingTracking)

                ' The counter starts again for every row, so each row's status update gets its own
                ' five attempts.
                Dim RetryCount As Integer = 0, retrying As Boolean
                Do
                    retrying = False
                    Try
                        ' Status changes are sent row by row before any tracking data. If the
                        ' batch call below fails five times, the orders already updated stay
                        ' Shipped without their tracking numbers.
                        m_OrderService.UpdateOrderStatus(CDec2(Row("WebOrderNumber"), 0D), ZnodeOrder.OrderOrderStatus.Shipped)
                    Catch ex As Exception
                        retrying = True
                        RetryCount += 1
                        ResetConnections()
                        If RetryCount = 5 Then Throw
                    End Try
                Loop While retrying
            Next

            Dim RetryCount2 As Integer = 0, retrying2 As Boolean
            Do
                retrying2 = False
                Try
                    ' All tracking records collected in the loop are sent together, once every
                    ' status update has succeeded.
                    m_OrderService.UpdateOrderShipping(ShippingTrackingCollection)
                Catch ex As Exception
                    retrying2 = True
                    RetryCount2 += 1
                    ResetConnections()
                    If RetryCount2 = 5 Then Throw
                End Try
            Loop While retrying2

        End SyncLock
    End Sub

    ''' <summary>
    ''' Taking the lock blocks until any running operation, which holds it for its whole duration,
    ''' has finished.
    ''' </summary>
    Public Overrides Sub Cancel()
        m_Cancel = True
        SyncLock MonitorObject
            ' Monitor.Pulse must be called by the lock's owner, hence the SyncLock. It wakes one
            ' thread waiting on MonitorObject, if there is one, and otherwise has no effect.
            Monitor.Pulse(MonitorObject)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Order matters here. Cancel waits for any running operation before the clients are closed
    ''' underneath it, and they are closed under the lock, so no waiting call runs on them.
    ''' </summary>
    Public Overrides Sub Close()
        MyBase.Close()
        Cancel()
        SyncLock MonitorObject
            ' Afterwards all client fields are Nothing, so an operation called on this connector
            ' after Close finds no clients.
            CloseConnections()
        End SyncLock
    End Sub

    Public Overrides ReadOnly Property WebStoreType As String
        Get
            ' Fixed identifier of the store type this connector serves.
            Return "Znode"
        End Get
    End Property

    ''' <summary>
    ''' Fetches one account by ID and writes its fields as a single Customer element to
    ''' TempDirectory\OutBasename.xml, overwriting any existing file.
    ''' </summary>
    Public Sub DownloadCustomer(CustomerID As String, OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
        Dim ZnodeAccount As Account = Nothing

        SyncLock MonitorObject
            Dim retrying As Boolean, RetryCount As Integer
            RetryCount = 0
            Do
                retrying = False
                Try
                    ' Same five-attempt retry loop as the other calls, with every client rebuilt
                    ' after each failure.
                    ZnodeAccount = m_AccountService.GetAccountById(CInt2(CustomerID, 0).Value)
                Catch ex As Exception
                    retrying = True
                    RetryCount += 1
                    ResetConnections()
                    If RetryCount = 5 Then Throw
                End Try
            Loop While retrying

            Using Out As XmlWriter = New XmlTextWriter(TempDirectory & "\" & OutBasename & ".xml", System.Text.Encoding.UTF8)
                ' The Customer element is the document root; no XML declaration is written.
                Out.WriteStartElement("Customer")

                Out.WriteElementString("AccountId", ZnodeAccount.AccountId)
                Out.WriteElementString("AccountTypeID", DefaultIfNull(ZnodeAccount.AccountTypeID, ""))
                Out.WriteElementString("ActiveInd", ZnodeAccount.ActiveInd)
                Out.WriteElementString("BillingCity", ZnodeAccount.BillingCity)
                Out.WriteElementString("BillingCompanyName", ZnodeAccount.BillingCompanyName)
                Out.WriteElementString("BillingCountryCode", ZnodeAccount.BillingCountryCode)
                Out.WriteElementString("BillingEmailId", ZnodeAccount.BillingEmailId)
                Out.WriteElementString("BillingFirstName", ZnodeAccount.BillingFirstName)
                Out.WriteElementString("BillingLastName", ZnodeAccount.BillingLastName)
                Out.WriteElementString("BillingPhoneNumber", ZnodeAccount.BillingPhoneNumber)
                Out.WriteElementString("BillingPostalCode", ZnodeAccount.BillingPostalCode)
                Out.WriteElementString("BillingStateCode", ZnodeAccount.BillingStateCode)
                Out.WriteElementString("BillingStreet", ZnodeAccount.BillingStreet)
                Out.WriteElementString("BillingStreet1", ZnodeAccount.BillingStreet1)
                Out.WriteElementString("CompanyName", ZnodeAccount.CompanyName)
                Out.WriteElementString("Custom1", ZnodeAccount.Custom1)
                Out.WriteElementString("Custom2", ZnodeAccount.Custom2)
                Out.WriteElementString("Custom3", ZnodeAccount.Custom3)
                Out.WriteElementString("Description", ZnodeAccount.Description)
                Out.WriteElementString("EmailOptIn", ZnodeAccount.EmailOptIn)
                Out.WriteElementString("ExternalAccountNo", ZnodeAccount.ExternalAccountNo)
                Out.WriteElementString("ProfileId", DefaultIfNull(ZnodeAccount.ProfileId, ""))
                Out.WriteElementString("ReferralAccountId", DefaultIfNull(ZnodeAccount.ReferralAccountId, ""))
                Out.WriteElementString("ReferralCommission", DefaultIfNull(ZnodeAccount.ReferralCommission, ""))
                Out.WriteElementString("ReferralCommissionTypeId", DefaultIfNull(ZnodeAccount.ReferralCommissionTypeId, ""))
                Out.WriteElementString("ReferralStatus", DefaultIfNull(ZnodeAccount.ReferralStatus, ""))
                Out.WriteElementString("ShipCity", ZnodeAccount.ShipCity)
                Out.WriteElementString("ShipCompanyName", ZnodeAccount.ShipCompanyName)
                Out.WriteElementString("ShipCountryCode", ZnodeAccount.ShipCountryCode)
                Out.WriteElementString("ShipEmailID", ZnodeAccount.ShipEmailID)
                Out.WriteElementString("ShipFirstName", ZnodeAccount.ShipFirstName)
                Out.WriteElementString("ShipLastName", ZnodeAccount.ShipLastName)
                Out.WriteElementString("ShipPhoneNumber", ZnodeAccount.ShipPhoneNumber)
                Out.WriteElementString("ShipPostalCode", ZnodeAccount.ShipPostalCode)
                Out.WriteElementString("ShipStateCode", ZnodeAccount.ShipStateCode)
                Out.WriteElementString("ShipStreet", ZnodeAccount.ShipStreet)
                Out.WriteElementString("ShipStreet1", ZnodeAccount.ShipStreet1)
                Out.WriteElementString("Source", ZnodeAccount.Source)
                Out.WriteElementString("SubAccountLimit", DefaultIfNull(ZnodeAccount.SubAccountLimit, ""))
                Out.WriteElementString("TaxId", ZnodeAccount.TaxId)

                ' A missing UserId is written as an empty element. Otherwise the "B" format writes
                ' the Guid's 32 hex digits, hyphenated and wrapped in braces.
                If ZnodeAccount.UserId Is Nothing Then
                    Out.WriteElementString("UserId", "")
                Else
                    Out.WriteElementString("UserId", ZnodeAccount.UserId.Value.ToString("B"))
                End If

                Out.WriteElementString("Website", ZnodeAccount.Website)

                Out.WriteEndElement()
            End Using

        End SyncLock

    End Sub

End Class


End Namespace
