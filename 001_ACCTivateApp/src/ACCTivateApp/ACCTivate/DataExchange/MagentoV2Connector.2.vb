' Connects the program to a Magento store's REST API to download orders and customers and to
' upload stock quantities, shipments with tracking numbers, and order status changes. Every
' request goes through m_XmlRpc with the shared ConnectorState, the bearer-token header and a base
' name for its files, and the JSON reply is then checked by CheckForErrors. Most replies are also
' written as pretty-printed files through m_State.WriteFile. UploadShipments also writes back to
' the database: it saves the id of a newly created shipment in tbShipmentPack, so a later run adds
' tracking to that shipment instead of creating another. Dates are exchanged as UTC text in one
' fixed invariant format.
Imports System.Data.SqlClient
Imports System.Globalization
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class MagentoV2Connector
        Inherits ShoppingCartConnector
        Implements IDownloadOrdersByFilter              ' Downloads orders
        Implements IDownloadCustomer
        Implements IUploadInventory                     ' Uploads inventory changes
        Implements IUploadShipments                     ' Uploads tracking numbers (and updates tbShipmentPack.WebPackageID)
        Implements IUploadOrderStatusChanges            ' Uploads order status changes
        Implements IDecryptCCNumbers                    ' Decrypts encrypted credit card numbers
        Implements IConvert

        ''' <summary>
        ''' Holds the sync, session, template, temp folder and log; almost every property below
        ''' reads through it, so it must be set before anything else is used.
        ''' </summary>
        Private m_State As ConnectorState
        Private m_CCDecryptor As MagentoCCNumberDecryptor
        ''' <summary>
        ''' Built once in the constructor and passed with every request, so a token change in the
        ''' template needs a new connector.
        ''' </summary>
        Private m_AdditionalHeaders As Dictionary(Of String, String)
        ''' <summary>
        ''' One instance performs every GET, PUT and POST for this connector.
        ''' </summary>
        Private m_XmlRpc As New XmlRpc

        ''' <summary>
        ''' The quotes make the dashes, colons and space literal, so the text is the same in any
        ''' culture: four-digit year, month, day, then 24-hour time.
        ''' </summary>
        Private Const m_DateTimeFormat = "yyyy'-'MM'-'dd' 'HH':'mm':'ss"

        ''' <summary>
        ''' m_State is assigned first because Log and AccessToken both read through it and are used
        ''' on the next lines.
        ''' </summary>
        Public Sub New(State As ConnectorState)
            m_State = State
            m_CCDecryptor = New MagentoCCNumberDecryptor(Log)
            m_AdditionalHeaders = New Dictionary(Of String, String)
            ' The API token is kept in the template's password field and sent as an OAuth-style
            ' bearer token on every call.
            m_AdditionalHeaders.Add("Authorization", "Bearer " + AccessToken)
        End Sub

        Public Overrides ReadOnly Property WebStoreType As String
            Get
                Return "MagentoV2"
            End Get
        End Property

        Protected ReadOnly Property Sync As WebShoppingCartSync
            Get
                Return m_State.Sync
            End Get
        End Property

        Protected ReadOnly Property Session As Session
            Get
                Return m_State.Session
            End Get
        End Property

        Protected ReadOnly Property Template As ShoppingCartTemplate
            Get
                Return m_State.Template
            End Get
        End Property

        Protected ReadOnly Property TempDirectory As String
            Get
                Return m_State.TempDirectory
            End Get
        End Property

        Protected ReadOnly Property Log As Log
            Get
                Return m_State.Log
            End Get
        End Property

        Protected ReadOnly Property WriteLog As Boolean
            Get
                Return m_State.Template.WriteLog
            End Get
        End Property

        Protected ReadOnly Property Url As String
            Get
                Return Template.Url
            End Get
        End Property


        ''' <summary>
        ''' Adds a slash only when the base lacks one, so a base "store" or "store/" both give
        ''' "store/rest/V1/orders" for Path "rest/V1/orders".
        ''' </summary>
        Protected ReadOnly Property Url(Path As String) As String
            Get
                Return Template.Url _
                    & If(Right(Template.Url, 1) <> "/", "/", "") _
                    & Path
            End Get
        End Property

        ''' <summary>
        ''' Username and Password are passed to every request, but authentication here comes from
        ''' the Authorization header.
        ''' </summary>
        Protected ReadOnly Property Username As String
            Get
                Return ""
            End Get
        End Property

        Protected ReadOnly Property Password As String
            Get
                Return ""
            End Get
        End Property

        Protected ReadOnly Property AccessToken As String
            Get
                Return Template.Password
            End Get
        End Property

        Protected ReadOnly Property AdditionalHeaders As Dictionary(Of String, String)
            Get
                Return m_AdditionalHeaders
            End Get
        End Property

        ''' <summary>
        ''' Treats any non-blank /root/message as an error. With ThrowException True it either
        ''' throws or returns False, so True is returned only in the warning-only mode, where the
        ''' message is logged and the caller decides what to skip.
        ''' </summary>
        Private Function CheckForErrors(Response As JsonParser, Optional ThrowException As Boolean = True) As Boolean
            Dim msg As String = Response.GetValue("/root/message")
            If msg <> "" Then
                If ThrowException Then
                    Throw New ACCTivateException("Magento returned error message: " + msg)
                Else
                    Log.LogNote("Magento returned error: " & msg, Log.EntryType.WarningNote, False, Nothing)
                    Return True
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Pages through the orders endpoint 100 at a time and writes each page to
        ''' "&lt;OutBasename&gt;-partial-&lt;n&gt;.xml".
        ''' </summary>
        Public Sub DownloadOrders(Filter As FilterOperator, OutBasename As String) Implements IDownloadOrdersByFilter.DownloadOrders
            Dim f As String = MagentoV2RestFilters.ToMagentoFilter(Filter)
            Dim i As Integer = 1
            Do
                Dim q As String
                q = f & "&searchCriteria[currentPage]=" & i & "&searchCriteria[pageSize]=100"
                ' When the query text begins with "&", as it does when f is empty, the first "&"
                ' becomes "?" so the URL has a proper query string.
                If Left(q, 1) = "&" Then q = "?" & Mid(q, 2)
                Dim requestUrl As String = Url(String.Concat("rest/V1/orders", q))
                Dim Response As String = m_XmlRpc.GetRequestReturnString(requestUrl, m_State, OutBasename & "-partial-" & i, AdditionalHeaders,
                    Username, Password, False)
                Dim JsonResponse As New JsonParser(Response)
                CheckForErrors(JsonResponse)

                ' page_size and total_count come from each reply, so the page count is worked out
                ' again on every pass.
                Dim pageSize = CDec2(JsonResponse.GetValue("/root/page_size"), 100)
                Dim totalCount = CDec2(JsonResponse.GetValue("/root/total_count"), 0)
                ' Rounds up. With 250 orders and pages of 100, (250 + 99) \ 100 = 3, so pages 1 to
                ' 3 are fetched. With 0 orders lastPage is 0, and the loop stops after the first
                ' request.
                Dim lastPage As Long = (totalCount + pageSize - 1) \ pageSize

                ' The page is saved before the loop test, so at least one page file is always
                ' written.
                m_State.WriteFile(OutBasename & "-partial-" & i & ".xml", JsonResponse.PrettyPrint)

                i += 1
                If i > lastPage Then Exit Do
            Loop
        End Sub

        ''' <summary>
        ''' Adds a "type" attribute only when Type is non-blank, matching the object/array markers
        ''' used in the parsed JSON layout.
        ''' </summary>
        Private Function CreateElement(Doc As Xml.XmlDocument, Name As String, Type As String) As Xml.XmlElement
            Dim result As Xml.XmlElement = Doc.CreateElement(Name)
            If Type <> "" Then
                Dim attr As Xml.XmlAttribute = Doc.CreateAttribute("type")
                attr.Value = Type
                result.Attributes.Append(attr)
            End If

            Return result

        End Function


        ''' <summary>
        ''' Wraps a single-object reply as a one-item array, so a customer file has the same
        ''' /root/items/item shape as the list replies read elsewhere.
        ''' </summary>
        Private Function SingletonToArray(Xml As String) As XPathParserXmlDocument

            ' Change data:    <root><a>b</a></root>
            ' to:             <root><items><item><a>b</a></item></items></root>

            Dim XmlIn As New XPathParserXmlDocument(Xml)
            Dim Doc As New System.Xml.XmlDocument
            Dim Root As System.Xml.XmlElement = CreateElement(Doc, "root", "object")
            Doc.AppendChild(Root)
            Dim Items As System.Xml.XmlElement = CreateElement(Doc, "items", "array")
            Root.AppendChild(Items)
            Dim ItemNode As System.Xml.XmlElement = CreateElement(Doc, "item", "object")
            Items.AppendChild(ItemNode)
            ' Copies every child of the input root under the single item node, so each field keeps
            ' its name and value.
            ItemNode.CopyAndAddChildren(XmlIn.Select("/root/*"))

            Return New XPathParserXmlDocument(Doc)
        End Function

        ''' <summary>
        ''' Fetches one customer by id (URL-escaped) and writes it, reshaped by SingletonToArray, to
        ''' "&lt;OutBasename&gt;.xml".
        ''' </summary>
        Public Sub DownloadCustomer(CustomerID As String, OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            Dim requestUrl As String = Url("rest/V1/customers/" & EscapeURL(CustomerID))
            Dim Response As String = m_XmlRpc.GetRequestReturnString(requestUrl, m_State, OutBasename, AdditionalHeaders,
                Username, Password, False)
            Dim JsonResponse As New JsonParser(Response)
            CheckForErrors(JsonResponse)

            Dim Output As XPathParserXmlDocument = SingletonToArray(JsonResponse.PrettyPrint)
            m_State.WriteFile(OutBasename & ".xml", Output.PrettyPrint)

        End Sub

        ''' <summary>
        ''' Floor rounds toward negative infinity: 3.7 becomes 3 and -0.5 becomes -1.
        ''' </summary>
        Private Shared Function RoundQuantity(Quantity As Object) As Decimal
            ' Quantities are rounded down to whole numbers.
            Return Math.Floor(CDec2(Quantity))
        End Function

        Private Shared Function QuantityToString(Quantity As Object) As String
            ' "F0" prints no decimals, so 3.7 is sent as 3.
            Return RoundQuantity(Quantity).ToString("F0")
        End Function

        Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            ' This uploads inventory only.  The prices are handled by the web site.
            ' Use PUT with the JSON body: {"stockItem":{"qty":10}}


            Dim Counter As Integer = 1
            ' One PUT per row. Counter numbers the files by row position, and it is also advanced
            ' for rows that are skipped.
            For Each updateRow In ProductAvailability.Rows
                Try
                    ' Update inventory
                    Dim Body As String = "{""stockItem"":{""qty"":" & QuantityToString(updateRow("Quantity")) & "}}"
                    ' Stock is set on stock item 1 of the product named by the row's SKU, escaped
                    ' for the URL path.
                    Dim Response As String = m_XmlRpc.PutRequestReturnString(Url("rest/V1/products/" & EscapeURL(updateRow("SKU") & "") & "/stockItems/1"), Body, m_State,
                                                                            "export-inventory-" & Counter,
                                                                            "application/json",
                                                                            AdditionalHeaders,
                                                                            Username, Password, False)
                    Dim JsonResponse As New JsonParser(Response)
                    CheckForErrors(JsonResponse)

                    m_State.WriteFile("export-inventory-" & Counter & ".xml", JsonResponse.PrettyPrint)
                Catch ex As ACCTivateHttpRequestException
                    ' A 404 skips only that product and the loop moves on. Any other HTTP failure
                    ' is rethrown and stops the remaining rows.
                    If ex.StatusCode = 404 Then
                        ' Item not found.  This can be due to a mapping error, or if a product is deleted from the web store.
                        ' Possibly other situations as well (for example, web store has set the product to a disabled status?)
                    Else
                        Throw
                    End If

                End Try

                Counter += 1
            Next
        End Sub

        ''' <summary>
        ''' Handles each distinct web order once. It looks up the order's existing shipments, then
        ''' for each package either adds a missing tracking number to the shipment it matches or
        ''' creates a new shipment that carries the tracking number.
        ''' </summary>
        Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            Dim Orders As List(Of String) = TrackingNumbers.Orders.UniqueValues(Of String)("WebOrderNumber")
            ' Both views are sorted on WebOrderNumber, so FindRow and FindDataRows can search them
            ' by the key taken from Orders.
            Dim OrdersView As New DataView(TrackingNumbers.Orders, "", "WebOrderNumber", DataViewRowState.CurrentRows)
            Dim PackagesView As New DataView(TrackingNumbers.Packages, "", "WebOrderNumber", DataViewRowState.CurrentRows)
            Dim RequestCounter As Integer = 1
            ' Three separate counters number the get, create and add-tracking files, so each kind
            ' has its own sequence.
            Dim CreateShipmentCounter = 1
            Dim AddTrackingNumberCounter = 1
            For Each key In Orders
                Dim OrderRow As DataRow = OrdersView.FindRow(key)
                Dim WebOrderID As String = CStr2(OrderRow("WebOrderID"))
                ' Orders without a web order id cannot be matched in the store and are skipped.
                If WebOrderID = "" Then Continue For

                Dim f As FilterOperator = New ComparisonOperator("order_id", "=", WebOrderID)
                Dim q As String
                q = MagentoV2RestFilters.ToMagentoFilter(f)
                If Left(q, 1) = "&" Then q = "?" & Mid(q, 2)

                ' Use this to get the shipment id
                Dim requestUrl As String = Url & If(Right(Url, 1) <> "/", "/", "") & "rest/V1/shipments" & q
                ' Fetches all shipments whose order_id equals this order's web id. Their entity_id
                ' and tracks are compared with the packages below.
                Dim Response = m_XmlRpc.GetRequestReturnString(requestUrl, m_State, "export-shipments-get-shipments-" & RequestCounter, AdditionalHeaders,
                                            Username, Password, False)
                Dim JsonResponse As New JsonParser(Response)
                CheckForErrors(JsonResponse)

                ' A non-numeric WebOrderID gives -1 here, and that order's packages are then left
                ' alone, since the ship and track bodies need a numeric order id.
                Dim lOrderID As Long = CLng2(OrdersView.FindRow(key)("WebOrderID"), -1)
                m_State.WriteFile("export-shipments-get-shipments-" & RequestCounter & ".xml", JsonResponse.PrettyPrint)
                RequestCounter += 1

                If lOrderID <> -1 Then
                    Dim Packages As DataRow() = PackagesView.FindDataRows(key)
                    If Not Packages Is Nothing Then
                        For Each p In Packages
                            Dim shipmentPackGuid As Guid = p("GUIDShipmentPack")
                            Dim foundPackage As Boolean = False
                            Dim foundPackageNode As Xml.XPath.XPathNavigator = Nothing
                            ' WebPackageID is the shipment id saved by SetWebPackageID on an
                            ' earlier run. When it is blank, or no longer among the order's
                            ' shipments, a new shipment is created.
                            Dim PackageEntityID As String = CStr2(p("WebPackageID"))
                            ' Look for the shipment in the response.
                            If Not PackageEntityID = "" Then
                                Dim nodes = JsonResponse.Select("/root/items/item")
                                While nodes.MoveNext
                                    Dim nodeEntityID = JsonResponse.GetXPathValue(nodes.Current, "entity_id")

                                    ' The comparison ignores case and stops at the first shipment
                                    ' whose entity_id matches.
                                    If String.Equals(nodeEntityID, PackageEntityID, StringComparison.InvariantCultureIgnoreCase) Then
                                        foundPackage = True
                                        foundPackageNode = nodes.Current
                                        Exit While
                                    End If
                                End While
                            End If

                            If foundPackage Then
                                ' Get tracking numbers for the tracking number part of the post.
                                Dim trackingNumber As String = CStr2(p("TrackingNumber"))
                                Dim trackingCode As String = CStr2(p("Carrier"))
                                Dim trackingTitle As String = CStr2(p("CarrierDescription"))

                                ' Then loop through the tracking numbers, and verify the tracking number isn't already present
                                Dim foundTrackingNumber As Boolean = False
                                If foundPackage Then
                                    Dim trackingNodes = JsonResponse.Select(foundPackageNode, "tracks/item")
                                    While trackingNodes.MoveNext
                                        Dim nodeTrackingTrackingNumber = JsonResponse.GetXPathValue(trackingNodes.Current, "tracking_number")

                                        ' An existing track with the same number, compared without
                                        ' regard to case, means nothing is posted, so repeated
                                        ' runs do not add duplicate tracks.
                                        If String.Equals(nodeTrackingTrackingNumber, trackingNumber, StringComparison.InvariantCultureIgnoreCase) Then
                                            foundTrackingNumber = True
                                            Exit While

                                        End If
                                    End While
                                End If

                                ' If the tracking number isn't found, add it.
                                If Not foundTrackingNumber Then
                                    ' Adds one track to the matched shipment. The order id and
                                    ' shipment id go in as bare numbers, and the text fields are
                                    ' JSON-encoded.
                                    Dim body As String = _
                                        "{ ""order_id"": " & lOrderID & ", ""entity_id"": " & PackageEntityID & ", ""track_number"": " & JsonParser.ToJson(trackingNumber) & ", ""title"": " & JsonParser.ToJson(trackingTitle) & ", ""carrier_code"": " & JsonParser.ToJson(trackingCode) & " }"

                                    requestUrl = Url & If(Right(Url, 1) <> "/", "/", "") & "rest/V1/shipment/track"
                                    Response = m_XmlRpc.PostRequestReturnString(
                                        requestUrl,
                                        body.ToString, m_State,
                                        "export-shipments-add-tracking-number-" & AddTrackingNumberCounter,
                                        "application/json",
                                        AdditionalHeaders,
                                        Username, Password, False)
                                    Dim postResponse As New JsonParser(Response)
                                    CheckForErrors(postResponse)

                                    m_State.WriteFile("export-shipments-add-tracking-number-" & AddTrackingNumberCounter & ".xml", postResponse.PrettyPrint)
                                    AddTrackingNumberCounter += 1
                                End If

                            Else
                                ' Create shipment here:

                                Dim itemsList As New System.Text.StringBuilder
                                itemsList.Append("{ ""items"": [")
                                ' Only items with a WebOrderLineID are listed, each with its order
                                ' line id (0 if non-numeric) and quantity. If none qualify, the
                                ' items array is sent empty.
                                Dim items As DataRowView() = TrackingNumbers.FindItemsByPackage(p)
                                If Not items Is Nothing Then
                                    Dim first As Boolean = True
                                    For Each rowItem As DataRowView In items
                                        If CStr2(rowItem("WebOrderLineID")) <> "" Then
                                            If Not first Then itemsList.Append(",")
                                            first = False
                                            itemsList.Append(" { ""order_item_id"": ")
                                            itemsList.Append(JsonParser.ToJson(CLng2(rowItem("WebOrderLineID"), 0)))
                                            itemsList.Append(", ""qty"": ")
                                            itemsList.Append(JsonParser.ToJson(rowItem("Quantity")))
                                            itemsList.Append(" }")
                                        End If
                                    Next rowItem
                                End If
                                ' The body asks the store to notify the customer, and it puts the
                                ' package's tracking number on the new shipment in the same call.
                                itemsList.Append(" ], ""notify"": true, ""appendComment"": false, ""tracks"": [")
                                itemsList.Append(" { ""track_number"": ")
                                itemsList.Append(JsonParser.ToJson(CStr2(p("TrackingNumber"))))
                                itemsList.Append(", ""title"": ")
                                itemsList.Append(JsonParser.ToJson(CStr2(p("CarrierDescription"))))
                                itemsList.Append(", ""carrier_code"": ")
                                itemsList.Append(JsonParser.ToJson(CStr2(p("Carrier"))))
                                itemsList.Append(" }")
                                itemsList.Append(" ] }")

                                requestUrl = Url & If(Right(Url, 1) <> "/", "/", "") & "rest/V1/order/" & lOrderID & "/ship"
                                Response = m_XmlRpc.PostRequestReturnString(requestUrl, itemsList.ToString, m_State,
                                                                             "export-shipments-create-shipment-" & CreateShipmentCounter,
                                                                             "application/json",
                                                                             AdditionalHeaders,
                                                                             Username, Password, True)
                                Dim postResponse As New JsonParser(Response)
                                ' Errors here are logged as warnings instead of thrown, so one
                                ' failed shipment does not stop the other packages and orders.
                                Dim b As Boolean = CheckForErrors(postResponse, False)

                                m_State.WriteFile("export-shipments-create-shipment-" & CreateShipmentCounter & ".xml", postResponse.PrettyPrint)
                                CreateShipmentCounter += 1

                                If Not b Then
                                    ' On success the reply's root value is the new shipment id.
                                    ' Saving it lets the next run find this shipment and only add
                                    ' tracking.
                                    PackageEntityID = postResponse.GetValue("/root")
                                    If PackageEntityID <> "" Then
                                        SetWebPackageID(shipmentPackGuid, PackageEntityID)
                                    End If
                                End If


                            End If
                        Next p
                    End If
                End If

            Next
        End Sub

        ''' <summary>
        ''' Stores the store's shipment id against the local package, using parameters keyed by the
        ''' package GUID.
        ''' </summary>
        Private Sub SetWebPackageID(GUIDShipmentPack As Guid, WebPackageID As String)
            Dim str As String = "UPDATE tbShipmentPack SET WebPackageID = @WebPackageID WHERE GUIDShipmentPack = @GUIDShipmentPack"
            Dim cmd As New SqlCommand(str)
            cmd.Parameters.Add("@WebPackageID", SqlDbType.VarChar).Value = WebPackageID
            cmd.Parameters.Add("@GUIDShipmentPack", SqlDbType.UniqueIdentifier).Value = GUIDShipmentPack
            m_State.Session.Connections.ExecuteADODotNetCommand(cmd)
        End Sub

        ''' <summary>
        ''' Maps each order row to a store status and posts it as a status-history comment only when
        ''' it differs from the status the store reports now.
        ''' </summary>
        Public Sub UploadOrderStatusChanges(StatusChanges As OrderStatusChanges) Implements IUploadOrderStatusChanges.UploadOrderStatusChanges
            Dim Counter As Integer = 1
            For Each status As DataRow In StatusChanges.Orders.Rows
                Dim Status2 As String
                ' The order of the checks sets the priority: a cancelled order is "canceled" even
                ' if it is marked completed, and completion outranks a credit status.
                If CStr2(status("OrderStatus")) = "X" Then
                    Status2 = "canceled"
                ElseIf FalseIfNull(status("Completed")) Then
                    Status2 = "complete"
                ElseIf CStr2(status("CreditStatus")) <> "" Then
                    ' "holded" is the literal status value sent to the store.
                    Status2 = "holded"
                Else
                    Status2 = "processing"
                End If

                ' get the current order status
                Dim WebOrderID As String = CStr2(status("WebOrderID"))
                Dim Response As String = m_XmlRpc.GetRequestReturnString(Url("rest/V1/orders/" & EscapeURL(WebOrderID)),
                                                                        m_State,
                                                                        "export-order-query-status-" & Counter,
                                                                        AdditionalHeaders,
                                                                        Username, Password, False)
                Dim JsonResponse As New JsonParser(Response)
                CheckForErrors(JsonResponse)
                Dim CurrentStatus As String = JsonResponse.GetValue("/root/status")
                ' Skipping an unchanged status avoids adding a history comment on every run.
                ' Counter still advances, so file numbers follow row position.
                If CurrentStatus <> Status2 Then
                    Dim Body As String = "{ ""statusHistory"": { ""status"": " & JsonParser.ToJson(Status2) & " } }"
                    Response = m_XmlRpc.PostRequestReturnString(Url("rest/V1/orders/" & EscapeURL(WebOrderID) & "/comments"),
                                                                Body,
                                                                m_State,
                                                                "export-order-status-change-" & Counter,
                                                                "application/json",
                                                                AdditionalHeaders,
                                                                Username, Password, False)
                    JsonResponse = New JsonParser(Response)
                    CheckForErrors(JsonResponse)

                    m_State.WriteFile("export-order-status-change-" & Counter & ".xml", JsonResponse.PrettyPrint)

                End If

                Counter += 1
            Next
        End Sub

        ''' <summary>
        ''' Hands the work to the decryptor created in the constructor with this connector's log.
        ''' </summary>
        Public Function DecryptCCNumber(Key As String, Value As String) As String Implements IDecryptCCNumbers.DecryptCCNumber
            ' CC encryption
            Return m_CCDecryptor.DecryptCCNumber(Key, Value)
        End Function

        ' Convert to/from UTC
        Public Function FormatDate(Value As Date) As String Implements IConvert.FormatDate
            ' Local time is converted to UTC first, so the store always receives UTC text in
            ' DateTimeFormat.
            Return Value.ToUniversalTime.ToString(DateTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function TryParseDate(Value As String, ByRef Result As Date) As Boolean Implements IConvert.TryParseDate
            ' The text must match DateTimeFormat exactly. AssumeUniversal reads it as UTC, and
            ' without AdjustToUniversal the result comes back as local time, which undoes
            ' FormatDate.
            Return Date.TryParseExact(Value, DateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal, Result)
        End Function

        ''' <summary>
        ''' Numbers and dates exchanged with this store use the invariant culture, the same culture
        ''' the date methods above use.
        ''' </summary>
        Public ReadOnly Property CultureInfo() As CultureInfo Implements IConvert.CultureInfo
            Get
                Return System.Globalization.CultureInfo.InvariantCulture
            End Get
        End Property

        Public ReadOnly Property DateTimeFormat As String Implements IConvert.DateTimeFormat
            Get
                Return m_DateTimeFormat
            End Get
        End Property


    End Class
End Namespace
