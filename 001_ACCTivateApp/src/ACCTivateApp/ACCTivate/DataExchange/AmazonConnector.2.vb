' Downloads Amazon MWS orders and their line items into temporary XML files, merges them into one
' orders file, and submits inventory and shipment feeds. DownloadOrders calls three methods in
' order: DownloadOrderHeaders fetches orders in batches and returns the IDs whose items are
' wanted, DownloadOrderItems writes one or more item pages per order, and MergeOrders joins both
' sets of files by name and order ID into OutBasename.xml. The download methods hold MonitorObject
' for their whole run and wait on it when throttled, so Cancel can set m_Cancel and pulse them
' awake. The "Old Approach" region builds signed query-string URLs by hand.
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ADODB
Imports MWSClientCsRuntime
Imports MarketplaceWebService
Imports MarketplaceWebService.Model
Imports MarketplaceWebServiceOrders
Imports MarketplaceWebServiceOrders.Model
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
Partial Public Class AmazonConnector
  Inherits ShoppingCartConnector
  Implements IDownloadOrdersByDateRange
  Implements IDownloadOrder
  Implements IDownloadOrders
  Implements IUploadInventory
  Implements IUploadShipments

  Private Session As ACCTivate.Session
  Private Template As ACCTivate.ShoppingCartTemplate
  Private TempDirectory As String
  ''' <summary>
  ''' Warning sink used by UploadShipments to report packages whose carrier is blank or not in the
  ''' accepted list.
  ''' </summary>
  Private Log As ACCTivate.DataExchange.Log
  ''' <summary>
  ''' Set by Cancel and checked after every service attempt, including throttled ones, so a cancel
  ''' ends a retry loop with ACCTivateCancelException.
  ''' </summary>
  Private m_Cancel As Boolean
  ''' <summary>
  ''' Lock and monitor shared by the two download methods and Cancel. Monitor.Wait on it releases
  ''' the lock during a throttle pause, which lets Cancel take it and call Pulse to end the wait
  ''' early.
  ''' </summary>
  Private MonitorObject As String = New String(" "c, 1)

  ''' <summary>
  ''' Copies session, template, temp folder and log from the shared connector state; every file this
  ''' class writes goes into TempDirectory.
  ''' </summary>
  Public Sub New(State As ACCTivate.DataExchange.ConnectorState)
    Me.Session = State.Session
    Me.Template = State.Template
    Me.TempDirectory = State.TempDirectory
    Me.Log = State.Log
  End Sub

  ''' <summary>
  ''' Read from the template's Order options, with False as the fallback, so pending orders get no
  ''' item download unless the option is turned on.
  ''' </summary>
  Private ReadOnly Property DownloadItemsForPendingOrders As Boolean
    Get
      Return ACCTivate.Common.CBoolean(Template.GetOption("Order", "DownloadItemsForPendingOrders"), False, False)
    End Get
  End Property

  ''' <summary>
  ''' XPath predicate appended to the AmazonOrderId step. It tests the sibling OrderStatus, so an ID
  ''' is kept only when its order is not Pending. When pending items are wanted it is empty and
  ''' every ID matches.
  ''' </summary>
  Private ReadOnly Property PendingFilter As String
    Get
      Return If(DownloadItemsForPendingOrders, "",
                                               "[not(../amazon:OrderStatus = 'Pending')]")
    End Get
  End Property

  ''' <summary>
  ''' Fetches headers for the given order IDs, writes each raw response to OutBasename_headers_N.xml
  ''' with N counting from 1, and returns the IDs whose items should be downloaded. Pending orders
  ''' are still written to the files, so MergeOrders still outputs them, but without OrderItems.
  ''' </summary>
  Private Function DownloadOrderHeaders(ByVal OrderNumbers As List(Of String), OutBasename As String) _
      As List(Of String)

    SyncLock MonitorObject
      Dim Config As New MarketplaceWebServiceOrdersConfig
      Config.ServiceURL = Template.Url

      Dim Service As New MarketplaceWebServiceOrdersClient(Template.Username, Template.Password, "JaltaLor!",
                                                           ACCTivate.Common.GetACCTivateVersion().ToString(), Config)
      Dim Request As GetOrderRequest
      Dim Response As GetOrderResponse = Nothing

      Dim FoundOrders As New List(Of String)()
      Dim ResponseText, MerchantID, SellerID As String
      Dim RetryRequest As Boolean

      Request = New GetOrderRequest()
      MerchantID = Template.GetOption("Source", "MerchantID")
      If MerchantID <> "" Then
        Request.SellerId = MerchantID
      End If

      ' When both options are set, SellerID wins because it is assigned after MerchantID.
      SellerID = Template.GetOption("Source", "SellerID")
      If SellerID <> "" Then
        Request.SellerId = SellerID
      End If

      Dim Counter As Integer = 1

      For OrderNumber As Integer = 0 To OrderNumbers.Count - 1
        Request.AmazonOrderId.Add(OrderNumbers(OrderNumber))
        ' Sends a request once 50 IDs have built up or the last ID is reached. For 120 IDs that
        ' gives requests of 50, 50 and 20, written to _headers_1 to _headers_3.
        If Request.AmazonOrderId.Count = 50 OrElse OrderNumber = OrderNumbers.Count - 1 Then
          ' Repeats the same request while the service reports throttling; any other service error
          ' is rethrown and ends the download.
          Do
            RetryRequest = False
            Try
              Response = Service.GetOrder(Request)
            Catch E As MarketplaceWebServiceOrdersException
              If E.ErrorCode = "RequestThrottled" Then
                ' API throttling limits can be found at https://docs.developer.amazonservices.com/en_US/dev_guide/DG_Throttling.html
                Monitor.Wait(MonitorObject, 60000) ' Wait a minute for requests to become available.
                RetryRequest = True
              Else
                Throw
              End If
            End Try

            ' Tested after every attempt, so a Pulse from Cancel during the wait leads here and
            ' stops the loop instead of retrying.
            If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
          Loop While RetryRequest

          ResponseText = Response.ToXML()
          ' The counter in the name is what MergeOrders relies on: it reads _headers_1, _headers_2
          ' and so on until it finds a number with no file.
          Using Writer As New IO.StreamWriter(TempDirectory & "\" & OutBasename & "_headers_" & Counter & ".xml")
            Writer.Write(ResponseText)
          End Using

          Dim OrderDocument As New XPathDocument(New IO.StringReader(ResponseText))
          Dim OrderNavigator As XPathNavigator = OrderDocument.CreateNavigator()
          Dim OrderNamespaces As New XmlNamespaceManager(OrderNavigator.NameTable)
          OrderNamespaces.AddNamespace("amazon",
                                       "https://mws.amazonservices.com/Orders/2013-09-01")

          ' Uses the Orders 2013-09-01 namespace bound to the "amazon" prefix; if a response uses
          ' another namespace, nothing matches and no items are downloaded.
          Dim AllOrders = OrderNavigator.Select("/amazon:GetOrderResponse/amazon:GetOrderResult/amazon:Orders/" &
                                                "amazon:Order/amazon:AmazonOrderId" & PendingFilter, OrderNamespaces)
          While AllOrders.MoveNext()
            FoundOrders.Add(AllOrders.Current.Value)
          End While

          ' Empties the ID list so the same request object can carry the next batch of up to 50.
          Request.AmazonOrderId.Clear()
          Counter += 1
        End If
      Next
      Return FoundOrders
    End SyncLock
  End Function

  ''' <summary>
  ''' Runs the three steps in sequence; MergeOrders finds the output of the first two only through
  ''' files named from OutBasename in TempDirectory.
  ''' </summary>
  Private Sub DownloadOrders(OrderNumbers As List(Of String),
                             OutBasename As String) Implements IDownloadOrders.DownloadOrders
    Dim Orders As List(Of String) = DownloadOrderHeaders(OrderNumbers, OutBasename)
    DownloadOrderItems(Orders, OutBasename)
    MergeOrders(OutBasename)
  End Sub

  Private Sub DownloadOrderItems(OrderNumbers As List(Of String), OutBasename As String)
    SyncLock MonitorObject
      Dim Config As New MarketplaceWebServiceOrdersConfig
      Config.ServiceURL = Template.Url

      Dim Service As New MarketplaceWebServiceOrdersClient(Template.Username, Template.Password, "JaltaLor!",
                                                           ACCTivate.Common.GetACCTivateVersion().ToString(), Config)
      Dim Request As ListOrderItemsRequest
      Dim RequestByToken As ListOrderItemsByNextTokenRequest
      Dim Response As ListOrderItemsResponse = Nothing
      Dim ResponseByToken As ListOrderItemsByNextTokenResponse = Nothing

      Dim ResponseText, NextToken, MerchantID, SellerID As String
      Dim RetryRequest As Boolean

      Request = New ListOrderItemsRequest()
      MerchantID = Template.GetOption("Source", "MerchantID")
      If MerchantID <> "" Then
        Request.SellerId = MerchantID
      End If

      SellerID = Template.GetOption("Source", "SellerID")
      If SellerID <> "" Then
        Request.SellerId = SellerID
      End If

      ' The token request reuses the seller ID chosen above; only its NextToken changes from page
      ' to page.
      RequestByToken = New ListOrderItemsByNextTokenRequest()
      RequestByToken.SellerId = Request.SellerId
      For OrderNumber As Integer = 0 To OrderNumbers.Count - 1
        Request.AmazonOrderId = OrderNumbers(OrderNumber)

        Do
          RetryRequest = False
          Try
            Response = Service.ListOrderItems(Request)
          Catch E As MarketplaceWebServiceOrdersException
            If E.ErrorCode = "RequestThrottled" Then
              ' Waits 7 seconds before a throttled retry here, against one minute for header
              ' batches. A Pulse from Cancel can end the wait sooner.
              Monitor.Wait(MonitorObject, 7000)
              RetryRequest = True
            Else
              Throw
            End If
          End Try

          If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
        Loop While RetryRequest

        ResponseText = Response.ToXML()
        ' Page counter for this order. Each pass writes the current ResponseText, then fetches the
        ' next page if a token is present.
        Dim Counter As Integer = 1
        Do
          Using Writer As New IO.StreamWriter(TempDirectory & "\" & OutBasename & "_details_" & (OrderNumber + 1) & "_" &
                                              Counter & ".xml")
            Writer.Write(ResponseText)
          End Using

          Dim OrderDocument As New XPathDocument(New IO.StringReader(ResponseText))
          Dim OrderNavigator As XPathNavigator = OrderDocument.CreateNavigator()
          Dim OrderNamespaces As New XmlNamespaceManager(OrderNavigator.NameTable)
          OrderNamespaces.AddNamespace("amazon",
                                       "https://mws.amazonservices.com/Orders/2013-09-01")

          ' An empty result means this page was the last one, which ends the page loop after this
          ' pass.
          NextToken = GetXPathValue(OrderNavigator, "//amazon:NextToken", OrderNamespaces)
          If NextToken <> "" Then
            RequestByToken.NextToken = NextToken

            Do
              RetryRequest = False
              Try
                ResponseByToken = Service.ListOrderItemsByNextToken(RequestByToken)
              Catch E As MarketplaceWebServiceOrdersException
                If E.ErrorCode = "RequestThrottled" Then
                  Monitor.Wait(MonitorObject, 7000)
                  RetryRequest = True
                Else
                  Throw
                End If
              End Try

              If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
            Loop While RetryRequest

            ' This page is written on the next pass with P one higher, and its own NextToken
            ' decides whether another page follows.
            ResponseText = ResponseByToken.ToXML()
          End If
          Counter += 1
        Loop While NextToken <> ""
      Next
    End SyncLock
  End Sub

  ''' <summary>
  ''' Wraps the single ID in a list so it goes through the same batched download and merge.
  ''' </summary>
  Public Sub DownloadOrder(OrderNumber As String, OutBasename As String) Implements IDownloadOrder.DownloadOrder
    Dim OrderNumbers As New List(Of String)
    OrderNumbers.Add(OrderNumber)
    DownloadOrders(OrderNumbers, OutBasename)
  End Sub

  ''' <summary>
  ''' Tries the current culture's general date/time pattern first, then a fixed month/day/year
  ''' 24-hour pattern. Both read the text as UTC. Any other text throws, which stops MergeOrders.
  ''' </summary>
  Private Function ParseDate(Value As String) As Date
    Dim Result As Date
    If Date.TryParseExact(Value, "G", Nothing, Globalization.DateTimeStyles.AssumeUniversal, Result) Then
      Return Result
    ElseIf Date.TryParseExact(Value, "MM/dd/yyyy HH:mm:ss", Nothing, Globalization.DateTimeStyles.AssumeUniversal,
                              Result) Then
      Return Result
    Else
      Throw New Exception("Unrecognized date returned by Amazon's web server: '" & Value & "'")
    End If
  End Function

  ''' <summary>
  ''' Builds OutBasename.xml: one Order per order in the headers files, with item lines copied in
  ''' from the details files. A first pass maps each order ID to its details index; a second pass
  ''' walks the headers and writes the output.
  ''' </summary>
  Private Sub MergeOrders(OutBasename As String)
    Dim OrderMapping As New Dictionary(Of String, Integer)
    Dim DetailsCounter As Integer = 1
    Dim DetailsPart As Integer = 1
    ' DetailsPart stays 1 here, so only the first page of each order is read. The pass stops at
    ' the first index with no _1 file.
    Do
      Dim DetailsFilename As String = TempDirectory & "\" & OutBasename & "_details_" & DetailsCounter & "_" & _
                                      DetailsPart & ".xml"
      If Not IO.File.Exists(DetailsFilename) Then Exit Do

      Using Reader As New IO.StreamReader(DetailsFilename, System.Text.Encoding.UTF8)
        Dim Document As New XPathDocument(Reader)
        Dim DocumentNavigator As XPathNavigator = Document.CreateNavigator()
        Dim Namespaces As New XmlNamespaceManager(DocumentNavigator.NameTable)
        Namespaces.AddNamespace("amazon",
                                "https://mws.amazonservices.com/Orders/2013-09-01")
        Dim AmazonOrderID As String = GetXPathValue(DocumentNavigator, "/amazon:ListOrderItemsResponse/" &
                                                    "amazon:ListOrderItemsResult/amazon:AmazonOrderId", Namespaces)
        ' The ID is read from the ListOrderItemsResponse root, which only first pages have. A
        ' repeated ID keeps its first index.
        If AmazonOrderID <> "" AndAlso Not OrderMapping.ContainsKey(AmazonOrderID) Then
          OrderMapping.Add(AmazonOrderID, DetailsCounter)
        End If
      End Using

      DetailsCounter += 1
    Loop

    ' Every Order element is written inside this one Orders root, which uses the same Orders
    ' namespace as the source files.
    Using Orders As New XmlTextWriter(TempDirectory & "\" & OutBasename & ".xml", System.Text.Encoding.UTF8)
      Orders.WriteStartElement("Orders", "https://mws.amazonservices.com/Orders/2013-09-01")
      DetailsCounter = 1
      ' Integer.MaxValue is only an upper bound; the loop ends at the first missing headers file.
      For HeadersCounter As Integer = 1 To Integer.MaxValue
        Dim HeadersFilename As String = TempDirectory & "\" & OutBasename & "_headers_" & HeadersCounter & _
                                      ".xml"
        If Not IO.File.Exists(HeadersFilename) Then Exit For

        Using Reader As New IO.StreamReader(HeadersFilename, System.Text.Encoding.UTF8)
          Dim Document As New XPathDocument(Reader)
          Dim Navigator As XPathNavigator = Document.CreateNavigator()
          Dim Namespaces As New XmlNamespaceManager(Navigator.NameTable)
          Namespaces.AddNamespace("amazon",
                                  "https://mws.amazonservices.com/Orders/2013-09-01")

          ' One Order element is written for every Order in the file, whether or not it has items.
          For Each OrderNode As XPathNavigator In Navigator.Select("//amazon:Order", Namespaces)
            Dim AmazonOrderID As String = GetXPathValue(OrderNode, "amazon:AmazonOrderId", Namespaces)

            Orders.WriteStartElement("Order")
            For Each OrderChildNode As XPathNavigator In OrderNode.Select("*|text()", Namespaces)
              ' Only PurchaseDate and LastUpdateDate are rewritten: parsed by ParseDate, then
              ' written as UTC in the form yyyy-MM-ddTHH:mm:ssZ. Empty values give an empty
              ' element. Other child elements and text nodes are copied unchanged.
              If OrderChildNode.NodeType = XPathNodeType.Element AndAlso
                  (OrderChildNode.Name = "PurchaseDate" OrElse OrderChildNode.Name = "LastUpdateDate") Then
                Orders.WriteStartElement(OrderChildNode.Name)
                If OrderChildNode.Value <> "" Then
                  Orders.WriteValue(ParseDate(OrderChildNode.Value).ToUniversalTime().ToString _
                                   ("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'", Nothing))
                End If
                Orders.WriteEndElement()
              Else
                Orders.WriteNode(OrderChildNode, True)
              End If
            Next

            ' Orders with no mapped details index, such as filtered pending orders, get no
            ' OrderItems element.
            If OrderMapping.ContainsKey(AmazonOrderID) Then
              Orders.WriteStartElement("OrderItems")

              ' Reads pages 1, 2 and so on for this order's index until one is missing, copying
              ' every OrderItem from all of them.
              DetailsCounter = OrderMapping(AmazonOrderID)
              DetailsPart = 1
              Do
                Dim DetailsFilename As String = TempDirectory & "\" & OutBasename & "_details_" & DetailsCounter & _
                                                "_" & DetailsPart & ".xml"
                If Not IO.File.Exists(DetailsFilename) Then Exit Do

                Using DetailsReader As New IO.StreamReader(DetailsFilename, System.Text.Encoding.UTF8)
                  Dim DetailsDocument As New XPathDocument(DetailsReader)
                  Dim DetailsNavigator As XPathNavigator = DetailsDocument.CreateNavigator()
                  Dim DetailsNamespaces As New XmlNamespaceManager(DetailsNavigator.NameTable)
                  DetailsNamespaces.AddNamespace("amazon",
                                                 "https://mws.amazonservices.com/Orders/2013-09-01")
                  For Each ItemNode As XPathNavigator In DetailsNavigator.Select("//amazon:OrderItem",
                                                                                 DetailsNamespaces)
                    Orders.WriteNode(ItemNode, True)
                  Next
                End Using

                DetailsPart += 1
              Loop While True
              Orders.WriteEndElement()
            End If
            Orders.WriteEndElement()
          Next
        End Using

      Next
      Orders.WriteEndElement()
    End Using
  End Sub

  ''' <summary>
  ''' Writes an inventory feed with one Message per row of ProductAvailability to
  ''' inventory-export-request.xml, submits it, and saves the service response next to it. MessageID
  ''' counts from 1 in row order.
  ''' </summary>
  Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
    Using Content As New IO.FileStream(TempDirectory & "\inventory-export-request.xml", IO.FileMode.Create)
      Dim ExportQuantity As Boolean = Common.CBoolean(Template.GetOption("Inventory", "ExportQuantity"), False)
      Dim Config As New MarketplaceWebServiceConfig()
      ' Drops one trailing slash from the service URL, so ".../" and "..." give the same endpoint.
      Config.ServiceURL = If(Right(Template.Url, 1) = "/",
                             Left(Template.Url, Len(Template.Url) - 1),
                             Template.Url)

      Dim Service As New MarketplaceWebServiceClient(Template.Username, Template.Password, "JaltaLor!",
                                                     ACCTivate.Common.GetACCTivateVersion().ToString(), Config)
      Dim Request As New SubmitFeedRequest()
      Dim Response As SubmitFeedResponse

      Dim Setting As String = Template.GetOption("Source", "MerchantID")
      If Setting <> "" Then
        Request.Merchant = Setting
      End If
      Setting = Template.GetOption("Source", "SellerID")
      If Setting <> "" Then
        Request.Merchant = Setting
      End If

      Setting = Template.GetOption("Source", "MarketplaceIDs")
      Request.MarketplaceIdList = New IdList()
      If Setting <> "" Then
        Dim Values As String() = Split(Setting, ",")
        For ItemNumber As Integer = 0 To UBound(Values)
          Request.MarketplaceIdList.Id.Add(Trim(Values(ItemNumber)))
        Next
      End If
      ' The feed updates only the SKUs it lists; PurgeAndReplace is off.
      Request.PurgeAndReplace = False
      Using Xml As New XmlTextWriter(Content, System.Text.Encoding.UTF8)
        Xml.WriteStartDocument()
        Xml.WriteStartElement("AmazonEnvelope")
        Xml.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
        Xml.WriteAttributeString("xsi", "noNamespaceSchemaLocation", Nothing, "amzn-envelope.xsd")
        Xml.WriteStartElement("Header")
        Xml.WriteStartElement("DocumentVersion")
        Xml.WriteValue("1.01")
        Xml.WriteEndElement()
        Xml.WriteStartElement("MerchantIdentifier")
        Xml.WriteValue(Request.Merchant)
        Xml.WriteEndElement()
        Xml.WriteEndElement()
        Xml.WriteStartElement("MessageType")
        Xml.WriteValue("Inventory")
        Xml.WriteEndElement()
        Dim RowCounter As Integer = 1
        For Each Row As DataRow In ProductAvailability.Rows
          Xml.WriteStartElement("Message")
          Xml.WriteStartElement("MessageID")
          Xml.WriteValue(RowCounter)
          Xml.WriteEndElement()
          Xml.WriteStartElement("OperationType")
          Xml.WriteValue("Update")
          Xml.WriteEndElement()
          Xml.WriteStartElement("Inventory")
          Xml.WriteStartElement("SKU")
          Xml.WriteValue(Row("SKU"))
          Xml.WriteEndElement()
          ' Quantity is floored before use: 3.7 becomes 3, and 0.4 becomes 0, which marks the SKU
          ' unavailable in the Available branch.
          Dim Quantity As Decimal = Math.Floor(CDec(Row("Quantity")))
          ' Sends the quantity and FulfillmentLatency (0 when missing) unless the company's
          ' country edition is "US" and ExportQuantity is off. In that case only an Available
          ' true/false flag is sent.
          If Session.Company.CountryEdition <> "US" OrElse ExportQuantity Then
            Xml.WriteStartElement("Quantity")
            Xml.WriteValue(CStr(CInt(Quantity)))
            Xml.WriteEndElement()
            Xml.WriteStartElement("FulfillmentLatency")
            Xml.WriteValue(Common.CInt2(Row("FulfillmentLatency"), 0))
            Xml.WriteEndElement()
          Else
            Xml.WriteStartElement("Available")
            Xml.WriteValue(If(Quantity > 0, "true", "false"))
            Xml.WriteEndElement()
          End If
          Xml.WriteEndElement()
          Xml.WriteEndElement()
          RowCounter += 1
        Next
        Xml.WriteEndElement()
        Xml.Flush()
        ' The stream is rewound before the MD5 is computed, which reads it, and rewound again so
        ' SubmitFeed uploads it from the start.
        Content.Position = 0
        Request.FeedType = "_POST_INVENTORY_AVAILABILITY_DATA_"
        Request.FeedContent = Content
        Request.ContentMD5 = MarketplaceWebServiceClient.CalculateContentMD5(Request.FeedContent)
        Content.Position = 0
        Response = Service.SubmitFeed(Request)
        Using Writer As New IO.StreamWriter(TempDirectory & "\inventory-export-response.xml",
                                            False, System.Text.Encoding.UTF8)
          Writer.Write(Response.ToXML())
        End Using
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Writes an order fulfillment feed with one Message per package to shipment-export-request.xml,
  ''' submits it, and saves the response. Each message lists the item lines packed in that package.
  ''' </summary>
  Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
    Using Content As New IO.FileStream(TempDirectory & "\shipment-export-request.xml", IO.FileMode.Create)
      Dim CarrierCode As String
      Dim ValidCarrierCodes As String() = {
          "USPS", "UPS", "FedEx", "DHL", "Fastway", "GLS", "GO!", "Hermes Logistik Gruppe", "Royal Mail",
          "Parcelforce", "City Link", "TNT", "Target", "SagawaExpress", "NipponExpress", "YamatoTransport",
          "DHL Global Mail", "UPS Mail Innovations", "FedEx SmartPost", "OSM", "OnTrac", "Streamlite", "Newgistics",
          "Canada Post", "Blue Package"
      }

      ' Keeps only tracking lines that have a WebOrderLineID and sorts them by GUIDShipmentPack.
      ' FindRows below searches on that sort key.
      Dim PackageTrackingNumbers As New DataView(TrackingNumbers.Items,
                                                 "ISNULL(WebOrderLineID, '') <> ''", "GUIDShipmentPack",
                                                 DataViewRowState.CurrentRows)


      Dim Config As New MarketplaceWebServiceConfig()
      Config.ServiceURL = If(Right(Template.Url, 1) = "/",
                             Left(Template.Url, Len(Template.Url) - 1),
                             Template.Url)

      Dim Service As New MarketplaceWebServiceClient(Template.Username, Template.Password, "JaltaLor!",
                                                     ACCTivate.Common.GetACCTivateVersion().ToString(), Config)
      Dim Request As New SubmitFeedRequest()
      Dim Response As SubmitFeedResponse

      Dim Setting As String = Template.GetOption("Source", "MerchantID")
      If Setting <> "" Then
        Request.Merchant = Setting
      End If
      Setting = Template.GetOption("Source", "SellerID")
      If Setting <> "" Then
        Request.Merchant = Setting
      End If

      Setting = Template.GetOption("Source", "MarketplaceIDs")
      Request.MarketplaceIdList = New IdList()
      If Setting <> "" Then
        Dim Values As String() = Split(Setting, ",")
        For ItemNumber As Integer = 0 To UBound(Values)
          Request.MarketplaceIdList.Id.Add(Trim(Values(ItemNumber)))
        Next
      End If
      Request.PurgeAndReplace = False
      Using Xml As New XmlTextWriter(Content, System.Text.Encoding.UTF8)
        Xml.WriteStartDocument()
        Xml.WriteStartElement("AmazonEnvelope")
        Xml.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
        Xml.WriteAttributeString("xsi", "noNamespaceSchemaLocation", Nothing, "amzn-envelope.xsd")
        Xml.WriteStartElement("Header")
        Xml.WriteStartElement("DocumentVersion")
        Xml.WriteValue("1.01")
        Xml.WriteEndElement()
        Xml.WriteStartElement("MerchantIdentifier")
        Xml.WriteValue(Request.Merchant)
        Xml.WriteEndElement()
        Xml.WriteEndElement()
        Xml.WriteStartElement("MessageType")
        Xml.WriteValue("OrderFulfillment")
        Xml.WriteEndElement()
        Dim RowCounter As Integer = 1
        ' MessageID restarts at 1 for each feed and goes up by one per package row.
        For Each Row As DataRow In TrackingNumbers.Packages.Rows
          Xml.WriteStartElement("Message")
          Xml.WriteStartElement("MessageID")
          Xml.WriteValue(CStr(RowCounter))
          Xml.WriteEndElement()
          Xml.WriteStartElement("OrderFulfillment")
          Xml.WriteStartElement("AmazonOrderID")
          Xml.WriteValue(Row("WebOrderNumber"))
          Xml.WriteEndElement()
          Xml.WriteStartElement("MerchantFulfillmentID")
          Xml.WriteValue(Row("PackageID"))
          Xml.WriteEndElement()
          Xml.WriteStartElement("FulfillmentDate")
          ' With no ShipmentDate the FulfillmentDate element is still written, but empty.
          ' Otherwise the date is converted to UTC, written in sortable format, and given a "Z"
          ' suffix.
          If Not IsDBNull(Row("ShipmentDate")) Then _
            Xml.WriteValue(CDate(Row("ShipmentDate")).ToUniversalTime().ToString("s") & "Z")
          Xml.WriteEndElement()
          Xml.WriteStartElement("FulfillmentData")
          CarrierCode = CStr(Row("Carrier") & "")
          ' A blank or unlisted carrier only logs a warning; the message is still sent with that
          ' carrier code.
          If Trim(CarrierCode) = "" Then
            Log.LogNote("Amazon order '" & Row("WebOrderNumber") & "' may not be marked as fulfilled because " & _
                        "carrier is blank for package '" & Row("PackageID") & "' of order '" & Row("OrderNumber") & _
                        "'.  Valid carrier codes are: " & Join(ValidCarrierCodes, ", "), Log.EntryType.WarningNote,
                        False, Nothing)
          ElseIf Not ValidCarrierCodes.ContainsThis(CarrierCode, True) Then
            Log.LogNote("Amazon order '" & Row("WebOrderNumber") & "' may not be marked as fulfilled because " & _
                        "carrier is not in list of valid carrier codes for package '" & Row("PackageID") & _
                        "' of order '" & Row("OrderNumber") & "'.  Valid carrier codes are: " & Join(ValidCarrierCodes, ", "),
                        Log.EntryType.WarningNote, False, Nothing)
          End If
          Xml.WriteStartElement("CarrierCode")
          Xml.WriteValue(CarrierCode)
          Xml.WriteEndElement()
          Xml.WriteStartElement("ShippingMethod")
          Xml.WriteValue(Row("CarrierService"))
          Xml.WriteEndElement()
          Xml.WriteStartElement("ShipperTrackingNumber")
          Xml.WriteValue(Row("TrackingNumber"))
          Xml.WriteEndElement()
          Xml.WriteEndElement()

          ' Finds this package's item lines through the GUIDShipmentPack sort key. A package with
          ' no matching lines gets a message with no Item elements.
          For Each Line As DataRowView In PackageTrackingNumbers.FindRows(Row("GUIDShipmentPack"))
            Xml.WriteStartElement("Item")
            Xml.WriteStartElement("AmazonOrderItemCode")
            Xml.WriteValue(Line("WebOrderLineID"))
            Xml.WriteEndElement()
            Xml.WriteStartElement("Quantity")
            ' A missing or unconvertible quantity is sent as 0.
            Xml.WriteValue(CStr(ACCTivate.Common.CLng2(Line("Quantity"), 0)))
            Xml.WriteEndElement() 'Quantity
            Xml.WriteEndElement() 'Item
          Next

          Xml.WriteEndElement()
          Xml.WriteEndElement()
          RowCounter += 1
        Next
        Xml.WriteEndElement()
        Xml.Flush()
        Content.Position = 0
        Request.FeedType = "_POST_ORDER_FULFILLMENT_DATA_"
        Request.FeedContent = Content
        Request.ContentMD5 = MarketplaceWebServiceClient.CalculateContentMD5(Request.FeedContent)
        Content.Position = 0
        Response = Service.SubmitFeed(Request)
        Using Writer As New IO.StreamWriter(TempDirectory & "\shipment-export-response.xml", False,
                                            System.Text.Encoding.UTF8)
          Writer.Write(Response.ToXML())
        End Using
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Sets the flag before taking the lock. A download waiting on MonitorObject is woken by Pulse
  ''' and then sees m_Cancel and throws.
  ''' </summary>
  Public Overrides Sub Cancel()
    m_Cancel = True
    SyncLock MonitorObject
      XmlRpc.Cancel()
      Monitor.Pulse(MonitorObject)
    End SyncLock
  End Sub

  Public Overrides ReadOnly Property WebStoreType As String
    Get
      Return "Amazon"
    End Get
  End Property

