' Processes credit card payments for invoices and orders through the Intuit Payments REST API, for
' both .NET and COM callers. Charge and Authorize load document details, build a description and
' hand a JSON request to ChargeOrAuthorize. Capture and Void build smaller requests. All of them
' post through PostRequest, which attaches a bearer token and records the raw response and HTTP
' status in the shared IntuitState. Each Get...Response method parses only that last recorded
' outcome, so it must be called right after its matching operation and before the next request.
' Access tokens are cached on the session's company object and refreshed from an encrypted stored
' refresh token when missing or rejected.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' ClassInterfaceType.None means no class interface is generated, so COM clients reach this object
''' only through the interfaces it implements.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.None), Guid("5512D0E3-B4DC-4ABB-97B3-CB4DA16B7FA2"), ProgId("SyneDor.JaltaLor.IntuitProcessCreditCard")>
Public Class IntuitProcessCreditCard
    Implements ACCTivateAppInterfaces.IProcessCreditCard

    ''' <summary>
    ''' Test mode selects the sandbox or production client credentials, discovery URL and API host,
    ''' and it cannot change after construction.
    ''' </summary>
    Private ReadOnly _CCTestMode As Boolean
    ''' <summary>
    ''' GetSessionTicket, InvalidateAccessToken and GetBearerAuthHeader all dereference
    ''' _Session.Company, so any operation that posts a request needs a session that is not Nothing.
    ''' </summary>
    Private ReadOnly _Session As Session

    ''' <summary>
    ''' Builds an instance with no session by delegating to the two-argument constructor.
    ''' </summary>
    Public Sub New(CCTestMode As Boolean)
        Me.New(Nothing, CCTestMode)
    End Sub

    <CLSCompliant(False)>
    Public Sub New(Session As ISession, CCTestMode As Boolean)
        _Session = Session
        _CCTestMode = CCTestMode
        ' Each instance starts with its own empty state, and the State property lets a caller read
        ' it and hand it back later.
        _State = New IntuitState()
    End Sub

    Public Shared ReadOnly Property OAuthScope As String = "com.intuit.quickbooks.payment"

    ''' <summary>
    ''' The shared overload lets callers get the credentials for either mode without an instance,
    ''' and the instance property below passes its own _CCTestMode.
    ''' </summary>
    Public Shared ReadOnly Property OAuthClientID(TestMode As Boolean) As String
        Get
            If TestMode Then
                Return "SANDBOX_CLIENT_ID_PLACEHOLDER"
            End If
            Return "PRODUCTION_CLIENT_ID_PLACEHOLDER"
        End Get
    End Property

    Public ReadOnly Property OAuthClientID As String Implements ACCTivateAppInterfaces.IProcessCreditCard.OAuthClientID
        Get
            Return OAuthClientID(_CCTestMode)
        End Get
    End Property

    Public Shared ReadOnly Property OAuthClientSecret(TestMode As Boolean) As String
        Get
            If TestMode Then
                Return "SANDBOX_CLIENT_SECRET_PLACEHOLDER"
            End If
            Return "PRODUCTION_CLIENT_SECRET_PLACEHOLDER"
        End Get
    End Property

    Public ReadOnly Property OAuthClientSecret As String Implements ACCTivateAppInterfaces.IProcessCreditCard.OAuthClientSecret
        Get
            Return OAuthClientSecret(_CCTestMode)
        End Get
    End Property

    ''' <summary>
    ''' Passed to OAuth2Client in GetSessionTicket together with the client ID and secret for the
    ''' same mode.
    ''' </summary>
    Public ReadOnly Property OAuthDiscoveryURL As String Implements ACCTivateAppInterfaces.IProcessCreditCard.OAuthDiscoveryURL
        Get
            If _CCTestMode Then
                Return "https://developer.api.intuit.com/.well-known/openid_sandbox_configuration"
            End If
            Return "https://developer.api.intuit.com/.well-known/openid-configuration"
        End Get
    End Property

    ''' <summary>
    ''' Host for every payment call. In test mode ChargeEndpoint becomes the sandbox host plus
    ''' /quickbooks/v4/payments/charges, and Capture and Void append a transaction ID and an action
    ''' to that.
    ''' </summary>
    Private ReadOnly Property APIBase As String
        Get
            If _CCTestMode Then
                Return "https://sandbox.api.intuit.com"
            End If
            Return "https://api.intuit.com"
        End Get
    End Property

    Private ReadOnly Property ChargeEndpoint As String
        Get
            Return APIBase & "/quickbooks/v4/payments/charges"
        End Get
    End Property

    Public ReadOnly Property Processor As ENCCProcessor Implements IProcessCreditCard.Processor
        Get
            Return ENCCProcessor.Intuit_OnlinePayments
        End Get
    End Property

    ''' <summary>
    ''' Typed as Object because IntuitState is private, so callers can only hand back a value they
    ''' read here. The setter casts the value, and anything other than an IntuitState or Nothing
    ''' raises InvalidCastException.
    ''' </summary>
    Public Property State() As Object Implements IProcessCreditCard.State
        Get
            Return _State
        End Get
        Set(value As Object)
            _State = CType(value, IntuitState)
        End Set
    End Property

    ''' <summary>
    ''' Holds the outcome of the most recent PostRequest, which each new request overwrites. The
    ''' response getters read LastResponse and LastHttpStatus from it.
    ''' </summary>
    Private Class IntuitState
        Friend LastRequest As String
        Friend LastResponse As String
        Friend LastHttpStatus As Integer
        Friend ErrorMessage As String
    End Class

    Private _State As IntuitState

    ''' <summary>
    ''' Returns the card object that callers fill in and pass to Charge or Authorize, whose request
    ''' building reads its number, expiry, CVV, name, street and postal code.
    ''' </summary>
    Public Function NewCCInfo() As ICreditCard Implements IProcessCreditCard.NewCCInfo
        Return New IntuitCreditCard()
    End Function

    ''' <summary>
    ''' The COM entry point converts the invoice GUID from a string, and New Guid throws
    ''' FormatException when it is malformed. The Currency marshaling carries the amounts as COM
    ''' CURRENCY values.
    ''' </summary>
    Public Function Charge_COMInterop(CreditCard As ICreditCard, GUIDInvoice As String, TransactionReqID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal, <MarshalAs(UnmanagedType.Currency)> TaxAmount As Decimal) As Boolean
        Return Charge(CreditCard, New Guid(GUIDInvoice), TransactionReqID, Amount, TaxAmount)
    End Function

    ''' <summary>
    ''' The interface call goes through the COM wrapper so that both paths share the same
    ''' string-to-Guid conversion.
    ''' </summary>
    Private Function IProcessCreditCard_Charge(CreditCard As ICreditCard, GUIDInvoice As String, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean Implements IProcessCreditCard.Charge
        Return Charge_COMInterop(CreditCard, GUIDInvoice, TransactionReqID, Amount, TaxAmount)
    End Function

    ''' <summary>
    ''' Charges an invoice with capture set to True, so funds are taken at once. Only the first
    ''' Header row is used, and with no header row the charge still posts, with ECommerce False and
    ''' an empty description.
    ''' </summary>
    Public Function Charge(CreditCard As ICreditCard, GUIDInvoice As Guid, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean
        Dim ds As DataSet = ProcessCreditCard.GetInvoiceDetailsForCC(_Session, GUIDInvoice, 0)
        Dim drHeader As DataRow = Nothing
        If ds.Tables("Header").Rows.Count > 0 Then
            drHeader = ds.Tables("Header").Rows(0)
        End If
        ' "W".Equals(Nothing) is False, so a missing header row or a null OriginType is treated as
        ' not e-commerce.
        Dim ECommerce As Boolean = "W".Equals(If(drHeader IsNot Nothing, drHeader.Field(Of String)("OriginType"), Nothing))
        Dim Description As String = GenerateDescription(ds, True)
        Return ChargeOrAuthorize(CreditCard, ECommerce, Description, TransactionReqID, Amount, TaxAmount, True)
    End Function

    ''' <summary>
    ''' Reports on the last Charge. An HTTP success can still become a failure when the body's
    ''' status says so.
    ''' </summary>
    Public Function GetChargeResponse() As ICreditCardChargeResponse Implements IProcessCreditCard.GetChargeResponse
        ' A charge or authorization counts as a success on any 2xx status. Capture and void accept
        ' only 200.
        Dim Resp As New IntuitCreditCardChargeResponse() With {.Success = (_State.LastHttpStatus >= 200 AndAlso _State.LastHttpStatus <= 299)}
        ' These defaults stand when the body is not parsed: code "0" with Info on success, code
        ' "10500" with Error otherwise.
        With Resp
            .StatusCode = If(.Success, "0", "10500")
            .StatusSeverity = If(.Success, "Info", "Error")
        End With
        With Resp
            If .Success Then
                ' The paths show that JsonParser exposes the JSON as an XML document whose top
                ' element is root.
                Dim Parser As New JsonParser(_State.LastResponse)
                .AuthCode = Parser.GetValue("/root/authCode")
                .ChargeTransID = Parser.GetValue("/root/id")
                .AVSStreet = GetAVSMatch(Parser.GetValue("/root/avsStreet"))
                .AVSZip = GetAVSMatch(Parser.GetValue("/root/avsZip"))
                .CVVMatch = GetAVSMatch(Parser.GetValue("root/cardSecurityCodeMatch"))
                Dim CreatedString As String = Parser.GetValue("/root/created")
                ' When created is missing or unparsable, TryParse leaves TxnAuthTime at
                ' DateTime.MinValue.
                DateTime.TryParse(CreatedString, .TxnAuthTime)
                Dim Status As String = Parser.GetValue("/root/status")
                ' Example: HTTP 201 with status DECLINED gives Success False and code 10401,
                ' CANCELLED gives code 10500, and any other status such as CAPTURED keeps code
                ' "0".
                Select Case Status
                    Case "DECLINED"
                        .Success = False
                        .StatusMessage = "The transaction was declined."
                    Case "CANCELLED"
                        .Success = False
                        .StatusMessage = "The transaction was canceled."
                    Case Else
                        .StatusMessage = "Status OK"
                End Select
                .StatusCode = If(.Success, "0", If(Status = "DECLINED", "10401", "10500"))
                .StatusSeverity = If(.Success, "Info", "Error")
                .PaymentGroupingCode = Parser.GetValue("/root/context/paymentGroupingCode")
                ' TxnAuthStamp becomes 0 when the stamp is absent or not an integer.
                Integer.TryParse(Parser.GetValue("/root/context/txnAuthorizationStamp"), .TxnAuthStamp)
                .MerchAcctNum = Parser.GetValue("/root/context/merchantAccountNumber")
                .ReconBatchID = Parser.GetValue("/root/context/reconBatchID")
                .ClientTransID = Parser.GetValue("/root/context/clientTransID")
            Else
                ' On a non-2xx status the message is assembled from the errors array in the body.
                .StatusMessage = GetErrorMessage()
            End If
        End With
        Return Resp
    End Function

    ''' <summary>
    ''' Same COM conversion as Charge_COMInterop, applied to an order GUID.
    ''' </summary>
    Public Function Authorize_COMInterop(CreditCard As ICreditCard, GUIDOrder As String, TransactionReqID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal, <MarshalAs(UnmanagedType.Currency)> TaxAmount As Decimal) As Boolean
        Return Authorize(CreditCard, New Guid(GUIDOrder), TransactionReqID, Amount, TaxAmount)
    End Function

    Private Function IProcessCreditCard_Authorize(CreditCard As ICreditCard, GUIDOrder As String, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean Implements IProcessCreditCard.Authorize
        Return Authorize_COMInterop(CreditCard, GUIDOrder, TransactionReqID, Amount, TaxAmount)
    End Function

    ''' <summary>
    ''' Authorizes an order with capture set to False, so funds are only held. The CCTransID
    ''' returned in GetAuthorizeResponse is what Capture later needs.
    ''' </summary>
    Public Function Authorize(CreditCard As ICreditCard, GUIDOrder As Guid, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean
        Dim ds As DataSet = ProcessCreditCard.GetOrderDetailsForCC(_Session, GUIDOrder, 0)
        Dim drHeader As DataRow = Nothing
        If ds.Tables("Header").Rows.Count > 0 Then
            drHeader = ds.Tables("Header").Rows(0)
        End If
        Dim ECommerce As Boolean = "W".Equals(If(drHeader IsNot Nothing, drHeader.Field(Of String)("OriginType"), Nothing))
        Dim Description As String = GenerateDescription(ds, False)
        Return ChargeOrAuthorize(CreditCard, ECommerce, Description, TransactionReqID, Amount, TaxAmount, False)
    End Function

    ''' <summary>
    ''' Mirrors GetChargeResponse, with the same status-to-code mapping, but fills CCTransID and
    ''' skips the created time and the context fields.
    ''' </summary>
    Public Function GetAuthorizeResponse() As ICreditCardAuthorizeResponse Implements IProcessCreditCard.GetAuthorizeResponse
        Dim Resp As New IntuitCreditCardAuthorizeResponse() With {.Success = (_State.LastHttpStatus >= 200 AndAlso _State.LastHttpStatus <= 299)}
        With Resp
            .StatusCode = If(.Success, "0", "10500")
            .StatusSeverity = If(.Success, "Info", "Error")
        End With
        With Resp
            If .Success Then
                Dim Parser As New JsonParser(_State.LastResponse)
                .AuthCode = Parser.GetValue("/root/authCode")
                .CCTransID = Parser.GetValue("/root/id")
                .AVSStreet = GetAVSMatch(Parser.GetValue("/root/avsStreet"))
                .AVSZip = GetAVSMatch(Parser.GetValue("/root/avsZip"))
                .CVVMatch = GetAVSMatch(Parser.GetValue("root/cardSecurityCodeMatch"))
                Dim Status As String = Parser.GetValue("/root/status")
                Select Case Status
                    Case "DECLINED"
                        .Success = False
                        .StatusMessage = "The transaction was declined."
                    Case "CANCELLED"
                        .Success = False
                        .StatusMessage = "The transaction was canceled."
                    Case Else
                        .StatusMessage = "Status OK"
                End Select
                .StatusCode = If(.Success, "0", If(Status = "DECLINED", "10401", "10500"))
                .StatusSeverity = If(.Success, "Info", "Error")
            Else
                .StatusMessage = GetErrorMessage()
            End If
        End With
        Return Resp
    End Function

    ''' <summary>
    ''' Posts the amount to charges/{CCTransID}/capture, with isEcommerce fixed at False regardless
    ''' of how the original authorization was flagged.
    ''' </summary>
    Public Function Capture(TransactionReqID As String, InvoiceNumber As String, CCTransID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal) As Boolean Implements IProcessCreditCard.Capture
        Dim Request As New Dictionary(Of String, Object)
        Request.Add("amount", Amount)
        Request.Add("context", New Dictionary(Of String, Object) From {
            {"mobile", False},
            {"isEcommerce", False}
            })
        Return PostRequest(String.Format("{0}/{1}/capture", ChargeEndpoint, CCTransID), TransactionReqID, Request)
    End Function

    Public Function GetCaptureResponse() As ICreditCardCaptureResponse Implements IProcessCreditCard.GetCaptureResponse
        Dim Resp As New IntuitCreditCardCaptureResponse() With {.Success = (_State.LastHttpStatus = 200)}
        With Resp
            .StatusCode = If(.Success, "0", "10500")
            .StatusSeverity = If(.Success, "Info", "Error")
        End With
        With Resp
            If .Success Then
                ' Only the 200 case reaches the parser, so these fields stay at their defaults on
                ' failure.
                Dim Parser As New JsonParser(_State.LastResponse)
                .StatusMessage = "Status OK"
                .AuthCode = Parser.GetValue("/root/authCode")
                .CCTransID = Parser.GetValue("/root/id")
                Dim CreatedString As String = Parser.GetValue("/root/created")
                DateTime.TryParse(CreatedString, .TxnAuthTime)
                .PaymentGroupingCode = Parser.GetValue("/root/context/paymentGroupingCode")
                Integer.TryParse(Parser.GetValue("/root/context/txnAuthorizationStamp"), .TxnAuthStamp)
                .MerchAcctNum = Parser.GetValue("/root/context/merchantAccountNumber")
                .ReconBatchID = Parser.GetValue("/root/context/reconBatchID")
            Else
                .StatusMessage = GetErrorMessage()
            End If
        End With
        Return Resp
    End Function

    ''' <summary>
    ''' Posts only a context block, with no amount, to the refunds path under the given charge ID.
    ''' </summary>
    Public Function Void(ChargeTransID As String, TransactionReqID As String) As Boolean Implements IProcessCreditCard.Void
        Dim Request As New Dictionary(Of String, Object)
        Request.Add("context", New Dictionary(Of String, Object) From {
            {"mobile", False},
            {"isEcommerce", False}
            })
        Return PostRequest(String.Format("{0}/{1}/refunds", ChargeEndpoint, ChargeTransID), TransactionReqID, Request)
    End Function

    Public Function GetVoidResponse() As ICreditCardVoidResponse Implements IProcessCreditCard.GetVoidResponse
        Dim Resp As New IntuitCreditCardVoidResponse() With {.Success = (_State.LastHttpStatus = 200)}
        With Resp
            .StatusCode = If(.Success, "0", "10500")
            .StatusSeverity = If(.Success, "Info", "Error")
        End With
        With Resp
            If .Success Then
                Dim Parser As New JsonParser(_State.LastResponse)
                .StatusMessage = "Status OK"
                ' The ID recorded here is the id field of the returned body, not the charge ID
                ' that was passed in.
                .VoidTransID = Parser.GetValue("/root/id")
            Else
                .StatusMessage = GetErrorMessage()
            End If
        End With
        Return Resp
    End Function

    ''' <summary>
    ''' This processor uses no manual ticket: the URL is empty, the setter does nothing, and tokens
    ''' come from OAuth in GetSessionTicket.
    ''' </summary>
    Public ReadOnly Property ManualTicketURL As String Implements IProcessCreditCard.ManualTicketURL
        Get
            Return ""
        End Get
    End Property

    Public Sub SetManualSessionTicket(ManualTicket As String) Implements IProcessCreditCard.SetManualSessionTicket
    End Sub

    ''' <summary>
    ''' Refreshes only when no access token is cached on the company. It blocks on the async refresh
    ''' with GetAwaiter().GetResult(), and failures throw rather than return False, so the result is
    ''' True whenever it returns.
    ''' </summary>
    Public Function GetSessionTicket() As Boolean Implements IProcessCreditCard.GetSessionTicket
        Dim sess As Company = _Session.Company
        If String.IsNullOrEmpty(sess.IntuitPaymentsAccessToken) Then
            Dim Client As New OAuth2Client(OAuthClientID, OAuthClientSecret, OAuthDiscoveryURL)
            ' The stored refresh token is encrypted at rest and has to be decrypted with the same
            ' key used by EncryptPassword below.
            Dim RefreshToken As String = DecryptPassword(sess.GetOptionStr("IntuitPayments", "RefreshToken", True), "TOKEN_ENCRYPTION_KEY_PLACEHOLDER")
            Dim Task = Client.RefreshAccessTokenAsync(RefreshToken)
            Dim Success As Boolean = Task.GetAwaiter().GetResult()
            If Not Success Then
                ' An invalid_grant error means the stored refresh token was rejected, so this path
                ' throws a distinct error number asking the user to reconnect. Any other failure
                ' throws with the client's own message.
                If Client.ErrorJson IsNot Nothing AndAlso Client.ErrorJson.GetValue("/root/error") = "invalid_grant" Then
                    Throw New ACCTivateException("Unable to process credit card because Jaltalor is no longer connected to Intuit Payments. Please go to File > Configuration Management > Services > Credit Card Processing to re-connect.", -2147216127)
                End If
                Throw New ACCTivateException($"Could not get Intuit Payments access token: {Client.ErrorMessage}")
            End If
            ' The access token is kept only on the company object in memory, while the refresh
            ' token the client now holds is re-encrypted and saved so the next refresh uses it.
            sess.IntuitPaymentsAccessToken = Client.AccessToken
            sess.SetOption("IntuitPayments", "RefreshToken", EncryptPassword(Client.RefreshToken, "TOKEN_ENCRYPTION_KEY_PLACEHOLDER"))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds nested dictionaries that JsonParser.ToJson turns into the charge body, with currency
    ''' fixed to USD. The expiry is padded, so month 3 becomes "03" and year 2027 stays "2027". The
    ''' name is cut to 30 characters.
    ''' </summary>
    Private Function ChargeOrAuthorize(CreditCard As ICreditCard, ECommerce As Boolean, Description As String, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal, Capture As Boolean) As Boolean
        Dim Request As New Dictionary(Of String, Object)
        Request.Add("currency", "USD")
        Request.Add("amount", Amount)
        Request.Add("context", New Dictionary(Of String, Object) From {
            {"mobile", False},
            {"isEcommerce", ECommerce},
            {"tax", TaxAmount}
        })
        Request.Add("capture", Capture)
        Request.Add("description", Description)
        Request.Add("card", New Dictionary(Of String, Object) From {
                        {"number", CreditCard.Number},
                        {"expMonth", CreditCard.ExpirationMonth.ToString("d2")},
                        {"expYear", CreditCard.ExpirationYear.ToString("d4")},
                        {"cvc", CreditCard.CVV},
                        {"name", Left(CreditCard.NameOnCard, 30)},
                        {"address", New Dictionary(Of String, Object) From {
                            {"streetAddress", CreditCard.Address},
                            {"postalCode", CreditCard.PostalCode}
                        }
                        }})
        ' RequestMisc and card refer to the same dictionaries inside Request, so removing keys
        ' here changes what gets posted.
        Dim RequestMisc As Dictionary(Of String, Object) = Request
        Dim card As Dictionary(Of String, Object) = RequestMisc("card")
        ' Blank fields are removed rather than sent empty. If both are blank the whole address
        ' goes, otherwise only the blank one is dropped, and when neither is blank both are sent.
        If String.IsNullOrWhiteSpace(CreditCard.Address) AndAlso String.IsNullOrWhiteSpace(CreditCard.PostalCode) Then
            card.Remove("address")
        ElseIf String.IsNullOrWhiteSpace(CreditCard.Address) Then
            Dim address As Dictionary(Of String, Object) = card("address")
            address.Remove("streetAddress")
        ElseIf String.IsNullOrWhiteSpace(CreditCard.PostalCode) Then
            Dim address As Dictionary(Of String, Object) = card("address")
            address.Remove("postalCode")
        End If

        Return PostRequest(ChargeEndpoint, TransactionReqID, Request)
    End Function

    ''' <summary>
    ''' Example: customer C100 with invoice 5001, order 4001, no web order and PO P9 gives "C100,
    ''' Invoice 5001, Order 4001, Cust PO P9". Orders omit the Order part, and a missing header row
    ''' gives an empty string.
    ''' </summary>
    Private Function GenerateDescription(ds As DataSet, IsInvoice As Boolean) As String
        Dim drHeader As DataRow = Nothing
        If ds.Tables("Header").Rows.Count > 0 Then
            drHeader = ds.Tables("Header").Rows(0)
        End If
        Dim sb As New Text.StringBuilder
        If drHeader IsNot Nothing Then
            sb.AppendFormat("{0}, {1} {2}", drHeader.Field(Of String)("CustomerID"), If(IsInvoice, "Invoice", "Order"), drHeader.Field(Of String)("DocNumber"))
            If IsInvoice Then
                sb.AppendFormat(", Order {0}", drHeader.Field(Of String)("OrderNumber"))
            End If
            If Not String.IsNullOrWhiteSpace(drHeader.Field(Of String)("WebOrderNumber")) Then
                sb.AppendFormat(", Web Order {0}", drHeader.Field(Of String)("WebOrderNumber"))
            End If
            If Not String.IsNullOrWhiteSpace(drHeader.Field(Of String)("PO")) Then
                sb.AppendFormat(", Cust PO {0}", drHeader.Field(Of String)("PO"))
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Sends the caller's TransactionReqID as the request-id header on every attempt, including the
    ''' retry. It returns True whatever the outcome, because callers read the result through the
    ''' Get...Response methods.
    ''' </summary>
    Private Function PostRequest(EndpointURL As String, TransactionReqID As String, Request As Dictionary(Of String, Object)) As Boolean
        Dim req As New XmlRpc
        Dim Headers As New Dictionary(Of String, String) From {
            {"request-id", TransactionReqID}
        }
        Dim TriedAlreadyForToken As Boolean
        ' On a first 401 the cached token is cleared and the loop retries, so GetBearerAuthHeader
        ' refreshes it. Example: 401 then 200 exits with 200, while 401 twice records ErrorMessage
        ' and stops with the status still 401.
        Do
            Headers("authorization") = GetBearerAuthHeader()
            ' The status that the loop tests comes back through the last argument into
            ' _State.LastHttpStatus.
            _State.LastResponse = req.PostRequestReturnString(EndpointURL, JsonParser.ToJson(Request), "", "", False, "application/json", Headers, "", "", True, _State.LastHttpStatus)
            If _State.LastHttpStatus = 401 Then
                If TriedAlreadyForToken Then
                    _State.ErrorMessage = "Unable to get access token after two tries"
                    Exit Do
                End If
                InvalidateAccessToken()
                TriedAlreadyForToken = True
            End If
        Loop While _State.LastHttpStatus = 401
        Return True
    End Function

    ''' <summary>
    ''' Clearing the cached token makes the next GetBearerAuthHeader call go through
    ''' GetSessionTicket again.
    ''' </summary>
    Private Sub InvalidateAccessToken()
        _Session.Company.IntuitPaymentsAccessToken = Nothing
    End Sub

    ''' <summary>
    ''' Fetches a token only when none is cached, so most requests reuse the token stored on the
    ''' company.
    ''' </summary>
    Private Function GetBearerAuthHeader() As String
        If String.IsNullOrEmpty(_Session.Company.IntuitPaymentsAccessToken) Then
            GetSessionTicket()
        End If
        Return $"Bearer {_Session.Company.IntuitPaymentsAccessToken}"
    End Function

    ''' <summary>
    ''' Any unrecognized value, including an empty or missing field, maps to NotAvailable, just as
    ''' "NotAvailable" does.
    ''' </summary>
    Private Function GetAVSMatch(Match As String) As ENVerificationMatch
        Select Case Match
            Case "Pass"
                Return ENVerificationMatch.Pass
            Case "Fail"
                Return ENVerificationMatch.Fail
            Case "NotAvailable"
                Return ENVerificationMatch.NotAvailable
            Case Else
                Return ENVerificationMatch.NotAvailable
        End Select
    End Function

    ''' <summary>
    ''' Walks each item of the errors array in the last response. Fraud entries also include their
    ''' detail and end with a line break, while others give only code and message. The result is an
    ''' empty string when the body has no errors array.
    ''' </summary>
    Private Function GetErrorMessage() As String
        Dim Parser As New JsonParser(_State.LastResponse)
        ' Debug.Print runs only in builds that define DEBUG, so it writes the parsed body for
        ' diagnosis without affecting release behavior.
        Debug.Print(Parser.GetInnerXml("/"))

        Dim ErrorIter As Xml.XPath.XPathNodeIterator
        ErrorIter = Parser.Select("/root/errors/item")
        Dim sb As New Text.StringBuilder()
        For Each ErrorNav As Xml.XPath.XPathNavigator In ErrorIter
            Select Case Parser.GetXPathValue(ErrorNav, "type")
                Case "fraud_warning", "fraud_error"                     ' fraud error sample: {"type": "fraud_error", "code": "INVALID_INPUT","message": "Invalid input - Reason: IP Address mismatch(IP is not USA), Doesn't have an appropriate role. Suspectable fraud on IPS", "detail": "Please contact developer@intuit.com for assistance."}
                    sb.AppendFormat("{0}: {1} {2}", Parser.GetXPathValue(ErrorNav, "code"), Parser.GetXPathValue(ErrorNav, "message"), Parser.GetXPathValue(ErrorNav, "detail"))
                    sb.AppendLine()
                Case Else
                    sb.AppendFormat("{0}: {1}", Parser.GetXPathValue(ErrorNav, "code"), Parser.GetXPathValue(ErrorNav, "message"))
            End Select
        Next ErrorNav
        Return sb.ToString()
    End Function
End Class
End Namespace
