' Connects the web-store integration to the BigCommerce REST API. It downloads orders and
' customers into combined XML files, builds a map from SKUs to web listing IDs, and pushes
' inventory levels and shipments back to the store. Every request goes through PerformRequest,
' which reuses one XmlRpc client and repeats a call while the server answers 429. Uri turns
' relative API paths into absolute ones based on the template URL. The UseOAuth option decides the
' mode: basic credentials with v2 XML inventory updates, or OAuth headers with ".xml" added to
' linked URLs and v3 JSON inventory updates. Error bodies become warnings or exceptions through
' CheckResponse and CheckJsonResponse.
Imports System.Web
Imports System.Text
Imports System.Xml


Namespace ACCTivateApp.ACCTivate.DataExchange
	Partial Public Class BigcommerceV2Connector
		Inherits ShoppingCartConnector
		Implements IAuthorization
		Implements IDownloadOrdersByNumberRange
		Implements IDownloadOrdersByDateRange
        Implements IDownloadCustomer
        Implements IUploadInventory
        Implements IUploadShipments

        ''' <summary>
        ''' The "+0000" offset is literal text, not a computed offset, so values must already be in
        ''' UTC before formatting; FormatDate and FormatBigcommerceDateTime call ToUniversalTime
        ''' first.
        ''' </summary>
        Const BIGCOMMERCE_DATETIME_FORMAT As String = "ddd', 'dd' 'MMM' 'yyyy' 'HH':'mm':'ss' +0000'"
        ''' <summary>
        ''' Date-only pattern used for the v3 "date_modified:min" product filter built in
        ''' DownloadSKUs.
        ''' </summary>
        Const BIGCOMMERCE_DATE_FORMAT As String = "yyyy'-'MM'-'dd"

#Region "Constructors"

        Public Sub New(ByVal State As ConnectorState)
            MyBase.New(State)

            ' One client is created per connector and shared by every call through PerformRequest.
            m_XmlRpc = New XmlRpc()
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Drives most branches in the class: credentials versus headers, ".xml" suffixing of
        ''' linked URLs, and the v2 or v3 inventory path.
        ''' </summary>
        Protected ReadOnly Property UseOAuth As Boolean
            Get
                Return CBoolean(m_State.Template.GetOption("Source", "UseOAuth"), False, False)
            End Get
        End Property

        Public Overrides ReadOnly Property WebStoreType As String
            Get
                Return "BigcommerceV2"
            End Get
        End Property

        Protected ReadOnly Property StoreHash() As String
            Get
                Return m_State.Template.GetOption("Source", "StoreHash")
            End Get
        End Property

        Protected ReadOnly Property Username() As String
            Get
                ' Under OAuth this returns empty, so PerformRequest sends no basic credentials;
                ' the template's Username field holds the client ID instead (see OAuthClientID).
                Return If(UseOAuth, String.Empty, m_State.Template.Username)
            End Get
        End Property

        Protected ReadOnly Property Password() As String
            Get
                ' Under OAuth this returns empty; the template's Password field holds the access
                ' token instead (see AccessToken).
                Return If(UseOAuth, String.Empty, m_State.Template.Password)
            End Get
        End Property

        Protected ReadOnly Property OAuthClientID() As String
            Get
                ' Reuses the template Username field, so the same field means different things
                ' depending on UseOAuth.
                Return m_State.Template.Username
            End Get
        End Property

        Protected ReadOnly Property OAuthClientSecret() As String
            Get
                Return m_State.Template.GetOption("Source", "ClientSecret")
            End Get
        End Property

        Protected ReadOnly Property AccessToken() As String
            Get
                ' Reuses the template Password field; an empty value makes IsAuthorized fail under
                ' OAuth and leaves out the token header.
                Return m_State.Template.Password
            End Get
        End Property

        Protected Property AuthURL() As String
            Get
                Return m_State.Template.GetOption("Source", "AuthURL")
            End Get
            Set(ByVal value As String)
                m_State.Template.SetOption("Source", "AuthURL", value)
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing when OAuth is off, so PerformRequest sends no extra headers in that
        ''' mode.
        ''' </summary>
        Protected ReadOnly Property Headers As Dictionary(Of String, String)
            Get
                If UseOAuth Then

                    ' The dictionary is built on the first OAuth read and then cached in
                    ' m_Headers. Client ID and token values read at that moment are sent for the
                    ' rest of this connector's life.
                    If m_Headers Is Nothing Then
                        m_Headers = New Dictionary(Of String, String)
                        m_Headers.Add("X-Auth-Client", OAuthClientID)
                        If AccessToken <> "" Then m_Headers.Add("X-Auth-Token", AccessToken)
                    End If
                End If

                Return m_Headers
            End Get
        End Property

        Private m_XmlRpc As XmlRpc

        ''' <summary>
        ''' Header cache filled lazily by Headers; stays Nothing in basic-credential mode.
        ''' </summary>
        Private m_Headers As Dictionary(Of String, String)
#End Region

