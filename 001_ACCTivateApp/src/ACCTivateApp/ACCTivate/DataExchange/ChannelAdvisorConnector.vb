' Exchanges orders, inventory and shipments with a ChannelAdvisor store over its SOAP services. It
' builds on ShoppingCartConnector, which this class relies on for Template, Log and TempDirectory
' without declaring them. Order downloads post hand-built GetOrderList envelopes through XmlRpc,
' check each reply for a SOAP fault, and save it to a numbered XML file. Inventory and shipment
' uploads go through generated WCF clients in batches, writing each batch's request and response
' as XML. The developer key and password are decrypted on each read, and an empty template
' Password (the account ID) triggers an access request instead of a sync.
Imports System.IO
Imports System.ServiceModel
Imports ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
Imports ACCTivateApp.ACCTivate.ChannelAdvisorOrder
Imports ACCTivateApp.ACCTivate.ChannelAdvisorInventory
Imports ACCTivateApp.ACCTivate.ChannelAdvisorShipping
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' The developer credentials authenticate every call. Template.Password identifies the store
    ''' account, and Template.Url is the base address for each service.
    ''' </summary>
    Public Class ChannelAdvisorConnector
        Inherits ShoppingCartConnector
        Implements IAuthorization, IDownloadOrder, IDownloadOrders, IDownloadOrdersByDateRange, IUploadInventory, IUploadShipments

        ''' <summary>
        ''' Both are built once in the constructor. Every SOAP client shares the binding, while the
        ''' XmlRpc helper carries only the raw order-download posts.
        ''' </summary>
        Private m_Binding As BasicHttpBinding
        Private m_XmlRpc As XmlRpc

        Public Sub New(State As ConnectorState)
            ' The base constructor receives the state first, so Template and the other inherited
            ' members are set before any client can be created.
            MyBase.New(State)
            m_Binding = NewWebserviceBinding()
            m_XmlRpc = New XmlRpc()
        End Sub

        Private Function NewWebserviceBinding() As BasicHttpBinding
            ' Assigning to the function's name supplies its return value. 104857600 equals 100 *
            ' 1024 * 1024 bytes, the largest response the clients will accept, and Transport mode
            ' requires HTTPS endpoints.
            NewWebserviceBinding = New BasicHttpBinding
            NewWebserviceBinding.Security.Mode = BasicHttpSecurityMode.Transport
            NewWebserviceBinding.MaxReceivedMessageSize = 104857600

        End Function

        ''' <summary>
        ''' Decrypts on every access, so each envelope build and each batch's credential setup runs
        ''' the decryption again.
        ''' </summary>
        Private ReadOnly Property DeveloperKey As String
            Get
                Return Common.DecryptPassword("ENCRYPTED_DEVELOPER_KEY", "DECRYPTION_KEY")
            End Get
        End Property

        Private ReadOnly Property DeveloperPassword As String
            Get
                Return Common.DecryptPassword("ENCRYPTED_DEVELOPER_PASSWORD", "DECRYPTION_KEY")
            End Get
        End Property

        Private Function NewAdminServiceSoapClient() As AdminServiceSoapClient
            ' The service file name is resolved against Template.Url by standard URI rules, so a
            ' base URL without a trailing slash has its last path segment replaced.
            Return New AdminServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "AdminService.asmx")))
        End Function

        Private Function NewOrderServiceSoapClient() As OrderServiceSoapClient
            Return New OrderServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "OrderService.asmx")))
        End Function

        Private Function NewInventoryServiceSoapClient() As InventoryServiceSoapClient
            Return New InventoryServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "InventoryService.asmx")))
        End Function

        Private Function NewShippingServiceSoapClient() As ShippingServiceSoapClient
            Return New ShippingServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "ShippingService.asmx")))
        End Function

        ''' <summary>
        ''' Closes a client, or aborts it when it is faulted or its Close fails.
        ''' </summary>
        Private Sub CloseClient(Client As ICommunicationObject)
            ' Close throws on a faulted channel, so such a client goes straight to Abort.
            If Client.State = CommunicationState.Faulted Then
                Client.Abort()
                Exit Sub
            End If
            Try
                Client.Close()
            Catch ex As CommunicationException
                Client.Abort()
            Catch ex As TimeoutException
                Client.Abort()
            End Try
        End Sub

        Private Sub RequestAccess()
            ' If this call returns successfully, then the manageability developer program has been updated to indicate a 
            ' third-party developer has requested access to a specified application.  At that point it is up to the 
            ' ChannelAdvisor client to log in to the manageability site and enable access.
            ' We do not get an indication of whether they have enabled access or not, we simply have to wait for it.
            Dim objCredentials As New ChannelAdvisorAdmin.APICredentials
            Dim objAdminServiceSoapClient As AdminServiceSoapClient = NewAdminServiceSoapClient()

            objCredentials.DeveloperKey = DeveloperKey
            objCredentials.Password = DeveloperPassword
            Try
                ' The Finally block closes or aborts the admin client even when the request
                ' throws.
                objAdminServiceSoapClient.RequestAccess(objCredentials, CInt2(Template.Username, 0).Value)
            Finally
                CloseClient(objAdminServiceSoapClient)
            End Try
            ' The note is logged only after the request returns. A failing request propagates its
            ' exception without leaving this note.
            Log.LogNote("Sent application access request to ChannelAdvisor.  Check Account Authorizations on Manage Developers admin page, enable access, and enter Access ID into template source screen in Jaltalor.  Then run sync again.", Log.EntryType.InformationNote, False, Nothing, False)
        End Sub

        Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
            ' Each call made while no account ID is entered sends another access request and
            ' returns False.
            If Template.Password = "" Then
                RequestAccess()
                Return False
            End If
            Return True
        End Function

        Public ReadOnly Property SyncByOption As String
            Get
                Return Trim(Template.GetOption("Order", "SyncBy")) ' 1 = Created Date, 2 = Modified Date
            End Get
        End Property

        Public ReadOnly Property FilterBeginField As String
            Get
                ' Any value other than "1", including a blank option, selects the status-update
                ' filter fields.
                Return If(SyncByOption = "1", "OrderCreationFilterBeginTimeGMT", "StatusUpdateFilterBeginTimeGMT")
            End Get
        End Property
        Public ReadOnly Property FilterEndField As String
            Get
                Return If(SyncByOption = "1", "OrderCreationFilterEndTimeGMT", "StatusUpdateFilterEndTimeGMT")
            End Get
        End Property

        ''' <summary>
        ''' Fetches one order at Complete detail. Every inserted value passes through EscapeHTML so
        ''' the envelope stays well-formed XML. The fault check runs before the file is written, so
        ''' a faulted reply throws and leaves no OutBasename.xml.
        ''' </summary>
        Public Sub DownloadOrder(OrderNumber As String, OutBasename As String) Implements IDownloadOrder.DownloadOrder
            Dim sRequest As String
            Dim sResult As String
            Dim dicHTTPRequestHeaders As New Generic.Dictionary(Of String, String)

            sRequest = "" _
            & "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" _
            & "   <soapenv:Header>" _
            & "      <web:APICredentials>" _
            & "         <web:DeveloperKey>" & EscapeHTML(DeveloperKey, False) & "</web:DeveloperKey>" _
            & "         <web:Password>" & EscapeHTML(DeveloperPassword, False) & "</web:Password>" _
            & "      </web:APICredentials>" _
            & "   </soapenv:Header>" _
            & "   <soapenv:Body>" _
            & "      <web:GetOrderList>" _
            & "         <web:accountID>" & EscapeHTML(Template.Password, False) & "</web:accountID>" _
            & "         <web:orderCriteria>" _
            & "            <ord:DetailLevel>Complete</ord:DetailLevel>" _
            & "            <ord:OrderIDList>" _
            & "               <ord:int>" & EscapeHTML(OrderNumber, False) & "</ord:int>" _
            & "            </ord:OrderIDList>" _
            & "         </web:orderCriteria>" _
            & "      </web:GetOrderList>" _
            & "   </soapenv:Body>" _
            & "</soapenv:Envelope>"

            ' SOAPAction names the operation the .asmx endpoint dispatches to; it must match the
            ' GetOrderList body.
            dicHTTPRequestHeaders.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")
            sResult = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Template.Url), "OrderService.asmx").ToString, sRequest, TempDirectory, OutBasename, Template.WriteLog, "text/xml;charset=UTF-8", dicHTTPRequestHeaders, "", "", False, 0)
            CheckForFaults(sResult)
            Using srwWriter As New StreamWriter(TempDirectory & "\" & OutBasename & ".xml")
                srwWriter.Write(sResult)
            End Using
        End Sub

        ''' <summary>
        ''' Pages through results until one page has no orders. A missing start or end date omits
        ''' its filter, and a present one is sent in UTC with the "s" format. With orders on pages 1
        ''' and 2 only, three posts are made and -partial-1.xml and -partial-2.xml are written.
        ''' </summary>
        Public Sub DownloadOrders(StartOrderDate As Date?, EndOrderDate As Date?, OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim sRequest As String
            Dim sResult As String
            Dim dicHTTPRequestHeaders As New Generic.Dictionary(Of String, String)
            Dim intPage As Integer

            dicHTTPRequestHeaders.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")
            intPage = 1
            ' Control jumps back here after each saved page, and the envelope is rebuilt with the
            ' next page number.
            NextPages:
            sRequest = "" _
                & "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" _
                & "   <soapenv:Header>" _
                & "      <web:APICredentials>" _
                & "         <web:DeveloperKey>" & EscapeHTML(DeveloperKey, False) & "</web:DeveloperKey>" _
                & "         <web:Password>" & EscapeHTML(DeveloperPassword, False) & "</web:Password>" _
                & "      </web:APICredentials>" _
                & "   </soapenv:Header>" _
                & "   <soapenv:Body>" _
                & "      <web:GetOrderList>" _
                & "         <web:accountID>" & EscapeHTML(Template.Password, False) & "</web:accountID>" _
                & "         <web:orderCriteria>" _
                & If(StartOrderDate Is Nothing, "", "            <ord:" & FilterBeginField & ">" & CDate(StartOrderDate).ToUniversalTime.ToString("s") & "</ord:" & FilterBeginField & ">") _
                & If(EndOrderDate Is Nothing, "", "            <ord:" & FilterEndField & ">" & CDate(EndOrderDate).ToUniversalTime.ToString("s") & "</ord:" & FilterEndField & ">") _
                & "            <ord:DetailLevel>Complete</ord:DetailLevel>" _
                & "            <ord:PageNumberFilter>" & CStr(intPage) & "</ord:PageNumberFilter>" _
                & "         </web:orderCriteria>" _
                & "      </web:GetOrderList>" _
                & "   </soapenv:Body>" _
                & "</soapenv:Envelope>"

            sResult = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Template.Url), "OrderService.asmx").ToString, sRequest, TempDirectory, OutBasename & "-partial-" & intPage, Template.WriteLog, "text/xml;charset=UTF-8", dicHTTPRequestHeaders, "", "", False, 0)
            CheckForFaults(sResult)
            ' The empty page that ends paging is checked but never saved.
            If GetOrderCount(sResult) = 0 Then Exit Sub
            Using srwWriter As New StreamWriter(TempDirectory & "\" & OutBasename & "-partial-" & intPage & ".xml")
                srwWriter.Write(sResult)
            End Using
            intPage += 1
            ' Paging has no fixed upper limit; it stops only at an empty page or an exception from
            ' the post or fault check.
            GoTo NextPages
        End Sub

        ''' <summary>
        ''' Counts OrderResponseItem elements whose q1:OrderID value is non-empty, using the
        ''' function name as an accumulator that starts at 0. The registered prefixes only need to
        ''' match those in the XPath, not the response's own prefixes.
        ''' </summary>
        Function GetOrderCount(XmlValue As String) As Integer
            Dim xpdResults As XPathDocument
            Dim xpnxResults As XPathNavigator
            Dim mgrResults As XmlNamespaceManager
            Dim itiResults As XPathNodeIterator

            Dim sResultObjectBase As String
            Dim sOrderID As String

            xpdResults = XmlRpc.NewXPathDocument(XmlValue, False, True, Nothing)
            xpnxResults = xpdResults.CreateNavigator
            mgrResults = New XmlNamespaceManager(xpnxResults.NameTable)
            mgrResults.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
            mgrResults.AddNamespace("ns1", "http://api.channeladvisor.com/webservices/")
            mgrResults.AddNamespace("q1", "http://api.channeladvisor.com/datacontracts/orders")

            itiResults = xpnxResults.Select("/soap:Envelope/soap:Body/ns1:GetOrderListResponse/ns1:GetOrderListResult/ns1:ResultData/ns1:OrderResponseItem", mgrResults)
            sResultObjectBase = "q1:OrderID"
            While itiResults.MoveNext
                sOrderID = GetXPathValue(itiResults.Current, sResultObjectBase, mgrResults)
                If sOrderID <> "" Then
                    GetOrderCount += 1
                End If
            End While
        End Function

        ''' <summary>
        ''' faultstring carries no prefix because SOAP 1.1 leaves it unqualified. An empty or absent
        ''' fault string passes, and any other value throws an ACCTivateException.
        ''' </summary>
        Sub CheckForFaults(ResultXml As String)
            Dim xpdResults As XPathDocument
            Dim xpnxResults As XPathNavigator
            Dim mgrResults As XmlNamespaceManager
            Dim sResultFaultString As String

            xpdResults = XmlRpc.NewXPathDocument(ResultXml, False, True, Nothing)
            xpnxResults = xpdResults.CreateNavigator
            mgrResults = New XmlNamespaceManager(xpnxResults.NameTable)
            mgrResults.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")

            sResultFaultString = GetXPathValue(xpnxResults, "soap:Envelope/soap:Body/soap:Fault/faultstring", mgrResults)

            If sResultFaultString <> "" Then
                Throw New ACCTivateException("Exception from web store: " & sResultFaultString)
            End If
        End Sub

        ''' <summary>
        ''' Requests orders by ID, at most 20 per envelope. For example, 45 numbers give batches of
        ''' 20, 20 and 5, saved as -partial-1 to -partial-3. Every response is saved, even one that
        ''' contains no orders. An empty list returns without posting.
        ''' </summary>
        Public Sub DownloadOrders(OrderNumbers As List(Of String), OutBasename As String) Implements IDownloadOrders.DownloadOrders
            Dim sRequest As String
            Dim sResult As String
            Dim dicHTTPRequestHeaders As New Generic.Dictionary(Of String, String)
            Dim itlOrderNumberRange As List(Of String)
            Dim intStart As Integer
            Dim intPage As Integer

            If OrderNumbers.Count = 0 Then
                Exit Sub
            End If
            dicHTTPRequestHeaders.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")
            intStart = 0
            intPage = 1
            While intStart < OrderNumbers.Count
                itlOrderNumberRange = OrderNumbers.GetRange(intStart, Math.Min(20, OrderNumbers.Count - intStart))
                sRequest = "" _
                            & "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" _
                            & "   <soapenv:Header>" _
                            & "      <web:APICredentials>" _
                            & "         <web:DeveloperKey>" & EscapeHTML(DeveloperKey, False) & "</web:DeveloperKey>" _
                            & "         <web:Password>" & EscapeHTML(DeveloperPassword, False) & "</web:Password>" _
                            & "      </web:APICredentials>" _
                            & "   </soapenv:Header>" _
                            & "   <soapenv:Body>" _
                            & "      <web:GetOrderList>" _
                            & "         <web:accountID>" & EscapeHTML(Template.Password, False) & "</web:accountID>" _
                            & "         <web:orderCriteria>" _
                            & "            <ord:DetailLevel>Complete</ord:DetailLevel>" _
                            & "            <ord:OrderIDList>" _
                            & "              <ord:int>" & Join(itlOrderNumberRange.ToArray.Map(Function(a) EscapeHTML(a, False)), "</ord:int><ord:int>") & "</ord:int>" _
                            & "            </ord:OrderIDList>" _
                            & "         </web:orderCriteria>" _
                            & "      </web:GetOrderList>" _
                            & "   </soapenv:Body>" _
                            & "</soapenv:Envelope>"
                sResult = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Template.Url), "OrderService.asmx").ToString, sRequest, TempDirectory, OutBasename & "-partial-" & intPage, Template.WriteLog, "text/xml;charset=UTF-8", dicHTTPRequestHeaders, "", "", False, 0)
                CheckForFaults(sResult)
                Using srwWriter As New StreamWriter(TempDirectory & "\" & OutBasename & "-partial-" & intPage & ".xml")
                    srwWriter.Write(sResult)
                End Using
                intStart += itlOrderNumberRange.Count
                intPage += 1
            End While
        End Sub

        ''' <summary>
        ''' Sends absolute quantities in batches of 100 rows, tagged with the default distribution
        ''' center when there is one. With SubtractQtyPendingPayment on, one quantity-info call per
        ''' SKU fetches PendingPayment, which is subtracted. For example, Quantity 12.7 with 3
        ''' pending sends 9.
        ''' </summary>
        Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            Dim objInventoryServiceSoapClient As InventoryServiceSoapClient

            If Template.Password = "" Then
                Exit Sub
            End If
            ' This option is read through m_State.Template, while every other template value in
            ' the method comes from Template.
            Dim bln As Boolean = CBoolean(m_State.Template.GetOption("Inventory", "SubtractQtyPendingPayment"), False, False)
            Dim serializerQuantityAndPriceList As New Xml.Serialization.XmlSerializer(GetType(List(Of InventoryItemQuantityAndPrice)))
            Dim serializerResults As New Xml.Serialization.XmlSerializer(GetType(APIResultOfArrayOfUpdateInventoryItemResponse))
            Dim objCredentials As New ChannelAdvisorInventory.APICredentials
            objCredentials.DeveloperKey = DeveloperKey
            objCredentials.Password = DeveloperPassword
            objInventoryServiceSoapClient = NewInventoryServiceSoapClient()
            Try

            Dim strDistributionCenterCode As String = ""
            Dim objGetDistributionCenterListRequest As New GetDistributionCenterListRequest(objCredentials, Template.Password)
            Dim objGetDistributionCenterListResponse As GetDistributionCenterListResponse = objInventoryServiceSoapClient.GetDistributionCenterList(objGetDistributionCenterListRequest)

            For Each dcr As DistributionCenterResponse In objGetDistributionCenterListResponse.GetDistributionCenterListResult.ResultData
                ' If more than one center is marked as default, the last one listed wins.
                If dcr.IsDefault Then strDistributionCenterCode = dcr.DistributionCenterCode
            Next

            ' intIndex moves only in the item-building loop, so the pending-payment loop reads
            ' ahead with intIndex + intPendingIndex and both loops cover the same rows.
            Dim intIndex As Integer = 0
            Dim intBatchNumber As Integer = 0
            While intIndex < ProductAvailability.Rows.Count
                Dim intCount As Integer = Math.Min(ProductAvailability.Rows.Count - intIndex, 100)
                Dim itlPendingPayment As New Generic.List(Of Integer)
                If bln Then
                    For intPendingIndex As Integer = 0 To intCount - 1
                        Dim row As DataRow = ProductAvailability.Rows(intIndex + intPendingIndex)
                        Dim obj As APIResultOfQuantityInfoResponse = objInventoryServiceSoapClient.GetInventoryItemQuantityInfo(objCredentials, Template.Password, CStr2(row("SKU")))

                        ' A missing result or missing ResultData adds 0, leaving that row's
                        ' quantity unchanged.
                        If obj Is Nothing OrElse obj.ResultData Is Nothing Then
                            itlPendingPayment.Add(0)
                        Else
                            itlPendingPayment.Add(0 - obj.ResultData.PendingPayment)
                        End If
                    Next
                End If
                Dim QuantityAndPriceList As New List(Of InventoryItemQuantityAndPrice)
                For intItemIndex As Integer = 0 To intCount - 1
                    Dim objQuantityAndPrice As New InventoryItemQuantityAndPrice
                    Dim row As DataRow = ProductAvailability.Rows(intIndex)

                    objQuantityAndPrice.Sku = row("SKU")
                    ' The fractional part is dropped before the pending amount is added. When the
                    ' option is off, the list is empty and the check adds 0.
                    objQuantityAndPrice.Quantity = CInt2(Math.Floor(row("Quantity")) + If(intItemIndex < itlPendingPayment.Count, itlPendingPayment(intItemIndex), 0))
                    objQuantityAndPrice.UpdateType = "Absolute"
                    If strDistributionCenterCode <> "" Then objQuantityAndPrice.DistributionCenterCode = strDistributionCenterCode
                    QuantityAndPriceList.Add(objQuantityAndPrice)
                    intIndex += 1
                Next
                ' The update is sent before the log files are written, so a batch whose call
                ' throws leaves no files behind.
                Dim objResults As APIResultOfArrayOfUpdateInventoryItemResponse = objInventoryServiceSoapClient.UpdateInventoryItemQuantityAndPriceList(objCredentials, Template.Password, QuantityAndPriceList.ToArray())
                ' Batch numbers restart at 1 on each call, overwriting the export-inventory files
                ' from the previous run.
                intBatchNumber += 1

                Using srwWriter As New StreamWriter(TempDirectory & "\export-inventory-" & intBatchNumber & "-request.xml")
                    serializerQuantityAndPriceList.Serialize(srwWriter, QuantityAndPriceList)
                End Using
                Using srwWriter As New StreamWriter(TempDirectory & "\export-inventory-" & intBatchNumber & "-response.xml")
                    serializerResults.Serialize(srwWriter, objResults)
                End Using
            End While
            Finally
                CloseClient(objInventoryServiceSoapClient)
            End Try
        End Sub

        ''' <summary>
        ''' Sends shipments in batches of 50 packages. A package with no item rows is reported as a
        ''' Full shipment; one with item rows becomes a Partial shipment listing each item's
        ''' ProductID and quantity. Each batch's request and response are saved as numbered
        ''' export-shipments files.
        ''' </summary>
        Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            Dim objShippingServiceSoapClient As ShippingServiceSoapClient
            Dim objResults As APIResultOfArrayOfShipmentResponse

            If Template.Password = "" Then
                Exit Sub
            End If
            Dim serializerOrderShipmentList As New Xml.Serialization.XmlSerializer(GetType(List(Of OrderShipment)))
            Dim serializerResults As New Xml.Serialization.XmlSerializer(GetType(APIResultOfArrayOfShipmentResponse))
            Dim objCredentials As New ChannelAdvisorShipping.APICredentials
            objShippingServiceSoapClient = NewShippingServiceSoapClient()
            Try
            ' The view is sorted on GUIDShipmentPack because FindRows matches against the sort
            ' column; changing the sort breaks the item lookup.
            Dim objView As New DataView(TrackingNumbers.Items, "", "GUIDShipmentPack", DataViewRowState.CurrentRows)
            Dim intIndex As Integer = 0
            Dim intBatchNumber As Integer = 0
            While intIndex < TrackingNumbers.Packages.Rows.Count
                Dim OrderShipmentList As New List(Of OrderShipment)
                Dim intCount As Integer = Math.Min(TrackingNumbers.Packages.Rows.Count - intIndex, 50)
                For intItemIndex As Integer = 0 To intCount - 1
                    Dim rowPack As DataRow = TrackingNumbers.Packages.Rows(intIndex)
                    Dim rowView() As DataRowView = objView.FindRows(rowPack("GUIDShipmentPack"))
                    Dim objOrderShipment As New OrderShipment

                    objOrderShipment.OrderID = CInt2(rowPack("WebOrderNumber"))
                    ' FindRows returns an empty array when a package has no items, and UBound of
                    ' that array is -1.
                    If rowView Is Nothing OrElse UBound(rowView) < 0 Then
                        objOrderShipment.ShipmentType = "Full"
                        objOrderShipment.FullShipment = New FullShipmentContents
                        objOrderShipment.FullShipment.CarrierCode = CStr(rowPack("Carrier"))
                        objOrderShipment.FullShipment.ClassCode = CStr(rowPack("CarrierService"))
                        ' ToUniversalTime treats a date of unspecified kind as local time before
                        ' converting.
                        objOrderShipment.FullShipment.DateShippedGMT = CDate(rowPack("ShipmentDate")).ToUniversalTime
                        objOrderShipment.FullShipment.TrackingNumber = CStr(rowPack("TrackingNumber"))
                    Else
                        objOrderShipment.ShipmentType = "Partial"
                        objOrderShipment.PartialShipment = New PartialShipmentContents
                        objOrderShipment.PartialShipment.CarrierCode = CStr(rowPack("Carrier"))
                        objOrderShipment.PartialShipment.ClassCode = CStr(rowPack("CarrierService"))
                        objOrderShipment.PartialShipment.DateShippedGMT = CDate(rowPack("ShipmentDate")).ToUniversalTime
                        objOrderShipment.PartialShipment.TrackingNumber = CStr(rowPack("TrackingNumber"))
                        ' The array gets one slot per item row; three rows give UBound 2 and three
                        ' slots. The slots start as Nothing, so the loop creates each LineItem
                        ' before filling it.
                        ReDim Preserve objOrderShipment.PartialShipment.LineItemList(UBound(rowView))
                        For intItemSubIndex As Integer = 0 To UBound(rowView)
                            objOrderShipment.PartialShipment.LineItemList(intItemSubIndex) = New ChannelAdvisorShipping.LineItem
                            objOrderShipment.PartialShipment.LineItemList(intItemSubIndex).SKU = CStr(rowView(intItemSubIndex)("ProductID"))
                            objOrderShipment.PartialShipment.LineItemList(intItemSubIndex).Quantity = CInt(rowView(intItemSubIndex)("Quantity"))
                        Next
                    End If
                    OrderShipmentList.Add(objOrderShipment)
                    intIndex += 1
                Next
                ' The credentials are filled before the first call and reassigned with the same
                ' values on each later batch.
                objCredentials.DeveloperKey = DeveloperKey
                objCredentials.Password = DeveloperPassword
                ' The request and response files are written only after this call returns, so a
                ' failing batch leaves no files.
                objResults = objShippingServiceSoapClient.SubmitOrderShipmentList(objCredentials, Template.Password, OrderShipmentList.ToArray())
                intBatchNumber += 1

                Using srwWriter As New StreamWriter(TempDirectory & "\export-shipments-" & intBatchNumber & "-request.xml")
                    serializerOrderShipmentList.Serialize(srwWriter, OrderShipmentList)
                End Using
                Using srwWriter As New StreamWriter(TempDirectory & "\export-shipments-" & intBatchNumber & "-response.xml")
                    serializerResults.Serialize(srwWriter, objResults)
                End Using
            End While
            Finally
                CloseClient(objShippingServiceSoapClient)
            End Try
        End Sub

        ''' <summary>
        ''' There is nothing to cancel or close, because each upload method closes its own client in
        ''' a Finally block.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Close()
        End Sub

        Public Overrides ReadOnly Property WebStoreType As String
            Get
                ' This fixed name identifies the store type to the inherited connector interface.
                Return "ChannelAdvisor"
            End Get
        End Property

    End Class

End Namespace
