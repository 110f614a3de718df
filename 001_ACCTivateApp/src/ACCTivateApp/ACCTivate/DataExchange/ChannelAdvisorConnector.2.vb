' Links the application to a ChannelAdvisor store through its SOAP web services. Orders are
' fetched by posting hand-built GetOrderList envelopes through the XmlRpc helper and saving each
' response as an XML file in the temp directory. Inventory quantities and shipments are pushed in
' fixed-size batches through generated WCF clients, and each batch's request and response are
' serialized beside those files. Every call carries the developer key and password as SOAP
' credentials and the template's Password as the account ID. When that ID is empty, IsAuthorized
' sends an access request instead, and the upload methods return without doing anything.
#Region " Imports "

Imports ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
Imports ACCTivateApp.ACCTivate.ChannelAdvisorOrder
Imports ACCTivateApp.ACCTivate.ChannelAdvisorInventory
Imports ACCTivateApp.ACCTivate.ChannelAdvisorShipping

Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Net
Imports ACCTivateApp.ACCTivateAppInterfaces

#End Region 'Imports

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Class ChannelAdvisorConnector : Implements IAuthorization, IShoppingCartConnector, IDownloadOrder, IDownloadOrders, IDownloadOrdersByDateRange, IUploadInventory, IUploadShipments

#Region " Variables "

		''' <summary>
		''' Session, Template, TempDirectory and Log are copied from the ConnectorState once, in the
		''' constructor; Template supplies the store URL, account ID, options and log flag for every
		''' call.
		''' </summary>
		Private Session As ACCTivate.Session
		Private Template As ShoppingCartTemplate

		Private TempDirectory As String
		Private Log As ACCTivate.DataExchange.Log

		''' <summary>
		''' One binding is built per connector and shared by every SOAP client the factory functions
		''' create; m_XmlRpc is used only for the raw HTTP posts in the order downloads.
		''' </summary>
		Private m_Binding As BasicHttpBinding
		Private m_XmlRpc As XmlRpc

#End Region 'Variables

#Region " Class Life Cycle "

		Public Sub New(State As ACCTivate.DataExchange.ConnectorState)
			Me.Session = State.Session
			Me.Template = State.Template
			Me.TempDirectory = State.TempDirectory
			Me.Log = State.Log

			m_Binding = NewWebserviceBinding()
			m_XmlRpc = New XmlRpc()
		End Sub

#End Region 'Class Life Cycle

#Region " Properties "

		''' <summary>
		''' Transport mode means the endpoints are reached over HTTPS. 100 * 1024 * 1024 is
		''' 104,857,600 bytes, which caps the size of a response the clients will accept.
		''' </summary>
		Private Function NewWebserviceBinding() As BasicHttpBinding
			Dim binding As New BasicHttpBinding()
			binding.Security.Mode = BasicHttpSecurityMode.Transport
			binding.MaxReceivedMessageSize = 100 * 1024 * 1024
			Return binding
		End Function

		''' <summary>
		''' The same constant goes both into the hand-built SOAP headers and into the generated
		''' clients' APICredentials, so both paths authenticate alike.
		''' </summary>
		Private ReadOnly Property DeveloperKey As String
			Get
				Return "YOUR_DEVELOPER_KEY"
			End Get
		End Property

		Private ReadOnly Property DeveloperPassword As String
			Get
				Return "YOUR_DEVELOPER_PASSWORD"
			End Get
		End Property

		Private Function NewAdminServiceSoapClient() As AdminServiceSoapClient
			Return New ACCTivateApp.ACCTivate.ChannelAdvisorAdmin.AdminServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "AdminService.asmx")))
		End Function

		Private Function NewOrderServiceSoapClient() As OrderServiceSoapClient
			Return New ACCTivateApp.ACCTivate.ChannelAdvisorOrder.OrderServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "OrderService.asmx")))
		End Function

		Private Function NewInventoryServiceSoapClient() As InventoryServiceSoapClient
			Return New ACCTivateApp.ACCTivate.ChannelAdvisorInventory.InventoryServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "InventoryService.asmx")))
		End Function

		Private Function NewShippingServiceSoapClient() As ShippingServiceSoapClient
			Return New ACCTivateApp.ACCTivate.ChannelAdvisorShipping.ShippingServiceSoapClient(m_Binding, New EndpointAddress(New Uri(New Uri(Template.Url), "ShippingService.asmx")))
		End Function

		''' <summary>
		''' Calling Close on a faulted channel throws, so a faulted client is aborted instead. A
		''' Close that fails with a communication or timeout error is also aborted so the channel is
		''' released. Any other exception propagates.
		''' </summary>
		Private Sub CloseClient(Client As ICommunicationObject)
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

