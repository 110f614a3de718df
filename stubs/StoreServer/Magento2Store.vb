' Store stand-in: the Magento 2 REST API (rest/V1) as the MagentoV2 connector calls it, with the
' bearer token in the Authorization header (the store account's password stands for the
' integration's access token). Orders and customers are held as JSON files in magento2/orders/ and
' customers/; lists take searchCriteria (filter groups joined by AND, the filters inside a group by
' OR) and page with currentPage and pageSize. Stock, shipments, tracks and comments are recorded.
Imports System.IO
Imports System.Net
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Public Class Magento2Store
    Inherits Store

    Private ReadOnly Shipments As New List(Of JsonObject)

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        If Context.Request.Headers("Authorization") <> "Bearer " & Password Then
            Reply(Context, 401, "application/json", "{""message"":""The consumer isn't authorized to access %resources."",""parameters"":{""resources"":""Magento_Sales::sales""}}")
            Return
        End If
        Dim Method As String = Context.Request.HttpMethod
        Dim Path As String = Regex.Replace(RelativePath, "^.*?rest/V1/", "")
        Dim Match As Match = Regex.Match(Path, "^(orders|customers|order)/(\d+)(?:/(\w+))?$")
        If Method = "GET" AndAlso Path = "orders" Then
            Search(Context, Held("orders"))
        ElseIf Method = "GET" AndAlso Path = "shipments" Then
            Search(Context, Shipments)
        ElseIf Method = "GET" AndAlso Match.Success AndAlso Not Match.Groups(3).Success Then
            Dim Found As JsonObject = Held(Match.Groups(1).Value).FirstOrDefault(Function(X) Text(X(If(Match.Groups(1).Value = "customers", "id", "entity_id"))) = Match.Groups(2).Value)
            If Found Is Nothing Then
                Reply(Context, 404, "application/json", "{""message"":""The entity that was requested doesn't exist. Verify the entity and try again.""}")
            Else
                Reply(Context, 200, "application/json", Found.ToJsonString())
            End If
        ElseIf Method = "POST" AndAlso Match.Success AndAlso Match.Groups(3).Value = "ship" Then
            Record("magento2", Context, Body)
            ' The held shipment keeps only its id, order id and the posted items, so shipment
            ' searches see far fewer fields than Magento 2's shipment records, and no track or
            ' comment posted later is ever added to it.
            Dim Shipment As New JsonObject From {{"entity_id", Shipments.Count + 1}, {"order_id", CInt(Match.Groups(2).Value)}, {"items", JsonNode.Parse(Body)("items")?.DeepClone()}}
            Shipments.Add(Shipment)
            Reply(Context, 200, "application/json", Text(Shipment("entity_id")))
        ElseIf Method = "POST" AndAlso (Path = "shipment/track" OrElse Match.Groups(3).Value = "comments") OrElse Method = "PUT" AndAlso Regex.IsMatch(Path, "^products/[^/]+/stockItems/\d+$") Then
            Record("magento2", Context, Body)
            ' These answers are fixed: a stock update always gives 1 and a new track always
            ' entity_id 1, whereas Magento 2 returns the stock item's id and the saved track with
            ' its own id.
            Reply(Context, 200, "application/json", If(Method = "PUT", "1", If(Path = "shipment/track", "{""entity_id"":1}", "true")))
        Else
            Reply(Context, 404, "application/json", "{""message"":""Request does not match any route.""}")
        End If
    End Sub

    Private Function Held(Subfolder As String) As List(Of JsonObject)
        Return DataFiles(Subfolder, ".json").Select(Function(F) JsonNode.Parse(File.ReadAllText(F)).AsObject()).ToList()
    End Function

    ''' <summary>searchCriteria[filter_groups][g][filters][f][field|value|condition_type], then a page
    ''' of the records that pass, in Magento's search result form.</summary>
    Private Sub Search(Context As HttpListenerContext, Records As List(Of JsonObject))
        Dim Query = Context.Request.QueryString
        Dim Groups As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, String()))
        For Each Key As String In Query.AllKeys
            Dim Part As Match = Regex.Match(If(Key, ""), "^searchCriteria\[filter_groups\]\[(\d+)\]\[filters\]\[(\d+)\]\[(\w+)\]$")
            If Not Part.Success Then Continue For
            Dim G As Integer = CInt(Part.Groups(1).Value), F As Integer = CInt(Part.Groups(2).Value)
            If Not Groups.ContainsKey(G) Then Groups(G) = New SortedDictionary(Of Integer, String())
            If Not Groups(G).ContainsKey(F) Then Groups(G)(F) = {"", "", "eq"}
            Groups(G)(F)(Array.IndexOf({"field", "value", "condition_type"}, Part.Groups(3).Value)) = Query(Key)
        Next
        Dim Found = Records.Where(Function(X) Groups.Values.All(Function(G) G.Values.Any(Function(F) Holds(Text(X(F(0))), F(1), F(2))))).ToList()
        Dim Size As Integer = If(Query("searchCriteria[pageSize]") Is Nothing, Found.Count, CInt(Query("searchCriteria[pageSize]")))
        Dim Page As Integer = If(Query("searchCriteria[currentPage]") Is Nothing, 1, CInt(Query("searchCriteria[currentPage]")))
        Dim Answer As New JsonObject From {{"items", New JsonArray(Found.Skip((Page - 1) * Size).Take(Size).Select(Function(X) X.DeepClone()).ToArray())},
                                           {"search_criteria", New JsonObject From {{"current_page", Page}, {"page_size", Size}}}, {"total_count", Found.Count}}
        Reply(Context, 200, "application/json", Answer.ToJsonString())
    End Sub

    ''' <summary>Numbers compare as numbers, other values (dates as "yyyy-MM-dd HH:mm:ss") as text.</summary>
    Private Shared Function Holds(Value As String, Operand As String, Condition As String) As Boolean
        If Condition = "in" Then Return Operand.Split(","c).Contains(Value)
        If Condition = "like" Then Return Value IsNot Nothing AndAlso Regex.IsMatch(Value, "^" & Regex.Escape(Operand).Replace("%", ".*") & "$", RegexOptions.IgnoreCase)
        Dim A As Decimal, B As Decimal, Order As Integer
        If Value Is Nothing Then Return Condition = "neq"
        If Decimal.TryParse(Value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, A) AndAlso
           Decimal.TryParse(Operand, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, B) Then Order = A.CompareTo(B) Else Order = String.CompareOrdinal(Value, Operand)
        Select Case Condition
            Case "neq" : Return Order <> 0
            Case "gt" : Return Order > 0
            Case "gteq", "from" : Return Order >= 0
            Case "lt" : Return Order < 0
            Case "lteq", "to" : Return Order <= 0
            Case Else : Return Order = 0
        End Select
    End Function
End Class
