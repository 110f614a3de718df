' Store stand-in: the Shopify admin API (2020-10) as the Shopify connector calls it. Orders are
' held as <order> XML files in shopify/orders/, customers as <customer> files in customers/, the
' shop settings in shop.json, the catalogue in products.json and the locations in locations.json.
' Requests carry the access token (X-Shopify-Access-Token) or, with BasicAuth, the store account;
' others get Shopify's 401 errors.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Class ShopifyStore
    Inherits Store

    Private Const PageSize As Integer = 50
    Private Const Unauthorized As String = "[API] Invalid API key or access token (unrecognized login or wrong password)"
    Private NextFulfillmentID As Integer = 1

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Match As Match = Regex.Match(RelativePath, "^admin/api/[^/]+/(.+?)(\.xml|\.json)?$")
        Dim Resource As String = Match.Groups(1).Value
        Dim IsXml As Boolean = Match.Groups(2).Value = ".xml"
        If Context.Request.Headers("X-Shopify-Access-Token") <> Password AndAlso Not HasAccount(Context) Then
            If Context.Request.Headers("X-Shopify-Access-Token") Is Nothing AndAlso BasicCredentials(Context) Is Nothing Then
                Challenge(Context, "application/json", "{""errors"":""" & Unauthorized & """}")
            Else
                Fail(Context, 401, IsXml, Unauthorized)
            End If
            Return
        End If
        Dim Method As String = Context.Request.HttpMethod
        Dim OrderMatch As Match = Regex.Match(Resource, "^orders/([^/]+)(/fulfillments)?$")
        If Not Match.Success Then
            Fail(Context, 404, False, "Not Found")
        ElseIf Method = "GET" AndAlso Resource = "orders" Then
            ListOrders(Context)
        ElseIf Method = "GET" AndAlso OrderMatch.Success AndAlso Not OrderMatch.Groups(2).Success Then
            Dim Order As XElement = Orders().FirstOrDefault(Function(X) CStr(X.Element("id")) = OrderMatch.Groups(1).Value)
            If Order Is Nothing Then
                Fail(Context, 404, True, "Not Found")
            Else
                Reply(Context, 200, "application/xml", New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), Order).ToString())
            End If
        ElseIf Method = "POST" AndAlso OrderMatch.Groups(2).Success Then
            Fulfil(Context, OrderMatch.Groups(1).Value, Body)
        ElseIf Method = "GET" AndAlso IsXml AndAlso Regex.IsMatch(Resource, "^customers/\d+$") AndAlso File.Exists(Path.Combine(Folder, Resource & ".xml")) Then
            Reply(Context, 200, "application/xml", File.ReadAllText(Path.Combine(Folder, Resource & ".xml")))
        ElseIf Method = "GET" AndAlso Not IsXml AndAlso Array.IndexOf(New String() {"shop", "products", "locations"}, Resource) >= 0 Then
            Reply(Context, 200, "application/json", File.ReadAllText(Path.Combine(Folder, Resource & ".json")))
        ElseIf Method = "POST" AndAlso Resource = "inventory_levels/set" Then
            Record("shopify", Context, Body)
            ' The posted body is echoed back without checking that the item or location exists,
            ' and nothing is stored. Shopify rejects an unknown inventory item or location.
            Reply(Context, 200, "application/json", "{""inventory_level"":" & Body & "}")
        Else
            Fail(Context, 404, IsXml, "Not Found")
        End If
    End Sub

    Private Function Orders() As IEnumerable(Of XElement)
        Return DataFiles("orders", ".xml").Select(Function(F) XElement.Load(F))
    End Function

    ''' <summary>Orders created between created_at_min and created_at_max (the store's local time), a
    ''' page at a time; the next page is named in a Link header, as Shopify pages.</summary>
    Private Sub ListOrders(Context As HttpListenerContext)
        Dim Min As Date? = QueryDate(Context, "created_at_min"), Max As Date? = QueryDate(Context, "created_at_max")
        ' No status filter is applied, so every held order in the date range is listed. Shopify
        ' lists only open orders when no status is given.
        Dim Found As List(Of XElement) = Orders().Where(Function(X) InRange(CreatedAt(X), Min, Max)).ToList()
        Dim Start As Integer = 0
        ' page_info is read here as a plain record offset, and the page size stays 50 whatever
        ' limit is asked. Shopify's page_info is an opaque cursor.
        Integer.TryParse(Context.Request.QueryString("page_info"), Start)
        If Start + PageSize < Found.Count Then
            Dim NextUrl As String = Regex.Replace(Context.Request.Url.AbsoluteUri, "&page_info=\d+", "") & "&page_info=" & (Start + PageSize)
            Context.Response.AddHeader("Link", "<" & NextUrl & ">; rel=""next""")
        End If
        Dim List As New XElement("orders", New XAttribute("type", "array"), Found.Skip(Start).Take(PageSize))
        Reply(Context, 200, "application/xml", New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), List).ToString())
    End Sub

    Private Shared Function CreatedAt(Order As XElement) As Date?
        Dim Value As DateTimeOffset
        If DateTimeOffset.TryParse(CStr(Order.Element("created-at")), Value) Then Return Value.LocalDateTime
        Return Nothing
    End Function

    ''' <summary>A fulfillment for an order held: recorded, answered with its new ID.</summary>
    Private Sub Fulfil(Context As HttpListenerContext, OrderID As String, Body As String)
        If Not Orders().Any(Function(X) CStr(X.Element("id")) = OrderID) Then
            Fail(Context, 404, True, "Not Found")
            Return
        End If
        Dim Posted As XElement = XElement.Parse(Body)
        Record("shopify", Context, Body)
        Dim Answer As New XElement("fulfillment",
            New XElement("id", New XAttribute("type", "integer"), NextFulfillmentID),
            New XElement("order-id", New XAttribute("type", "integer"), OrderID),
            New XElement("status", "success"),
            Posted.Elements("tracking-company"), Posted.Elements("tracking-numbers"), Posted.Elements("line-items"))
        NextFulfillmentID += 1
        Reply(Context, 201, "application/xml", New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), Answer).ToString())
    End Sub

    ''' <summary>Shopify's error answer: &lt;hash&gt;&lt;errors&gt; in XML, {"errors"} in JSON.</summary>
    Private Shared Sub Fail(Context As HttpListenerContext, Status As Integer, IsXml As Boolean, Message As String)
        If IsXml Then
            Reply(Context, Status, "application/xml", New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), New XElement("hash", New XElement("errors", Message))).ToString())
        Else
            Reply(Context, Status, "application/json", "{""errors"":" & System.Text.Json.JsonSerializer.Serialize(Message) & "}")
        End If
    End Sub
End Class