#End Region 'Properties

#Region " Authorization "

		''' <summary>
		''' Sends the access request with Template.Username converted to an integer, passing 0 as
		''' the fallback argument. The note telling the user to enable access is logged only after
		''' the call returns. If the call throws, the client is still closed and the exception
		''' propagates without the note.
		''' </summary>
		Private Sub RequestAccess()
			Dim credentials As New ChannelAdvisorAdmin.APICredentials()
			Dim authClient As AdminServiceSoapClient = NewAdminServiceSoapClient()
			credentials.DeveloperKey = Me.DeveloperKey
			credentials.Password = Me.DeveloperPassword
			Try
				authClient.RequestAccess(credentials, CInt2(Template.Username, 0))
			Finally
				CloseClient(authClient)
			End Try
			Log.LogNote("Sent application access request to ChannelAdvisor.  Check Account Authorizations on Manage Developers admin page, enable access, and enter Access ID into template source screen in Acctivate.  Then run sync again.", ACCTivate.DataExchange.Log.EntryType.InformationNote)
		End Sub

		''' <summary>
		''' An empty Template.Password means no account ID has been entered yet. Every call made
		''' while it is empty sends another access request and reports not authorized.
		''' </summary>
		Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
			If Template.Password = "" Then
				Me.RequestAccess()
				Return False
			End If
			Return True
		End Function

#End Region 'Authorization

