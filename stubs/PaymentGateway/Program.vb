' Payment gateway stand-in (replaces the Authorize.Net transaction API, which can't be had here).
' Listens on http://127.0.0.1:<port>/ (port: first argument, else PAYMENT_GATEWAY_PORT, else 14350)
' and answers createTransactionRequest JSON posts: authOnlyTransaction, authCaptureTransaction,
' priorAuthCaptureTransaction and voidTransaction. A card is approved unless its expiration date
' (YYYY-MM or MMYY) lies before the current month, or its number fails the Luhn check: those are
' declined (responseCode 2). Captures and voids must name a transaction this run approved.
Imports System.Net
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes

Module Program
    Private ReadOnly Transactions As New Dictionary(Of String, String)
    Private NextTransID As Long = 60000000000

    Sub Main(args As String())
        Dim Port As String = If(args.Length > 0, args(0), If(Environment.GetEnvironmentVariable("PAYMENT_GATEWAY_PORT"), "14350"))
        Dim Listener As New HttpListener()
        ' The listener takes plain HTTP on the loopback address at any path, whereas Authorize.Net
        ' serves its JSON API over HTTPS.
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Console.WriteLine("Payment gateway stand-in on http://127.0.0.1:" & Port & "/")
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            Dim Body As String
            Using Reader As New IO.StreamReader(Ctx.Request.InputStream, Encoding.UTF8)
                Body = Reader.ReadToEnd()
            End Using
            Dim Reply As String
            Try
                Reply = Answer(JsonNode.Parse(Body)).ToJsonString()
            Catch ex As Exception
                Reply = ErrorReply(Nothing, "E00003", ex.Message).ToJsonString()
            End Try
            Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Reply)
            Ctx.Response.ContentType = "application/json"
            Ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Ctx.Response.Close()
        Loop
    End Sub

    Private Function Answer(Request As JsonNode) As JsonObject
        Dim Create As JsonNode = Request("createTransactionRequest")
        Dim RefId As String = Create("refId")?.GetValue(Of String)()
        Dim Auth As JsonNode = Create("merchantAuthentication")
        ' Any non-empty name and transactionKey are accepted here, whereas Authorize.Net checks
        ' the pair against the merchant account.
        If String.IsNullOrEmpty(Auth?("name")?.GetValue(Of String)()) OrElse String.IsNullOrEmpty(Auth?("transactionKey")?.GetValue(Of String)()) Then
            Return ErrorReply(RefId, "E00007", "User authentication failed due to invalid authentication values.")
        End If
        Dim Txn As JsonNode = Create("transactionRequest")
        Dim TxnType As String = Txn("transactionType").GetValue(Of String)()
        Select Case TxnType
            Case "authOnlyTransaction", "authCaptureTransaction"
                ' The amount, the card code and the billing address are never read here, so
                ' approval depends only on the card number and the expiration date, unlike at
                ' Authorize.Net.
                Dim Card As JsonNode = Txn("payment")("creditCard")
                Dim Number As String = Card("cardNumber")?.GetValue(Of String)()
                If Not LuhnValid(Number) Then Return TxnReply(RefId, "2", "", "", "6", "The credit card number is invalid.")
                If Expired(Card("expirationDate")?.GetValue(Of String)()) Then Return TxnReply(RefId, "2", "", "", "8", "The credit card has expired.")
                Dim TransId As String = NewTransID()
                Transactions(TransId) = If(TxnType = "authOnlyTransaction", "authorized", "captured")
                Return TxnReply(RefId, "1", TransId, AuthCode(TransId), "1", "This transaction has been approved.")
            Case "priorAuthCaptureTransaction", "voidTransaction"
                Dim RefTrans As String = Txn("refTransId")?.GetValue(Of String)()
                Dim Status As String = Nothing
                If RefTrans Is Nothing OrElse Not Transactions.TryGetValue(RefTrans, Status) OrElse Status = "voided" Then
                    Return TxnReply(RefId, "3", "", "", "33", "A valid referenced transaction ID is required.")
                End If
                If TxnType = "priorAuthCaptureTransaction" AndAlso Status <> "authorized" Then
                    Return TxnReply(RefId, "3", "", "", "47", "The amount requested for settlement cannot be greater than the original amount authorized.")
                End If
                Transactions(RefTrans) = If(TxnType = "voidTransaction", "voided", "captured")
                Return TxnReply(RefId, "1", RefTrans, AuthCode(RefTrans), "1", "This transaction has been approved.")
            ' Other transaction types that Authorize.Net supports, such as refundTransaction, get
            ' this E00003 error here.
            Case Else
                Return ErrorReply(RefId, "E00003", "Unsupported transactionType " & TxnType)
        End Select
    End Function

    Private Function NewTransID() As String
        NextTransID += 1
        Return NextTransID.ToString()
    End Function

    Private Function AuthCode(TransId As String) As String
        ' The authorization code is always the last six digits of the transaction ID, whereas
        ' Authorize.Net passes on the code that the card issuer returned.
        Return TransId.Substring(TransId.Length - 6)
    End Function

    Private Function LuhnValid(Number As String) As Boolean
        If String.IsNullOrEmpty(Number) OrElse Number.Length < 12 OrElse Not Number.All(AddressOf Char.IsDigit) Then Return False
        Dim Sum As Integer = 0
        For i As Integer = 0 To Number.Length - 1
            Dim d As Integer = AscW(Number(Number.Length - 1 - i)) - 48
            If i Mod 2 = 1 Then d = If(d * 2 > 9, d * 2 - 9, d * 2)
            Sum += d
        Next
        Return Sum Mod 10 = 0
    End Function

    ''' <summary>YYYY-MM or MMYY; the card is good through the last day of that month.</summary>
    Private Function Expired(ExpirationDate As String) As Boolean
        Dim Year, Month As Integer
        If ExpirationDate Is Nothing Then Return True
        If ExpirationDate.Length = 7 AndAlso ExpirationDate(4) = "-"c Then
            Year = CInt(ExpirationDate.Substring(0, 4)) : Month = CInt(ExpirationDate.Substring(5, 2))
        ElseIf ExpirationDate.Length = 4 Then
            Month = CInt(ExpirationDate.Substring(0, 2)) : Year = 2000 + CInt(ExpirationDate.Substring(2, 2))
        Else
            Return True
        End If
        Return Year * 12 + Month < Date.Today.Year * 12 + Date.Today.Month
    End Function

    Private Function TxnReply(RefId As String, ResponseCode As String, TransId As String, Auth As String, Code As String, Text As String) As JsonObject
        ' Every approval reports AVS result Y and card code result M, whatever was sent, whereas
        ' Authorize.Net reports the actual outcome of those checks.
        Dim Txn As New JsonObject From {
            {"responseCode", ResponseCode}, {"authCode", If(ResponseCode = "1", Auth, "")},
            {"avsResultCode", If(ResponseCode = "1", "Y", "P")}, {"cvvResultCode", If(ResponseCode = "1", "M", "")},
            {"transId", If(TransId = "", "0", TransId)}}
        If ResponseCode = "1" Then
            Txn.Add("messages", New JsonArray(New JsonObject From {{"code", Code}, {"description", Text}}))
        Else
            Txn.Add("errors", New JsonArray(New JsonObject From {{"errorCode", Code}, {"errorText", Text}}))
        End If
        Dim Ok As Boolean = ResponseCode = "1"
        Return New JsonObject From {
            {"transactionResponse", Txn}, {"refId", RefId},
            {"messages", New JsonObject From {{"resultCode", If(Ok, "Ok", "Error")},
                {"message", New JsonArray(New JsonObject From {{"code", If(Ok, "I00001", "E00027")}, {"text", If(Ok, "Successful.", "The transaction was unsuccessful.")}})}}}}
    End Function

    Private Function ErrorReply(RefId As String, Code As String, Text As String) As JsonObject
        Return New JsonObject From {{"refId", RefId},
            {"messages", New JsonObject From {{"resultCode", "Error"},
                {"message", New JsonArray(New JsonObject From {{"code", Code}, {"text", Text}})}}}}
    End Function
End Module
