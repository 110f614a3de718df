' Store stand-in: the SparkPay API (v1) as the SparkPay connector calls it. Each collection the
' connector reads (orders, order_addresses, customers, order_shipments, shipping_provider_services,
' custom_shipping_methods) is a folder of JSON records in sparkpay/; lists take SparkPay's filters
' (field=eq:A+OR+eq:B, ordered_at=gte:X+AND+lte:Y) and page with count and next_page. The catalogue
' is products.json, the inventory settings inventory_settings.json. Requests carry the token in
' X-AC-Auth-Token.
Imports System.IO
Imports System.Net
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Public Class SparkPayStore
    Inherits Store

    Private ReadOnly Posted As New Dictionary(Of String, List(Of JsonObject))
    Private NextID As Integer = 5001
    Private ReadOnly ListNames As New Dictionary(Of String, String) From {{"order_addresses", "addresses"}, {"order_shipments", "shipments"}, {"shipping_provider_services", "services"}}

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        If Context.Request.Headers("X-AC-Auth-Token") <> Password Then
            Failure(Context, 401, "Unauthorized", "The access token is missing or not valid.")
            Return
        End If
        Dim Method As String = Context.Request.HttpMethod
        Dim Path As String = Regex.Replace(RelativePath, "^api/v1/", "")
        If Method = "GET" AndAlso Path = "inventory/settings" Then
            Reply(Context, 200, "application/json", File.ReadAllText(IO.Path.Combine(Folder, "inventory_settings.json")))
        ElseIf Method = "POST" AndAlso Path = "inventory/set" Then
            Record("sparkpay", Context, Body)
            Dim Sku As String = Text(JsonNode.Parse(Body)("item_number"))
            Dim Product As JsonNode = JsonNode.Parse(File.ReadAllText(IO.Path.Combine(Folder, "products.json"))).AsArray().FirstOrDefault(Function(X) Text(X("item_number")) = Sku)
            If Product Is Nothing Then
                Failure(Context, 404, "Not Found", "No product with item number " & Sku & ".")
            Else
                ' The new quantity goes only into this parsed copy, and products.json is not
                ' changed. Later reads still show the old quantity, whereas the store keeps what
                ' was set.
                Product("quantity_on_hand") = JsonNode.Parse(Body)("quantity")?.DeepClone()
                Reply(Context, 200, "application/json", Product.ToJsonString())
            End If
        ElseIf Method = "PUT" AndAlso Regex.IsMatch(Path, "^(products/\d+|orders/\d+/status)$") Then
            Record("sparkpay", Context, Body)
            ' The request body is echoed back, and no held product or order changes. The store
            ' itself keeps the update.
            Reply(Context, 200, "application/json", Body)
        ElseIf Method = "POST" AndAlso Path = "order_shipments" Then
            Record("sparkpay", Context, Body)
            Dim Shipment As JsonObject = JsonNode.Parse(Body).AsObject()
            If Shipment("id") Is Nothing Then Shipment("id") = NextID : NextID += 1
            If Not Posted.ContainsKey(Path) Then Posted(Path) = New List(Of JsonObject)
            Posted(Path).Add(Shipment)
            Reply(Context, 201, "application/json", Shipment.ToJsonString())
        ElseIf Method = "GET" AndAlso Regex.IsMatch(Path, "^\w+$") AndAlso Directory.Exists(IO.Path.Combine(Folder, Path)) Then
            List(Context, Path)
        Else
            Failure(Context, 404, "Not Found", "The requested resource was not found.")
        End If
    End Sub

    ''' <summary>The records of a collection that pass every filter of the query, a page of count at
    ''' a time, with the next page's address in next_page.</summary>
    Private Sub List(Context As HttpListenerContext, Collection As String)
        Dim Records As List(Of JsonObject) = DataFiles(Collection, ".json").Select(Function(F) JsonNode.Parse(File.ReadAllText(F)).AsObject()).ToList()
        If Posted.ContainsKey(Collection) Then Records.AddRange(Posted(Collection))
        Dim Query = Context.Request.QueryString
        For Each Field As String In Query.AllKeys.Where(Function(K) Not {"count", "page", "expand"}.Contains(K))
            Dim Filter As String = Query(Field).Replace("+", " ")
            Records = Records.Where(Function(X) Matches(Text(X(Field)), Filter)).ToList()
        Next
        Dim Count As Integer = If(Query("count") Is Nothing, 100, CInt(Query("count"))), Page As Integer = If(Query("page") Is Nothing, 1, CInt(Query("page")))
        Dim NextPage As String = Nothing
        If Page * Count < Records.Count Then
            NextPage = Regex.Replace(Context.Request.Url.AbsoluteUri, "&page=\d+", "") & "&page=" & (Page + 1)
        End If
        Dim Answer As New JsonObject From {{If(ListNames.ContainsKey(Collection), ListNames(Collection), Collection), New JsonArray(Records.Skip((Page - 1) * Count).Take(Count).Select(Function(X) X.DeepClone()).ToArray())},
                                           {"total_count", Records.Count}, {"next_page", NextPage}}
        Reply(Context, 200, "application/json", Answer.ToJsonString())
    End Sub

    ''' <summary>"eq:A OR eq:B" holds when one term holds; "gte:X AND lte:Y" when both do.</summary>
    Private Shared Function Matches(Value As String, Filter As String) As Boolean
        If Filter = "" Then Return True
        If Filter.Contains(" OR ") Then Return Filter.Split(" OR ").Any(Function(T) Matches(Value, T))
        If Filter.Contains(" AND ") Then Return Filter.Split(" AND ").All(Function(T) Matches(Value, T))
        Dim Colon As Integer = Filter.IndexOf(":"c)
        Dim Op As String = Filter.Substring(0, Colon), Operand As String = Filter.Substring(Colon + 1)
        If Op = "eq" Then Return Value = Operand
        Dim A As DateTimeOffset, B As DateTimeOffset
        If Value Is Nothing OrElse Not DateTimeOffset.TryParse(Value, A) OrElse Not DateTimeOffset.TryParse(Operand, B) Then Return False
        Return If(Op = "gte", A >= B, If(Op = "lte", A <= B, False))
    End Function

    Private Shared Sub Failure(Context As HttpListenerContext, Status As Integer, Message As String, Details As String)
        Reply(Context, Status, "application/json", New JsonObject From {{"status_code", Status}, {"message", Message}, {"details", Details}}.ToJsonString())
    End Sub
End Class