#Region " Order Downloading "

		Public ReadOnly Property SyncByOption As String
			Get
				' The value is trimmed before it is compared, so " 1 " still selects creation-time
				' filtering.
				Return Trim(Template.GetOption("Order", "SyncBy"))
			End Get
		End Property

		Public ReadOnly Property FilterBeginField As String
			Get
				' Only "1" selects the order-creation filter fields. Any other value, including an
				' empty option, selects the status-update fields.
				If Me.SyncByOption = "1" Then
					Return "OrderCreationFilterBeginTimeGMT"
				Else
					Return "StatusUpdateFilterBeginTimeGMT"
				End If
			End Get
		End Property

		Public ReadOnly Property FilterEndField As String
			Get
				If Me.SyncByOption = "1" Then
					Return "OrderCreationFilterEndTimeGMT"
				Else
					Return "StatusUpdateFilterEndTimeGMT"
				End If
			End Get
		End Property

		''' <summary>
		''' Requests a single order at Complete detail. Every inserted value passes through
		''' EscapeHTML so that characters such as &amp; or &lt; cannot break the XML. CheckForFaults
		''' runs before the file is written, so a SOAP fault throws and leaves no
		''' TempDirectory\OutBasename.xml behind.
		''' </summary>
		Public Sub DownloadOrder(OrderNumber As String, OutBasename As String) Implements IDownloadOrder.DownloadOrder
			Dim headers As New Dictionary(Of String, String)()
			Dim requestText As String = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" & _
				"   <soapenv:Header>" & _
				"      <web:APICredentials>" & _
				"         <web:DeveloperKey>" & EscapeHTML(Me.DeveloperKey, False) & "</web:DeveloperKey>" & _
				"         <web:Password>" & EscapeHTML(Me.DeveloperPassword, False) & "</web:Password>" & _
				"      </web:APICredentials>" & _
				"   </soapenv:Header>" & _
				"   <soapenv:Body>" & _
				"      <web:GetOrderList>" & _
				"         <web:accountID>" & EscapeHTML(Me.Template.Password, False) & "</web:accountID>" & _
				"         <web:orderCriteria>" & _
				"            <ord:DetailLevel>Complete</ord:DetailLevel>" & _
				"            <ord:OrderIDList>" & _
				"               <ord:int>" & EscapeHTML(OrderNumber, False) & "</ord:int>" & _
				"            </ord:OrderIDList>" & _
				"         </web:orderCriteria>" & _
				"      </web:GetOrderList>" & _
				"   </soapenv:Body>" & _
				"</soapenv:Envelope>"

			' The SOAPAction header names the operation for the .asmx endpoint and matches the
			' GetOrderList body.
			headers.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")

			Dim responseString As String = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Me.Template.Url), "OrderService.asmx").ToString(), requestText, Me.TempDirectory, OutBasename, Me.Template.WriteLog, "text/xml;charset=UTF-8", headers, "", "", False)
			CheckForFaults(responseString)

			' StreamWriter with only a path overwrites any file of the same name left by an
			' earlier run.
			Using responseWriter As New IO.StreamWriter(Me.TempDirectory & "\" & OutBasename & ".xml")
				responseWriter.Write(responseString)
			End Using
		End Sub

		''' <summary>
		''' Pages through GetOrderList results. The date bounds are optional: a missing bound simply
		''' omits its filter element, and a present one is converted to UTC and formatted as "s"
		''' (yyyy-MM-ddTHH:mm:ss). If pages 1 and 2 hold orders and page 3 is empty, three requests
		''' are posted but only -partial-1.xml and -partial-2.xml are written.
		''' </summary>
		Public Sub DownloadOrders(StartOrderDate As Date?, EndOrderDate As Date?, OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
			Dim headers As New Dictionary(Of String, String)()
			headers.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")
			' The loop ends only when a page holds no orders or when a post or fault check throws.
			For pageNumber As Integer = 1 To Integer.MaxValue
				Dim requestText As String = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" & _
					"   <soapenv:Header>" & _
					"      <web:APICredentials>" & _
					"         <web:DeveloperKey>" & EscapeHTML(Me.DeveloperKey, False) & "</web:DeveloperKey>" & _
					"         <web:Password>" & EscapeHTML(Me.DeveloperPassword, False) & "</web:Password>" & _
					"      </web:APICredentials>" & _
					"   </soapenv:Header>" & _
					"   <soapenv:Body>" & _
					"      <web:GetOrderList>" & _
					"         <web:accountID>" & EscapeHTML(Me.Template.Password, False) & "</web:accountID>" & _
					"         <web:orderCriteria>" & If(StartOrderDate.HasValue, "            <ord:" & Me.FilterBeginField & ">" & StartOrderDate.Value.ToUniversalTime().ToString("s") & "</ord:" & Me.FilterBeginField & ">", "") & _
					If(EndOrderDate.HasValue, "            <ord:" & Me.FilterEndField & ">" & EndOrderDate.Value.ToUniversalTime().ToString("s") & "</ord:" & Me.FilterEndField & ">", "") & _
					"            <ord:DetailLevel>Complete</ord:DetailLevel>" & _
					"            <ord:PageNumberFilter>" & pageNumber & "</ord:PageNumberFilter>" & _
					"         </web:orderCriteria>" & _
					"      </web:GetOrderList>" & _
					"   </soapenv:Body>" & _
					"</soapenv:Envelope>"
				Dim responseString As String = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Me.Template.Url), "OrderService.asmx").ToString(), requestText, Me.TempDirectory, OutBasename & "-partial-" & pageNumber, Me.Template.WriteLog, "text/xml;charset=UTF-8", headers, "", "", False)
				CheckForFaults(responseString)

				' The empty page that ends the loop is not saved, so the number of files equals
				' the number of non-empty pages.
				If GetOrderCount(responseString) = 0 Then
					Exit For
				End If

				Using responseWriter As New StreamWriter(Me.TempDirectory & "\" & OutBasename & "-partial-" & pageNumber & ".xml")
					responseWriter.Write(responseString)
				End Using
			Next
		End Sub

		''' <summary>
		''' Counts OrderResponseItem elements whose q1:OrderID child has a non-empty value; items
		''' without an ID are not counted. The prefixes registered here only need to match the ones
		''' in the XPath, not the prefixes the response itself uses.
		''' </summary>
		Public Function GetOrderCount(XmlValue As String) As Integer
			Dim orderDoc As XPathDocument = XmlRpc.NewXPathDocument(XmlValue)
			Dim orderNav As XPathNavigator = orderDoc.CreateNavigator()
			Dim orderNameSpaceMgr As New XmlNamespaceManager(orderNav.NameTable)
			orderNameSpaceMgr.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
			orderNameSpaceMgr.AddNamespace("ns1", "http://api.channeladvisor.com/webservices/")
			orderNameSpaceMgr.AddNamespace("q1", "http://api.channeladvisor.com/datacontracts/orders")

			Dim orders As XPathNodeIterator = orderNav.Select("/soap:Envelope/soap:Body/ns1:GetOrderListResponse/ns1:GetOrderListResult/ns1:ResultData/ns1:OrderResponseItem", orderNameSpaceMgr)
			Dim orderCount As Integer
			While orders.MoveNext()
				Dim orderID As String = GetXPathValue(orders.Current(), "q1:OrderID", orderNameSpaceMgr)
				If orderID <> "" Then
					orderCount = orderCount + 1
				End If
			End While
			Return orderCount
		End Function

		''' <summary>
		''' faultstring is selected without a prefix because SOAP 1.1 leaves that child unqualified.
		''' An empty or missing fault string passes silently; any other value becomes an
		''' ACCTivateException.
		''' </summary>
		Public Sub CheckForFaults(ResultXml As String)
			Dim orderDoc As XPathDocument = XmlRpc.NewXPathDocument(ResultXml)
			Dim orderNav As XPathNavigator = orderDoc.CreateNavigator()
			Dim orderNameSpaceMgr As New XmlNamespaceManager(orderNav.NameTable)
			orderNameSpaceMgr.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")

			Dim exceptionMessage As String = GetXPathValue(orderNav, "soap:Envelope/soap:Body/soap:Fault/faultstring", orderNameSpaceMgr)
			If exceptionMessage <> "" Then
				Throw New ACCTivateException("Exception from web store: " & exceptionMessage)
			End If
		End Sub

		''' <summary>
		''' Sends the order IDs in batches of at most 20. For example, 45 numbers become batches of
		''' 20, 20 and 5, saved as -partial-1 to -partial-3. Unlike the date-range download, every
		''' response is written, even one that contains no orders. An empty list posts nothing.
		''' </summary>
		Public Sub DownloadOrders(OrderNumbers As List(Of String), OutBasename As String) Implements IDownloadOrders.DownloadOrders
			If OrderNumbers.Count = 0 Then
				Exit Sub
			End If

			Dim headers As New Dictionary(Of String, String)()
			headers.Add("SOAPAction", "http://api.channeladvisor.com/webservices/GetOrderList")

			Dim orderIndex As Integer = 0
			Dim pageNumber As Integer = 1
			While orderIndex < OrderNumbers.Count
				' Joining the escaped IDs with "</ord:int><ord:int>" between the outer tags yields
				' one ord:int element per ID.
				Dim batchOrderNumbers As List(Of String) = OrderNumbers.GetRange(orderIndex, Math.Min(20, OrderNumbers.Count - orderIndex))
				Dim requestText As String = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://api.channeladvisor.com/webservices/"" xmlns:ord=""http://api.channeladvisor.com/datacontracts/orders"">" & _
					"   <soapenv:Header>" & _
					"      <web:APICredentials>" & _
					"         <web:DeveloperKey>" & EscapeHTML(Me.DeveloperKey, False) & "</web:DeveloperKey>" & _
					"         <web:Password>" & EscapeHTML(Me.DeveloperPassword, False) & "</web:Password>" & _
					"      </web:APICredentials>" & _
					"   </soapenv:Header>" & _
					"   <soapenv:Body>" & _
					"      <web:GetOrderList>" & _
					"         <web:accountID>" & EscapeHTML(Me.Template.Password, False) & "</web:accountID>" & _
					"         <web:orderCriteria>" & _
					"            <ord:DetailLevel>Complete</ord:DetailLevel>" & _
					"            <ord:OrderIDList>" & _
					"              <ord:int>" & Join(batchOrderNumbers.ToArray().Map(Function(a) EscapeHTML(a, False)), "</ord:int><ord:int>") & "</ord:int>" & _
					"            </ord:OrderIDList>" & _
					"         </web:orderCriteria>" & _
					"      </web:GetOrderList>" & _
					"   </soapenv:Body>" & _
					"</soapenv:Envelope>"
				Dim responseString As String = m_XmlRpc.PostRequestReturnString(New Uri(New Uri(Me.Template.Url), "OrderService.asmx").ToString(), requestText, Me.TempDirectory, OutBasename & "-partial-" & pageNumber, Me.Template.WriteLog, "text/xml;charset=UTF-8", headers, "", "", False)
				CheckForFaults(responseString)

				Using responseWriter As New IO.StreamWriter(Me.TempDirectory & "\" & OutBasename & "-partial-" & pageNumber & ".xml")
					responseWriter.Write(responseString)
				End Using

				orderIndex += batchOrderNumbers.Count
				pageNumber += 1
			End While
		End Sub

#End Region 'Order Downloading

#Region " Inventory Uploading "

		''' <summary>
		''' Reads the default distribution center, then sends absolute quantities in batches of 100
		''' rows. When SubtractQtyPendingPayment is set, each SKU also costs one quantity-info call,
		''' and its PendingPayment is subtracted. For example, Quantity 12.7 with 3 pending payment
		''' sends floor(12.7) - 3 = 9.
		''' </summary>
		Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
			If Me.Template.Password = "" Then Exit Sub

			Dim subtractQtyPending As Boolean = CBoolean(Me.Template.GetOption("Inventory", "SubtractQtyPendingPayment"), False)

			Dim inventoryRequestSerializer As New XmlSerializer(GetType(List(Of InventoryItemQuantityAndPrice)))
			Dim inventoryResponseSerializer As New XmlSerializer(GetType(APIResultOfArrayOfUpdateInventoryItemResponse))

			Dim credentials As New ChannelAdvisorInventory.APICredentials()
			credentials.DeveloperKey = Me.DeveloperKey
			credentials.Password = Me.DeveloperPassword

			Dim authClient As InventoryServiceSoapClient = NewInventoryServiceSoapClient()
			Try

			' An empty code leaves DistributionCenterCode unset on every item sent.
			Dim distributionCenterCode As String = ""

			Dim centerRequest As New GetDistributionCenterListRequest(credentials, Me.Template.Password)
			Dim centerResponse As GetDistributionCenterListResponse = authClient.GetDistributionCenterList(centerRequest)

			' If several centers are flagged as default, the last one listed wins.
			For Each distributionCenter As DistributionCenterResponse In centerResponse.GetDistributionCenterListResult.ResultData
				If distributionCenter.IsDefault Then
					distributionCenterCode = distributionCenter.DistributionCenterCode
				End If
			Next

			' rowIndex is the shared row cursor. It advances only while the upload list is built,
			' which is why the pending-payment loop reads ahead with rowIndex + templateIndex.
			Dim rowIndex As Integer = 0
			Dim requestIndex As Integer = 0
			While rowIndex < ProductAvailability.Rows.Count
				Dim nextBatchSize As Integer = Math.Min(ProductAvailability.Rows.Count - rowIndex, 100)
				Dim pendingPayment As New List(Of Integer)

				If subtractQtyPending Then
					For templateIndex = 0 To nextBatchSize - 1
						Dim product As DataRow = ProductAvailability.Rows(rowIndex + templateIndex)
						Dim quantityInfo As APIResultOfQuantityInfoResponse = authClient.GetInventoryItemQuantityInfo(credentials, Template.Password, CStr2(product("SKU")))
						' A missing result or missing ResultData contributes 0, so the row's
						' quantity is sent unchanged.
						pendingPayment.Add(If(quantityInfo Is Nothing OrElse quantityInfo.ResultData Is Nothing, 0, -quantityInfo.ResultData.PendingPayment))
					Next
				End If

				Dim uploadList As New List(Of InventoryItemQuantityAndPrice)

				For productIndex = 0 To nextBatchSize - 1
					Dim product As DataRow = ProductAvailability.Rows(rowIndex)
					Dim codeQuantity As New InventoryItemQuantityAndPrice()
					codeQuantity.Sku = CStr(product("SKU"))
					' When the option is off, pendingPayment is empty and the index check adds 0.
					codeQuantity.Quantity = CInt2(Math.Floor(product("Quantity")) + (If(productIndex >= pendingPayment.Count, 0, pendingPayment(productIndex))))
					codeQuantity.UpdateType = "Absolute"

					If distributionCenterCode <> "" Then
						codeQuantity.DistributionCenterCode = distributionCenterCode
					End If

					uploadList.Add(codeQuantity)

					rowIndex += 1
				Next

				' The update is sent before the log files are written, so a batch whose call
				' throws leaves no request or response file.
				Dim result As APIResultOfArrayOfUpdateInventoryItemResponse = authClient.UpdateInventoryItemQuantityAndPriceList(credentials, Me.Template.Password, uploadList.ToArray())

				' Batch numbers restart at 1 on every call, so these files overwrite those from
				' the previous upload.
				requestIndex += 1
				Using requestWriter As New StreamWriter(TempDirectory & "\export-inventory-" & requestIndex & "-request.xml")
					inventoryRequestSerializer.Serialize(requestWriter, uploadList)
				End Using

				Using responseWriter = New StreamWriter(TempDirectory & "\export-inventory-" & requestIndex & "-response.xml")
					inventoryResponseSerializer.Serialize(responseWriter, result)
				End Using
			End While
			Finally
				CloseClient(authClient)
			End Try
		End Sub

#End Region 'Inventory Uploading

#Region " Shipment Uploading "

		''' <summary>
		''' Groups package rows into batches of 50 shipments. A package with no matching item rows
		''' is sent as a Full shipment. A package with item rows is sent as a Partial shipment
		''' listing each item's ProductID as the SKU, with its quantity.
		''' </summary>
		Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
			If Me.Template.Password = "" Then Exit Sub

			Dim shipmentRequestSerializer As New XmlSerializer(GetType(List(Of OrderShipment)))
			Dim shipmentResponseSerializer As New XmlSerializer(GetType(APIResultOfArrayOfShipmentResponse))

			Dim credentials As New ChannelAdvisorShipping.APICredentials()

			Dim shippingClient As ShippingServiceSoapClient = NewShippingServiceSoapClient()
			Try

			' The view is sorted on GUIDShipmentPack because FindRows searches the sort column.
			' That column must stay the view's sort key for the lookup below to work.
			Dim packagesByPackID As New DataView(TrackingNumbers.Items, "", "GUIDShipmentPack", DataViewRowState.CurrentRows)

			Dim packageIndex As Integer = 0
			Dim requestIndex As Integer = 0
			While packageIndex < TrackingNumbers.Packages.Rows.Count
				Dim shipmentList As New List(Of OrderShipment)
				Dim batchSize As Integer = Math.Min(TrackingNumbers.Packages.Rows.Count - packageIndex, 50)
				For batchIndex = 0 To batchSize - 1
					Dim package As DataRow = TrackingNumbers.Packages.Rows(packageIndex)
					Dim packageItems() As DataRowView = packagesByPackID.FindRows(package("GUIDShipmentPack"))

					Dim shipment As New OrderShipment()
					shipment.OrderID = CInt2(package("WebOrderNumber"))
					' FindRows returns an empty array when no rows match, and UBound of an empty
					' array is -1.
					If packageItems Is Nothing OrElse UBound(packageItems) < 0 Then
						shipment.ShipmentType = "Full"
						shipment.FullShipment = New FullShipmentContents()
						shipment.FullShipment.CarrierCode = CStr(package("Carrier")) '("Carrier") Acctivate = FX ShipCompany
						shipment.FullShipment.ClassCode = CStr(package("CarrierService")) '("ShipMethod") Acctivate = Service
						' ToUniversalTime treats an unspecified DateTime kind as local time before
						' converting.
						shipment.FullShipment.DateShippedGMT = CDate(package("ShipmentDate")).ToUniversalTime
						shipment.FullShipment.TrackingNumber = CStr(package("TrackingNumber"))
					Else
						shipment.ShipmentType = "Partial"
						shipment.PartialShipment = New PartialShipmentContents()
						shipment.PartialShipment.CarrierCode = CStr(package("Carrier")) '("Carrier") Acctivate = FX ShipCompany
						shipment.PartialShipment.ClassCode = CStr(package("CarrierService")) '("ShipMethod") Acctivate = Service
						shipment.PartialShipment.DateShippedGMT = CDate(package("ShipmentDate")).ToUniversalTime
						shipment.PartialShipment.TrackingNumber = CStr(package("TrackingNumber"))

						' LineItemList is sized to the item count; three item rows give UBound 2
						' and three slots. Its new slots start as Nothing, so FillNew must run
						' before the SKU and quantity are assigned.
						With shipment.PartialShipment
							ReDim Preserve .LineItemList( _
							  UBound(packageItems))
							FillNew(.LineItemList)
						End With

						For itemIndex = 0 To UBound(packageItems)
							shipment.PartialShipment.LineItemList( _
							  itemIndex).SKU = CStr(packageItems(itemIndex)("ProductID"))
							shipment.PartialShipment.LineItemList( _
							  itemIndex).Quantity = CInt(packageItems(itemIndex)("Quantity"))
						Next
					End If

					shipmentList.Add(shipment)

					packageIndex += 1
				Next

				' The same credential values are assigned before every batch call.
				credentials.DeveloperKey = Me.DeveloperKey
				credentials.Password = Me.DeveloperPassword

				Dim result As APIResultOfArrayOfShipmentResponse = shippingClient.SubmitOrderShipmentList(credentials, Me.Template.Password, shipmentList.ToArray())

				requestIndex += 1
				Using requestWriter As New StreamWriter(TempDirectory & "\export-shipments-" & requestIndex & "-request.xml")
					shipmentRequestSerializer.Serialize(requestWriter, shipmentList)
				End Using

				Using responseWriter As New StreamWriter(TempDirectory & "\export-shipments-" & requestIndex & "-response.xml")
					shipmentResponseSerializer.Serialize(responseWriter, result)
				End Using
			End While
			Finally
				CloseClient(shippingClient)
			End Try
		End Sub

		''' <summary>
		''' Replaces every element, including any already set, with a fresh instance; the New
		''' constraint guarantees a parameterless constructor.
		''' </summary>
		Private Sub FillNew(Of T As New)(Items() As T)
			For itemIndex As Integer = 0 To UBound(Items)
				Items(itemIndex) = New T()
			Next
		End Sub

#End Region 'Shipment Uploading

#Region " Shopping Cart Connector "

		''' <summary>
		''' Cancel and Close have nothing to release, because each method closes its own client in a
		''' Finally block.
		''' </summary>
		Public Sub Cancel() Implements IShoppingCartConnector.Cancel

		End Sub

		Public Sub Close() Implements IShoppingCartConnector.Close

		End Sub


		''' <summary>
		''' Nothing in this class raises Progress.
		''' </summary>
		Public Event Progress As IShoppingCartConnector.ProgressEventHandler Implements IShoppingCartConnector.Progress


		Public ReadOnly Property WebStoreType As String Implements IShoppingCartConnector.WebStoreType
			Get
				Return "ChannelAdvisor"
			End Get
		End Property

#End Region 'Shopping Cart Connector

#Region " IDisposable Support "

		Private disposedValue As Boolean
		''' <summary>
		''' No resources are held, so disposal only records that it ran.
		''' </summary>
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
				End If
			End If
			Me.disposedValue = True
		End Sub
		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region 'IDisposable Support

	End Class

End Namespace
