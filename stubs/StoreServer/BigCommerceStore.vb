' Store stand-in: the BigCommerce API (v2 XML, v3 catalogue JSON) as the BigCommerce connector
' calls it. Orders are held as <order> XML files in bigcommerce/orders/ with their products,
' shipping addresses and coupons inside; the list answers them with links to those, as the store
' does; customers, held as <customer> XML files in bigcommerce/customers/, are answered with a link
' to their addresses. The catalogue is products.json (v3 form), the order statuses
' order_statuses.xml. Requests carry the store account by Basic authentication or the token in
' X-Auth-Token. The older XML API (xml.php) answers GetOrder and GetCustomers from the same files.
Imports System.IO
Imports System.Net
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Class BigCommerceStore
    Inherits Store

    ''' <summary>
    ''' Shipments are held only in memory for the life of this object. Their IDs run from 1 across
    ''' all orders, not per order.
    ''' </summary>
    Private ReadOnly Shipments As New List(Of XElement)
    Private ReadOnly SubResources As New Dictionary(Of String, String) From {{"products", "product"}, {"shipping_addresses", "address"}, {"coupons", "coupon"}}

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        If RelativePath = "xml.php" Then
            Legacy(Context, XElement.Parse(Body))
            Return
        End If
        If Not HasAccount(Context) AndAlso Context.Request.Headers("X-Auth-Token") <> Password Then
            Dim Failure As String = "<?xml version=""1.0"" encoding=""UTF-8""?><errors><error><status>401</status><message>No credentials were supplied in the request, or they were not valid.</message></error></errors>"
            If BasicCredentials(Context) Is Nothing AndAlso Context.Request.Headers("X-Auth-Token") Is Nothing Then
                Challenge(Context, "application/xml", Failure)
            Else
                Reply(Context, 401, "application/xml", Failure)
            End If
            Return
        End If
        Dim Method As String = Context.Request.HttpMethod
        Dim Path As String = Regex.Replace(RelativePath, "^api/", "")
        Dim Match As Match = Regex.Match(Path, "^v2/orders/(\d+)(?:/(\w+))?(?:\.xml)?$")
        Dim Order As XElement = If(Match.Success, Orders().FirstOrDefault(Function(X) CStr(X.Element("id")) = Match.Groups(1).Value), Nothing)
        If Method = "GET" AndAlso Path = "v2/orders.xml" Then
            ListOrders(Context)
        ElseIf Match.Success AndAlso Order Is Nothing Then
            Reply(Context, 404, "application/xml", "<?xml version=""1.0"" encoding=""UTF-8""?><errors><error><status>404</status><message>The requested resource was not found.</message></error></errors>")
        ElseIf Method = "GET" AndAlso Match.Success AndAlso SubResources.ContainsKey(Match.Groups(2).Value) Then
            Dim Name As String = Match.Groups(2).Value
            Answer(Context, 200, New XElement(If(Name = "shipping_addresses", "addresses", Name), Order.Element(Name).Elements(SubResources(Name))))
        ElseIf Method = "GET" AndAlso Match.Groups(2).Value = "shipments" Then
            Answer(Context, 200, New XElement("shipments", Shipments.Where(Function(X) CStr(X.Element("order_id")) = CStr(Order.Element("id")))))
        ElseIf Method = "POST" AndAlso Match.Groups(2).Value = "shipments" Then
            Record("bigcommerce", Context, Body)
            Dim Shipment As XElement = XElement.Parse(Body)
            Shipment.AddFirst(New XElement("id", Shipments.Count + 1), New XElement("order_id", Order.Element("id").Value))
            Shipments.Add(Shipment)
            Answer(Context, 201, Shipment)
        ElseIf Method = "PUT" AndAlso Match.Success AndAlso Not Match.Groups(2).Success Then
            Record("bigcommerce", Context, Body)
            ' The new status goes only into this reply's copy. The order file is unchanged, so the
            ' next GET shows the old status_id, unlike BigCommerce, which stores the change.
            Dim Changed As New XElement(Order)
            Changed.SetElementValue("status_id", CStr(XElement.Parse(Body).Element("status_id")))
            Answer(Context, 200, Changed)
        ElseIf Method = "GET" AndAlso Path = "v2/customers.xml" Then
            ListCustomers(Context)
        ElseIf Method = "GET" AndAlso Regex.IsMatch(Path, "^v2/customers/\d+/addresses(\.xml)?$") Then
            Answer(Context, 200, New XElement("addresses", Customers().Where(Function(X) CStr(X.Element("id")) = Path.Split("/"c)(2)).Elements("addresses").Elements("address")))
        ElseIf Method = "GET" AndAlso Path = "v2/order_statuses.xml" Then
            Reply(Context, 200, "application/xml", File.ReadAllText(IO.Path.Combine(Folder, "order_statuses.xml")))
        ElseIf Method = "GET" AndAlso Path = "v2/products" Then
            Dim Sku As String = Context.Request.QueryString("sku")
            Answer(Context, 200, New XElement("products", Products().Where(Function(X) Text(X("sku")) = Sku).
                Select(Function(X) New XElement("product", New XElement("id", Text(X("id"))), New XElement("sku", Sku)))))
        ElseIf Method = "GET" AndAlso Path = "v3/catalog/products" Then
            ' Every product is returned in one answer. Query filters, page and limit are ignored,
            ' and meta.pagination carries only empty links, unlike v3, which pages 50 products by
            ' default.
            Reply(Context, 200, "application/json", New JsonObject From {{"data", New JsonArray(Products().Select(Function(X) X.DeepClone()).ToArray())},
                {"meta", New JsonObject From {{"pagination", New JsonObject From {{"links", New JsonObject()}}}}}}.ToJsonString())
        ElseIf Method = "PUT" AndAlso Regex.IsMatch(Path, "^(v2/products/\d+\.xml|v3/catalog/products/\d+(/variants/\d+)?)$") Then
            Record("bigcommerce", Context, Body)
            ' The request body is echoed back and nothing is saved. BigCommerce instead returns
            ' the whole updated product.
            If Path.StartsWith("v2/") Then Answer(Context, 200, XElement.Parse(Body)) Else Reply(Context, 200, "application/json", "{""data"":" & Body & "}")
        Else
            Reply(Context, 404, "application/xml", "<?xml version=""1.0"" encoding=""UTF-8""?><errors><error><status>404</status><message>The requested resource was not found.</message></error></errors>")
        End If
    End Sub

    ''' <summary>The older XML API (one POST of an xmlrequest with username and usertoken): GetOrder
    ''' by orderId and GetCustomers by idFrom / idTo, answered from the same orders and customers.</summary>
    Private Sub Legacy(Context As HttpListenerContext, Request As XElement)
        If CStr(Request.Element("username")) <> Username OrElse CStr(Request.Element("usertoken")) <> Password Then
            Answer(Context, 200, New XElement("response", New XElement("status", "FAILED"), New XElement("errormessage", "Invalid username or usertoken.")))
            Return
        End If
        Dim Details As XElement = Request.Element("details")
        Dim Found As IEnumerable(Of XElement)
        If CStr(Request.Element("requestmethod")) = "GetOrder" Then
            Found = Orders().Where(Function(X) CStr(X.Element("id")) = CStr(Details.Element("orderId")))
        Else
            Found = Customers().Where(Function(X) CLng(X.Element("id")) >= CLng(Details.Element("idFrom")) AndAlso CLng(X.Element("id")) <= CLng(Details.Element("idTo")))
        End If
        Answer(Context, 200, New XElement("response", New XElement("status", "SUCCESS"), New XElement("data", Found)))
    End Sub

    Private Function Orders() As IEnumerable(Of XElement)
        Return DataFiles("orders", ".xml").Select(Function(F) XElement.Load(F))
    End Function

    Private Function Customers() As IEnumerable(Of XElement)
        Return DataFiles("customers", ".xml").Select(Function(F) XElement.Load(F))
    End Function

    ''' <summary>Customers by ID range (min_id, max_id), each with a link to its addresses in place of them.</summary>
    Private Sub ListCustomers(Context As HttpListenerContext)
        Dim Query = Context.Request.QueryString
        Dim Base As String = Context.Request.Url.GetLeftPart(UriPartial.Authority) & Regex.Replace(Context.Request.Url.AbsolutePath, "\.xml$", "")
        ' There is no paging here. Without min_id and max_id, CLng of the missing value gives 0,
        ' so only an ID of 0 matches, unlike BigCommerce, which then lists all customers.
        Dim Found = Customers().Where(Function(X) CLng(X.Element("id")) >= CLng(Query("min_id")) AndAlso CLng(X.Element("id")) <= CLng(Query("max_id"))).ToList()
        For Each Customer As XElement In Found
            Customer.Element("addresses")?.ReplaceNodes(New XElement("link", New XAttribute("href", Base & "/" & CStr(Customer.Element("id")) & "/addresses")))
        Next
        Answer(Context, 200, New XElement("customers", Found))
    End Sub

    Private Function Products() As IEnumerable(Of JsonNode)
        Return JsonNode.Parse(File.ReadAllText(IO.Path.Combine(Folder, "products.json")))("data").AsArray()
    End Function

    ''' <summary>Orders by creation date or ID range, a page at a time (page, limit), each with links
    ''' to its products, shipping addresses and coupons in place of them.</summary>
    Private Sub ListOrders(Context As HttpListenerContext)
        Dim Query = Context.Request.QueryString
        Dim MinDate As Date? = QueryDate(Context, "min_date_created"), MaxDate As Date? = QueryDate(Context, "max_date_created")
        Dim MinID As Long = If(String.IsNullOrEmpty(Query("min_id")), Long.MinValue, CLng(Query("min_id"))), MaxID As Long = If(String.IsNullOrEmpty(Query("max_id")), Long.MaxValue, CLng(Query("max_id")))
        ' limit is not capped at 250 as in v2.
        Dim Limit As Integer = If(Query("limit") Is Nothing, 50, CInt(Query("limit"))), Page As Integer = If(Query("page") Is Nothing, 1, CInt(Query("page")))
        Dim Base As String = Context.Request.Url.GetLeftPart(UriPartial.Authority) & Regex.Replace(Context.Request.Url.AbsolutePath, "\.xml$", "")
        Dim Found = Orders().Where(Function(X) CLng(X.Element("id")) >= MinID AndAlso CLng(X.Element("id")) <= MaxID AndAlso InRange(Created(X), MinDate, MaxDate)).
                             Skip((Page - 1) * Limit).Take(Limit).ToList()
        For Each Order As XElement In Found
            For Each Name As String In SubResources.Keys
                If Order.Element(Name) IsNot Nothing Then Order.Element(Name).ReplaceNodes(New XElement("link", New XAttribute("href", Base & "/" & CStr(Order.Element("id")) & "/" & Name)))
            Next
        Next
        ' An empty page answers an empty orders element, unlike v2, which answers 204 No Content.
        Answer(Context, 200, New XElement("orders", Found))
    End Sub

    Private Shared Function Created(Order As XElement) As Date?
        Dim Value As Date
        If Date.TryParse(CStr(Order.Element("date_created")), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Value) Then Return Value
        Return Nothing
    End Function

    Private Shared Sub Answer(Context As HttpListenerContext, Status As Integer, Element As XElement)
        Reply(Context, Status, "application/xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & Element.ToString(SaveOptions.DisableFormatting))
    End Sub
End Class