#Region "Download Functions"

        ''' <summary>
        ''' Only checks that the needed template fields are filled in and makes no network call.
        ''' When a field is missing it logs a setup note and returns False.
        ''' </summary>
        Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
            If UseOAuth Then

                If AccessToken <> "" Then
                    Return True
                Else
                    m_State.Log.LogNote("Login to Bigcommerce and add ACCTivate application.  Then enter Client ID and Access Token into web store template.  Update the URL in the template to https://api.bigcommerce.com/stores/XXXXXXXX/ (replacing the Xs with the value in the URL supplied by BigCommerce).", Log.EntryType.InformationNote, False, Nothing, False)
                    Return False
                End If
            Else

                If m_State.Template.Username <> "" And m_State.Template.Password <> "" Then
                    Return True
                Else
                    m_State.Log.LogNote("Enter Username and Password into web store template and try again.", Log.EntryType.InformationNote, False, Nothing, False)
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Applies only under OAuth. The path gets ".xml" appended unless it already ends in ".xml"
        ''' or "/", and the URL is rebuilt from scheme, host, port, the extended path and the
        ''' original query. For example, a products link ending in "/orders/7/products" becomes
        ''' "/orders/7/products.xml". In basic mode the URL is returned unchanged.
        ''' </summary>
        Protected Function AddXmlExtensionIfOAuthEnabled(ByVal URL As String) As String
            If UseOAuth Then
                Dim Uri As New Uri(URL)
                Dim AbsolutePath = Uri.AbsolutePath

                If Not AbsolutePath.EndsWith(".xml") AndAlso Not AbsolutePath.EndsWith("/") Then
                    Return New UriBuilder(Uri.Scheme, Uri.Host, Uri.Port, AbsolutePath & ".xml" & Uri.Query).ToString
                End If
            End If

            Return URL
        End Function

        ''' <summary>
        ''' The caller must supply a URL that already contains "?", because paging parameters are
        ''' appended with "&amp;". Both callers in this class make sure of that. All pages are
        ''' gathered under one "orders" root and written out once at the end.
        ''' </summary>
        Protected Sub DownloadOrders(ByVal URL As String, ByVal OutBasename As String)
            Dim ResponseText As String
            Dim Doc As XPathParserXmlDocument
            Dim Iter As XPath.XPathNodeIterator
            Dim ResponseText2 As String
            Dim Doc2 As XPathParserXmlDocument
            Dim i As Integer
            Dim n As Integer
            Dim FileBasename As String
            Dim DestDoc As New XmlDocument
            Dim DestRoot As Xml.XmlNode = DestDoc.CreateElement("orders")
            Dim DestOrder As Xml.XmlNode
            Dim Parent2Iter As XPath.XPathNodeIterator
            Dim ProductCount As Integer

            DestDoc.AppendChild(DestRoot)

            ' BigCommerce returns a maximum of 100 orders even when a limit is set at 100 so, we'll need to process multiple pages
            n = 1

            ' Runs one iteration per page of up to 100 orders and exits from inside once a short
            ' page is seen.
            Do While True

                ' The page number is added to the request name, and detail requests below extend
                ' that name with the order's position and sub-page, so each saved request gets a
                ' distinct name.
                FileBasename = OutBasename & "-" & n
                ResponseText = GetRequestReturnString(URL & "&page=" & n & "&limit=100", FileBasename)

                Doc = New XPathParserXmlDocument(ResponseText)
                ' WarnOnly is False, so an error body throws and stops the whole download before
                ' any file is written.
                CheckResponse(Doc, False)

                ' Counts orders on this page; it numbers detail requests (i + 1) and decides at
                ' the bottom whether this was the last page.
                i = 0
                Iter = Doc.Select("//order")
                For Each OrderNav As XPath.XPathNavigator In Iter

                    ' The copied order is what gets written out. Its linked sub-collections are
                    ' then emptied and refilled with the fetched records.
                    DestOrder = DestRoot.CopyAndAddChild(OrderNav)

                    ' Download product information
                    Dim ProductsUrl As String = Doc.GetXPathValue(OrderNav, "products/link/@href")
                    If ProductsUrl <> "" Then

                        ' If the copied order has no "products" element, the link is ignored and
                        ' nothing is fetched for it.
                        Parent2Iter = DestOrder.CreateNavigator.Select("products")
                        If Parent2Iter.MoveNext Then

                            '  Delete all child elements.  There shouldn't be any in the first place
                            Parent2Iter.Current.RemoveChildren()

                            Dim ProductsUrlUpdated As String = AddXmlExtensionIfOAuthEnabled(ProductsUrl)
                            Dim Page As Integer = 1

                            ' Products are fetched 50 per page; the loop condition below depends
                            ' on this same 50.
                            Common.SetHttpParameter(ProductsUrlUpdated, "limit", 50)

                            ' Keeps fetching while a page comes back full. For 120 products, pages
                            ' return 50, 50 and 20, and the loop stops after page 3. A total of
                            ' exactly 100 costs one more request that returns none.
                            Do
                                Common.SetHttpParameter(ProductsUrlUpdated, "page", Page)
                                ResponseText2 = GetRequestReturnString(ProductsUrlUpdated, FileBasename & "-details-" & (i + 1) & "-" & Page)
                                Doc2 = New XPathParserXmlDocument(ResponseText2)
                                CheckResponse(Doc2, False)

                                ProductCount = Doc2.Select("//product").Count

                                ' Each page's products are appended, so all pages end up under the
                                ' single products element of this order.
                                Parent2Iter.Current.CopyAndAddChildren(Doc2.Select("//product"))

                                Page += 1
                            Loop While (ProductCount >= 50)
                        End If
                    End If


                    ' Download order shipping addresses

                    Dim ShippingAddressesUrl As String = Doc.GetXPathValue(OrderNav, "shipping_addresses/link/@href")
                    ' Shipping addresses are fetched with one request and no paging, unlike
                    ' products.
                    If ShippingAddressesUrl <> "" Then

                        Parent2Iter = DestOrder.CreateNavigator.Select("shipping_addresses")
                        If Parent2Iter.MoveNext Then

                            '  Delete all child elements.  There shouldn't be any in the first place
                            Parent2Iter.Current.RemoveChildren()

                            ResponseText2 = GetRequestReturnString(AddXmlExtensionIfOAuthEnabled(ShippingAddressesUrl), FileBasename & "-shipping_addresses-" & (i + 1))
                            Doc2 = New XPathParserXmlDocument(ResponseText2)
                            CheckResponse(Doc2, False)

                            Parent2Iter.Current.CopyAndAddChildren(Doc2.Select("//address"))
                        End If
                    End If


                    ' Download order coupons
                    Dim CouponsUrl As String = Doc.GetXPathValue(OrderNav, "coupons/link/@href")
                    ' Coupons are fetched the same way as shipping addresses: one request, with
                    ' the results replacing the link element's children.
                    If CouponsUrl <> "" Then

                        Parent2Iter = DestOrder.CreateNavigator.Select("coupons")
                        If Parent2Iter.MoveNext Then

                            '  Delete all child elements.  There shouldn't be any in the first place
                            Parent2Iter.Current.RemoveChildren()

                            ResponseText2 = GetRequestReturnString(AddXmlExtensionIfOAuthEnabled(CouponsUrl), FileBasename & "-coupons-" & (i + 1))
                            Doc2 = New XPathParserXmlDocument(ResponseText2)
                            CheckResponse(Doc2, False)

                            Parent2Iter.Current.CopyAndAddChildren(Doc2.Select("//coupon"))
                        End If
                    End If

                    i += 1
                Next

                ' A page with fewer than 100 orders is the last. For 250 orders, pages hold 100,
                ' 100 and 50, and the loop exits after page 3. A total of exactly 200 needs a
                ' third request that returns nothing.
                If i < 100 Then
                    '  Exit on the last page
                    Exit Do
                End If

                n += 1
            Loop

            ' Written only after every page has been processed, so a thrown error leaves no
            ' partial output file.
            m_State.WriteFile(OutBasename & ".xml", DestDoc.OuterXml)

        End Sub

        Public Sub DownloadOrderRange(ByVal StartOrderNumber As String, ByVal EndOrderNumber As String, ByVal OutBasename As String)

            ' The query starts with "?", so DownloadOrders can append "&page=...&limit=100". Both
            ' bounds are URL-encoded because they arrive as free text.
            DownloadOrders(Uri("v2/orders.xml?min_id=" & HttpUtility.UrlEncode(StartOrderNumber) & "&max_id=" & HttpUtility.UrlEncode(EndOrderNumber)), OutBasename)

        End Sub

        Private Sub DownloadOrders(ByVal StartOrderNumber As String, ByVal EndOrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrdersByNumberRange.DownloadOrders

            ' Interface entry point that forwards to the public range method.
            DownloadOrderRange(StartOrderNumber, EndOrderNumber, OutBasename)

        End Sub

#Region "Date Handling"

        Public Overrides ReadOnly Property DateTimeFormat As String
            Get
                Return BIGCOMMERCE_DATETIME_FORMAT
            End Get
        End Property

        ''' <summary>
        ''' Converts to UTC before applying the fixed "+0000" pattern. A Date with unspecified kind
        ''' is treated as local time by ToUniversalTime. Nothing yields an empty string.
        ''' </summary>
        Public Overrides Function FormatDate(ByVal Value As Date?) As String
            If Value.HasValue Then
                Return Value.Value.ToUniversalTime.ToString(BIGCOMMERCE_DATETIME_FORMAT)
            Else
                Return ""
            End If
        End Function

        Public Overrides Function TryParseDate(ByVal Value As String, ByRef Result As Date) As Boolean

            ' The exact pattern is tried first with AssumeUniversal, so the parsed text is read as
            ' UTC and the result comes back converted to local time. If it does not match, the
            ' base class parser gets a chance.
            Dim Success As Boolean = Date.TryParseExact(Value, BIGCOMMERCE_DATETIME_FORMAT, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal, Result)
            If Not Success Then Success = MyBase.TryParseDate(Value, Result)

            Return Success
        End Function

#End Region
        ''' <summary>
        ''' Builds the date filter as a query string. The first parameter present gets "?" and a
        ''' later one gets "&amp;". With only an end date the query is "?max_date_created=..."
        ''' (encoded). With neither date, a bare "?" is still appended so the paging parameters
        ''' added by DownloadOrders form a valid query.
        ''' </summary>
        Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim DateParms As String = ""

            If StartOrderDate IsNot Nothing Then
                DateParms &= If(DateParms <> "", "&", "?")
                DateParms &= "min_date_created=" & HttpUtility.UrlEncode(FormatDate(StartOrderDate))
            End If

            If EndOrderDate IsNot Nothing Then
                DateParms &= If(DateParms <> "", "&", "?")
                DateParms &= "max_date_created=" & HttpUtility.UrlEncode(FormatDate(EndOrderDate))
            End If

            DownloadOrders(Uri("v2/orders.xml" & If(DateParms <> "", DateParms, "?")), OutBasename)

        End Sub

        ''' <summary>
        ''' Setting min_id and max_id to the same value limits the listing to the requested
        ''' customer. That customer's address link is then replaced by the fetched addresses, and
        ''' the result is written under a "customers" root.
        ''' </summary>
        Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            Dim ResponseText As String
            Dim Doc As XPathParserXmlDocument
            Dim ResponseText2 As String
            Dim Doc2 As XPathParserXmlDocument
            Dim DestDoc As New XmlDocument
            Dim DestRoot As Xml.XmlNode
            Dim DestCustomer As Xml.XmlNode
            Dim Parent2Iter As XPath.XPathNodeIterator

            '  Download customer header information
            ResponseText = GetRequestReturnString(Uri("v2/customers.xml?min_id=" & HttpUtility.UrlEncode(CustomerID) & "&max_id=" & HttpUtility.UrlEncode(CustomerID)), OutBasename & "-header")
            Doc = New XPathParserXmlDocument(ResponseText)
            ' An error body throws here, before any file is written.
            CheckResponse(Doc, False)

            DestRoot = DestDoc.CreateElement("customers")
            DestDoc.AppendChild(DestRoot)

            For Each CustomerNav As XPath.XPathNavigator In Doc.Select("//customer")

                DestCustomer = DestRoot.CopyAndAddChild(CustomerNav)

                Dim AddressesUrl As String = Doc.GetXPathValue(CustomerNav, "addresses/link/@href")
                If AddressesUrl <> "" Then

                    Parent2Iter = DestCustomer.CreateNavigator.Select("addresses")
                    If Parent2Iter.MoveNext Then

                        '  Delete all child elements.  There shouldn't be any in the first place
                        Parent2Iter.Current.RemoveChildren()

                        ' The request name has no per-customer suffix, unlike the per-order names
                        ' used in DownloadOrders.
                        ResponseText2 = GetRequestReturnString(AddXmlExtensionIfOAuthEnabled(AddressesUrl), OutBasename & "-addresses")
                        Doc2 = New XPathParserXmlDocument(ResponseText2)

                        Parent2Iter.Current.CopyAndAddChildren(Doc2.Select("//address"))
                    End If
                End If

            Next

            m_State.WriteFile(OutBasename & ".xml", DestDoc.InnerXml)
        End Sub

        ''' <summary>
        ''' Gives the same output as FormatDate: UTC time in the fixed-offset pattern, or empty for
        ''' Nothing.
        ''' </summary>
        Public Function FormatBigcommerceDateTime(ByVal Value As Date?) As String
            If Not Value.HasValue Then Return ""
            Return Value.Value.ToUniversalTime.ToString(BIGCOMMERCE_DATETIME_FORMAT)
        End Function

        ''' <summary>
        ''' Converts to UTC before dropping the time. In a zone behind UTC, a late-evening local
        ''' time therefore yields the next calendar day.
        ''' </summary>
        Public Function FormatBigcommerceDate(ByVal Value As Date?) As String
            If Not Value.HasValue Then Return ""
            Return Value.Value.ToUniversalTime.ToString(BIGCOMMERCE_DATE_FORMAT)
        End Function

        ''' <summary>
        ''' Builds the listing ID stored for a SKU: the product ID alone, or product and variant IDs
        ''' joined as CSV. UploadInventoryV3 splits it again and treats a two-part value as product
        ''' plus variant. For example, product "112" with variant "5" becomes a two-field CSV that
        ''' maps to the products/112/variants/5 endpoint.
        ''' </summary>
        Public Function ToWebProductID(ByVal ProductID As String, ByVal VariantID As String) As String
            If VariantID <> "" Then
                Return JoinCSV(ProductID, VariantID)
            Else
                Return JoinCSV(ProductID)
            End If
        End Function

        ''' <summary>
        ''' Refreshes the template's SKU map from the v3 catalog, with variants included in each
        ''' product. Only products modified since the stored date are requested. It follows
        ''' pagination links until none remain, then saves the newest modification date it saw.
        ''' </summary>
        Public Sub DownloadSKUs()
            Dim Url As String
            Dim ResponseText As String
            Dim JsonDoc As JsonParser
            Dim Iter As XPath.XPathNodeIterator
            Dim CurPage As Integer = 1
            Dim LastSKUDate As Date?

            LastSKUDate = Template.LastWebStoreProductUpdateDate
            ' The stored date is sent as a day only, so products changed earlier that same day are
            ' listed again on the next run.
            Url = Uri("v3/catalog/products?include=variants" & If(LastSKUDate IsNot Nothing, "&date_modified:min=" & FormatBigcommerceDate(LastSKUDate), ""))

            ' Loop through all result pages
            Do While Url <> ""

                ' Download data page
                ResponseText = GetRequestReturnString(Url, "product_sku_query-" & CurPage)
                CurPage += 1


                JsonDoc = New JsonParser(ResponseText)
                ' WarnOnly is True, so an error page is logged and processing continues; the
                ' selects below then find nothing.
                CheckJsonResponse(JsonDoc, True)

                ' Tracks the latest date_modified across all pages. Values that Date.TryParse
                ' cannot read are skipped and do not move the date.
                Iter = JsonDoc.Select("/root/data/item/date_modified")
                Do While Iter.MoveNext
                    Dim DateStr As String = Iter.Current.Value
                    Dim DateValue As Date
                    If Date.TryParse(DateStr, DateValue) Then
                        If LastSKUDate Is Nothing OrElse DateValue > LastSKUDate Then
                            LastSKUDate = DateValue
                        End If
                    End If
                Loop

                ' Find all items
                Iter = JsonDoc.Select("/root/data/item/sku")
                Do While Iter.MoveNext
                    Dim SKU As String
                    Dim ProductID As String

                    SKU = Iter.Current.Value
                    ProductID = JsonDoc.GetXPathValue(Iter.Current, "../id")

                    If SKU <> "" AndAlso ProductID <> "" Then
                        Template.AddSKU(SKU, ToWebProductID(ProductID, ""))
                    End If
                Loop

                ' Find all variants
                Iter = JsonDoc.Select("/root/data/item/variants/item/sku")
                Do While Iter.MoveNext
                    Dim SKU As String
                    Dim ProductID As String
                    Dim VariantID As String

                    SKU = Iter.Current.Value
                    ProductID = JsonDoc.GetXPathValue(Iter.Current, "../../../id")
                    VariantID = JsonDoc.GetXPathValue(Iter.Current, "../id")

                    If SKU <> "" AndAlso ProductID <> "" AndAlso VariantID <> "" Then
                        Dim WebProductID As String = ToWebProductID(ProductID, VariantID)
                        Template.AddSKU(SKU, ToWebProductID(ProductID, VariantID))
                    End If
                Loop

                ' The next link is appended directly to the products endpoint path, so it is
                ' expected to carry only the query part. An empty link ends the outer loop.
                Url = JsonDoc.GetValue("/root/meta/pagination/links/next")
                Url = If(Url <> "", Uri("v3/catalog/products" & Url), "")
            Loop

            ' Saved only after every page is processed, so an exception on any page leaves the
            ' previous date in place.
            Template.LastWebStoreProductUpdateDate = LastSKUDate

        End Sub

#End Region

#Region "Upload Inventory"

        ''' <summary>
        ''' OAuth stores go through the v3 JSON catalog path, and others through the v2 XML products
        ''' path.
        ''' </summary>
        Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            If UseOAuth Then
                UploadInventoryV3(ProductAvailability)
            Else
                UploadInventoryV2(ProductAvailability)
            End If
        End Sub

        ''' <summary>
        ''' Works in two passes. The first issues one GET per row to find the product ID for its SKU
        ''' and stores the pairs in SKUs. The second sends a PUT with the new inventory level for
        ''' each row whose SKU was found. Rows whose SKU has no match are skipped without a log
        ''' entry.
        ''' </summary>
        Public Sub UploadInventoryV2(ByVal ProductAvailability As DataTable)
            Dim i As Integer
            Dim SKUs As New DataTable
            Dim Doc As XPathParser
            Dim ResponseText As String

            SKUs.Columns.Add("SKU", GetType(String))
            SKUs.Columns.Add("ID", GetType(String))

            ' Sorting on SKU lets FindRow below look rows up by SKU. The view is created before
            ' any rows are added and reflects rows added later.
            Dim View As New DataView(SKUs, "", "SKU", DataViewRowState.CurrentRows)

            i = 0
            For Each Row As DataRow In ProductAvailability.Rows
                i += 1
                Dim SKU As String

                SKU = CStr(Row("SKU"))
                ResponseText = GetRequestReturnString(Uri("v2/products?sku=" & HttpUtility.UrlEncode(SKU)), "product_sku_query-" & i)
                Doc = New XPathParser(ResponseText)
                ' An error body throws, stopping the upload before any inventory is changed,
                ' because all lookups run before any update.
                CheckResponse(Doc, False)

                Dim Id As String = Doc.GetValue("//product/id")
                ' An empty ID means no product matched, and that SKU gets no row.
                If Id <> "" Then SKUs.Rows.Add(SKU, Id)
            Next

            i = 0
            For Each Row As DataRow In ProductAvailability.Rows
                Dim ProductListingsRow As DataRow = View.FindRow(CStr(Row("SKU")))

                If ProductListingsRow IsNot Nothing Then
                    Dim Xml As String = "<product>" &
                                            "<inventory_level>" & QtyToString(Row("Quantity")) & "</inventory_level>" &
                                        "</product>"
                    i += 1
                    ResponseText = PutRequestReturnString(Uri("v2/products/" & HttpUtility.UrlEncode(CStr(ProductListingsRow("ID"))) & ".xml"), Xml, "inventory-update-" & i)
                    ' Update failures are logged as warnings, so one bad product does not stop the
                    ' rest.
                    CheckResponse(ResponseText, True)
                End If
            Next
        End Sub

        Public Function QtyToString(ByVal Value As Object) As String
            ' Negative quantities are clamped to zero and fractions are dropped. For example, 7.9
            ' gives "7" and -3 gives "0".
            Return CStr(Math.Floor(Math.Max(CDec2(Value), 0D)))
        End Function

        Public Sub UploadInventoryV3(ByVal ProductAvailability As DataTable)

            ' Refreshes the SKU map first, so FindSKU below can resolve SKUs added or changed in
            ' the store since the last run.
            DownloadSKUs()

            Dim i As Integer

            i = 0
            For Each Row As DataRow In ProductAvailability.Rows
                ' An empty result means the SKU is not mapped; the row is skipped without a
                ' request.
                Dim ListingID As String = Template.FindSKU(CStr(Row("SKU")))

                If ListingID <> "" Then
                    Dim ListingIDs() As String
                    Dim Request As String

                    i += 1

                    ListingIDs = SplitCSV(ListingID)

                    Request = "{ ""inventory_level"": " & QtyToString(Row("Quantity")) & " }"
                    Dim StatusCode As Integer = 0

                    ' A one-part ID updates the product itself, and a two-part ID updates that
                    ' product's variant. For example, "112" goes to v3/catalog/products/112, and
                    ' "112,5" goes to v3/catalog/products/112/variants/5.
                    Dim ResponseText = PutJsonRequestReturnString(Uri("v3/catalog/products/" & EscapeURL(ListingIDs(0)) & If(ListingIDs.Length = 2, "/variants/" & EscapeURL(ListingIDs(1)), "")), Request, "inventory-update-" & i, StatusCode)
                    ' A 404 is passed over silently. Any other response is parsed and checked, and
                    ' errors are only logged as warnings.
                    If StatusCode <> 404 Then
                        Dim JsonDoc = New JsonParser(ResponseText)
                        CheckJsonResponse(JsonDoc, True)
                    End If
                End If

            Next
        End Sub

#End Region

#Region "Upload Shipments"

        ''' <summary>
        ''' BigCommerce has two different types of shipment uploads. 
        ''' The most comprehensive type of shipment upload is one where specific OrderLines are listed when creating the shipment.
        ''' A simpler type of shipment upload is one where the shipment is just linked to the order without specific OrderLines listed.
        ''' </summary>
        Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments

            ' Works in two phases. It first collects, for each distinct order, the tracking
            ' numbers already recorded on the server. It then visits every package of every
            ' shipment and uploads only packages whose order and tracking number pair is not yet
            ' recorded. Depending on the ExportItems option, a package gets either a shipment with
            ' line items or an update of the order status to the store's Shipped status.
            Dim Buf As New StringBuilder
            Dim ResponseText As String
            ' Stays empty when ExportItems is on, which turns off the status update further down.
            Dim ShippedStatusID As String = ""
            Dim ShipmentCount As Integer
            ' Ensures only one shipments GET is made per distinct order number, even when several
            ' shipment rows share an order.
            Dim OrderProcessed As New List(Of String)
            ' Holds order and tracking number pairs already present in the store; these drive the
            ' duplicate check in the upload pass.
            Dim ExpectedShipmentResults As New DataTable

            TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)


            '  Create expected shipment results table to identify rows that have already been uploaded 
            ExpectedShipmentResults.Columns.Add("WebOrderNumber", GetType(String))
            ExpectedShipmentResults.Columns.Add("TrackingNumber", GetType(String))
            Dim ExpectedShipmentResultsView1 As New DataView(ExpectedShipmentResults, "", "WebOrderNumber", DataViewRowState.CurrentRows)
            ' Sorted on both columns, so FindRow with a two-element key matches an exact order and
            ' tracking number pair.
            Dim ExpectedShipmentResultsView2 As New DataView(ExpectedShipmentResults, "", "WebOrderNumber, TrackingNumber", DataViewRowState.CurrentRows)

            '  We're going to upload the shipped status only if we're not exporting items
            Dim ExportItems As Boolean = CBoolean(m_State.Template.GetOption("Shipment", "ExportItems"), False, False)

            '  Find shipped status ID if we need it
            If Not ExportItems Then

                Dim OrderStatusResponseText = GetRequestReturnString(Uri("v2/order_statuses.xml"), "order-statuses")
                Dim OrderStatusDoc = New XPathParser(OrderStatusResponseText)
                ' Takes the ID of the status whose name is "Shipped". If no such status exists the
                ' value is empty, and no status updates are sent.
                ShippedStatusID = OrderStatusDoc.GetValue("//id[../name = 'Shipped']")

                m_State.Log.LogNote("Cannot send tracking numbers to BigCommerce because 'Export shipped item qtys' template option is turned off.", Log.EntryType.InformationNote, False, Nothing, False)
            End If

            ' Check which orders already have tracking numbers uploaded so that we don't upload duplicates
            ShipmentCount = 0
            For Each Row As DataRow In TrackingNumbers.Shipments.Rows
                If Not OrderProcessed.Contains(CStr(Row("WebOrderNumber"))) Then
                    OrderProcessed.Add(CStr(Row("WebOrderNumber")))
                    ShipmentCount = ShipmentCount + 1
                    Dim ExistingStatusCode As Integer = 0
                    Dim ExistingResponseText As String = GetRequestReturnString(Uri("v2/orders/" &
                                                                                      HttpUtility.UrlEncode(CStr(Row("WebOrderNumber"))) &
                                                                                      "/shipments.xml"), "shipment_list-" & ShipmentCount, ExistingStatusCode)

                    ' On a 404 nothing is recorded for the order, so all its packages count as new
                    ' in the upload pass.
                    If ExistingStatusCode <> 404 Then
                        Dim ExistingDoc As XPathParser
                        Dim ExistingResponseIter As XPath.XPathNodeIterator

                        ExistingDoc = New XPathParser(ExistingResponseText)
                        ' Any other error body throws here, before any shipment has been posted.
                        CheckResponse(ExistingDoc, False)

                        ExistingResponseIter = ExistingDoc.Select("//shipment/tracking_number")
                        Do While ExistingResponseIter.MoveNext
                            ExpectedShipmentResults.Rows.Add(Row("WebOrderNumber"), ExistingResponseIter.Current.Value)
                        Loop
                    End If
                End If
            Next

            ShipmentCount = 0

            ' Walks shipments through DefaultView, so any sort or filter set on that view applies.
            ' The lookup pass above reads Rows directly.
            For Each ResultRowView As DataRowView In TrackingNumbers.Shipments.DefaultView

                Dim ResultRow As DataRow = ResultRowView.Row
                Dim ResultPackages() As DataRowView = TrackingNumbers.FindPackagesByShipment(ResultRow)

                For Each PackageRow As DataRowView In ResultPackages

                    ' A package is uploaded only when its pair is not already on the server and
                    ' the shipment's Reference2 is filled in, because Reference2 is sent as
                    ' order_address_id.
                    If ExpectedShipmentResultsView2.FindRow(New Object() {PackageRow("WebOrderNumber"), PackageRow("TrackingNumber")}) Is Nothing AndAlso
                       CStr2(ResultRow("Reference2")) <> "" Then

                        If ExportItems Then

                            Dim SelectedItems() As DataRowView

                            SelectedItems = TrackingNumbers.FindItemsByPackage(PackageRow)
                            ' With no items linked to the package, a note is logged and Continue
                            ' For moves on to the next package. This also skips the status update
                            ' for that package.
                            If SelectedItems Is Nothing OrElse UBound(SelectedItems) < 0 Then

                                m_State.Log.LogNote("Cannot send shipment information to BigCommerce for order '" & CStr2(ResultRow("OrderNumber")) & "' because no order details are associated with shipment '" & CStr2(ResultRow("ShipmentNumber")) & "'.  This could be because no invoice associated with the shipment record.", Log.EntryType.InformationNote, False, Nothing, False)

                                Continue For
                            End If

                            '  order_address_id is not well documented and seems to be missing from the documentation.  The documentation below was reverse-engineered from what I know about BigCommerce and what I discerned from support emails regarding the use of the property.
                            '  order_address_id: This is only required if segmented shipping is turned on on the Store's end. You can determine this in the API by looking to see if the store has the ability to ship an OrderProduct to multiple locations. You can figure out which addresses a product can be shipped to by looking at the ShippingAddressID column in /v2/orderproductshipping. The default value if unfamiliar with those concepts is the shipping address on the order. Without segmented shipping turned on, the product can only be shipped to the order's shipping address.
                            Buf.Clear()
                            ' The tracking number and comment are HTML-encoded so markup
                            ' characters cannot break the XML body. Reference2 and item quantities
                            ' are inserted as they stand.
                            Buf.Append("<shipment>" &
                                            "<tracking_number>" & HttpUtility.HtmlEncode(CStr2(PackageRow("TrackingNumber"))) & "</tracking_number>" &
                                            "<comments>" & HttpUtility.HtmlEncode(CStr2(PackageRow("Comment"))) & "</comments>" &
                                            "<order_address_id>" & CStr2(ResultRow("Reference2")) & "</order_address_id>" &
                                            "<items>")
                            For Each ItemRow As DataRowView In SelectedItems
                                ' Items without a web order line ID are left out. If every item
                                ' lacks one, the shipment is posted with an empty items list.
                                If CStr2(ItemRow("WebOrderLineID")) <> "" Then
                                    Buf.Append("<item>" &
                                                    "<order_product_id>" & HttpUtility.HtmlEncode(CStr2(ItemRow("WebOrderLineID"))) & "</order_product_id>" &
                                                    "<quantity>" & CStr(ItemRow("Quantity")) & "</quantity>" &
                                                "</item>")
                                End If
                            Next
                            Buf.Append("</items></shipment>")

                            ' One counter numbers both shipment posts and status updates, so every
                            ' request name in this method stays distinct.
                            ShipmentCount = ShipmentCount + 1
                            Dim PostStatusCode As Integer = 0
                            ResponseText = PostRequestReturnString(Uri("v2/orders/" &
                                                                      HttpUtility.UrlEncode(CStr(PackageRow("WebOrderNumber"))) &
                                                                      "/shipments.xml"), Buf.ToString, "shipment_export-" & ShipmentCount, PostStatusCode)
                            ' A 404 becomes a warning naming the order. Other errors are only
                            ' logged as warnings by CheckResponse, so the upload continues.
                            If PostStatusCode = 404 Then
                                m_State.Log.LogNote("Cannot find order '" & CStr(PackageRow("WebOrderNumber")) & "' in BigCommerce.", Log.EntryType.WarningNote, False, Nothing, False)
                            Else
                                CheckResponse(ResponseText, True)
                            End If
                        End If

                        ' Runs once per uploaded package, so an order with several new packages
                        ' receives the same status update several times.
                        If ShippedStatusID <> "" Then
                            Buf.Clear()
                            Buf.Append("<order>" &
                                            "<status_id>" & ShippedStatusID & "</status_id>" &
                                        "</order>")
                            ShipmentCount = ShipmentCount + 1
                            Dim UpdateStatusCode As Integer = 0
                            ResponseText = PutRequestReturnString(Uri("v2/orders/" &
                                                                HttpUtility.UrlEncode(CStr(PackageRow("WebOrderNumber"))) &
                                                                ".xml"), Buf.ToString, "shipment_status_export-" & ShipmentCount, UpdateStatusCode)
                            If UpdateStatusCode = 404 Then
                                m_State.Log.LogNote("Cannot find order '" & CStr(PackageRow("WebOrderNumber")) & "' in BigCommerce.", Log.EntryType.WarningNote, False, Nothing, False)
                            Else
                                CheckResponse(ResponseText, True)
                            End If
                        End If
                    End If
                Next
            Next
        End Sub


