' Connects the program to a Znode web store through four WCF service clients (order, inventory,
' account and catalog). It uploads stock levels and shipment tracking, and it downloads one
' customer account into an XML file. All clients share one message-secured binding and are built
' from the template's URL and credentials. After any failed call they are torn down and rebuilt,
' and the call is retried up to five times. Each public operation runs under a per-instance lock,
' so calls on the same connector never overlap.
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.ServiceModel.Security
Imports System.Threading
Imports System.Xml

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class ZnodeConnector
        Inherits ShoppingCartConnector
        Implements IDownloadCustomer
        Implements IDownloadOrdersByDateRange
        Implements IUploadInventory
        Implements IUploadShipments

        ''' <summary>
        ''' Session, template, temp folder and log are copied from the ConnectorState in the
        ''' constructor and never reassigned; Template supplies the base URL and Windows credentials
        ''' used every time the clients are rebuilt.
        ''' </summary>
        Private Session As Session
        Private Template As ShoppingCartTemplate
        Private TempDirectory As String
        Private Log As Log

        Private m_Cancel As Boolean
        ''' <summary>
        ''' Built once in the constructor and reused by every client instance that ResetConnections
        ''' creates, so all four endpoints share the same security mode and message size limit.
        ''' </summary>
        Private m_Binding As WSHttpBinding

        Private m_OrderService As ACCTivate.ZnodeOrder.OrderClient
        Private m_InventoryService As ACCTivate.ZnodeInventory.InventoryClient
        Private m_AccountService As ACCTivate.ZnodeAccount.AccountClient
        Private m_CatalogService As ACCTivate.ZnodeCatalog.CatalogClient

        ''' <summary>
        ''' New String builds a fresh string object rather than a shared literal, so each connector
        ''' locks on its own monitor and two connectors do not block each other.
        ''' </summary>
        Private MonitorObject As String = New String(" "c, 1)

        Public Sub New(ByVal State As ConnectorState)

            Session = State.Session
            Template = State.Template
            TempDirectory = State.TempDirectory
            Log = State.Log

            ' The binding must exist before ResetConnections runs, because every client
            ' constructor there takes m_Binding.
            m_Binding = NewWebserviceBinding()

            ' Reset web service clients
            ResetConnections()

        End Sub

        ''' <summary>
        ''' Close is tried first; if it throws, Abort drops the channel instead. The Finally block
        ''' nulls the field in both cases, so a second call does nothing and ResetConnections can
        ''' always build fresh clients.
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

        ''' <summary>
        ''' Rebuilds all four clients, even when only one call failed. Each endpoint is resolved
        ''' relative to Template.Url: a base ending in "/ws/" yields ".../ws/order.svc/Order", while
        ''' a base without the trailing slash has its last segment replaced.
        ''' </summary>
        Private Sub ResetConnections()

            CloseConnections()

            m_OrderService = New ZnodeOrder.OrderClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "order.svc/Order")))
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

        Private Function NewWebserviceBinding() As WSHttpBinding

            Dim Binding As New WSHttpBinding

            ' Message-level security with Windows credentials is why each client sets
            ' ClientCredentials.Windows rather than a user-name token.
            Binding.Security.Mode = SecurityMode.Message
            Binding.Security.Message.ClientCredentialType = MessageCredentialType.Windows
            ' 104857600 is 100 × 1024 × 1024 bytes; replies larger than this are rejected by WCF.
            Binding.MaxReceivedMessageSize = 104857600 '100mb

            Return Binding

        End Function

        ''' <summary>
        ''' All rows are sent in one UpdateProductQuantitiesBySku call rather than one call per SKU.
        ''' The table must have "SKU" and "Quantity" columns.
        ''' </summary>
        Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory

            Dim InventoryCollection As New ZnodeInventory.InventoryCollection
            Dim Inventory As New ZnodeInventory.Inventory

            SyncLock (Me.MonitorObject)

                ' Convert generic inventory records into zNode Inventory objects
                For Each Row As DataRow In ProductAvailability.Rows

                    ' Math.Floor drops any fraction, so a quantity of 7.9 is sent as 7 and -0.5 as
                    ' -1.
                    Inventory = New ZnodeInventory.Inventory With {
                        .Sku = Row("SKU"),
                        .QuantityOnHand = Math.Floor(Row("Quantity"))
                    }

                    InventoryCollection.Add(Inventory)

                Next

                ' Update inventory

                Dim SuccessInd As Boolean
                Dim RetryCount As Integer = 0

                ' The flag is set only in the Catch block, so the loop repeats after an exception
                ' and ends after the first successful call. On the fifth failure the original
                ' exception is rethrown with its stack intact.
                Do

                    SuccessInd = False
                    Try
                        m_InventoryService.UpdateProductQuantitiesBySku(InventoryCollection)
                    Catch ex As Exception
                        SuccessInd = True
                        RetryCount += 1
                        ResetConnections()
                        If RetryCount = 5 Then Throw
                    End Try

                Loop While SuccessInd
            End SyncLock

        End Sub

        ''' <summary>
        ''' Each order is first marked Shipped with its own call, and then all tracking records are
        ''' sent in one UpdateOrderShipping call. An exception that escapes the per-order retries
        ''' therefore leaves the earlier orders marked Shipped but without tracking.
        ''' </summary>
        Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments

            Dim ShippingCollection As New ZnodeOrder.ShippingTrackingCollection
            Dim ShippingTracking As ZnodeOrder.ShippingTracking
            Dim SuccessInd As Boolean
            Dim RetryCount As Integer

            SyncLock (Me.MonitorObject)

                ' Rows need "WebOrderNumber", "TrackingNumber" and "ShipmentDate" columns.
                For Each Row As DataRow In TrackingNumbers.Orders.Rows

                    ' Add tracking information
                    ShippingTracking = New ZnodeOrder.ShippingTracking With {
                        .OrderId = Row("WebOrderNumber"),
                        .TrackingNumber = Microsoft.VisualBasic.Left(Row("TrackingNumber") & "", 1024),
                        .ShipDate = Row("ShipmentDate")
                    }

                    ShippingCollection.Add(ShippingTracking)

                    ' Update status to shipped
                    RetryCount = 0
                    Do
                        SuccessInd = False
                        Try
                            m_OrderService.UpdateOrderStatus(CDec2(Row("WebOrderNumber"), 0), ZnodeOrder.OrderOrderStatus.Shipped)
                        Catch ex As Exception
                            SuccessInd = True
                            RetryCount += 1
                            ResetConnections()
                            If RetryCount = 5 Then Throw
                        End Try
                    Loop While SuccessInd

                Next

                ' This batch call starts with a fresh count of five attempts, independent of the
                ' status updates above.
                RetryCount = 0
                Do
                    SuccessInd = False
                    Try
                        m_OrderService.UpdateOrderShipping(ShippingCollection)
                    Catch ex As Exception
                        SuccessInd = True
                        RetryCount += 1
                        ResetConnections()
                        If RetryCount = 5 Then Throw
                    End Try
                Loop While SuccessInd

            End SyncLock

        End Sub

        ''' <summary>
        ''' The flag is written before taking the lock. Monitor.Pulse must be called while holding
        ''' the monitor, or it throws a SynchronizationLockException.
        ''' </summary>
        Public Overrides Sub Cancel()
            m_Cancel = True
            SyncLock (Me.MonitorObject)
                Monitor.Pulse(Me.MonitorObject)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The base class is closed before this connector's own cancel and teardown steps.
        ''' </summary>
        Public Overrides Sub Close()
            ' Cancel runs before CloseConnections so that any running work finishes first; the
            ' connections are then closed while holding the lock.
            MyBase.Close()
            Cancel()
            SyncLock (Me.MonitorObject)
                CloseConnections()
            End SyncLock
        End Sub

        Public Overrides ReadOnly Property WebStoreType As String
            Get
                ' Fixed identifier that the base ShoppingCartConnector exposes for this store
                ' type.
                Return "Znode"
            End Get
        End Property

        ''' <summary>
        ''' Fetches one account by numeric ID and writes it to TempDirectory\OutBasename.xml,
        ''' overwriting any existing file. The web call is retried like the uploads, and no file is
        ''' created if all five attempts fail.
        ''' </summary>
        Public Sub DownloadCustomer(CustomerID As String, OutBasename As String) Implements IDownloadCustomer.DownloadCustomer

            Dim Account As ZnodeAccount.Account = Nothing
            Dim SuccessInd As Boolean
            Dim RetryCount As Integer

            SyncLock (Me.MonitorObject)

                RetryCount = 0
                Do

                    SuccessInd = False
                    Try
                        ' CustomerID is converted with CInt2 using 0 as its second argument before
                        ' it is sent.
                        Account = m_AccountService.GetAccountById(CInt2(CustomerID, 0))
                    Catch ex As Exception
                        SuccessInd = True
                        RetryCount += 1
                        ResetConnections()
                        If RetryCount = 5 Then
                            Throw
                        End If
                    End Try

                Loop While SuccessInd

                ' XmlTextWriter creates or overwrites the file in UTF-8, and Using disposes it
                ' even if writing a field throws. No XML declaration is written, only the Customer
                ' element.
                Using XML As XmlWriter = New XmlTextWriter(TempDirectory & "\" & OutBasename & ".xml", System.Text.Encoding.UTF8)
                    XML.WriteStartElement("Customer")
                    XML.WriteElementString("AccountId", Account.AccountId)
                    ' Nullable service fields go through DefaultIfNull with "" so that an absent
                    ' value is written as an empty element.
                    XML.WriteElementString("AccountTypeID", DefaultIfNull(Account.AccountTypeID, ""))
                    XML.WriteElementString("ActiveInd", Account.ActiveInd)
                    XML.WriteElementString("BillingCity", Account.BillingCity)
                    XML.WriteElementString("BillingCompanyName", Account.BillingCompanyName)
                    XML.WriteElementString("BillingCountryCode", Account.BillingCountryCode)
                    XML.WriteElementString("BillingEmailId", Account.BillingEmailId)
                    XML.WriteElementString("BillingFirstName", Account.BillingFirstName)
                    XML.WriteElementString("BillingLastName", Account.BillingLastName)
                    XML.WriteElementString("BillingPhoneNumber", Account.BillingPhoneNumber)
                    XML.WriteElementString("BillingPostalCode", Account.BillingPostalCode)
                    XML.WriteElementString("BillingStateCode", Account.BillingStateCode)
                    XML.WriteElementString("BillingStreet", Account.BillingStreet)
                    XML.WriteElementString("BillingStreet1", Account.BillingStreet1)
                    XML.WriteElementString("CompanyName", Account.CompanyName)
                    XML.WriteElementString("Custom1", Account.Custom1)
                    XML.WriteElementString("Custom2", Account.Custom2)
                    XML.WriteElementString("Custom3", Account.Custom3)
                    XML.WriteElementString("Description", Account.Description)
                    XML.WriteElementString("EmailOptIn", Account.EmailOptIn)
                    XML.WriteElementString("ExternalAccountNo", Account.ExternalAccountNo)
                    XML.WriteElementString("ProfileId", DefaultIfNull(Account.ProfileId, ""))
                    XML.WriteElementString("ReferralAccountId", DefaultIfNull(Account.ReferralAccountId, ""))
                    XML.WriteElementString("ReferralCommission", DefaultIfNull(Account.ReferralCommission, ""))
                    XML.WriteElementString("ReferralCommissionTypeId", DefaultIfNull(Account.ReferralCommissionTypeId, ""))
                    XML.WriteElementString("ReferralStatus", DefaultIfNull(Account.ReferralStatus, ""))
                    XML.WriteElementString("ShipCity", Account.ShipCity)
                    XML.WriteElementString("ShipCompanyName", Account.ShipCompanyName)
                    XML.WriteElementString("ShipCountryCode", Account.ShipCountryCode)
                    XML.WriteElementString("ShipEmailID", Account.ShipEmailID)
                    XML.WriteElementString("ShipFirstName", Account.ShipFirstName)
                    XML.WriteElementString("ShipLastName", Account.ShipLastName)
                    XML.WriteElementString("ShipPhoneNumber", Account.ShipPhoneNumber)
                    XML.WriteElementString("ShipPostalCode", Account.ShipPostalCode)
                    XML.WriteElementString("ShipStateCode", Account.ShipStateCode)
                    XML.WriteElementString("ShipStreet", Account.ShipStreet)
                    XML.WriteElementString("ShipStreet1", Account.ShipStreet1)
                    XML.WriteElementString("Source", Account.Source)
                    XML.WriteElementString("SubAccountLimit", DefaultIfNull(Account.SubAccountLimit, ""))
                    XML.WriteElementString("TaxId", Account.TaxId)
                    ' UserId is a nullable GUID. When it has a value, the "B" format writes it in
                    ' braces, as in {00000000-0000-0000-0000-000000000000}.
                    If Account.UserId Is Nothing Then
                        XML.WriteElementString("UserId", "")
                    Else
                        XML.WriteElementString("UserId", Account.UserId.Value.ToString("B"))
                    End If
                    XML.WriteElementString("Website", Account.Website)
                    ' Closes the Customer root element before Using disposes the writer and
                    ' flushes the file.
                    XML.WriteEndElement()
                End Using

            End SyncLock

        End Sub

    End Class
End Namespace
