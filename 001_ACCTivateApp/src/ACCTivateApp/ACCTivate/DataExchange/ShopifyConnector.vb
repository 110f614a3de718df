Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange

Public Class ShopifyConnector
  Inherits ShoppingCartConnector
  Implements IAuthorization, IDownloadOrdersByDateRange, IDownloadOrderByID, IDownloadCustomer, IUploadInventory, IUploadShipments

  Public Overrides ReadOnly Property WebStoreType() As String
    Get
      Return "Shopify"
    End Get
  End Property

  ''' <summary>
  ''' Only active locations count. It returns "" when none are active. A non-numeric id or an
  ''' unparsable created_at throws instead of being skipped.
  ''' </summary>
  Private Class Location
    ' Return the location ID of the oldest location in the provided JsonParser   
    Public Shared Function GetOldestLocationID(Parser As JsonParser) As String
      ' Create list of all active locations with creation date
      Dim LocationIDs As New List(Of Location)
      Dim TargetNodes As XPath.XPathNodeIterator = Parser.Select("/root/locations/item")

      Do While TargetNodes.MoveNext()
        If (CBoolean(Parser.GetXPathValue(TargetNodes.Current, "active"), False, False)) Then
          LocationIDs.Add(New Location With {.ID = CLng(Parser.GetXPathValue(TargetNodes.Current, "id")), .CreatedAt = DateTime.Parse(Parser.GetXPathValue(TargetNodes.Current, "created_at"))})
        End If
      Loop

      If (LocationIDs.Count > 0) Then
        ' Sort the list by creation date
        LocationIDs.Sort(Function(X As Location, Y As Location) X.CreatedAt.CompareTo(Y.CreatedAt))
        ' Return the oldest location ID
        Return CStr(LocationIDs(0).ID)
      Else
        Return ""
      End If
    End Function

    Public CreatedAt As Date
    Public ID As Long
  End Class

  Protected Class ShopifyPrevNextLinks
    ' Shopify pagination regex pattern
    Protected Shared ShopifyLinkTokens As New System.Text.RegularExpressions.Regex("<([^>]*)>;\s*rel=""([Pp]revious|[Nn]ext)""|,|\s+")

    Public Sub New(ResponseHeader As System.Net.WebHeaderCollection)
      If (ResponseHeader Is Nothing) Then
        Return
      End If

      Dim LinkHeader As String = ResponseHeader.Item("Link")
      If (LinkHeader = "") Then
        Return
      End If

      Dim Matches As List(Of System.Text.RegularExpressions.Match) = Lex(ShopifyLinkTokens, LinkHeader)
      For Each Match As System.Text.RegularExpressions.Match In Matches
        If (Match.Value <> ",") Then
          If (Trim(Match.Value) <> "") Then
            ' e.g. 1 = <https://xxx.com/xyz.json?limit=5&page_info=abc>;, 2 = rel="next"
            If (Match.Groups.Count >= 3) Then
              Dim Rel As String = ""

              Rel = Match.Groups(2).Value
              If (LCase(Rel) = "next") Then
                NextLink = Match.Groups(1).Value
              ElseIf (LCase(Rel) = "previous") Then
                PrevLink = Match.Groups(1).Value
              End If
            End If
          End If
        End If
      Next
    End Sub

    Public PrevLink As String = ""
    Public NextLink As String = ""
  End Class

  Public Overrides Sub Cancel()
    ' The flag is set before cancelling the request, so the PerformRequest retry loop sees it once
    ' the interrupted call returns.
    m_Cancelled = True
    MyBase.Cancel()
    m_XmlRpc.Cancel()
  End Sub

  Dim m_XmlRpc As New XmlRpc
  Private m_Cancelled As Boolean
  Private m_Headers As Dictionary(Of String, String)
  Public Function Url(Filepath As String) As String
    Dim _Url As New Uri(m_State.Template.Url)
    _Url = New Uri(_Url, "api/")
    Dim _ApiVersion As String = "2020-10"
    _Url = New Uri(_Url, _ApiVersion & "/")
    Return New Uri(_Url, Filepath).AbsoluteUri
  End Function
  Sub New(ByVal State As ConnectorState)
    MyBase.New(State)

    m_Headers = New Dictionary(Of String, String)
    ' Token auth sends this header. With BasicAuth the Username and Password properties supply
    ' credentials instead. Either way, an empty password here is replaced in IsAuthorized.
    If (Not BasicAuth) Then
      m_Headers.Add("X-Shopify-Access-Token", m_State.Template.Password)
    End If
  End Sub

  ''' <summary>
  ''' There are three outcomes without BasicAuth. A stored token succeeds. A code in Username is
  ''' exchanged for a token and saved. Neither logs the browser steps and fails until the next run.
  ''' </summary>
  Private Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
    ' (Note: See the end of this function to determine how Shopify Access Tokens are obtained.)

    If (m_State.Template.Url = "") Then
      m_State.Log.LogNote("Please enter in a store URL", Log.EntryType.ErrorNote, False, Nothing, False)
      Return False
    End If

    If (BasicAuth) Then
      If (m_State.Template.Username = "" OrElse m_State.Template.Password = "") Then
        m_State.Log.LogNote("Please enter API key and Password", Log.EntryType.ErrorNote, False, Nothing, False)
        Return False
      End If
      Return True
    Else
      If (m_State.Template.Password <> "") Then
        ' We have a token
        Return True
      ElseIf (m_State.Template.Username <> "") Then
        ' Get a token and update the template with the password so we only have to do this once
        Dim ClientToken As String = DecryptPassword("<ENCRYPTED_CLIENT_SECRET>", "<PASSWORD_KEY>")

        Dim AccessToken As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url & "oauth/access_token", "client_id=<SHOPIFY_CLIENT_ID>&client_secret=" & ClientToken & "&code=" & Common.EscapeURL(m_State.Template.Username), m_State.TempDirectory, "", False, "application/x-www-form-urlencoded", Nothing, "", "", False, 0)
        If (AccessToken <> "") Then
          ' Given JSON response, parse response to fetch access_token value
          ' {access_token: "...", scope: "write_orders,write_products"}
          Dim reader As System.Xml.XmlReader = System.Runtime.Serialization.Json.JsonReaderWriterFactory.CreateJsonReader(System.Text.Encoding.UTF8.GetBytes(AccessToken), New System.Xml.XmlDictionaryReaderQuotas())
          Dim doc As New System.Xml.XPath.XPathDocument(reader)
          Dim nav As System.Xml.XPath.XPathNavigator = doc.CreateNavigator()
          Dim Token As String = GetXPathValue(nav, "/root/access_token", Nothing)
          If (Token = "") Then
            Return False
          End If
          ' Clearing Username sends the next run down the token branch instead of repeating the
          ' code exchange.
          m_State.Template.ImportSourceFileTable.DefaultView(0).Item("Username") = ""
          m_State.Template.ImportSourceFileTable.DefaultView(0).Item("Password") = EncryptPassword(Token, "<PASSWORD_KEY>")
          ' Clear first because the constructor already added this key with the empty password,
          ' and Dictionary.Add throws on a duplicate key.
          m_Headers.Clear()
          m_Headers.Add("X-Shopify-Access-Token", m_State.Template.Password)

          Dim SQL As String = "UPDATE tbImportSourceFile SET Username = '', Password = @Password WHERE TemplateID = @TemplateID"
          Dim Command As New System.Data.SqlClient.SqlCommand(SQL)
          Command.Parameters.AddWithValue("@Password", EncryptPassword(m_State.Template.Password, "<PASSWORD_KEY>"))
          Command.Parameters.AddWithValue("@TemplateID", m_State.Template.TemplateID)
          ' Update the database with the encrypted token
          m_State.Session.Connections.ExecuteADODotNetCommand(Command)
          Return True
        End If
        Return False
      Else
        m_State.Log.LogNote("Please open the below URL into a web browser (or double click) and follow instructions.", Log.EntryType.InformationNote, False, Nothing, False)
        m_State.Log.LogNote(m_State.Template.Url & "oauth/authorize?client_id=<SHOPIFY_CLIENT_ID>&scope=write_orders,write_products,read_customers,write_inventory", Log.EntryType.InformationNote, False, Nothing, False)
        m_State.Log.LogNote("Once complete, Shopify will redirect the web browser to redirect.example.", Log.EntryType.InformationNote, False, Nothing, False)
        m_State.Log.LogNote("Copy the value in the 'code' field from the web browser address bar and paste it into the 'API key' field underneath the URL in the web store template in Acctivate,", Log.EntryType.InformationNote, False, Nothing, False)
        m_State.Log.LogNote("and re-run web store sync to finish the authorization process.", Log.EntryType.InformationNote, False, Nothing, False)

        Dim TemplateUri As New System.Uri(m_State.Template.Url)
        Dim ShopifyHost As String = ".myshopify.com"
        ' The authorize URL is built from the template host, so the warning is logged only when
        ' that host is not under .myshopify.com.
        If (Not TemplateUri.Host.EndsWith(ShopifyHost, StringComparison.InvariantCultureIgnoreCase)) Then
          m_State.Log.LogNote("Unfortunately, it is not possible to complete the authorization process using a custom domain for the Template URL.", Log.EntryType.WarningNote, False, Nothing, False)
          m_State.Log.LogNote("The Template URL should be a subdomain of myshopify.com, e.g. https://store-name.myshopify.com/", Log.EntryType.WarningNote, False, Nothing, False)
          m_State.Log.LogNote("When Shopify redirects to redirect.example, copy the 'store' value from the web browser address bar (the value should be a subdomain of myshopify.com)", Log.EntryType.WarningNote, False, Nothing, False)
          m_State.Log.LogNote("and update the Template URL with it (e.g. https://xyz.myshopify.com/) (and also don't forget to paste the 'code' value into the 'API key' field) before running web sync again.", Log.EntryType.WarningNote, False, Nothing, False)
        End If
        Return False
      End If
    End If
  End Function

