' Store stand-in: the eBay Trading API as the eBay connector calls it: one POST of an XML request
' named by the X-EBAY-API-CALL-NAME header, authenticated by the eBayAuthToken inside it (the
' store account's password stands for the user's token). GetOrders answers the orders held as XML
' files in ebay/orders/ (by CreateTime range or OrderIDArray, paged), GetItem the listings in
' items/; ReviseInventoryStatus and CompleteSale are recorded. A wrong token gets eBay's Failure
' with error 931. GetSessionID and FetchToken, the application's own calls, carry no user token: a
' session is signed in by a GET of ebay/signin?SessID=... (the user's sign-in page), and FetchToken
' then hands out the user's token for it.
Imports System.Net
Imports System.Xml.Linq

Public Class EbayStore
    Inherits Store

    Private Shared ReadOnly Api As XNamespace = "urn:ebay:apis:eBLBaseComponents"

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Private ReadOnly SignedIn As New Dictionary(Of String, Boolean)

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        If RelativePath = "signin" Then
            SignedIn(Context.Request.QueryString("SessID")) = True
            Reply(Context, 200, "text/plain", "Signed in.")
            Return
        End If
        Dim Request As XElement = XElement.Parse(Body)
        Dim CallName As String = Context.Request.Headers("X-EBAY-API-CALL-NAME")
        If CallName = "GetSessionID" Then
            Dim Session As String = Guid.NewGuid().ToString("N")
            SignedIn(Session) = False
            Answer(Context, CallName, New XElement(Api + "SessionID", Session))
            Return
        ElseIf CallName = "FetchToken" Then
            Dim Done As Boolean
            If SignedIn.TryGetValue(CStr(Request.Element(Api + "SessionID")), Done) AndAlso Done Then
                ' Only the token is returned, with no HardExpirationTime. The token is the store
                ' password whatever session was signed in.
                Answer(Context, CallName, New XElement(Api + "eBayAuthToken", Password))
            Else
                Failure(Context, CallName, "21916017", "The end user has not completed Auth & Auth sign in flow.", "The end user has not completed Auth & Auth sign in flow.")
            End If
            Return
        End If
        ' Only the token is checked. The compatibility-level, site and application headers that
        ' eBay requires are not.
        If CStr(Request.Element(Api + "RequesterCredentials")?.Element(Api + "eBayAuthToken")) <> Password Then
            Failure(Context, CallName, "931", "Auth token is invalid.", "Validation of the authentication token in API request failed.")
            Return
        End If
        Select Case CallName
            Case "GetOrders"
                Dim Ids As List(Of String) = Request.Elements(Api + "OrderIDArray").Elements(Api + "OrderID").Select(Function(X) X.Value).ToList()
                Dim From As Date? = ReadDate(CStr(Request.Element(Api + "CreateTimeFrom"))), Till As Date? = ReadDate(CStr(Request.Element(Api + "CreateTimeTo")))
                Dim Pagination As XElement = Request.Element(Api + "Pagination")
                Dim PerPage As Integer = If(CType(Pagination?.Element(Api + "EntriesPerPage"), Integer?), 100), Page As Integer = If(CType(Pagination?.Element(Api + "PageNumber"), Integer?), 1)
                ' With neither OrderIDArray nor a time range, every held order matches, unlike
                ' eBay, which requires one of them.
                Dim Found = Held("orders").Where(Function(X) (Ids.Count = 0 OrElse Ids.Contains(CStr(X.Element(Api + "OrderID")))) AndAlso
                                                     InRange(ReadDate(CStr(X.Element(Api + "CreatedTime"))), From, Till)).ToList()
                Answer(Context, CallName, New XElement(Api + "PaginationResult", New XElement(Api + "TotalNumberOfPages", Math.Ceiling(Found.Count / PerPage)), New XElement(Api + "TotalNumberOfEntries", Found.Count)),
                    New XElement(Api + "HasMoreOrders", If(Page * PerPage < Found.Count, "true", "false")),
                    New XElement(Api + "OrderArray", Found.Skip((Page - 1) * PerPage).Take(PerPage)))
            Case "GetItem"
                Dim Item As XElement = Held("items").FirstOrDefault(Function(X) CStr(X.Element(Api + "ItemID")) = CStr(Request.Element(Api + "ItemID")))
                If Item Is Nothing Then
                    Failure(Context, CallName, "17", "Item cannot be accessed.", "This item cannot be accessed because the listing has been deleted or you are not the seller.")
                Else
                    Answer(Context, CallName, Item)
                End If
            Case "ReviseInventoryStatus", "CompleteSale"
                ' The held listing is not changed, so a later GetItem still shows the old quantity
                ' and price.
                Record("ebay", Context, Body)
                Answer(Context, CallName, Request.Elements(Api + "InventoryStatus"))
            Case Else
                Failure(Context, CallName, "2", "Unsupported API call.", "The API call """ & CallName & """ is invalid or not supported in this release.")
        End Select
    End Sub

    ''' <summary>The held records of a subfolder, their names put in the API's namespace.</summary>
    Private Function Held(Subfolder As String) As List(Of XElement)
        Return DataFiles(Subfolder, ".xml").Select(Function(F)
                                                        Dim Element As XElement = XElement.Load(F)
                                                        For Each Node As XElement In Element.DescendantsAndSelf()
                                                            Node.Name = Api + Node.Name.LocalName
                                                        Next
                                                        Return Element
                                                    End Function).ToList()
    End Function

    Private Shared Function ReadDate(Value As String) As Date?
        Dim Result As Date
        If Date.TryParse(Value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal, Result) Then Return Result
        Return Nothing
    End Function

    Private Shared Sub Answer(Context As HttpListenerContext, CallName As String, ParamArray Content As Object())
        Dim Response As New XElement(Api + (CallName & "Response"), New XElement(Api + "Timestamp", Date.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'")), New XElement(Api + "Ack", "Success"), Content)
        Reply(Context, 200, "text/xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & Response.ToString())
    End Sub

    Private Shared Sub Failure(Context As HttpListenerContext, CallName As String, Code As String, ShortMessage As String, Message As String)
        Dim Response As New XElement(Api + (CallName & "Response"), New XElement(Api + "Ack", "Failure"),
            New XElement(Api + "Errors", New XElement(Api + "ShortMessage", ShortMessage), New XElement(Api + "LongMessage", Message), New XElement(Api + "ErrorCode", Code),
                         New XElement(Api + "SeverityCode", "Error"), New XElement(Api + "ErrorClassification", "RequestError")))
        Reply(Context, 200, "text/xml", "<?xml version=""1.0"" encoding=""UTF-8""?>" & Response.ToString())
    End Sub
End Class
