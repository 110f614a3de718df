' Exchanges data between the accounting side and a web store's JSON REST API. Orders, order
' addresses and customers are downloaded into XML files in the temp directory, and inventory
' quantities and shipments are uploaded. Every call goes through PerformRequest. It sends the
' auth-token header and turns the JSON reply into a JsonParser whose list sits at a fixed XPath.
' It also waits and retries on throttling and throws on other error codes. Each page of an order
' download runs in a fixed order: it saves the order headers, fetches the referenced addresses
' into numbered files, and then CombineOrders merges them into one file for that page. Uploads run
' their lookups first (inventory settings, shipping methods, existing shipments) and then send one
' request per inventory row, per package and per completed order.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange

''' <summary>
''' Each interface method below writes its results as files through m_State or sends them to the
''' store. No state is kept between calls apart from the shared request helper.
''' </summary>
Public Class SparkPayConnector
    Inherits ShoppingCartConnector
    Implements IDownloadOrdersByDateRange
    Implements IDownloadOrders
    Implements IDownloadCustomers
    Implements IUploadInventory
    Implements IUploadShipments

    Public Sub New(ByVal State As ConnectorState)
        MyBase.New(State)
    End Sub

    ''' <summary>
    ''' One request helper is shared by every call this connector makes, including retries after
    ''' throttling.
    ''' </summary>
    Private m_XmlRpc As New XmlRpc

    ''' <summary>
    ''' Resolves an API path against the store URL from the connection template.
    ''' </summary>
    Private Function Uri(ByVal Page As String) As String
        Return CombineUris(m_State.Template.Url, Page)
    End Function

    Protected Shared Function CombineUris(ByVal BaseDirectory As String, ByVal RelativePath As String) As String
        Return New System.Uri(New System.Uri(BaseDirectory & If(Microsoft.VisualBasic.Right(BaseDirectory, 1) = "/", "", "/")), RelativePath).AbsoluteUri
    End Function

    ''' <summary>
    ''' A new dictionary is built on each read, so every request carries the template's Password as
    ''' the auth token and callers cannot alter a shared copy.
    ''' </summary>
    Private ReadOnly Property Headers() As Generic.Dictionary(Of String, String)
        Get
            Dim NewHeader As New Generic.Dictionary(Of String, String)
            NewHeader.Add("X-AC-Auth-Token", m_State.Template.Password)
            Return NewHeader
        End Get
    End Property

    ''' <summary>
    ''' Applies the same list wrapping as PerformRequest and returns the result as formatted XML,
    ''' for callers that hold raw JSON.
    ''' </summary>
    Public Shared Function ToNormalizedXml(ByVal Json As String, ByVal ListNodeName As String) As String
        Return CreateNormalizedParser(Json, ListNodeName).PrettyPrint()
    End Function

    ''' <summary>
    ''' When a list name is given but the reply has no array under that name (a single object or an
    ''' error body), the whole JSON is wrapped as a one-element array under that name. For example,
    ''' {"status_code":429} with "orders" becomes {"orders":[{"status_code":429}]}, so the status is
    ''' found at the same path a list reply uses.
    ''' </summary>
    Private Shared Function CreateNormalizedParser(ByVal Json As String, ByVal ListNodeName As String) As JsonParser
        Dim Parser = New JsonParser(Json)
        If ListNodeName <> "" AndAlso Not Parser.Exists("/root/" & ListNodeName) Then Parser = New JsonParser("{ """ & ListNodeName & """: [ " & Json & " ] }")
        Return Parser
    End Function

    ''' <summary>
    ''' Gives the XPath of the first list element, or of the root when no list name is given.
    ''' "orders" gives "/root/orders/item" and "" gives "/root". PerformRequest appends field names
    ''' to it.
    ''' </summary>
    Private Shared Function XPathPrefix(ByVal ListNodeName As String) As String
        Return "/root" & If(ListNodeName <> "", "/" + ListNodeName + "/item", "")
    End Function

    ''' <summary>
    ''' Sends one request and returns the normalized reply. A 429 status sleeps and re-sends without
    ''' limit. A 404 is returned only when Ignore404 is set, and a 204 is returned as success. Any
    ''' other non-empty status_code throws with the status, message and details. A reply with no
    ''' status_code at the prefix, such as a normal list whose items lack that field, is returned as
    ''' is.
    ''' </summary>
    Private Function PerformRequest(ByVal Uri As String, ByVal Method As String, ByVal Request As String, ByVal Name As String, Optional ByVal ArrayName As String = "", Optional ByVal Ignore404 As Boolean = False) As JsonParser
Retry:

        ' A JSON content type is sent only for PUT and POST, since GET requests here carry no
        ' body.
        Dim Response = m_XmlRpc.PerformRequest(Uri, Method, Request, m_State.TempDirectory, Name,
                                         m_State.Template.WriteLog,
                                         If(Common.IsIn(UCase(Method), "PUT", "POST"), "application/json", ""),
                                         Headers, "", "", True, 0, Nothing)

        ' SparkPay may or may not be the cause of this issue.  The integration's exception 
        ' handling in the data exchange button will display a traditional Microsoft Exception 
        ' similar to the following:
        '   "An unhandled exception of type 'System.Runtime.InteropServices.COMException' occurred in stdole.dll"
        ' This could be caused by the local machine running out of resources such as memory or file handles.
        ' This may not be related to the integration itself.
        ' See:
        '   http://stackoverflow.com/questions/4554372/thrown-exception-is-unhandled-by-user-code

        Dim Prefix As String = XPathPrefix(ArrayName)
        ' The reply is normalized with the same list name that built Prefix, so the status lookup
        ' below reads the field from the wrapped error object or from the first real list item.
        Dim Result = CreateNormalizedParser(Response, ArrayName)

        ' Check results
        Dim StatusCode As String = Result.GetValue(Prefix & "/status_code")

        If StatusCode = "429" Then

            m_State.Log.LogNote("SparkPay declined webservice request due to throttling, will try again in 30 seconds.", Log.EntryType.InformationNote, False, Nothing, False)

            ' The whole request is repeated from Retry after the pause, with the same body and
            ' file name.
            System.Threading.Thread.Sleep(30000)

            GoTo Retry

        Else

            ' Lookups that may legitimately find nothing pass Ignore404, so a missing record
            ' yields a parser the caller can inspect instead of an exception.
            If Ignore404 AndAlso StatusCode = "404" Then Return Result

            ' present a 204 return code with no data as a successful completion
            If StatusCode = "204" Then Return Result

            ' A non-empty status that is not 204 or 429, and not a 404 that the caller chose to
            ' ignore, stops the whole operation.
            If StatusCode <> "" Then Throw New ACCTivateException(StatusCode & " " & Result.GetValue(Prefix & "/message") & " " & Result.GetValue(Prefix & "/details"))

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Merges one downloaded page of orders with its address files. It reads
    ''' PartialBaseName-headers.xml and gives every order an empty addresses element. It then reads
    ''' PartialBaseName-addresses-1.xml, -2.xml and so on, and copies each address into every order
    ''' whose shipping or billing address id matches. The merged document is written to
    ''' PartialBaseName.xml.
    ''' </summary>
    Private Sub CombineOrders(ByVal PartialBaseName As String)
        Dim HeadersDoc As XPathParserXmlDocument
        Dim Path As String = m_State.TempDirectory & "\" & PartialBaseName & "-headers.xml"
        Using Reader As XmlReader = XmlReader.Create(Path)
            HeadersDoc = New XPathParserXmlDocument(Reader)
        End Using

        ' The addresses element is added to every order before any file is read, so orders with no
        ' matching address, or pages that had no address ids at all, still end up with an empty
        ' addresses node.
        Dim Nodes As XPathNodeIterator = HeadersDoc.Select("/root/orders/item")

        ' Create an addresses node 
        Do While Nodes.MoveNext
            Dim NewNode As XmlElement = HeadersDoc.Doc.CreateElement("addresses")
            Nodes.Current.GetNode().AppendChild(NewNode)
        Loop

        Dim i As Integer = 1
        Do
            Path = m_State.TempDirectory & "\" & PartialBaseName & "-addresses-" & i & ".xml"
            ' Numbering must be contiguous from 1, as written by DownloadOrderAddresses, because
            ' reading stops at the first missing number.
            If Not IO.File.Exists(Path) Then Exit Do

            Dim ItemsDoc As XPathParserXmlDocument
            Using Reader As XmlReader = XmlReader.Create(Path)
                ItemsDoc = New XPathParserXmlDocument(Reader)

                Dim Items As XPathNodeIterator = ItemsDoc.Select("/root/addresses/item")
                Do While Items.MoveNext

                    ' Create the filter
                    Dim KeyValue As String = ItemsDoc.GetXPathValue(Items.Current, "id")

                    ' One address can be copied into several orders. An order whose shipping and
                    ' billing ids are equal matches once and receives a single copy.
                    Nodes = HeadersDoc.Select("/root/orders/item[order_shipping_address_id='" & KeyValue & "' or order_billing_address_id='" & KeyValue & "']/addresses")
                    Do While Nodes.MoveNext
                        Nodes.Current.CopyAndAddChild(Items.Current)
                    Loop
                Loop
            End Using
            i = i + 1
        Loop

        ' Save out the headers file
        Using Writer As XmlWriter = New XmlTextWriter(m_State.TempDirectory & "\" & PartialBaseName & ".xml", Encoding.UTF8)
            HeadersDoc.Doc.WriteTo(Writer)
        End Using
    End Sub

#Region "Common Download Methods"

    ''' <summary>
    ''' Downloads orders by ordered date, ten per page, following next_page links. Page n produces
    ''' OutBasename-partial-n.xml with items, payments, shipments, custom fields and addresses
    ''' merged in.
    ''' </summary>
    Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
        Dim n As Integer = 1
        Dim PartialBaseName As String
        Dim Parser As JsonParser
        ' With both dates the filter reads "gte:<start>+AND+lte:<end>". With only a start date it
        ' reads "gte:<start>", and with no dates ordered_at is left empty.
        Dim self As String = Uri("/api/v1/orders?count=10&expand=items,payments,shipments,custom_fields&ordered_at=" &
                                    If(StartOrderDate.HasValue, "gte:" & JsonParser.ToDateTime(StartOrderDate.Value), "") &
                                    If(StartOrderDate.HasValue And EndOrderDate.HasValue, "+AND+", "") &
                                    If(EndOrderDate.HasValue, "lte:" & JsonParser.ToDateTime(EndOrderDate.Value), ""))

        Do While self <> ""
            PartialBaseName = OutBasename & "-partial-" & n
            Parser = PerformRequest(self, "GET", "", PartialBaseName, "orders")

            ' The headers file must be written before CombineOrders runs, because that method
            ' reads it back from disk and merges the address files into it.
            m_State.WriteFile(PartialBaseName & "-headers.xml", Parser.PrettyPrint())
            DownloadOrderAddresses(Parser, PartialBaseName)
            CombineOrders(PartialBaseName)

            ' get next url
            self = Parser.GetValue("/root/next_page")
            n = n + 1
        Loop
    End Sub

    ''' <summary>
    ''' Downloads specific orders in batches of ten ids joined with +OR+. For example, 23 order
    ''' numbers give three requests of 10, 10 and 3, saved as partial-1 to partial-3. No next_page
    ''' link is followed, since count=10 already covers a whole batch. An empty list makes no
    ''' requests.
    ''' </summary>
    Public Sub DownloadOrders(ByVal OrderNumbers As System.Collections.Generic.List(Of String), ByVal OutBasename As String) Implements IDownloadOrders.DownloadOrders
        Dim Parser As JsonParser
        Dim PartialBaseName As String
        Dim n As Integer = 1
        Dim FilterString As New Text.StringBuilder
        Dim SubSet As Integer
        Dim iOrders As Integer = 0
        Do While iOrders < OrderNumbers.Count
            SubSet = 0
            FilterString.Clear()
            ' The inner loop stops at ten ids or at the end of the list, whichever comes first,
            ' and the outer loop resumes at the same index.
            Do While iOrders < OrderNumbers.Count And SubSet < 10
                If FilterString.Length > 0 Then FilterString.Append("+OR+")
                FilterString.Append("eq:")
                FilterString.Append(EscapeURL(OrderNumbers(iOrders)))
                iOrders = iOrders + 1
                SubSet = SubSet + 1
            Loop
            PartialBaseName = OutBasename & "-partial-" & n

            Parser = PerformRequest(
                Uri("/api/v1/orders?count=10&expand=items,payments,shipments,custom_fields&id=" & FilterString.ToString()),
                "GET", "", PartialBaseName, "orders")

            m_State.WriteFile(PartialBaseName & "-headers.xml", Parser.PrettyPrint())

            DownloadOrderAddresses(Parser, PartialBaseName)
            CombineOrders(PartialBaseName)

            n = n + 1
        Loop
    End Sub

#End Region

    ''' <summary>
    ''' Collects every value at /root/orders/id in the given reply and passes them to the list
    ''' overload.
    ''' </summary>
    Private Sub DownloadOrderItems(ByVal Parser As JsonParser, ByVal OutBasename As String)
        Dim OrderNumbers As New System.Collections.Generic.List(Of String)
        OrderNumbers.Clear()
        Dim OrderNumbersIterator As XPathNodeIterator = Parser.Select("/root/orders/id")
        Do While OrderNumbersIterator.MoveNext()
            OrderNumbers.Add(OrderNumbersIterator.Current.Value)
        Loop

        DownloadOrderItems(OrderNumbers, OutBasename)
    End Sub

    ''' <summary>
    ''' Requests the items for all given orders in one filter, with no batching, and follows
    ''' next_page links. Each page is written to OutBasename-details-n.xml. A null or empty list
    ''' sends nothing.
    ''' </summary>
    Private Sub DownloadOrderItems(ByVal OrderNumbers As System.Collections.Generic.List(Of String), ByVal OutBasename As String)
        If OrderNumbers Is Nothing OrElse OrderNumbers.Count = 0 Then Exit Sub

        Dim FilterString As New Text.StringBuilder
        For Each OrderNumber As String In OrderNumbers
            If FilterString.Length > 0 Then FilterString.Append("+OR+")
            FilterString.Append("eq:")
            FilterString.Append(EscapeURL(OrderNumber))
        Next

        Dim NextPageUri As String = Uri("/api/v1/order_items?order_id=" & FilterString.ToString())
        Dim PartialBaseName As String
        Dim Parser As JsonParser
        Dim n As Integer = 1
        Do While NextPageUri <> ""
            PartialBaseName = OutBasename & "-details-" & n
            Parser = PerformRequest(NextPageUri, "GET", "", PartialBaseName, "order_items")

            m_State.WriteFile(PartialBaseName & ".xml", Parser.PrettyPrint())

            ' get next url
            NextPageUri = Parser.GetValue("/root/next_page")
            n = n + 1
        Loop
    End Sub

    ''' <summary>
    ''' The union XPath gathers both shipping and billing address ids from every order on the page.
    ''' Duplicates are dropped, so an address shared by two orders, or used as both billing and
    ''' shipping, is requested only once.
    ''' </summary>
    Private Sub DownloadOrderAddresses(ByVal Parser As JsonParser, ByVal OutBasename As String)

        Dim AddressIds As New System.Collections.Generic.List(Of String)
        Dim i As XPathNodeIterator = Parser.Select("/root/orders/item/order_shipping_address_id|/root/orders/item/order_billing_address_id")
        Do While i.MoveNext()
            If Not AddressIds.Contains(i.Current.Value) Then AddressIds.Add(i.Current.Value)
        Loop

        DownloadOrderAddresses(AddressIds, OutBasename)

    End Sub

    ''' <summary>
    ''' Requests all given addresses in one filter and follows paging. Page n is written to
    ''' OutBasename-addresses-n.xml, which is the numbering CombineOrders reads from 1 upward. When
    ''' there are no ids, no file is written and CombineOrders finds none.
    ''' </summary>
    Private Sub DownloadOrderAddresses(ByVal AddressIds As System.Collections.Generic.List(Of String), ByVal OutBasename As String)
        If AddressIds Is Nothing OrElse AddressIds.Count = 0 Then Exit Sub

        Dim FilterString As New Text.StringBuilder
        For Each AddressId As String In AddressIds
            If FilterString.Length > 0 Then FilterString.Append("+OR+")
            FilterString.Append("eq:")
            FilterString.Append(EscapeURL(AddressId))
        Next

        Dim NextPageUri As String = Uri("/api/v1/order_addresses?id=" & FilterString.ToString())
        Dim PartialBaseName As String
        Dim Parser As JsonParser
        Dim n As Integer = 1
        Do While NextPageUri <> ""
            PartialBaseName = OutBasename & "-addresses-" & n
            Parser = PerformRequest(NextPageUri, "GET", "", PartialBaseName, "addresses")

            m_State.WriteFile(PartialBaseName & ".xml", Parser.PrettyPrint())

            ' get next url
            NextPageUri = Parser.GetValue("/root/next_page")

            n = n + 1
        Loop
    End Sub

    ''' <summary>
    ''' Downloads customers in batches of ten ids, the same way the order-number overload batches
    ''' orders, with addresses, custom fields and reward points expanded. Only page 1 of each batch
    ''' is requested, and each batch is saved directly as OutBasename-partial-n.xml without any
    ''' merging.
    ''' </summary>
    Public Sub DownloadCustomers(ByVal CustomerIDs As System.Collections.Generic.List(Of String), ByVal OutBasename As String) Implements IDownloadCustomers.DownloadCustomers
        Dim n As Integer = 1
        Dim PartialBaseName As String
        Dim FilterString As New Text.StringBuilder
        Dim SubSet As Integer
        Dim iOrders As Integer = 0
        Do While iOrders < CustomerIDs.Count
            SubSet = 0
            FilterString.Clear()
            Do While iOrders < CustomerIDs.Count And SubSet < 10
                If FilterString.Length > 0 Then FilterString.Append("+OR+")
                FilterString.Append("eq:")
                FilterString.Append(EscapeURL(CustomerIDs(iOrders)))
                iOrders = iOrders + 1
                SubSet = SubSet + 1
            Loop
            PartialBaseName = OutBasename & "-partial-" & n
            Dim Parser As JsonParser
            Parser = PerformRequest(Uri("/api/v1/customers?expand=addresses,custom_fields,reward_points&page=1&id=" & FilterString.ToString()), "GET", "", PartialBaseName, "customers")

            m_State.WriteFile(PartialBaseName & ".xml", Parser.PrettyPrint())

            n = n + 1
        Loop
    End Sub

    ' SparkPay does not accept fractional quantities, so round to lower whole amount
    Private Shared Function RoundQuantity(ByVal Quantity As Object) As Decimal
        ' Floor rounds toward negative infinity, so 2.7 becomes 2 and -0.5 becomes -1.
        Return Math.Floor(CDec2(Quantity))
    End Function

    Private Shared Function QuantityToString(ByVal Quantity As Object) As String
        ' After flooring, "F0" prints the value with no decimal part, so 3.9 is sent as "3".
        Return RoundQuantity(Quantity).ToString("F0")
    End Function

    ''' <summary>
    ''' Sets the stock quantity of each row's SKU and marks the product in stock when the rounded
    ''' quantity is positive. The in-stock status id is read once before the loop and reused for
    ''' every row.
    ''' </summary>
    Public Sub UploadInventory(ByVal ProductAvailability As System.Data.DataTable) Implements IUploadInventory.UploadInventory
        ' retrieve the inventory settings
        Dim Parser As JsonParser
        Dim RequestBody As String

        Parser = PerformRequest(Uri("/api/v1/inventory/settings"), "GET", "", "export-inventory-get-inventory-settings")
        Dim InStockProductStatusId As String = Parser.GetValue("/root/in_stock_product_status_id")

        Dim i As Integer = 1
        For Each Row In ProductAvailability.Rows

            ' set inventory quantity

            RequestBody = "{ " &
                " ""item_number"": " & JsonParser.ToJson(Row("SKU")) & "," &
                "  ""quantity"": " & QuantityToString(Row("Quantity")) &
                "}"

            ' A 404 is tolerated so that one unknown SKU does not stop the remaining rows. The
            ' reply is normalized at the root because no list name is passed, and its id is read
            ' next.
            Parser = PerformRequest(Uri("/api/v1/inventory/set"), "POST", RequestBody, "export-inventory-" & i, , True)

            Dim ProductId As String = Parser.GetValue("/root/id")

            ' The rounded value is compared, so a quantity of 0.9 is sent as 0 and does not
            ' activate the product. Rows at zero leave the product status unchanged.
            If RoundQuantity(Row("Quantity")) > 0 Then

                ' activate the inventory
                If InStockProductStatusId <> "" AndAlso ProductId <> "" Then

                    RequestBody = "{ " &
                        " ""product_status_id"": " & JsonParser.ToJson(CLng2(InStockProductStatusId)) &
                        "}"
                    Parser = PerformRequest(Uri("/api/v1/products/" & EscapeURL(ProductId)), "PUT", RequestBody, "export-inventory-set-product-status-" & i, , True)
                End If
            End If

            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Holds one resolved shipping method: its store id, whether it came from a provider service
    ''' ("provider") or a custom method ("custom"), and the name sent in the shipment body.
    ''' </summary>
    Private Class SparkPayShipmentMethod
        Public Sub New(ByVal ID As String, ByVal Type As String, ByVal Name As String)
            Me.ID = ID
            Me.Type = Type
            Me.Name = Name
        End Sub

        Public ID As String
        Public Type As String
        Public Name As String
    End Class

    ''' <summary>
    ''' Runs in four passes. It resolves each distinct carrier service to a store shipping method,
    ''' maps existing shipment names to their ids, posts one shipment per package, and then sets the
    ''' status of completed orders. The lookups must finish first, because the package pass reads
    ''' both dictionaries.
    ''' </summary>
    Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
        Dim Parser As JsonParser
        Dim RequestBody As String

        ' instantiate a list to hold our distinct shipment methods
        Dim Methods As New List(Of String)
        Dim ShipmentMethods As New Dictionary(Of String, SparkPayShipmentMethod)

        ' instantiate a list to hold our disticnt shipment ids
        Dim ShipmentIDs As New Dictionary(Of String, String)

        ' get all of the shipment methods
        For Each Row In TrackingNumbers.Packages.Rows

            ' ignore empty shipment methods
            ' only process each method once
            Dim Method As String = CStr2(Row("CarrierService"))
            ' Each non-empty carrier service is looked up only once, however many packages use it.
            If Method <> "" AndAlso Not Methods.Contains(Method) Then Methods.Add(Method)

        Next

        Dim n As Integer = 1
        For Each Method As String In Methods

            ' does this have a sparkpay shipping provider service
            Parser = PerformRequest(Uri("/api/v1/shipping_provider_services?identifier=eq:" & EscapeURL(Method)), "GET", "", "get-shipment-method-" & n, "services", True)
            n = n + 1

            Dim Iterator As XPathNodeIterator = Parser.Select("/root/services/item")
            ' Only the first match is used. When neither lookup finds the method, it stays out of
            ' ShipmentMethods and its packages are posted without any shipping method fields.
            If Iterator.MoveNext() Then

                ' if so, resolve the provider service to an id
                ShipmentMethods.Add(Method, New SparkPayShipmentMethod(Parser.GetXPathValue(Iterator.Current, "id"), "provider", Parser.GetXPathValue(Iterator.Current, "identifier")))
            Else
                ' or a custom shipping method
                Parser = PerformRequest(Uri("/api/v1/custom_shipping_methods?name=eq:" & EscapeURL(Method)), "GET", "", "get-shipment-method-" & n, "custom_shipping_methods", True)
                n = n + 1

                Iterator = Parser.Select("/root/custom_shipping_methods/item")
                If Iterator.MoveNext() Then

                    ' if so, resolve the custom shipping method to an id
                    ShipmentMethods.Add(Method, New SparkPayShipmentMethod(Parser.GetXPathValue(Iterator.Current, "id"), "custom", Parser.GetXPathValue(Iterator.Current, "name")))

                End If
            End If
        Next

        ' get all of the shipment ids
        n = 1
        ' Collects the shipments that already exist for each order, keyed by shipment name. Names
        ' are not scoped by order, so the first id seen for a name is the one kept.
        For Each Row In TrackingNumbers.Orders.Rows

            Dim OrderNumber As String = Row("WebOrderNumber")

            Parser = PerformRequest(Uri("/api/v1/order_shipments?order_id=eq:" & EscapeURL(OrderNumber)), "GET", "", "get-order-shipments-" & n, "shipments", True)
            n = n + 1

            Dim i As XPathNodeIterator = Parser.Select("/root/shipments/item")
            Do While i.MoveNext()
                Dim ShipmentName As String = Parser.GetXPathValue(i.Current, "shipment_name")
                Dim ID As String = Parser.GetXPathValue(i.Current, "id")

                If Not ShipmentIDs.ContainsKey(ShipmentName) Then ShipmentIDs.Add(ShipmentName, ID)

            Loop
        Next
        n = 1
        Dim ItemStringBuilder As StringBuilder
        ' Each package is posted on its own, which is why number_of_packages is always 1.
        For Each PackageRow In TrackingNumbers.Packages.Rows

            ' loop through all of the items in our shipment
            ItemStringBuilder = New StringBuilder
            ItemStringBuilder.Clear
            ItemStringBuilder.Append("[")
            For Each ItemRow In TrackingNumbers.FindItemsByPackage(PackageRow)
                ' Items without a web order line id are left out of the items array. A package
                ' with no such items sends an empty array "[]".
                If CStr2(ItemRow("WebOrderLineID")) <> "" Then

                    ' A length above 1 means an element follows the opening bracket, so a
                    ' separating comma is needed.
                    If ItemStringBuilder.Length > 1 Then ItemStringBuilder.Append(",")
                    ItemStringBuilder.Append("{")

                    ItemStringBuilder.Append("  ""id"": " & JsonParser.ToJson(CDec2(ItemRow("WebOrderLineID"))) & ",")
                    ItemStringBuilder.Append("  ""quantity_shipped"": " & QuantityToString(ItemRow("Quantity")) & ",")
                    ItemStringBuilder.Append("  ""item_number"": " & JsonParser.ToJson(ItemRow("SKU")) & " ,")
                    ItemStringBuilder.Append("  ""item_name"": " & JsonParser.ToJson(ItemRow("Description")))
                    ItemStringBuilder.Append("}")
                End If
            Next
            ItemStringBuilder.Append("]")

            Dim PackageId As String = CStr2(PackageRow("PackageID"))
            Dim ShipmentId As String
            ' Packages are matched to existing shipments by using PackageID as the shipment name,
            ' the same value sent as shipment_name below. When a match is found, its id is
            ' included in the body.
            If ShipmentIDs.ContainsKey(PackageId) Then ShipmentId = ShipmentIDs(PackageId) Else ShipmentId = ""

            Dim ShipmentMethodKey As String = CStr2(PackageRow("CarrierService"))
            Dim ShipmentMethod As SparkPayShipmentMethod = If(ShipmentMethods.ContainsKey(ShipmentMethodKey), ShipmentMethods(ShipmentMethodKey), Nothing)

            ' The optional id and shipping method segments each end with a comma and are always
            ' followed by the items field, so the JSON stays well formed whether or not they are
            ' present. The ShippingAndHandling value is sent as both the base and the total
            ' shipping cost.
            RequestBody = "{" &
                If(ShipmentId <> "", "  ""id"": " & JsonParser.ToJson(CDec2(ShipmentId)) & ",", "") &
                "  ""order_id"": " & JsonParser.ToJson(CDec2(PackageRow("WebOrderNumber"))) & "," &
                "  ""shipped_at"": " & JsonParser.ToJson(PackageRow("ShipmentDate")) & "," &
                "  ""tracking_numbers"": " & JsonParser.ToJson(CStr2(PackageRow("TrackingNumber"))) & "," &
                "  ""number_of_packages"": 1," &
                "  ""total_weight"": " & JsonParser.ToJson(ZeroIfNull(PackageRow("Weight"))) & "," &
                "  ""provider_base_shipping_cost"": " & JsonParser.ToJson(ZeroIfNull(PackageRow("ShippingAndHandling"))) & "," &
                "  ""provider_total_shipping_cost"": " & JsonParser.ToJson(ZeroIfNull(PackageRow("ShippingAndHandling"))) & "," &
                If(ShipmentMethod IsNot Nothing, "" &
                    "  ""shipping_method"": " & JsonParser.ToJson(ShipmentMethod.Name) & "," &
                    "  ""shipping_method_id"": " & JsonParser.ToJson(CDec2(ShipmentMethod.ID)) & "," &
                    "  ""shipping_method_type"": " & JsonParser.ToJson(ShipmentMethod.Type) & "," &
                    "", "") &
                "  ""items"": " & ItemStringBuilder.ToString() & "," &
                "  ""shipment_name"": " & JsonParser.ToJson(PackageId) &
                "}"

            ' Ignore404 is not set here, so a failed post throws, which stops the remaining
            ' packages and the status updates.
            PerformRequest(Uri("/api/v1/order_shipments"), "POST", RequestBody, "export-shipment-" & n)
            n = n + 1

            ' now set the order status to shipped for all orders with shipments
            ' and the "Completed" field set to value true
        Next
        n = 1

        ' Only orders whose Completed field converts to True receive the status update. Every such
        ' order is sent the same fixed status id.
        For Each OrderRow In TrackingNumbers.Orders.Rows
            ' completed check
            If CBool(OrderRow("Completed")) Then

                RequestBody = "{ ""order_status_id"": 3 }"

                PerformRequest(Uri("/api/v1/orders/" & EscapeURL(CStr(OrderRow("WebOrderNumber"))) & "/status"), "PUT", RequestBody, "export-order-status-" & n)
                n = n + 1

            End If

        Next
    End Sub

#Region "Connector-specific methods"

    ''' <summary>
    ''' Reports the store type name that identifies this connector to the rest of the data exchange
    ''' code.
    ''' </summary>
    Public Overrides ReadOnly Property WebStoreType() As String
        Get
            Return "SparkPay"
        End Get
    End Property

#End Region
End Class
End Namespace