#Region "Upload Shipments"
  Private ReadOnly Property ImportPaymentTransactionList() As Boolean
    Get
      Return CBoolean(m_State.Template.GetOption("Source", "ImportPaymentTransactionList"), False, False)
    End Get
  End Property

  Private ReadOnly Property BasicAuth() As Boolean
    Get
      Return CBoolean(m_State.Template.GetOption("Source", "BasicAuth"), False, False)
    End Get
  End Property

  Private ReadOnly Property Username() As String
    Get
      ' This returns empty under token auth so XmlRpc sends no basic credentials alongside the
      ' header.
      Return If(BasicAuth, m_State.Template.Username, "")
    End Get
  End Property

  Private ReadOnly Property Password() As String
    Get
      Return If(BasicAuth, m_State.Template.Password, "")
    End Get
  End Property

  ''' <summary>
  ''' Wraps XmlRpc.PerformRequest with rate-limit retries. Callers pass HttpStatusCode and
  ''' ResponseHeaders ByRef when they need the final status or the Link header for paging.
  ''' </summary>
  Private Function PerformRequest(Url As String, Method As String, Optional ByVal Request As String = "", Optional Name As String = "", Optional ContentType As String = "", Optional ByRef HttpStatusCode As Integer = 0, Optional ByRef ResponseHeaders As System.Net.WebHeaderCollection = Nothing) As String
    Dim Result As String

    Do
      Result = m_XmlRpc.PerformRequest(Url, Method, Request, m_State.TempDirectory, Name, m_State.Template.WriteLog, ContentType, m_Headers, Username, Password, True, HttpStatusCode, ResponseHeaders)
      ' 429 and 520 are retried with no limit, waiting 500 ms and 5 s respectively. Only some
      ' other status leaves the loop, and cancellation is checked only then.
      If (HttpStatusCode = 429) Then
        System.Threading.Thread.Sleep(500)
      ElseIf (HttpStatusCode = 520) Then
        System.Threading.Thread.Sleep(5000)
      Else
        ' If we got cancelled while sleeping in response to rate limit retry code, then
        ' throw an ACCTivateCancelException.  Otherwise, we need to instead return the
        ' response fetched here (even if it is a rate limit or other retry error code)
        ' since we would never really know we were suppsed to cancel.  As far as our
        ' code knows, we were just in the middle of a web request, and the presence
        ' of a rate limit message is only information in the response text.  Of course
        ' we were really just sleeping during a retry of a cancelled web request, but
        ' our own code is never aware of that fact in this loop.
        If (m_Cancelled) Then
          Throw New ACCTivateCancelException("Cancelled by user.")
        End If
        Exit Do
      End If
    Loop

    Return Result
  End Function

  Public Sub DownloadOrder(OrderID As String, OutBasename As String) Implements IDownloadOrderByID.DownloadOrder
    ' http://<store name>.myshopify.com/admin/api/2020-10/orders.json?created_at_min=2017-02-01&status=any

    'Here is a URL which download an order with payment transaction details (this can be downloaded when user choose option ImportPaymentTransactionList, if this option has checked by user)
    'https://samplestore.myshopify.com/orders/3608001667 (here 3608001667 is Order ID

    ' Download the order via the API
    Dim UrlStr As String = Url("orders/" & System.Web.HttpUtility.UrlEncode(OrderID) & ".xml?status=any")
    Dim Response As String = PerformRequest(UrlStr, "GET", , OutBasename)

    ' Index response into XPath document so we can examine the data
    Dim Orders As New XPathParserXmlDocument(Response)
    ' "Not Found" is tolerated here so the order can be dropped from the skip list and reported
    ' below, instead of aborting the run. The file is still written even when no order element
    ' exists.
    CheckForErrors(Orders, , True)

    Dim ErrorMessage As String = GetErrorMessage(Orders)
    If (ErrorMessage = "Not Found") Then
      ' Not found will happen if someone tries to run a marketplace export order and the user chooses
      ' partial refund in the Export order window.  If this happens, then the order will still be in
      ' tbImportSourceFileOrder (because it wasn't removed since it was only partially refunded).
      ' This scenario is quite possible, because tbImportSourceFileOrder currently contains multiple
      ' Publisher copies of the same web order, and if one copy of the order is marked as refunded, but
      ' another copy has not yet been refunded (or was partially refunded), then we want to keep even 
      ' the refunded copy(ies) of that order in tbImportSourceFileOrder.
      '
      ' Because we keep the entry, this error message will happen for all future export order runs if
      ' the order remains partially refunded.

      Template.DeleteImportSkippedByWebOrderID(Session, OrderID)

      Log.LogNote("Order '" & OrderID & "' not found in web store.  This could happen because the order was refunded, partially refunded, fulfilled, partially fulfilled, or unfulfilled.", Log.EntryType.WarningNote, False, Nothing, False)
    End If

    ' Find the single order (or 0 orders) in the response XMLDoc
    Dim OldElement As System.Xml.XmlNode = Nothing

    For Each child As System.Xml.XmlNode In Orders.Doc.ChildNodes
      If (child.Name = "order") Then
        OldElement = child
        Exit For
      End If
    Next

    If (Not OldElement Is Nothing) Then
      ' Remove that order element from the parent object
      ' Note that the source XmlDoc may also actually still have a parent named that way
      Orders.Doc.RemoveChild(OldElement)

      ' Create an orders element in the new Orders.Doc in order to allow importsourcefile logic to find it properly
      Dim NewElement As System.Xml.XmlElement = Orders.Doc.CreateElement("orders")
      Orders.Doc.AppendChild(NewElement)
      ' Append the order element to the new orders element of the new Orders.Doc
      NewElement.AppendChild(OldElement)
    End If

    'Optionally download payment transactions (depends on Import option)
    DownloadPayments(Orders, OutBasename)

    ' Write the node contents out to the import file
    m_State.WriteFile(OutBasename & ".xml", Orders.PrettyPrint)
  End Sub

  ''' <summary>
  ''' Convert from a UTC Date to a string in a timezone
  ''' </summary>
  ''' <param name="UtcTimestamp"></param>
  ''' <returns></returns>
  Public Function FormatDateTime(UtcTimestamp As Date) As String
    Dim LocalTimeZoneName As String = m_State.Template.GetOption("Localization", "Timezone")
    Dim TargetZone As TimeZoneInfo

    Try
      If (LocalTimeZoneName = "") Then
        TargetZone = TimeZoneInfo.Local
      Else
        TargetZone = TimeZoneInfo.FindSystemTimeZoneById(LocalTimeZoneName)
      End If
    Catch ex As Exception
      Dim Timezones As String = ""
      For Each Tz As TimeZoneInfo In TimeZoneInfo.GetSystemTimeZones
        Dim LocalTz As TimeZoneInfo = Tz
        If (Timezones <> "") Then Timezones += ", "
        Timezones += LocalTz.Id
      Next
      Throw New ACCTivateException("Unknown timezone in template options.  Valid values are: " & Timezones)
    End Try

    ' The "s" format has one "T". For example, 2017-02-01T08:30:00 becomes "2017-02-01 08:30:00"
    ' in the target zone, with no offset in the text.
    Return Replace(TimeZoneInfo.ConvertTimeFromUtc(UtcTimestamp, TargetZone).ToString("s"), "T", " ")
  End Function
  Protected Sub AppendParameter(ByRef Parameters As String, ByVal ParameterAndValue As String)
    ' For example, "" then "a=1" gives "a=1", and adding "b=2" gives "a=1&b=2". Values must
    ' already be URL-encoded.
    Parameters = If(Parameters <> "", Parameters & "&", "") & ParameterAndValue
  End Sub

  Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
    ' http://<store name>.myshopify.com/admin/api/2020-10/orders.json?created_at_min=2017-02-01&status=any

    ' Download all orders after given date
    Dim Response As String

    Dim OrderIDs As New Dictionary(Of String, Boolean)

    Dim UrlStr As String
    Dim Parameters As String = ""

    If (StartOrderDate.HasValue) Then
      AppendParameter(Parameters, "created_at_min=" & System.Web.HttpUtility.UrlEncode(FormatDateTime(StartOrderDate.Value.ToUniversalTime)))
    End If

    If (EndOrderDate.HasValue) Then
      AppendParameter(Parameters, "created_at_max=" & System.Web.HttpUtility.UrlEncode(FormatDateTime(EndOrderDate.Value.ToUniversalTime)))
    End If

    ' From the instructions page below, when grabbing a list of orders, by default Shopify returns only open orders.
    ' https://help.shopify.com/api/reference/order#first_page_no_params
    ' Open orders don't return all of the orders that have been completed and archived (p.s. Archived orders were called 
    ' Closed orders in the old API).  In order to return all orders for a shop, you can pass the "status" param set to
    ' "any" in the URI e.g. status=any
    AppendParameter(Parameters, "status=any")

    UrlStr = Url("orders.xml") & "?" & Parameters

    Dim PartialIndex As Integer = 1
    Do
      Dim NavigationHeaders As System.Net.WebHeaderCollection = Nothing

      Response = PerformRequest(UrlStr, "GET", , OutBasename & "-partial-" & PartialIndex, , , NavigationHeaders)

      Dim Orders As New XPathParserXmlDocument(Response)

      CheckForErrors(Orders)
      Dim PartialBaseName As String = OutBasename & "-partial-" & PartialIndex

      'Download (optional) and insert payment transactions
      DownloadPayments(Orders, PartialBaseName)

      ' If there are no actual orders in the response, then stop looping to find next page of orders
      If CountOrders(OrderIDs, Orders) = 0 Then
        Exit Do
      End If

      ' Write the node contents out to the import file
      m_State.WriteFile(PartialBaseName & ".xml", Orders.PrettyPrint)

      PartialIndex += 1
      ' The next link is used as returned. Later pages therefore carry whatever parameters the
      ' store put in it, not the ones built above. An empty link ends the loop.
      UrlStr = New ShopifyPrevNextLinks(NavigationHeaders).NextLink
    Loop While UrlStr <> ""

  End Sub

  ''' <summary>
  ''' Does nothing unless the ImportPaymentTransactionList option is set. Index counts only orders
  ''' with an id, so payment file names stay sequential.
  ''' </summary>
  Protected Sub DownloadPayments(OrderXML As XPathParserXmlDocument, Basename As String)
    If (Not ImportPaymentTransactionList()) Then
      Return
    End If

    ' Both paths are selected so this works on a list response and on a single order, whether or
    ' not it has been wrapped.
    Dim OrderList As XPath.XPathNodeIterator = OrderXML.Select("/orders/order|/order")
    Dim OrderID As String
    Dim Index As Integer = 1

    Do While OrderList.MoveNext()
      ' Get the order ID for the given order
      OrderID = GetXPathValue(OrderList.Current, "id", Nothing)

      ' I didn't want to do a query on the original Response doc for each payment transaction, I wanted to 
      '  create a new doc which merely contained the current order I was working on plus the transaction info.
      ' I'm treating payments like attachments, so I consider them as separate pages to download even if they
      '  get uploaded as a node in with orders in DownloadOrder and in DownloadOrders.

      ' Download the payment transactions for each order ID
      If OrderID <> "" Then

        Dim TransactionBaseName As String = Basename & "-payments-" & Index
        Dim Response As String = PerformRequest(Url("orders/" & System.Web.HttpUtility.UrlEncode(OrderID) & "/transactions.json"), "GET", , TransactionBaseName)

        Dim Doc As JsonParser = New JsonParser(Response)

        CheckForErrors(Doc)

        ' Create a PaymentDoc based on the contents of Doc
        Dim PaymentDoc As New XPathParserXmlDocument(Doc.PrettyPrint)

        ' Copy all payment transactions from PaymentsDoc into Orders.Doc
        OrderList.Current.CopyAndAddChildren(PaymentDoc.Select("/root/transactions"))

        Index += 1
      End If
    Loop
  End Sub

  ''' <summary>
  ''' Counts only order IDs not seen before and records them in OrderIDs. Orders without an id are
  ''' neither counted nor recorded.
  ''' </summary>
  Public Function CountOrders(OrderIDs As Dictionary(Of String, Boolean), OrderXML As XPathParserBase) As Integer
    ' Get a count of orders in the provided XMLDoc
    Dim OrderList As XPath.XPathNodeIterator = OrderXML.Select("/orders/order")
    Dim OrderID As String

    Dim Count As Integer = 0
    Do While OrderList.MoveNext()
      ' Get the order ID for the given order
      OrderID = GetXPathValue(OrderList.Current, "id", Nothing)

      If OrderID <> "" Then
        If (Not OrderIDs.ContainsKey(OrderID)) Then
          Count += 1
          OrderIDs.Add(OrderID, False)
        End If
      End If
    Loop
    Return Count
  End Function

  Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
    ' With no token yet, the download is skipped silently. IsAuthorized is where the missing token
    ' is reported.
    If (m_State.Template.Password = "") Then
      Return
    End If

    Dim Response As String = PerformRequest(Url("customers/" & System.Web.HttpUtility.UrlEncode(CustomerID) & ".xml"), "GET", , OutBasename)

    Dim Parser As New XPathParser(Response)

    CheckForErrors(Parser)

    m_State.WriteFile(OutBasename & ".xml", Response)
  End Sub

  Public Function GetPrimaryLocationID() As String
    If (m_State.Template.Password = "") Then
      Return ""
    End If

    ' Download the shop's data
    Dim UrlStr As String = Url("shop.json")
    Dim Response As String = PerformRequest(UrlStr, "GET", , "export-get-shop-config")

    ' Index json into xml doc
    Dim Doc As New JsonParser(Response)
    CheckForErrors(Doc)

    Return Doc.GetValue("/root/shop/primary_location_id")
  End Function

  Public Function GetDefaultLocationID() As String
    If (m_State.Template.Password = "") Then
      Return ""
    End If

    Dim Response As String

    ' The shop's primary location is preferred. The locations list is requested only when the shop
    ' reports none.
    Dim LocationID As String = GetPrimaryLocationID()
    If (LocationID <> "") Then
      Return LocationID
    End If

    ' Download the locations
    Dim UrlStr As String = Url("locations.json")
    Response = PerformRequest(UrlStr, "GET", , "export-inventory-location-list")

    ' Index json into xml doc
    Dim Doc As New JsonParser(Response)
    CheckForErrors(Doc)

    ' Return the first location
    Dim ID As String = Location.GetOldestLocationID(Doc)
    If (ID = "") Then
      ' Both uploads depend on a location, so having none stops the upload instead of posting
      ' without one.
      Throw New ACCTivateException("No locations defined in web store.")
    End If

    Return ID
  End Function
  ' https://shopify.dev/docs/admin-api/rest/reference/inventory/inventorylevel?language=curl#set-2020-01
  Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
    If (m_State.Template.Password = "") Then
      Return
    End If

    Dim Response As String

    ' We need the location id to pass into the inventory_levels update calls
    Dim LocationID As String = GetDefaultLocationID()

    ' Create a mapping list from Acctivate ProductID to InventoryItemID and Quantity
    Dim ProductQuantity As New DataTable
    ProductQuantity.Columns.Add("InventoryItemID", GetType(System.Int64))
    ProductQuantity.Columns.Add("Quantity", GetType(System.Int32))

    ' This is sorted by SKU because FindRows searches on the sort key. Matching is exact, and only
    ' the first matching row's Quantity is used.
    Dim ProductQuantityView As New DataView(ProductAvailability, "", "SKU", DataViewRowState.CurrentRows)

    Dim Page As Integer = 1
    ' The page size is 250, and only variants are requested to keep each page small. Later pages
    ' come from the Link header.
    Dim UrlStr As String = Url("products.json?limit=250&fields=variants")

    ' Loop over every product variant
    Do
      Dim NavigationHeaders As System.Net.WebHeaderCollection = Nothing
      Response = PerformRequest(UrlStr, "GET", , "product_list_" & Page, , , NavigationHeaders)
      Dim allProducts As JsonParser = New JsonParser(Response)
      CheckForErrors(allProducts)
      Dim ProductList As XPath.XPathNodeIterator = allProducts.Select("/root/products/item")
      If (ProductList.Count = 0) Then
        Exit Do
      End If
      Do While ProductList.MoveNext()
        Dim VariantList As XPath.XPathNodeIterator = ProductList.Current.Select("variants/item")
        Do While VariantList.MoveNext()
          ' Get the SKU for this product
          Dim SKU As String = GetXPathValue(VariantList.Current, "sku", Nothing)
          If (SKU <> "") Then
            ' Get the quantity for the given product
            Dim ProductInfo() As DataRowView = ProductQuantityView.FindRows(SKU)
            If (ProductInfo Is Nothing OrElse UBound(ProductInfo) < 0) Then
              ' SKU on product variant from web store is not found in the provided product availability
            Else
              ' Add an entry to the ProductQuantity list for this SKU
              Dim Row As DataRow = ProductQuantity.NewRow
              Row.Item("InventoryItemID") = CLng2(GetXPathValue(VariantList.Current, "inventory_item_id", Nothing), 0)
              Row.Item("Quantity") = ProductInfo(0).Item("Quantity")
              ProductQuantity.Rows.Add(Row)
            End If
          End If
        Loop
      Loop
      UrlStr = New ShopifyPrevNextLinks(NavigationHeaders).NextLink
      Page += 1
    Loop While UrlStr <> ""

    ' Upload the inventory levels for this shop
    Dim Index As Integer = 0
    Dim BatchIndex As Integer = 1
    Do While Index < ProductQuantity.Rows.Count
      ' The minimum with 1 makes every batch exactly one row, so each variant gets its own POST.
      ' BatchCount is at least 1 while Index is below Count, so the loop always advances.
      Dim BatchCount As Integer = Math.Min(ProductQuantity.Rows.Count - Index, 1)

      Dim Json As New System.Text.StringBuilder
      For I As Integer = 0 To BatchCount - 1
        Dim Row As DataRow = ProductQuantity.Rows(Index)
        Dim InventoryItemID As Int64 = Row.Item("InventoryItemID")
        Dim Quantity As Object = Row.Item("Quantity")

        Json.Append("{ ")
        Json.Append("""location_id"": ")
        Json.Append(JsonParser.ToJson(LocationID))
        Json.Append(", ""inventory_item_id"": ")
        Json.Append(JsonParser.ToJson(InventoryItemID))
        Json.Append(", ""available"": ")
        Json.Append(JsonParser.ToJson(Quantity))
        Json.Append(" } ")

        Index += 1
      Next

      Dim ResponseCode As Integer = 0
      Response = PerformRequest(Url("inventory_levels/set.json"), "POST", Json.ToString, "export-inventory-" & BatchIndex, "application/json", ResponseCode)
      Dim allVariantsRename As JsonParser = New JsonParser(Response)
      CheckForErrors(allVariantsRename, ResponseCode)

      BatchIndex += 1
    Loop
  End Sub

  Private Function GetErrorMessage(Parser As XPathParserBase) As String
    ' Retrieve the data from the element
    Dim ErrorMessage As String = ""

    ' JSON error bodies parse under /root and XML error bodies under /hash. The first non-empty
    ' match wins, so the order of these checks decides which text is reported.
    ErrorMessage = Parser.GetValue("/root/error")
    If (ErrorMessage = "") Then
      ErrorMessage = Parser.GetValue("/root/errors")
    End If
    If (ErrorMessage = "") Then
      ErrorMessage = Parser.GetValue("/hash/errors")
    End If
    If (ErrorMessage = "") Then
      ErrorMessage = Parser.GetValue("/hash/errors/error")
    End If

    Return ErrorMessage
  End Function

  Private Sub CheckForErrors(Parser As XPathParserBase, Optional ByVal StatusCode As Integer = 0, Optional ByVal IgnoreNotFoundErrors As Boolean = False)
    Dim ErrorMessage As String = GetErrorMessage(Parser)

    ' Return a special exception message if the error is the "not tracking inventory" message, so upload process
    ' can ignore this error for products with no inventory tracking.  Other products simply will not update, to 
    ' a 422 error is expected for those ones (unfortunately there is no lower-case string identifier on the error text
    ' returned in the XML, so the best we can do is hope that the HTTP response status code 422 reduces the possibility
    ' of lower case version of this error being sent to us.  If so, then the error message will instead result in an
    ' ACCTivateException() being thrown which will stop all further uploads.
    If StatusCode = 422 AndAlso ErrorMessage = "Inventory item does not have inventory tracking enabled" Then
      Return
    End If

    ' Optionally ignore 'Not Found' messages
    If IgnoreNotFoundErrors AndAlso ErrorMessage = "Not Found" Then
      ErrorMessage = ""
    End If

    If ErrorMessage <> "" Then
      Throw New ACCTivateException("Shopify returned exception: " & ErrorMessage)
    End If
  End Sub

  ''' <summary>
  ''' One fulfillment is posted per shipment, per order that has a WebOrderID. The returned ID is
  ''' stored on the shipment row.
  ''' </summary>
  Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
    'Optionally mark shipments with no packages on them, hidden.  Delete those that have packages but have no items on them
    TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)

    If (m_State.Template.Password = "") Then
      Return
    End If

    Dim Response As String

    Dim Shipment As DataRowView
    ' Only shipments with no stored WebShipmentID are sent. The ID saved after a successful post
    ' keeps a rerun from sending the same shipment twice. The sort on WebOrderNumber is what
    ' FindRows below searches.
    Dim ShipmentView As New DataView(TrackingNumbers.Shipments, "WebShipmentID = '' OR WebShipmentID IS NULL", "WebOrderNumber", System.Data.DataViewRowState.CurrentRows)
    Dim PackageView As New DataView(TrackingNumbers.Packages, "", "GUIDShipment", System.Data.DataViewRowState.CurrentRows)
    Dim ItemView As New DataView(TrackingNumbers.Items, "", "GUIDShipmentPack", System.Data.DataViewRowState.CurrentRows)

    Dim DefaultLocationID As String = GetDefaultLocationID()
    Dim NotifyCustomer As Boolean = CBoolean(Template.GetOption("Shipment", "NotifyCustomer"), False, False)

    ' Loop over every shipment to upload
    Dim Index As Integer = 1
    For Each WebOrder As Object In TrackingNumbers.Orders.DefaultView
      Dim WebOrderRow As Object = WebOrder.Row
      If WebOrderRow("WebOrderID") & "" = "" Then
        Continue For
      End If

      For Each Shipment In ShipmentView.FindRows(WebOrderRow("WebOrderNumber"))

        Dim Packages() As DataRowView = PackageView.FindRows(Shipment.Item("GUIDShipment"))
        ' Generate an XML for the fulfillment upload request
        ' https://shopify.dev/docs/admin-api/rest/reference/shipping-and-fulfillment/fulfillment?language=curl#create-2020-01
        ' Optional NotifyCustomer value:
        '   Determines whether to send email/SMS to the customer about the fulfillment. Valid values are:
        '   false – Don't send notifications.
        '   true– Send notifications.
        '   If not set, the default values is false. Default value is false.
        '   This option works like the send notification checkbox Shopify supplies after marking an order as fulfilled.
        Dim Builder As New System.Text.StringBuilder()
        Builder.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        Builder.AppendLine("<fulfillment>")
        Builder.AppendLine("<location-id>" & EscapeHTML(DefaultLocationID, False) & "</location-id>")
        ' The element is sent only when true. Leaving it out keeps the store from notifying the
        ' customer.
        If NotifyCustomer Then
          Builder.AppendLine("<notify-customer>" & "true" & "</notify-customer>")
        End If
        ' A null carrier is sent as an explicit nil element, not as empty text.
        Builder.AppendLine("<tracking-company" & If(IsDBNull(Shipment.Item("Carrier")), " nil=""true""", "") & ">" & EscapeHTML(DefaultIfNull(Shipment.Item("Carrier"), ""), False) & "</tracking-company>")
        Builder.AppendLine("<tracking-numbers type=""array"">")
        Dim Package As DataRowView
        For Each Package In Packages
          ' Packages without a tracking number are left out. A shipment whose packages all lack
          ' one sends an empty array.
          If Not IsDBNull(Package.Item("TrackingNumber")) Then
            Builder.AppendLine("<tracking-number>" & EscapeHTML(CStr(Package.Item("TrackingNumber")), False) & "</tracking-number>")
          End If
        Next
        Builder.AppendLine("</tracking-numbers>")
        Builder.AppendLine("<line-items type=""array"">")
        For Each Package In Packages
          Dim Items() As DataRowView = ItemView.FindRows(Package.Item("GUIDShipmentPack"))
          For Each Item As DataRowView In Items
            ' Items not tied to a web order line are skipped. If none remain, the line-items array
            ' is empty.
            If Not IsDBNull(Item.Item("WebOrderLineID")) Then
              Builder.AppendLine("<line-item>")
              Builder.AppendLine("<id type=""integer"">" & Item.Item("WebOrderLineID") & "</id>")
              Builder.AppendLine("</line-item>")
            End If
          Next
        Next
        Builder.AppendLine("</line-items>")
        Builder.AppendLine("</fulfillment>")

        ' Upload the package to the web store
        Dim ResponseCode As Integer = 0
        Response = PerformRequest(Url("orders/" & System.Web.HttpUtility.UrlEncode(CStr(WebOrderRow("WebOrderID"))) & "/fulfillments.xml"), "POST", Builder.ToString, "shipment_export_" & Index, "text/xml", ResponseCode)
        ' On 422 no fulfillment ID is saved, so this shipment still matches the view filter on the
        ' next run. Index is not advanced, so the next post reuses this log name.
        If (ResponseCode = 422) Then
          ' Package is already fullfilled
        Else

          ' Parse the response to find any error text
          Dim Doc As New XPathParser(Response)
          CheckForErrors(Doc, ResponseCode)

          ' We need to get the ID of the fulfillment off the response XML doc
          Dim ResponseDoc As XPathDocument = XmlRpc.NewXPathDocument(Response, False, True, Nothing)
          Dim ResponseNav As XPath.XPathNavigator = ResponseDoc.CreateNavigator()
          Dim FulfillmentID As String = GetXPathValue(ResponseNav, "/fulfillment/id", Nothing)

          ' Save the ID into the correct shipment row
          Dim SQL As String = "UPDATE tbShipment SET WebShipmentID = @WebShipmentID WHERE GUIDShipment = @GUIDShipment"
          Dim Command As New System.Data.SqlClient.SqlCommand(SQL)
          Command.Parameters.Add("@WebShipmentID", SqlDbType.VarChar).Value = FulfillmentID
          Command.Parameters.Add("@GUIDShipment", SqlDbType.UniqueIdentifier).Value = Shipment.Item("GUIDShipment")
          m_State.Session.Connections.ExecuteADODotNetCommand(Command)

          Index += 1
        End If
      Next
    Next

  End Sub
#End Region

End Class

End Namespace
