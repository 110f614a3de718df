' Store stand-in: the ShipStation API as the ShipStation connector calls it. Orders, customers,
' shipments and fulfillments are held as JSON files in shipstation/orders/, customers/, shipments/
' and fulfillments/, the carriers with their services in carriers.json. Requests carry the store
' account by Basic authentication; others get ShipStation's 401 answer.
Imports System.IO
Imports System.Net
Imports System.Text.Json.Nodes

Public Class ShipStationStore
    Inherits Store

    Private ReadOnly Created As New List(Of JsonObject)
    Private NextOrderID As Integer = 900001

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        If Not HasAccount(Context) Then
            Challenge(Context, "application/json", "{""Message"":""Authorization has been denied for this request.""}")
            Return
        End If
        Dim Segments As String() = RelativePath.Split("/"c)
        Dim Method As String = Context.Request.HttpMethod
        If Method = "GET" AndAlso RelativePath = "orders" Then
            List(Context, Orders(), "orders", "createDate")
        ElseIf Method = "GET" AndAlso Segments.Length = 2 AndAlso (Segments(0) = "orders" OrElse Segments(0) = "customers") Then
            Dim IsOrder As Boolean = Segments(0) = "orders"
            Dim Found As JsonObject = If(IsOrder, Orders(), Held("customers")).FirstOrDefault(Function(X) Text(X(If(IsOrder, "orderId", "customerId"))) = Segments(1))
            If Found Is Nothing Then
                Reply(Context, 404, "application/json", "{""Message"":""The requested " & If(IsOrder, "order", "customer") & " was not found.""}")
            Else
                Reply(Context, 200, "application/json", Found.ToJsonString())
            End If
        ElseIf Method = "GET" AndAlso (RelativePath = "shipments" OrElse RelativePath = "fulfillments") Then
            List(Context, Held(RelativePath), RelativePath, "createDate")
        ElseIf Method = "GET" AndAlso RelativePath = "carriers" Then
            Dim Carriers As JsonArray = JsonNode.Parse(File.ReadAllText(Path.Combine(Folder, "carriers.json"))).AsArray()
            For Each Carrier As JsonNode In Carriers
                Carrier.AsObject().Remove("services")
            Next
            Reply(Context, 200, "application/json", Carriers.ToJsonString())
        ElseIf Method = "GET" AndAlso RelativePath = "carriers/listservices" Then
            Dim Carrier As JsonNode = JsonNode.Parse(File.ReadAllText(Path.Combine(Folder, "carriers.json"))).AsArray().FirstOrDefault(Function(X) Text(X("code")) = Context.Request.QueryString("carrierCode"))
            If Carrier Is Nothing Then
                Reply(Context, 400, "application/json", "{""Message"":""Invalid carrierCode.""}")
            Else
                Reply(Context, 200, "application/json", Carrier("services").ToJsonString())
            End If
        ElseIf Method = "POST" AndAlso RelativePath = "orders/createorders" Then
            CreateOrders(Context, Body)
        Else
            Reply(Context, 404, "application/json", "{""Message"":""No HTTP resource was found that matches the request URI.""}")
        End If
    End Sub

    Private Function Held(Subfolder As String) As List(Of JsonObject)
        Return DataFiles(Subfolder, ".json").Select(Function(F) JsonNode.Parse(File.ReadAllText(F)).AsObject()).ToList()
    End Function

    Private Function Orders() As List(Of JsonObject)
        Return Held("orders").Concat(Created).ToList()
    End Function

    ''' <summary>The records created between createDateStart and createDateEnd (and of orderNumber
    ''' when given), in ShipStation's paged list form.</summary>
    Private Sub List(Context As HttpListenerContext, Records As List(Of JsonObject), Name As String, DateField As String)
        Dim Min As Date? = QueryDate(Context, "createDateStart"), Max As Date? = QueryDate(Context, "createDateEnd")
        Dim Number As String = Context.Request.QueryString("orderNumber")
        ' Only the created-date range and orderNumber filter the records here. Other list filters
        ' that ShipStation takes, such as orderStatus, have no effect.
        Dim Found As JsonNode() = Records.Where(Function(X) InRange(RecordDate(X, DateField), Min, Max) AndAlso
                                                     (Number Is Nothing OrElse Text(X("orderNumber")) = Number)).
                                           Select(Function(X) X.DeepClone()).ToArray()
        ' Every match comes back as one page with Page and Pages set to 1. ShipStation pages its
        ' lists by page and pageSize, but this stub ignores both.
        Dim Answer As New JsonObject From {{Name, New JsonArray(Found)}, {"total", Found.Length}, {"Page", 1}, {"Pages", 1}}
        Reply(Context, 200, "application/json", Answer.ToJsonString())
    End Sub

    Private Shared Function RecordDate(Record As JsonObject, Field As String) As Date?
        Dim Value As Date
        If Record(Field) IsNot Nothing AndAlso Date.TryParse(Text(Record(Field)), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Value) Then Return Value
        Return Nothing
    End Function

    ''' <summary>Orders sent ready to ship: recorded, held, and answered per order with its new ID.</summary>
    Private Sub CreateOrders(Context As HttpListenerContext, Body As String)
        Record("shipstation", Context, Body)
        Dim Results As New JsonArray()
        ' Each posted order is added as a new order, and the answer never reports an error.
        ' ShipStation instead updates the order it already holds when the same orderKey is sent
        ' again.
        For Each Posted As JsonNode In JsonNode.Parse(Body).AsArray()
            Dim Order As JsonObject = Posted.DeepClone().AsObject()
            Order("orderId") = NextOrderID
            Created.Add(Order)
            Results.Add(New JsonObject From {{"orderId", NextOrderID}, {"orderNumber", Posted("orderNumber")?.DeepClone()},
                                             {"orderKey", Posted("orderKey")?.DeepClone()}, {"success", True}, {"errorMessage", Nothing}})
            NextOrderID += 1
        Next
        Reply(Context, 200, "application/json", New JsonObject From {{"hasErrors", False}, {"results", Results}}.ToJsonString())
    End Sub
End Class