#End Region

#Region "XmlRpc Connection Functions"

        ''' <summary>
        ''' Central HTTP call used by every request wrapper. Before each attempt the status code is
        ''' reset, and a 429 reply causes a 5-second pause and a retry with no limit on attempts.
        ''' The final status code goes back to the caller through the ByRef parameter. Headers is
        ''' Nothing in basic mode, and Username and Password are empty under OAuth, so each mode
        ''' sends only its own credentials.
        ''' </summary>
        Protected Function PerformRequest(ByVal Filepath As String, ByVal Method As String, ByVal Request As String, ByVal Name As String, ByVal ContentType As String, Optional ByRef HttpStatusCode As Integer = 0) As String
            Dim ResponseText As String

            Do
                HttpStatusCode = 0
                ResponseText = m_XmlRpc.PerformRequest(Filepath, Method, Request, m_State.TempDirectory, Name, m_State.Template.WriteLog, ContentType, Headers, Username, Password, True, HttpStatusCode, Nothing)

                If HttpStatusCode <> 429 Then Exit Do

                Threading.Thread.Sleep(5000)
            Loop

            Return ResponseText
        End Function

        Protected Function PutRequestReturnString(ByVal Filepath As String, ByVal Request As String, ByVal Name As String, Optional ByRef HttpStatusCode As Integer = 0) As String
            ' XML body PUT; used for v2 inventory and order status updates.
            Return PerformRequest(Filepath, "PUT", Request, Name, "application/xml", HttpStatusCode)
        End Function

        Protected Function PutJsonRequestReturnString(ByVal Filepath As String, ByVal Request As String, ByVal Name As String, Optional ByRef HttpStatusCode As Integer = 0) As String
            ' JSON body PUT; used for v3 inventory updates.
            Return PerformRequest(Filepath, "PUT", Request, Name, "application/json", HttpStatusCode)
        End Function

        Protected Function PostRequestReturnString(ByVal Filepath As String, ByVal Request As String, ByVal Name As String, Optional ByRef HttpStatusCode As Integer = 0) As String
            ' XML body POST; used to create shipments.
            Return PerformRequest(Filepath, "POST", Request, Name, "application/xml", HttpStatusCode)
        End Function

        Protected Function GetRequestReturnString(ByVal Filepath As String, ByVal Name As String, Optional ByRef HttpStatusCode As Integer = 0) As String
            ' GET with an empty body and no content type; callers that pass HttpStatusCode can act
            ' on a 404 instead of parsing an error.
            Return PerformRequest(Filepath, "GET", "", Name, "", HttpStatusCode)
        End Function

#End Region

#Region "Utility Methods"

        ''' <summary>
        ''' Removes a trailing v2 or v3 segment so Uri can add its own version prefix, keeping the
        ''' slash before it. A URL ending in "/v2" loses two characters and one ending in "/v3/"
        ''' loses three, so both end with "/". Other URLs are returned unchanged.
        ''' </summary>
        Protected ReadOnly Property CleanUrl() As String
            Get
                Dim Url As String = m_State.Template.Url

                If Url.EndsWithThis("/v2", True) OrElse Url.EndsWithThis("/v3", True) Then
                    Return Url.Substring(0, Url.Length - 2)
                ElseIf Url.EndsWithThis("/v2/", True) OrElse Url.EndsWithThis("/v3/", True) Then
                    Return Url.Substring(0, Url.Length - 3)
                Else
                    Return Url
                End If
            End Get
        End Property

        ''' <summary>
        ''' Creates absolute URLs out of relative paths
        ''' </summary>
        Protected Function Uri(ByVal RelativePath As String) As String
            ' When the template URL already points at the BigCommerce API host, relative paths are
            ' added straight to it. Otherwise an "api" segment is inserted first. For example, a
            ' store URL ending in "/v2/" becomes the site root plus "api/" plus "v2/orders.xml".
            Dim UsesApi = String.Equals(New System.Uri(m_State.Template.Url).Host, "api.bigcommerce.com", StringComparison.InvariantCultureIgnoreCase)

            Return CombineUris(CombineUris(CleanUrl, If(UsesApi, "", "api")), RelativePath)
        End Function

        ''' <summary>
        ''' Combines two directory names where the first directory specifies the base directory and the second is a relative path from that base directory.
        ''' </summary>
        Protected Shared Function CombineUris(ByVal BaseDirectory As String, ByVal RelativePath As String) As String
            ' A slash is added to the base because System.Uri replaces the last segment of a base
            ' without one. "a/b" combined with "c" would give "a/c", while "a/b/" gives "a/b/c". A
            ' relative path starting with "/" would resolve from the host root instead.
            Return New System.Uri(New System.Uri(BaseDirectory & If(Right(BaseDirectory, 1) = "/", "", "/")), RelativePath).AbsoluteUri
        End Function

        ''' <summary>
        ''' Acts only when the response root is an errors element. It builds one message from the
        ''' status, the message, the invalid reason and any other detail elements, then logs it as a
        ''' warning or throws, depending on WarnOnly.
        ''' </summary>
        Protected Sub CheckResponse(ByVal Parser As XPathParserBase, ByVal WarnOnly As Boolean)
            Dim Buf As String = ""

            If Parser.Exists("/errors") Then
                Dim Iter As XPath.XPathNodeIterator

                Buf = "Status returned from web server: " & Parser.GetValue("/errors/error/status")
                Dim Message As String = Parser.GetValue("/errors/error/message")
                If Message <> "" Then Buf &= " / Message: " & Message
                Dim Reason As String = Parser.GetValue("/errors/error/details/invalid_reason")
                If Reason <> "" Then Buf &= " / Reason: " & Reason

                Iter = Parser.Select("/errors/error/details/*")
                Do While Iter.MoveNext
                    ' invalid_reason is skipped here because it was already added as "Reason"
                    ' above.
                    If Iter.Current.Name <> "invalid_reason" Then Buf &= " / " & Iter.Current.Name & ": " & Iter.Current.Value
                Loop

                If WarnOnly Then
                    m_State.Log.LogNote(Buf, Log.EntryType.WarningNote, False, Nothing, False)
                Else
                    Throw New ACCTivateException(Buf)
                End If
            End If
        End Sub

        Protected Sub CheckResponse(ByVal Response As String, ByVal WarnOnly As Boolean)
            ' Parses a raw response string so callers holding only text can use the same error
            ' check.
            CheckResponse(New XPathParser(Response), WarnOnly)
        End Sub

        Protected Sub CheckJsonResponse(ByVal Parser As JsonParser, ByVal WarnOnly As Boolean)
            ' Any JSON response with a top-level status value is treated as an error; the title,
            ' when present, is added to the message.
            If Parser.GetValue("/root/status") <> "" Then

                Dim Description As String = Parser.GetValue("/root/title")
                Dim Buf As String = "Status returned from web server: " & Parser.GetValue("/root/status") & If(Description <> "", ", description: " & Description, "")

                If WarnOnly Then
                    m_State.Log.LogNote(Buf, Log.EntryType.WarningNote, False, Nothing, False)
                Else
                    Throw New ACCTivateException(Buf)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
