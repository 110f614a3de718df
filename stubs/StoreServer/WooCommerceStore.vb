' Store stand-in: the WooCommerce REST API (wc/v1, system status from wc/v2) as the WooCommerce
' connector calls it over http: each request is signed with OAuth 1.0a (HMAC-SHA256, the store
' account's user name as consumer key and its password as consumer secret) and the signature is
' checked as the store checks it. Orders, customers are held as JSON files in woocommerce/orders/
' and customers/, the catalogue in products.json, the version in system_status.json.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Public Class WooCommerceStore
    Inherits Store

    Private NextNoteID As Integer = 1

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Method As String = Context.Request.HttpMethod
        If Not SignatureValid(Context) Then
            Failure(Context, 401, "woocommerce_rest_authentication_error", "Invalid signature - provided signature does not match.")
            Return
        End If
        Dim Match As Match = Regex.Match(RelativePath, "^wp-json/wc/v\d/(\w+)(?:/(\w+))?(?:/(\w+))?$")
        Dim Resource As String = Match.Groups(1).Value, ID As String = Match.Groups(2).Value, Child As String = Match.Groups(3).Value
        Dim Query = Context.Request.QueryString
        If Method = "GET" AndAlso Resource = "orders" AndAlso ID = "" Then
            Dim Include As String() = If(Query("include") Is Nothing, Nothing, Query("include").Split(","c))
            Dim After As Date? = LocalDate(Query("after")), Before As Date? = LocalDate(Query("before"))
            ' per_page has no upper limit here, and the X-WP-Total and X-WP-TotalPages headers are
            ' not sent. WooCommerce rejects values above 100 and sends both headers.
            Dim PerPage As Integer = If(Query("per_page") Is Nothing, 10, CInt(Query("per_page"))), Page As Integer = If(Query("page") Is Nothing, 1, CInt(Query("page")))
            Dim Found = Held("orders").Where(Function(X) (Include Is Nothing OrElse Include.Contains(Text(X("id")))) AndAlso InRange(LocalDate(Text(X("date_created"))), After, Before))
            Found = If(Query("order") = "asc", Found.OrderBy(Function(X) Text(X("date_created"))), Found.OrderByDescending(Function(X) Text(X("date_created"))))
            Reply(Context, 200, "application/json", New JsonArray(Found.Skip((Page - 1) * PerPage).Take(PerPage).ToArray()).ToJsonString())
        ElseIf Method = "GET" AndAlso Resource = "customers" Then
            ' With no ID this gives 404, where WooCommerce lists the customers.
            Dim Customer As JsonObject = Held("customers").FirstOrDefault(Function(X) Text(X("id")) = ID)
            If Customer Is Nothing Then
                Failure(Context, 404, "woocommerce_rest_invalid_id", "Invalid resource ID.")
            Else
                Reply(Context, 200, "application/json", Customer.ToJsonString())
            End If
        ElseIf Method = "GET" AndAlso Resource = "system_status" Then
            Reply(Context, 200, "application/json", File.ReadAllText(Path.Combine(Folder, "system_status.json")))
        ElseIf Method = "GET" AndAlso Resource = "products" Then
            Dim Skus As String() = If(Query("sku"), "").Split(","c)
            Dim Products As JsonArray = JsonNode.Parse(File.ReadAllText(Path.Combine(Folder, "products.json"))).AsArray()
            Reply(Context, 200, "application/json", New JsonArray(Products.Where(Function(X) Skus.Contains(Text(X("sku")))).Select(Function(X) X.DeepClone()).ToArray()).ToJsonString())
        ElseIf Method = "POST" AndAlso Resource = "products" AndAlso ID = "batch" Then
            Record("woocommerce", Context, Body)
            ' The batch request is echoed back as it was sent. WooCommerce answers with the
            ' resulting products.
            Reply(Context, 200, "application/json", Body)
        ElseIf Resource = "orders" AndAlso Not Held("orders").Any(Function(X) Text(X("id")) = ID) Then
            Failure(Context, 404, "woocommerce_rest_shop_order_invalid_id", "Invalid ID.")
        ElseIf Method = "GET" AndAlso Resource = "orders" AndAlso Child = "" Then
            Reply(Context, 200, "application/json", Held("orders").First(Function(X) Text(X("id")) = ID).ToJsonString())
        ElseIf Method = "POST" AndAlso Resource = "orders" AndAlso Child = "notes" Then
            Record("woocommerce", Context, Body)
            Dim Note As JsonObject = JsonNode.Parse(Body).AsObject()
            Note("id") = NextNoteID
            NextNoteID += 1
            Reply(Context, 201, "application/json", Note.ToJsonString())
        ElseIf Method = "PUT" AndAlso Resource = "orders" AndAlso Child = "" Then
            Record("woocommerce", Context, Body)
            ' The change goes into a freshly read copy that is not saved, so a later GET shows the
            ' order unchanged. WooCommerce stores the update.
            Dim Order As JsonObject = Held("orders").First(Function(X) Text(X("id")) = ID)
            For Each Pair In JsonNode.Parse(Body).AsObject()
                Order(Pair.Key) = Pair.Value?.DeepClone()
            Next
            Reply(Context, 200, "application/json", Order.ToJsonString())
        Else
            Failure(Context, 404, "rest_no_route", "No route was found matching the URL and request method")
        End If
    End Sub

    Private Function Held(Subfolder As String) As List(Of JsonObject)
        Return DataFiles(Subfolder, ".json").Select(Function(F) JsonNode.Parse(File.ReadAllText(F)).AsObject()).ToList()
    End Function

    ''' <summary>A date in the site's time; a trailing Z is read as the site's time too, as the
    ''' store reads its after and before filters.</summary>
    Private Shared Function LocalDate(Value As String) As Date?
        Dim Result As Date
        If Value IsNot Nothing AndAlso Date.TryParse(Value.TrimEnd("Z"c), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Result) Then Return Result
        Return Nothing
    End Function

    ''' <summary>OAuth 1.0a: the consumer key is the store account, and the HMAC-SHA256 of
    ''' "METHOD&amp;url&amp;sorted parameters", keyed with the consumer secret and "&amp;", matches oauth_signature.</summary>
    Private Shared Function SignatureValid(Context As HttpListenerContext) As Boolean
        Dim Query = Context.Request.QueryString
        ' oauth_signature_method, oauth_timestamp and oauth_nonce are not checked, and only
        ' HMAC-SHA256 is tried. WooCommerce also accepts HMAC-SHA1 and rejects stale timestamps
        ' and reused nonces.
        If Query("oauth_consumer_key") <> Username OrElse Query("oauth_signature") Is Nothing Then Return False
        Dim Names As List(Of String) = Query.AllKeys.Where(Function(K) K <> "oauth_signature").ToList()
        Names.Sort(Function(A, B) String.CompareOrdinal(Uri.EscapeDataString(A), Uri.EscapeDataString(B)))
        Dim Parameters As String = String.Join("&", Names.Select(Function(K) Uri.EscapeDataString(K) & "=" & Uri.EscapeDataString(Query(K))))
        Dim Url As String = Context.Request.Url.GetLeftPart(UriPartial.Path)
        Dim Base As String = Context.Request.HttpMethod & "&" & Uri.EscapeDataString(Url) & "&" & Uri.EscapeDataString(Parameters)
        Using Hmac As New HMACSHA256(Encoding.ASCII.GetBytes(Password & "&"))
            Return Convert.ToBase64String(Hmac.ComputeHash(Encoding.ASCII.GetBytes(Base))) = Query("oauth_signature")
        End Using
    End Function

    Private Shared Sub Failure(Context As HttpListenerContext, Status As Integer, Code As String, Message As String)
        Reply(Context, Status, "application/json", New JsonObject From {{"code", Code}, {"message", Message}, {"data", New JsonObject From {{"status", Status}}}}.ToJsonString())
    End Sub
End Class
