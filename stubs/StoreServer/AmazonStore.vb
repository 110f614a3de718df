' Store stand-in: Amazon MWS as the Amazon connector's MWS client calls it: POSTs in the query
' protocol, signed with HmacSHA256 (signature version 2) under the store account (access key =
' user name, secret key = password); the signature is checked as the service checks it. Orders
' (Orders/2013-09-01: ListOrders, ListOrdersByNextToken, GetOrder, ListOrderItems) answer from the
' <Order> XML files held in amazon/orders/, each with its OrderItems inside; SubmitFeed (feeds, at
' the service root) is recorded.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq

Public Class AmazonStore
    Inherits Store

    Private Shared ReadOnly OrdersApi As XNamespace = "https://mws.amazonservices.com/Orders/2013-09-01"
    Private Shared ReadOnly FeedsApi As XNamespace = "http://mws.amazonaws.com/doc/2009-01-01/"
    Private Const PageSize As Integer = 100
    Private NextFeedID As Long = 50001

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim IsForm As Boolean = If(Context.Request.ContentType, "").StartsWith("application/x-www-form-urlencoded")
        Dim P As Specialized.NameValueCollection = If(IsForm, Web.HttpUtility.ParseQueryString(Body), Context.Request.QueryString)
        Dim Api As XNamespace = If(RelativePath.StartsWith("Orders/"), OrdersApi, FeedsApi)
        ' Only the access key and signature are checked here. MWS also rejects requests whose
        ' Timestamp is missing or stale, and throttles calls; the stub does neither.
        If P("AWSAccessKeyId") <> Username Then
            Failure(Context, Api, 401, "InvalidAccessKeyId", "The AWS Access Key Id you provided does not exist in our records.")
            Return
        ElseIf Not SignatureValid(Context, P) Then
            Failure(Context, Api, 403, "SignatureDoesNotMatch", "The request signature we calculated does not match the signature you provided.")
            Return
        End If
        Dim Action As String = P("Action")
        Dim Orders As List(Of XElement) = DataFiles("orders", ".xml").Select(Function(F) InNamespace(XElement.Load(F), OrdersApi)).ToList()
        Select Case Action
            Case "ListOrders", "ListOrdersByNextToken"
                Dim Start As Integer = 0
                If Action = "ListOrders" Then
                    ' ListOrders filters only by creation date. Missing CreatedAfter or
                    ' MarketplaceId is not an error here, unlike in MWS, which requires both.
                    ' LastUpdatedAfter, OrderStatus and MaxResultsPerPage are ignored.
                    Dim After As Date? = ReadDate(P("CreatedAfter")), Before As Date? = ReadDate(P("CreatedBefore"))
                    Orders = Orders.Where(Function(X) InRange(ReadDate(CStr(X.Element(OrdersApi + "PurchaseDate"))), After, Before)).ToList()
                Else
                    Dim Token As String() = Encoding.UTF8.GetString(Convert.FromBase64String(P("NextToken"))).Split("|"c)
                    Start = CInt(Token(0))
                    Orders = Orders.Where(Function(X) InRange(ReadDate(CStr(X.Element(OrdersApi + "PurchaseDate"))), ReadDate(Token(1)), ReadDate(Token(2)))).ToList()
                End If
                Dim Result As New XElement(OrdersApi + (Action & "Result"))
                ' Pages are always 100 orders long, whatever MaxResultsPerPage asks for.
                If Start + PageSize < Orders.Count Then
                    Result.Add(New XElement(OrdersApi + "NextToken", Convert.ToBase64String(Encoding.UTF8.GetBytes((Start + PageSize) & "|" & P("CreatedAfter") & "|" & P("CreatedBefore")))))
                End If
                Result.Add(New XElement(OrdersApi + "Orders", Orders.Skip(Start).Take(PageSize).Select(AddressOf Header)))
                Answer(Context, OrdersApi, Action, Result)
            Case "GetOrder"
                ' Any number of AmazonOrderId.Id keys is accepted, while MWS caps GetOrder at 50
                ' IDs.
                Dim Ids As List(Of String) = P.AllKeys.Where(Function(K) K.StartsWith("AmazonOrderId.Id.")).Select(Function(K) P(K)).ToList()
                Answer(Context, OrdersApi, Action, New XElement(OrdersApi + "GetOrderResult", New XElement(OrdersApi + "Orders",
                    Orders.Where(Function(X) Ids.Contains(CStr(X.Element(OrdersApi + "AmazonOrderId")))).Select(AddressOf Header))))
            Case "ListOrderItems"
                Dim Order As XElement = Orders.FirstOrDefault(Function(X) CStr(X.Element(OrdersApi + "AmazonOrderId")) = P("AmazonOrderId"))
                If Order Is Nothing Then
                    Failure(Context, OrdersApi, 400, "InvalidParameterValue", "Invalid AmazonOrderId: " & P("AmazonOrderId"))
                Else
                    Answer(Context, OrdersApi, Action, New XElement(OrdersApi + "ListOrderItemsResult", Order.Element(OrdersApi + "AmazonOrderId"), Order.Element(OrdersApi + "OrderItems")))
                End If
            Case "SubmitFeed"
                ' The feed is recorded without checking ContentMD5Value, which MWS requires for
                ' SubmitFeed.
                Record("amazon", Context, Body)
                Answer(Context, FeedsApi, Action, New XElement(FeedsApi + "SubmitFeedResult", New XElement(FeedsApi + "FeedSubmissionInfo",
                    New XElement(FeedsApi + "FeedSubmissionId", NextFeedID), New XElement(FeedsApi + "FeedType", P("FeedType")),
                    New XElement(FeedsApi + "SubmittedDate", Date.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss'+00:00'")), New XElement(FeedsApi + "FeedProcessingStatus", "_SUBMITTED_"))))
                NextFeedID += 1
            Case Else
                Failure(Context, Api, 400, "InvalidAction", "The action " & Action & " is not valid for this web service.")
        End Select
    End Sub

    ''' <summary>An order without its items, as the order lists give it.</summary>
    Private Shared Function Header(Order As XElement) As XElement
        Dim Copy As New XElement(Order)
        Copy.Elements(OrdersApi + "OrderItems").Remove()
        Return Copy
    End Function

    ''' <summary>Signature version 2: HmacSHA256 under the secret key of "POST", the host (with its
    ''' port), the path and the parameters sorted by name, each part RFC 3986 encoded.</summary>
    Private Shared Function SignatureValid(Context As HttpListenerContext, P As Specialized.NameValueCollection) As Boolean
        Dim Url As Uri = Context.Request.Url
        Dim Names As List(Of String) = P.AllKeys.Where(Function(K) K <> "Signature").OrderBy(Function(K) K, StringComparer.Ordinal).ToList()
        Dim Query As String = String.Join("&", Names.Select(Function(K) Encode(K) & "=" & Encode(P(K))))
        ' "POST" is signed even for a GET request, unlike MWS, which signs the HTTP verb actually
        ' used.
        Dim ToSign As String = "POST" & vbLf & Url.Host.ToLowerInvariant() & If(Url.IsDefaultPort, "", ":" & Url.Port) & vbLf & Url.AbsolutePath & vbLf & Query
        Using Hmac As New HMACSHA256(Encoding.UTF8.GetBytes(Password))
            Return Convert.ToBase64String(Hmac.ComputeHash(Encoding.UTF8.GetBytes(ToSign))) = P("Signature")
        End Using
    End Function

    Private Shared Function Encode(Value As String) As String
        Dim Result As New StringBuilder()
        For Each B As Byte In Encoding.UTF8.GetBytes(Value)
            If B < 128 AndAlso (Char.IsLetterOrDigit(ChrW(B)) OrElse "-_.~".IndexOf(ChrW(B)) >= 0) Then Result.Append(ChrW(B)) Else Result.Append("%" & B.ToString("X2"))
        Next
        Return Result.ToString()
    End Function

    Private Shared Function InNamespace(Element As XElement, Api As XNamespace) As XElement
        For Each Node As XElement In Element.DescendantsAndSelf()
            Node.Name = Api + Node.Name.LocalName
        Next
        Return Element
    End Function

    Private Shared Function ReadDate(Value As String) As Date?
        Dim Result As Date
        If Date.TryParse(Value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal, Result) Then Return Result
        Return Nothing
    End Function

    Private Shared Sub Answer(Context As HttpListenerContext, Api As XNamespace, Action As String, Result As XElement)
        Dim Response As New XElement(Api + (Action & "Response"), Result, New XElement(Api + "ResponseMetadata", New XElement(Api + "RequestId", Guid.NewGuid())))
        Reply(Context, 200, "text/xml", "<?xml version=""1.0""?>" & Response.ToString())
    End Sub

    Private Shared Sub Failure(Context As HttpListenerContext, Api As XNamespace, Status As Integer, Code As String, Message As String)
        Dim Response As New XElement(Api + "ErrorResponse", New XElement(Api + "Error", New XElement(Api + "Type", "Sender"), New XElement(Api + "Code", Code), New XElement(Api + "Message", Message)),
                                     New XElement(Api + "RequestId", Guid.NewGuid()))
        Reply(Context, Status, "text/xml", "<?xml version=""1.0""?>" & Response.ToString())
    End Sub
End Class