#Region "Old Approach"

  ''' <summary>
  ''' Name/value pair for the signed query string; the value is percent-encoded when the query
  ''' string is built, the name is not.
  ''' </summary>
  Public Class Parameter
    Public Name As String
    Public Value As String

    ''' <summary>
    '''   Initializes a new instance of the Parameter class
    ''' </summary>
    Public Sub New(Name As String, Value As String)
      Me.Name = Name
      Me.Value = Value
    End Sub

    Public Shared Function URLEncode(Value As String) As String
      Dim EncodedValue As New List(Of Byte)
      Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Value)
      For Each B As Byte In Bytes
        ' Keeps ASCII letters, digits, '-', '_', '.' and '~'. Every other byte of the UTF-8 form,
        ' including space, becomes %XX in uppercase hex: "a b" becomes "a%20b" and "é"
        ' becomes "%C3%A9".
        If (B >= 97 AndAlso B <= 122) OrElse (B >= 65 AndAlso B <= 90) Then 'English lower case or upper case characters
        ElseIf (B >= 48 AndAlso B <= 57) Then 'Digits
        ElseIf B = 46 Then '.
        ElseIf B = 45 OrElse B = 95 OrElse B = 126 Then '-, _ or ~ 
        Else
          ' Hex gives one digit for bytes below 16, so byte 10 becomes "A", padded to "0A", and is
          ' written as "%0A".
          Dim H As String = Hex(B)
          If H.Length = 1 Then
            H = "0" & H
          End If
          EncodedValue.Add(37) '%
          EncodedValue.Add(Asc(Mid(H, 1, 1)))
          EncodedValue.Add(Asc(Mid(H, 2, 1)))
          Continue For
        End If
        EncodedValue.Add(B)
      Next
      Return Encoding.ASCII.GetString(EncodedValue.ToArray())
    End Function

    ''' <summary>
    ''' Sorts by name with ordinal comparison, so uppercase sorts before lowercase: "AWSAccessKeyId"
    ''' comes before "Action".
    ''' </summary>
    Public Class Comparer
      Implements IComparer(Of Parameter)

      Public Function Compare(x As Parameter, y As Parameter) As Integer Implements _
        IComparer(Of Parameter).Compare
        Return String.Compare(x.Name, y.Name, StringComparison.Ordinal)
      End Function
    End Class
  End Class


  ''' <summary>
  ''' Ordered parameter list, kept in sort order before signing. ToString gives the
  ''' name=value&amp;... form used both in the signed string and in the final URL.
  ''' </summary>
  Public Class Parameters
    Inherits List(Of Parameter)

    Public Overrides Function ToString() As String
      Dim EncodedParameters As New StringBuilder

      For Each P As Parameter In Me
        ' Puts "&" between pairs only, so an empty list gives an empty string.
        If EncodedParameters.Length <> 0 Then EncodedParameters.Append("&")
        EncodedParameters.Append(P.Name)
        EncodedParameters.Append("=")
        EncodedParameters.Append(Parameter.URLEncode(P.Value))
      Next

      Return EncodedParameters.ToString()
    End Function

    ''' <summary>
    ''' Replaces the value of the first parameter with this exact name, or appends a new one. Values
    ''' set this way are never duplicated.
    ''' </summary>
    Public Sub SetValue(Name As String, Value As String)
      For Each P As Parameter In Me
        If P.Name = Name Then
          P.Value = Value
          Exit Sub
        End If
      Next

      Me.Add(New Parameter(Name, Value))
    End Sub
  End Class

  ''' <summary>
  ''' Returns the HMAC-SHA256 of Message keyed with Key.
  ''' </summary>
  Private Shared Function ComputeHmacSHA256(Key As Byte(), Message As Byte()) As Byte()
    Dim Mac As New HMACSHA256(Key)
    ComputeHmacSHA256 = Mac.ComputeHash(Message)
  End Function

  Private Shared Function GenerateSignature(Key As String, StringToSign As String) As String
    ' The key is used as its UTF-8 bytes.
    Return Convert.ToBase64String(ComputeHmacSHA256(Encoding.UTF8.GetBytes(Key),
                                                    Encoding.ASCII.GetBytes(StringToSign)))
  End Function

  ''' <summary>
  ''' Adds timestamp, signature method, signature version and API version to Parameters, sorts them
  ''' by name, and signs a string made of method, host, path and query separated by line feeds. It
  ''' returns Url followed by "?" and the parameters. Parameters is changed in place and ends up
  ''' holding Signature.
  ''' </summary>
  Public Shared Function GenerateAmazonURL(SecretKey As String, Method As String, Url As String,
                                           Parameters As Parameters) As String
    Dim Query As New StringBuilder
    Dim Signee As New StringBuilder
    Dim Uri As New Uri(Url)

    ' The space between date and time in the formatted UTC timestamp is replaced by "T".
    Parameters.SetValue("Timestamp", Common.FormatDate(Date.UtcNow, "u", Globalization.CultureInfo.InvariantCulture).Replace(" "c, "T"c))
    Parameters.SetValue("SignatureMethod", "HmacSHA256")
    Parameters.SetValue("SignatureVersion", "2")
    Parameters.SetValue("Version", "2011-01-01")

    Parameters.Sort(New Parameter.Comparer())

    Signee.Append(UCase(Method))
    Signee.Append(vbLf)
    Signee.Append(Uri.Host)
    Signee.Append(vbLf)
    Signee.Append(Uri.AbsolutePath)
    Signee.Append(vbLf)
    ' Mid from position 2 drops the leading "?" of the URL's query. The sorted parameters are
    ' appended right after it.
    Signee.Append(Mid(Uri.Query, 2))
    Signee.Append(Parameters.ToString())

    ' Set after sorting, so a new Signature is appended at the end and is not part of the signed
    ' text. On a reused list it replaces the old value where it stands.
    Parameters.SetValue("Signature", GenerateSignature(SecretKey, Signee.ToString()))

    GenerateAmazonURL = Url & "?" & Parameters.ToString()
  End Function

  ''' <summary>
  ''' Fills account parameters from the template before signing: Username as AWSAccessKeyId and
  ''' Password as the signing key. Merchant and SellerId are added only when their options are set.
  ''' </summary>
  Public Function GenerateAmazonURL(Method As String, Url As String, Parameters As Parameters) As String
    Dim Setting As String
    Parameters.SetValue("AWSAccessKeyId", Template.Username)

    Setting = Template.GetOption("Source", "MerchantID")
    If Setting <> "" Then
      Parameters.SetValue("Merchant", Setting)
    End If

    Setting = Template.GetOption("Source", "SellerID")
    If Setting <> "" Then
      Parameters.SetValue("SellerId", Setting)
    End If

    ' Splits the comma list into numbered parameters: "A, B" gives MarketplaceId.Id.1=A and
    ' MarketplaceId.Id.2=B, with spaces trimmed.
    Setting = Template.GetOption("Source", "MarketplaceIDs")
    If Setting <> "" Then
      Dim Values As String() = Split(Setting, ",")
      For ItemNumber As Integer = 0 To UBound(Values)
        Parameters.SetValue("MarketplaceId.Id." & (ItemNumber + 1), Trim(Values(ItemNumber)))
      Next
    End If

    Return GenerateAmazonURL(Template.Password, Method, Url, Parameters)
  End Function

#End Region
End Class
End Namespace
