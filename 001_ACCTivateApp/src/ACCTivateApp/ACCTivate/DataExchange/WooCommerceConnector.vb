' Connects to a WooCommerce store's REST API to download orders and customers into files, push
' stock quantities, and post shipment notes and order completions. Every call goes through
' PerformRequest, which adds credentials or an HMAC signature in PerformRequestReturnString, wraps
' the response so it is rooted at an array, and turns error payloads into exceptions. Downloads
' write each response page as pretty-printed XML through m_State.WriteFile. Inventory upload first
' queries products by SKU to build a queue of IDs and quantities, then sends batched updates for
' only the quantities that differ. Each loop checks the shared m_Cancel flag before its next
' request, so Cancel stops work between calls.
Imports System.Security.Cryptography
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class WooCommerceConnector : Inherits ShoppingCartConnector : Implements IAuthorization, IDownloadOrders, IDownloadOrdersByDateRange, IDownloadCustomers, IUploadInventory, IUploadShipments
  ''' <summary>
  ''' Page size for SKU product queries on version 3 and later; the export loop also flushes at
  ''' index 99, which is this value minus one.
  ''' </summary>
  Private Const ProductsPerPage As Integer = 100

#Region "Constructors"

  ''' <summary>
  ''' m_XmlRpc carries every HTTP call, so it must exist before any request method runs.
  ''' </summary>
  Public Sub New(ByVal State As ConnectorState)
    MyBase.New(State)
    m_XmlRpc = New XmlRpc()
  End Sub

#End Region

#Region "Download"

  ''' <summary>
  ''' Sends order numbers in chunks of ten as a comma-separated "include" filter, one request and
  ''' one file per chunk. For example, 23 numbers give three requests of 10, 10 and 3, written to
  ''' -partial-1 to -partial-3. An empty list sends nothing.
  ''' </summary>
  Public Sub DownloadOrders(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String) Implements IDownloadOrders.DownloadOrders
    Dim MaxPerPage As Integer = 10
    Dim First As Integer, I As Integer
    Dim Page As Integer = 1
    Dim Filename As String
    Dim Parameters As New List(Of Parameter)
    While (First < OrderNumbers.Count)
      If (m_Cancel) Then
        Return
      End If
      Dim Parser As JsonParser
      Dim IsFirst As Boolean = True
      Dim OrdersString As String = ""
      For I = 0 To Math.Min(MaxPerPage, OrderNumbers.Count - First) - 1
        OrdersString &= If(OrdersString = "", "", ",") & OrderNumbers(First + I)
      Next
      ' The same list is reused for every chunk, so it is cleared first.
      Parameters.Clear()
      Parameter.Add(Parameters, "per_page", MaxPerPage)
      Parameter.Add(Parameters, "include", OrdersString)
      ' The same base name is the request's log name and, with ".xml" added, the output file.
      Filename = OutBasename & "-partial-" & Page
      Parser = PerformRequest("wp-json/wc/v1/orders", Parameters, "GET", "", Filename)
      m_State.WriteFile(Filename & ".xml", Parser.PrettyPrint)
      First += MaxPerPage
      Page += 1
    End While
  End Sub

  ''' <summary>
  ''' Pages through orders ten at a time until a page returns no items. The empty final page is not
  ''' written, so files run from -partial-1 to the last page that had orders.
  ''' </summary>
  Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
    Dim MaxPerPage As Integer = 10
    Dim RequestPage As Integer = 1
    Dim Page As Integer = 1
    Dim Filename As String
    Dim Parser As JsonParser
    Dim Parameters As New List(Of Parameter)
    Do
      If (m_Cancel) Then
        Return
      End If
      Parameters.Clear()
      Parameter.Add(Parameters, "per_page", MaxPerPage)
      Parameter.Add(Parameters, "page", RequestPage)
      ' Dates are written as ISO 8601 text with a literal Z suffix; the value is not converted to
      ' another time zone here.
      If (StartOrderDate.HasValue) Then
        Parameter.Add(Parameters, "after", StartOrderDate.Value.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'"))
      End If
      If (EndOrderDate.HasValue) Then
        Parameter.Add(Parameters, "before", EndOrderDate.Value.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'"))
      End If
      ' With a start date, oldest orders come first; with no start date, the newest come first.
      Parameter.Add(Parameters, "order", If(StartOrderDate.HasValue, "asc", "desc"))
      Filename = OutBasename & "-partial-" & Page
      Parser = PerformRequest("wp-json/wc/v1/orders", Parameters, "GET", "", Filename)
      Page += 1
      ' An empty page ends paging before its file would be written.
      If (Not Parser.Exists("/root/item")) Then
        Exit Do
      End If
      m_State.WriteFile(Filename & ".xml", Parser.PrettyPrint)
      RequestPage += 1
    Loop
  End Sub

  ''' <summary>
  ''' Makes one request per customer ID, each saved to its own partial file. Parameters is never
  ''' filled, so each request carries only the credentials that PerformRequestReturnString adds to
  ''' its own copy.
  ''' </summary>
  Public Sub DownloadCustomers(ByVal CustomerIDs As List(Of String), ByVal OutBasename As String) Implements IDownloadCustomers.DownloadCustomers
    Dim I As Integer
    Dim Page As Integer = 1
    Dim Filename As String
    Dim Parser As JsonParser
    Dim Parameters As New List(Of Parameter)
    While (I < CustomerIDs.Count)
      If (m_Cancel) Then
        Return
      End If
      Dim IsFirst As Boolean = False
      Filename = OutBasename & "-partial-" & Page
      ' The ID becomes part of the URL path, so it is percent-escaped.
      Parser = PerformRequest("wp-json/wc/v1/customers/" & EscapeURL(CustomerIDs(I)), Parameters, "GET", "", Filename)
      m_State.WriteFile(Filename & ".xml", Parser.PrettyPrint)
      I += 1
      Page += 1
    End While
  End Sub

#End Region

#Region "Inventory"

  ''' <summary>
  ''' Adds one queue row for a product or variation node. This happens only when the node has a SKU,
  ''' that SKU is not already queued (the first occurrence wins), and the SKU exists in the local
  ''' availability table. ProductID is the parent's ID for variations and the node's own ID
  ''' otherwise. LocalQty is the floored local quantity, and RemoteQty is the store's
  ''' stock_quantity, or DBNull when the store gives none.
  ''' </summary>
  Private Sub AddSKU(ByVal SKUsBySKU As DataView, ByVal ProductAvailabilityBySKU As DataView, ByVal Parser As JsonParser, ByVal Nav As System.Xml.XPath.XPathNavigator, ByVal ParentID As String)
    Dim SKU As String = Parser.GetXPathValue(Nav, "sku")
    Dim ID As String = Parser.GetXPathValue(Nav, "id")
    Dim LocalQty As String = Parser.GetXPathValue(Nav, "stock_quantity")
    If (SKU <> "" AndAlso SKUsBySKU.Find(SKU) < 0 AndAlso ProductAvailabilityBySKU.Find(SKU) >= 0) Then
      SKUsBySKU.Table.Rows.Add(SKU, ID, If(ParentID <> "", ParentID, ID), RemoveDecimals(ProductAvailabilityBySKU.FindRow(SKU)("Quantity")), If(LocalQty <> "", CDec2(LocalQty), DBNull.Value))
    End If
  End Sub

  ''' <summary>
  ''' Floors toward negative infinity, so 7.9 becomes 7 and -2.5 becomes -3. The result goes back
  ''' into the Decimal LocalQty column.
  ''' </summary>
  Private Shared Function RemoveDecimals(ByVal Quantity As Object) As String
    Return Math.Floor(CDec2(Quantity))
  End Function

  ''' <summary>
  ''' Floors and formats with no decimals, so 12.75 becomes "12". The text is inserted into the JSON
  ''' body as a bare number.
  ''' </summary>
  Private Shared Function QuantityToString(ByVal Quantity As Object) As String
    Return Math.Floor(CDec2(Quantity)).ToString("F0")
  End Function

  ''' <summary>
  ''' Caps the shown count at the total, so Count 150 with Total 120 shows "120 / 120".
  ''' </summary>
  Private Sub SetProgress(ByVal Description As String, ByVal Count As Integer, ByVal Total As Integer)
    m_State.Progress.SetProgress(Description & " " & Math.Min(Count, Total) & " / " & Total, -1, 0, Nothing)
  End Sub

  ''' <summary>
  ''' Calls PerformRequestReturnString directly, so a non-200 status returns "" instead of raising
  ''' the exceptions that PerformRequest throws. The parser here is not normalized, so the version
  ''' is read from the object root.
  ''' </summary>
  Public Function QueryWooVersion() As String
    Dim Response As String
    Dim Code As Integer
    Response = PerformRequestReturnString("wp-json/wc/v2/system_status", Nothing, "GET", "", "system-status", Code)
    If (Code = 200) Then
      Dim Parser As New JsonParser(Response)
      Return Parser.GetValue("/root/environment/version")
    Else
      Return ""
    End If
  End Function

  ''' <summary>
  ''' Runs in two phases. First it resolves each local SKU to a store product or variation ID and
  ''' its remote quantity. Then it sends batch updates for the quantities that changed. Before
  ''' version 3, each SKU is queried on its own.
  ''' </summary>
  Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
    Dim RequestCount As Integer
    Dim QueryString As String = ""
    Dim SKUQueue As New DataTable
    Dim SKUsBySKU As DataView
    Dim ProductAvailabilityBySKU As DataView
    Dim ProductAvailabilityByID As DataView
    Dim Updates As New InventoryUpdates

    Dim QueryPageSize As Integer = 1
    If (WooVersionMajor >= 3) Then
      QueryPageSize = ProductsPerPage
    End If

#Region "Load SKU queue"

    ' Sorting by SKU lets AddSKU use Find and FindRow on this view.
    ProductAvailabilityBySKU = New DataView(ProductAvailability, "", "SKU", DataViewRowState.CurrentRows)
    SKUQueue.Columns.Add("SKU", GetType(String))
    SKUQueue.Columns.Add("ID", GetType(String))
    SKUQueue.Columns.Add("ProductID", GetType(String))
    SKUQueue.Columns.Add("LocalQty", GetType(Decimal))
    SKUQueue.Columns.Add("RemoteQty", GetType(Decimal))
    ' Sorted by SKU so AddSKU can detect a SKU that is already queued.
    SKUsBySKU = New DataView(SKUQueue, "", "SKU", DataViewRowState.CurrentRows)
    ' Despite its name, this view is over the queue sorted by ProductID. That keeps a parent's
    ' variations adjacent, which InventoryUpdates.Add relies on to group them.
    ProductAvailabilityByID = New DataView(SKUQueue, "", "ProductID", DataViewRowState.CurrentRows)

#End Region

#Region "Get IDs"

    RequestCount = 1
    Dim I As Integer = 0
    SetProgress("Getting IDs", 0, ProductAvailability.Rows.Count)
    ' Builds a comma-separated SKU list and sends it each time QueryPageSize rows have
    ' accumulated. With a size of 100 and 250 rows, requests go out at I = 99 and I = 199, and the
    ' final call sends rows 200 to 249. With a size of 1, every row is sent alone.
    For Each Row As DataRow In ProductAvailability.Rows
      If (m_Cancel) Then
        Return
      End If
      QueryString = If(QueryString <> "", QueryString & ",", "") & CStr2(Row("SKU"))
      If I Mod QueryPageSize = QueryPageSize - 1 Then
        PerformInventoryQueryRequest(ProductAvailabilityBySKU, SKUsBySKU, QueryString, RequestCount)
        SetProgress("Getting IDs", I, ProductAvailability.Rows.Count)
      End If
      I += 1
    Next
    ' Sends any leftover SKUs; the called method does nothing when the string is empty.
    PerformInventoryQueryRequest(ProductAvailabilityBySKU, SKUsBySKU, QueryString, RequestCount)
    SetProgress("", -1, 0)

#End Region

#Region "Export SKU quantities"

    ' The counter restarts so export log names begin at 1.
    RequestCount = 1
    SetProgress("Exporting Qtys", 0, ProductAvailability.Rows.Count)
    For I = 0 To ProductAvailabilityByID.Count - 1
      If (m_Cancel) Then
        Return
      End If
      With ProductAvailabilityByID(I).Row
        ' Queues a change only when the local quantity is known and the remote one is missing or
        ' different. Local 5 with remote 5 is skipped; local 5 with remote 3 is sent.
        If (Not IsDBNull(.Item("LocalQty")) AndAlso (IsDBNull(.Item("RemoteQty")) OrElse .Item("LocalQty") <> .Item("RemoteQty"))) Then
          Updates.Add(CStr(.Item("ProductID")), CStr(.Item("ID")), QuantityToString(.Item("LocalQty")))
        End If
      End With

      ' Flushes every 100 queue rows. If a flush falls between variations of one parent, the next
      ' batch starts a new entry for that parent with no stock_quantity.
      If I Mod ProductsPerPage = 99 Then
        PerformInventoryUpdateRequest(Updates, RequestCount)
        SetProgress("Exporting Qtys", I, ProductAvailability.Rows.Count)
      End If
    Next

    PerformInventoryUpdateRequest(Updates, RequestCount)
    SetProgress("", -1, 0)

#End Region

  End Sub

  ''' <summary>
  ''' One entry of a batch update: a product ID, an optional quantity, and nested variations. ID and
  ''' Qty are inserted unquoted, so they must already be numeric text. For example, ID "12" and Qty
  ''' "4" with no variations give {"id":12, "stock_quantity":4}.
  ''' </summary>
  Private Class InventoryUpdateProduct : Implements ISerializableToJson

    Public ID As String
    Public Qty As String
    Public Variations As New List(Of InventoryUpdateProduct)

    Public Sub New(ByVal ID As String, ByVal Qty As String)
      Me.ID = ID
      Me.Qty = Qty
    End Sub

    Public Sub AddVariation(ByVal ID As String, ByVal Qty As String)
      Variations.Add(New InventoryUpdateProduct(ID, Qty))
    End Sub

    Public Function ToJson() As String Implements ISerializableToJson.ToJson
      Return _
          "{" _
        & """id"":" & ID _
        & If(Qty <> "", ", ""stock_quantity"":" & Qty, "") _
        & If(Variations.Count > 0, ",""variations"":" & JsonParser.ToJson(Variations), "") _
        & "}"
    End Function

  End Class

  ''' <summary>
  ''' Groups consecutive queue rows into one entry per parent product, so input must arrive ordered
  ''' by ProductID.
  ''' </summary>
  Private Class InventoryUpdates : Inherits List(Of InventoryUpdateProduct)

    Public Overloads Sub Add(ByVal ProductID As String, ByVal ID As String, ByVal Quantity As String)
      ' A new entry starts only when ProductID differs from the last entry's ID. Rows (10,10,5),
      ' (10,11,2), (10,12,0) become one entry with ID 10, quantity 5, and variations 11 and 12.
      If (Me.Count = 0 OrElse ProductID <> Me(Me.Count - 1).ID) Then
        MyBase.Add(New InventoryUpdateProduct(ProductID, If(ProductID = ID, Quantity, "")))
      End If
      ' The parent's own row sets its quantity, even when it follows its variations; other rows
      ' become variations.
      If (ID = ProductID) Then
        MyBase.Item(Me.Count - 1).Qty = Quantity
      Else
        MyBase.Item(Me.Count - 1).AddVariation(ID, Quantity)
      End If
    End Sub

  End Class

  ''' <summary>
  ''' Queries products matching the SKU list and feeds each product, then its nested variations with
  ''' the parent ID, to AddSKU. SKUsString is cleared and RequestCount advanced through ByRef, so
  ''' the caller's accumulator restarts. An empty string returns without a request.
  ''' </summary>
  Private Sub PerformInventoryQueryRequest(ByVal ProductAvailabilityBySKU As DataView, ByVal SKUsBySKU As DataView, ByRef SKUsString As String, ByRef RequestCount As Integer)
    Dim Parameters As New List(Of Parameter)
    If (SKUsString = "") Then
      Exit Sub
    End If
    Parameters.Clear()
    Parameter.Add(Parameters, "per_page", ProductsPerPage)
    Parameter.Add(Parameters, "sku", SKUsString)
    Dim Parser As JsonParser = PerformRequest("wp-json/wc/v1/products", Parameters, "GET", "", "product-list-" & RequestCount)
    SKUsString = ""
    RequestCount += 1
    ' A response with no items, such as when no SKU matched, adds nothing.
    If (Not Parser.Exists("/root/item")) Then
      Exit Sub
    End If
    Dim Items As System.Xml.XPath.XPathNodeIterator = Parser.Select("/root/item")
    While (Items.MoveNext)
      Dim SKUVariations As System.Xml.XPath.XPathNodeIterator
      Dim Nav As System.Xml.XPath.XPathNavigator = Items.Current.CreateNavigator
      AddSKU(SKUsBySKU, ProductAvailabilityBySKU, Parser, Nav, "")
      Dim ParentID As String = Parser.GetXPathValue(Nav, "id")
      SKUVariations = Parser.Select(Nav, "variations/item")
      Dim VariationNode As System.Xml.XPath.XPathNavigator
      While (SKUVariations.MoveNext)
        VariationNode = SKUVariations.Current.CreateNavigator
        AddSKU(SKUsBySKU, ProductAvailabilityBySKU, Parser, VariationNode, ParentID)
      End While
    End While
  End Sub

  ''' <summary>
  ''' An empty list serializes to "[]" and sends nothing. Otherwise the list is wrapped as
  ''' {"update":[...]} and posted to the batch endpoint. Updates is cleared only after the post
  ''' returns, so if the request throws, the pending entries are kept.
  ''' </summary>
  Private Sub PerformInventoryUpdateRequest(ByVal Updates As InventoryUpdates, ByRef RequestCount As Integer)
    Dim Request As String = JsonParser.ToJson(Updates)
    If (Request <> "[]") Then
      Request = "{""update"":" & Request & "}"
      PerformRequest("wp-json/wc/v1/products/batch", Nothing, "POST", Request, "export-products-" & RequestCount)
      Updates.Clear()
      RequestCount += 1
    End If
  End Sub
#End Region

#Region "Shipments"

  ''' <summary>
  ''' Makes two passes. First it posts an order note for each package that has a tracking number but
  ''' no WebPackageID. It stores the returned note ID in WebPackageID so a later run skips that
  ''' package. Then it marks every order with a web order number as completed. A cancel returns
  ''' before UpdateWebPackageIDs is called.
  ''' </summary>
  Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
    Dim Request As String
    Dim Parser As JsonParser
    Dim Page As Integer

    Page = 1
    For Each Row In TrackingNumbers.Packages.Rows
      If (m_Cancel) Then
        Return
      End If
      If (Row("TrackingNumber") & "" <> "" AndAlso (Row("WebPackageID") & "") = "") Then
        Request = "{ ""note"": " & JsonParser.ToJson("Shipment sent with tracking number " & CStr2(Row("TrackingNumber"))) & " }"
        Parser = PerformRequest("wp-json/wc/v1/orders/" & EscapeURL(Row("WebOrderNumber")) & "/notes", Nothing, "POST", Request, "export-shipment-note-" & Page)
        ' The normalized parser wraps the single note object in an array, so its ID is at
        ' /root/item/id.
        Row("WebPackageID") = Parser.GetValue("/root/item/id")
        Page += 1
      End If
    Next

    Page = 1
    For Each Row In TrackingNumbers.Orders.Rows
      If (m_Cancel) Then
        Return
      End If
      If ((Row("WebOrderNumber") & "") <> "") Then
        Request = "{ ""status"": ""completed"" }"
        Parser = PerformRequest("wp-json/wc/v1/orders/" & EscapeURL(Row("WebOrderNumber")), Nothing, "PUT", Request, "export-shipment-status-" & Page)
        Page += 1
      End If
    Next

    TrackingNumbers.UpdateWebPackageIDs()
  End Sub

#End Region

#Region "Aps"

  ''' <summary>
  ''' Whole seconds since the Unix epoch in UTC, rounded by Convert.ToInt64, used as
  ''' oauth_timestamp.
  ''' </summary>
  Protected Shared Function Timestamp() As Long
    Return Convert.ToInt64((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds)
  End Function

  ''' <summary>
  ''' Base64 of the current local tick count as decimal text, so the value changes as time advances.
  ''' </summary>
  Protected Shared Function Nonce() As String
    Return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(DateTime.Now.Ticks.ToString()))
  End Function

  ''' <summary>
  ''' Backslash-escapes backslashes first so the escapes added for quotes are not doubled. For
  ''' example, a'b becomes a\'b. This is used only when building the signature base string.
  ''' </summary>
  Protected Shared Function MagicQuote(ByVal Value As String) As String
    Return Replace(Replace(Replace(Value, "\", "\\"), "'", "\'"), """", "\""")
  End Function

  ''' <summary>
  ''' Over plain HTTP, it signs the request with HMAC-SHA256 over the method, the URL and the sorted
  ''' parameters. Over HTTPS, it adds consumer_key and consumer_secret and also passes the username
  ''' and password to m_XmlRpc. Cloning keeps the auth parameters out of the caller's list;
  ''' DownloadCustomers reuses its list without clearing it.
  ''' </summary>
  Protected Function PerformRequestReturnString(ByVal RelativeUrl As String, ByVal Parameters As List(Of Parameter), ByVal Method As String, ByVal Request As String, ByVal Name As String, ByRef StatusCode As Integer) As String
    Dim Url As String = m_State.Template.AppendUrl(RelativeUrl)
    Dim IsHttps As Boolean = String.Equals(New Uri(Url).Scheme, "https", StringComparison.InvariantCultureIgnoreCase)
    If (Parameters Is Nothing) Then
      Parameters = New List(Of Parameter)
    End If
    Dim QueryString As String, SignatureBase As String
    If (Not IsHttps) Then
      Parameters = Parameter.CloneList(Parameters)
      Parameter.Add(Parameters, "oauth_consumer_key", m_State.Template.Username)
      Parameter.Add(Parameters, "oauth_signature_method", "HMAC-SHA256")
      Parameter.Add(Parameters, "oauth_timestamp", Timestamp())
      Parameter.Add(Parameters, "oauth_nonce", Nonce())
      ' The parameters are sorted by escaped name before the signature base is built.
      Parameters.Sort(Function(First As Parameter, Second As Parameter) First.CompareTo(Second))
      SignatureBase = Method & "&" & EscapeURL(MagicQuote(Url)) & "&" & EscapeURL(Parameter.GetString(Parameters, True))
      ' The key is the secret followed by "&" with nothing after it. The signature is added after
      ' the base string is built, so it is not part of what it signs.
      Parameter.Add(Parameters, "oauth_signature", GenerateSignature(m_State.Template.Password & "&", SignatureBase))
    Else
      Parameters = Parameter.CloneList(Parameters)
      Parameter.Add(Parameters, "consumer_key", m_State.Template.Username)
      Parameter.Add(Parameters, "consumer_secret", m_State.Template.Password)
    End If
    QueryString = Parameter.GetString(Parameters, False)
    ' A "?" is added only when both the URL and the query string are non-empty.
    Url &= If(Url <> "" And QueryString <> "", "?" & QueryString, "")
    ' The content type is set to JSON only for PUT and POST. StatusCode is filled through ByRef
    ' for callers that check it.
    Return m_XmlRpc.PerformRequest(Url, Method, Request, m_State.TempDirectory, Name, m_State.Template.WriteLog, If(Common.IsIn(Method, New String() {"PUT", "POST"}), "application/json", ""), Nothing, If(IsHttps, m_State.Template.Username, ""), If(IsHttps, m_State.Template.Password, ""), True, StatusCode, Nothing)
  End Function

  ''' <summary>
  ''' Detects errors from the body, not the HTTP code, by reading the code, message and data/status
  ''' fields. A 401 status throws an authentication error. An empty status or 404 returns the
  ''' parser, so a missing resource is not an error. Any other status throws. For example,
  ''' {"code":"x","message":"y","data":{"status":400}} raises "x: y (HTTP Status 400 Bad Request)".
  ''' </summary>
  Protected Function PerformRequest(ByVal RelativeUrl As String, ByVal Parameters As List(Of Parameter), ByVal Method As String, ByVal Request As String, ByVal Name As String) As JsonParser
    Dim StatusCode As Integer
    Dim Response As String = PerformRequestReturnString(RelativeUrl, Parameters, Method, Request, Name, StatusCode)
    Dim Parser As JsonParser = CreateNormalizedParser(Response)
    Dim ItemPath As String = "/root/item"
    Dim Status As String = Parser.GetValue(ItemPath & "/data/status")
    Dim Code As String = Parser.GetValue(ItemPath & "/code")
    Dim Message As String = Parser.GetValue(ItemPath & "/message")
    If (Status = "401") Then
      Throw New ACCTivateException("Could not connect to web server because authentication is incorrect.  Information from server: " & Code & ": " & Message)
    End If
    If (Status <> "404" AndAlso Status <> "") Then
      Select Case Status
        Case "400"
          Status = "400 Bad Request"
        Case "404"
          Status = "404 Not Found"
        Case "500"
          Status = "500 Internal Server Error"
      End Select
      Throw New ACCTivateException("There was a problem connecting to the web server.  Information from server: " & Code & ": " & Message & " (HTTP Status " & Status & ")")
    End If
    Return Parser
  End Function

  ''' <summary>
  ''' Drops a leading "Document Moved" HTML block, keeping only the text after &lt;/body&gt;. It
  ''' then wraps any non-array JSON in brackets, so single objects and lists are both read under
  ''' /root/item. For example, {"id":5} becomes [{"id":5}].
  ''' </summary>
  Private Shared Function CreateNormalizedParser(ByVal Json As String) As JsonParser
    Dim Parser As JsonParser
    If (Json.StartsWithThis("<head><title>Document Moved</title></head>", True) AndAlso Json.ContainsThis("</body>", True)) Then
      Dim Position As Integer = Json.IndexOf("</body>", StringComparison.InvariantCultureIgnoreCase)
      If (Position >= 0) Then
        ' Mid is 1-based: if </body> starts at index 40, it starts at 40 + 7 + 1 = 48, the first
        ' character after the tag.
        Json = Mid(Json, Position + Len("</body>") + 1)
      End If
    End If
    Parser = New JsonParser(Json)
    If (Not Parser.Exists("/root[@type='array']")) Then
      Parser = New JsonParser("[" & Json & "]")
    End If
    Return Parser
  End Function

  ''' <summary>
  ''' HMAC-SHA256 over the ASCII bytes of the value, keyed by the ASCII bytes of the key, returned
  ''' as Base64.
  ''' </summary>
  Private Shared Function GenerateSignature(ByVal Key As String, ByVal Value As String) As String
    Using Hmac As New HMACSHA256(Encoding.ASCII.GetBytes(Key))
      Return Convert.ToBase64String(Hmac.ComputeHash(Encoding.ASCII.GetBytes(Value)))
    End Using
  End Function

  ''' <summary>
  ''' Percent-encodes everything except unreserved characters. It is Shared so the nested Parameter
  ''' class can call it.
  ''' </summary>
  Private Shared Function EscapeURL(ByVal Str As String) As String
    Return Uri.EscapeDataString(Str)
  End Function

#End Region

  ''' <summary>
  ''' A name/value pair stored as strings; numeric arguments such as per_page and the timestamp are
  ''' converted to text by Add.
  ''' </summary>
  Protected Class Parameter

    Public Name As String
    Public Value As String

    Public Sub New(ByVal Name As String, ByVal Value As String)
      Me.Name = Name
      Me.Value = Value
    End Sub

    ''' <summary>
    ''' Escapes only the value, not the name.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Name & "=" & EscapeURL(Value)
    End Function

    ''' <summary>
    ''' Compares escaped names with String.Compare; this is the order used by the signature sort.
    ''' </summary>
    Public Function CompareTo(ByVal Other As Parameter) As Integer
      Return String.Compare(EscapeURL(Name), EscapeURL(Other.Name))
    End Function

    Public Shared Sub Add(ByVal List As List(Of Parameter), ByVal Name As String, ByVal Value As String)
      List.Add(New Parameter(Name, Value))
    End Sub

    ''' <summary>
    ''' Removes only the first match, then leaves the loop at once, so the list is not enumerated
    ''' again after it changes.
    ''' </summary>
    Public Shared Sub Remove(ByVal List As List(Of Parameter), ByVal Name As String)
      For Each Parameter As Parameter In List
        If (Parameter.Name = Name) Then
          List.Remove(Parameter)
          Exit For
        End If
      Next
    End Sub

    ''' <summary>
    ''' Replaces the first matching entry; the new pair goes to the end of the list.
    ''' </summary>
    Public Shared Sub SetValue(ByVal List As List(Of Parameter), ByVal Name As String, ByVal Value As String)
      Remove(List, Name)
      Add(List, Name, Value)
    End Sub

    ''' <summary>
    ''' Joins escaped name=value pairs with "&amp;". When MagicQuotes is set, each part is
    ''' backslash-escaped before percent-encoding. For example, name a with value "x y" gives
    ''' a=x%20y.
    ''' </summary>
    Public Shared Function GetString(ByVal Parameters As List(Of Parameter), ByVal MagicQuotes As Boolean) As String
      Dim Builder As New StringBuilder

      For Each Parameter As Parameter In Parameters
        If (Builder.Length > 0) Then
          Builder.Append("&")
        End If
        Dim Value As String = Parameter.Name
        If (MagicQuotes) Then
          Value = WooCommerceConnector.MagicQuote(Value)
        End If
        Builder.Append(EscapeURL(Value))
        Builder.Append("=")
        Value = Parameter.Value
        If (MagicQuotes) Then
          Value = WooCommerceConnector.MagicQuote(Value)
        End If
        Builder.Append(EscapeURL(Value))
      Next

      Return Builder.ToString
    End Function

    ''' <summary>
    ''' Copies the list but shares the Parameter objects, so adding to the copy leaves the caller's
    ''' list unchanged.
    ''' </summary>
    Public Shared Function CloneList(ByVal Parameters As List(Of Parameter)) As List(Of Parameter)
      Dim ClonedParameters As New List(Of Parameter)

      ClonedParameters.AddRange(Parameters)

      Return ClonedParameters
    End Function

  End Class

#Region "Accessors"

#Region "Overridables"

  Public Overrides ReadOnly Property WebStoreType() As String
    Get
      Return "WooCommerce"
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Sets the flag that the loops check before their next request, and cancels any request in
  ''' progress in m_XmlRpc.
  ''' </summary>
  Public Overrides Sub Cancel()
    MyBase.Cancel()
    m_Cancel = True
    m_XmlRpc.Cancel()
  End Sub

  ''' <summary>
  ''' WooCommerce has no specific authenticate call, but we do test the auth during BindState.
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
    ' Always returns True. A failed version query leaves the stored version unchanged; a
    ' successful one updates the option that WooVersionMajor reads.
    Dim Version As String

    Version = QueryWooVersion()
    If (Version <> "") Then
      m_State.Template.SetOption("Source", WooVersionOption, Version)
    End If

    Return True
  End Function

  ''' <summary>
  ''' Option key under "Source" that holds the store version saved by IsAuthorized.
  ''' </summary>
  Private Const WooVersionOption As String = "WooVersion"
  Public ReadOnly Property WooVersion As String
    Get
      Return m_State.Template.GetOption("Source", WooVersionOption)
    End Get
  End Property

  Public Function WooVersionPieces() As String()
    Dim Pieces() As String

    Pieces = Split(WooVersion, ".")
    ReDim Preserve Pieces(2)

    Return Pieces
  End Function

  ''' <summary>
  ''' UploadInventory compares this against 3 to choose between single-SKU and 100-SKU product
  ''' queries.
  ''' </summary>
  Public ReadOnly Property WooVersionMajor As Integer
    Get
      Return CInt2(WooVersionPieces(0))
    End Get
  End Property

#End Region

End Class
End Namespace
