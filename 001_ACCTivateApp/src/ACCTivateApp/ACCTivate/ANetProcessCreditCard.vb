Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Credit card processing through Authorize.Net's JSON API (createTransactionRequest). The
''' ANetCreditCard*Response classes carry its answers. The login ID and transaction key are the
''' "AuthorizeDotNet" options that ConfigCCProcessing saves; in test mode the request goes to the
''' option "AuthorizeDotNet"/"TestURL" when it is set, else to the sandbox.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.None), Guid(ACCTivateApp.ACCTivate.Common.ANetProcessCreditCardClassGuid), ProgId("ACCTivateApp.ACCTivate.ANetProcessCreditCard")>
Public Class ANetProcessCreditCard
    Implements ACCTivateAppInterfaces.IProcessCreditCard

    Private ReadOnly _CCTestMode As Boolean
    Private ReadOnly _Session As Session
    ''' <summary>
    ''' Every Get...Response reads this object. The State setter replaces it, so a host can keep one
    ''' exchange and hand it back later.
    ''' </summary>
    Private _State As ANetState

    ''' <summary>
    ''' Holds only the most recent exchange; read the matching Get...Response before the next
    ''' request.
    ''' </summary>
    Private Class ANetState
        ''' <summary>
        ''' This holds the JSON text that PostTransaction built for the last request.
        ''' </summary>
        Friend LastRequest As String
        ''' <summary>
        ''' This holds the raw reply body. ReadStatus treats Nothing or "" as a failed exchange.
        ''' </summary>
        Friend LastResponse As String
        ''' <summary>
        ''' This stays 0 until a post fills it. A Get...Response called before any post therefore
        ''' reports "HTTP 0" with code 10500.
        ''' </summary>
        Friend LastHttpStatus As Integer
    End Class

    <CLSCompliant(False)>
    Public Sub New(Session As ISession, CCTestMode As Boolean)
        _Session = Session
        _CCTestMode = CCTestMode
        ' A fresh state has an empty response, so every Get...Response reports an error until a
        ' transaction has been posted.
        _State = New ANetState()
    End Sub

    ''' <summary>
    ''' The URL is read again on each post, so a change to the TestURL option applies to the next
    ''' request. Outside test mode the production endpoint is always used.
    ''' </summary>
    Private ReadOnly Property EndpointURL As String
        Get
            If _CCTestMode Then
                Dim TestURL As String = _Session.Company.GetOptionStr("AuthorizeDotNet", "TestURL")
                If Not String.IsNullOrWhiteSpace(TestURL) Then Return TestURL
                Return "https://apitest.authorize.net/xml/v1/request.api"
            End If
            Return "https://api.authorize.net/xml/v1/request.api"
        End Get
    End Property

    ''' <summary>
    ''' Authorize.Net signs requests with a login ID and transaction key, not OAuth.
    ''' </summary>
    Public ReadOnly Property OAuthClientID As String Implements IProcessCreditCard.OAuthClientID
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property OAuthClientSecret As String Implements IProcessCreditCard.OAuthClientSecret
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property OAuthDiscoveryURL As String Implements IProcessCreditCard.OAuthDiscoveryURL
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Processor As ENCCProcessor Implements IProcessCreditCard.Processor
        Get
            Return ENCCProcessor.ANet
        End Get
    End Property

    ''' <summary>
    ''' The value is opaque to the caller. It is only meant to be handed back through the setter of
    ''' this same class.
    ''' </summary>
    Public Property State() As Object Implements IProcessCreditCard.State
        Get
            Return _State
        End Get
        Set(value As Object)
            ' CType throws when the value is not an ANetState. Setting Nothing leaves no state,
            ' and the next post or response read then fails with a null reference.
            _State = CType(value, ANetState)
        End Set
    End Property

    Public Function NewCCInfo() As ICreditCard Implements IProcessCreditCard.NewCCInfo
        ' The caller fills this card object and passes it to Charge or Authorize.
        Return New ANetCreditCard()
    End Function

    ''' <summary>
    ''' GUIDInvoice must be a GUID string, because New Guid throws otherwise. The invoice's header
    ''' row supplies the order number and description, and authCaptureTransaction authorizes and
    ''' captures in one request.
    ''' </summary>
    Private Function IProcessCreditCard_Charge(CreditCard As ICreditCard, GUIDInvoice As String, TransactionReqID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal, <MarshalAs(UnmanagedType.Currency)> TaxAmount As Decimal) As Boolean Implements IProcessCreditCard.Charge
        Dim ds As DataSet = ProcessCreditCard.GetInvoiceDetailsForCC(_Session, New Guid(GUIDInvoice), 0)
        Return PostTransaction(CardTransaction("authCaptureTransaction", CreditCard, ds, Amount, TaxAmount), TransactionReqID)
    End Function

    ''' <summary>
    ''' authOnlyTransaction only reserves the amount. The transId that GetAuthorizeResponse returns
    ''' is what Capture later receives as CCTransID.
    ''' </summary>
    Private Function IProcessCreditCard_Authorize(CreditCard As ICreditCard, GUIDOrder As String, TransactionReqID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal, <MarshalAs(UnmanagedType.Currency)> TaxAmount As Decimal) As Boolean Implements IProcessCreditCard.Authorize
        Dim ds As DataSet = ProcessCreditCard.GetOrderDetailsForCC(_Session, New Guid(GUIDOrder), 0)
        Return PostTransaction(CardTransaction("authOnlyTransaction", CreditCard, ds, Amount, TaxAmount), TransactionReqID)
    End Function

    Public Function Capture(TransactionReqID As String, InvoiceNumber As String, CCTransID As String, <MarshalAs(UnmanagedType.Currency)> Amount As Decimal) As Boolean Implements IProcessCreditCard.Capture
        ' No card data is sent here; refTransId points the gateway at the earlier authorization.
        ' Left keeps at most 20 characters, so a 25-character invoice number is sent as its first
        ' 20.
        Dim Transaction As New Dictionary(Of String, Object) From {
            {"transactionType", "priorAuthCaptureTransaction"},
            {"amount", Amount},
            {"refTransId", CCTransID},
            {"order", New Dictionary(Of String, Object) From {{"invoiceNumber", Left(InvoiceNumber, 20)}}}
        }
        Return PostTransaction(Transaction, TransactionReqID)
    End Function

    Public Function Void(ChargeTransID As String, TransactionReqID As String) As Boolean Implements IProcessCreditCard.Void
        ' The void needs only the transId of the earlier transaction, such as the ChargeTransID
        ' from GetChargeResponse.
        Dim Transaction As New Dictionary(Of String, Object) From {
            {"transactionType", "voidTransaction"},
            {"refTransId", ChargeTransID}
        }
        Return PostTransaction(Transaction, TransactionReqID)
    End Function

    Public Function GetChargeResponse() As ICreditCardChargeResponse Implements IProcessCreditCard.GetChargeResponse
        Dim Resp As New ANetCreditCardChargeResponse()
        ' When ReadStatus returns Nothing (not HTTP 200 or an empty body), only the four status
        ' fields are set and the transaction fields keep their defaults.
        Dim Parser As JsonParser = ReadStatus(Resp.Success, Resp.StatusCode, Resp.StatusMessage, Resp.StatusSeverity)
        If Parser IsNot Nothing Then
            Resp.AuthCode = Parser.GetValue("/root/transactionResponse/authCode")
            Resp.ChargeTransID = Parser.GetValue("/root/transactionResponse/transId")
            ' One AVS code feeds both lookups. For example, "A" gives street Pass and zip Fail,
            ' while "Z" gives street Fail and zip Pass.
            Resp.AVSStreet = GetAVSStreet(Parser.GetValue("/root/transactionResponse/avsResultCode"))
            Resp.AVSZip = GetAVSZip(Parser.GetValue("/root/transactionResponse/avsResultCode"))
            Resp.CVVMatch = GetCVVMatch(Parser.GetValue("/root/transactionResponse/cvvResultCode"))
            ' refId echoes the TransactionReqID that PostTransaction sent, cut to 20 characters.
            Resp.ClientTransID = Parser.GetValue("/root/refId")
            ' The time comes from the local clock and is set only on approval.
            If Resp.Success Then Resp.TxnAuthTime = Date.Now
        End If
        Return Resp
    End Function

    Public Function GetAuthorizeResponse() As ICreditCardAuthorizeResponse Implements IProcessCreditCard.GetAuthorizeResponse
        Dim Resp As New ANetCreditCardAuthorizeResponse()
        ' Unlike the charge response, this one records no ClientTransID and no TxnAuthTime.
        Dim Parser As JsonParser = ReadStatus(Resp.Success, Resp.StatusCode, Resp.StatusMessage, Resp.StatusSeverity)
        If Parser IsNot Nothing Then
            Resp.AuthCode = Parser.GetValue("/root/transactionResponse/authCode")
            Resp.CCTransID = Parser.GetValue("/root/transactionResponse/transId")
            Resp.AVSStreet = GetAVSStreet(Parser.GetValue("/root/transactionResponse/avsResultCode"))
            Resp.AVSZip = GetAVSZip(Parser.GetValue("/root/transactionResponse/avsResultCode"))
            Resp.CVVMatch = GetCVVMatch(Parser.GetValue("/root/transactionResponse/cvvResultCode"))
        End If
        Return Resp
    End Function

    Public Function GetCaptureResponse() As ICreditCardCaptureResponse Implements IProcessCreditCard.GetCaptureResponse
        Dim Resp As New ANetCreditCardCaptureResponse()
        ' No AVS or CVV values are read here, because a prior-auth capture carries no card.
        Dim Parser As JsonParser = ReadStatus(Resp.Success, Resp.StatusCode, Resp.StatusMessage, Resp.StatusSeverity)
        If Parser IsNot Nothing Then
            Resp.AuthCode = Parser.GetValue("/root/transactionResponse/authCode")
            Resp.CCTransID = Parser.GetValue("/root/transactionResponse/transId")
            If Resp.Success Then Resp.TxnAuthTime = Date.Now
        End If
        Return Resp
    End Function

    Public Function GetVoidResponse() As ICreditCardVoidResponse Implements IProcessCreditCard.GetVoidResponse
        Dim Resp As New ANetCreditCardVoidResponse()
        Dim Parser As JsonParser = ReadStatus(Resp.Success, Resp.StatusCode, Resp.StatusMessage, Resp.StatusSeverity)
        ' The void's own transId becomes VoidTransID.
        If Parser IsNot Nothing Then Resp.VoidTransID = Parser.GetValue("/root/transactionResponse/transId")
        Return Resp
    End Function

    ''' <summary>
    ''' Authorize.Net needs no session ticket.
    ''' </summary>
    Public ReadOnly Property ManualTicketURL As String Implements IProcessCreditCard.ManualTicketURL
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' There is no ticket to store, so this does nothing.
    ''' </summary>
    Public Sub SetManualSessionTicket(ManualTicket As String) Implements IProcessCreditCard.SetManualSessionTicket
    End Sub

    Public Function GetSessionTicket() As Boolean Implements IProcessCreditCard.GetSessionTicket
        ' True lets callers go on, since no session ticket is needed.
        Return True
    End Function

    Private Function CardTransaction(TransactionType As String, CreditCard As ICreditCard, ds As DataSet, Amount As Decimal, TaxAmount As Decimal) As Dictionary(Of String, Object)
        ' The expiration date is sent as year-month; year 2027 and month 3 become "2027-03".
        Dim Transaction As New Dictionary(Of String, Object) From {
            {"transactionType", TransactionType},
            {"amount", Amount},
            {"payment", New Dictionary(Of String, Object) From {
                {"creditCard", New Dictionary(Of String, Object) From {
                    {"cardNumber", CreditCard.Number},
                    {"expirationDate", CreditCard.ExpirationYear.ToString("d4") & "-" & CreditCard.ExpirationMonth.ToString("d2")},
                    {"cardCode", CreditCard.CVV}}}}}
        }
        ' The DataSet must contain a "Header" table. The order block is added only when that table
        ' has a row, and it uses DocNumber (20 characters at most) and CustomerID (255 at most).
        If ds.Tables("Header").Rows.Count > 0 Then
            Dim drHeader As DataRow = ds.Tables("Header").Rows(0)
            Transaction.Add("order", New Dictionary(Of String, Object) From {
                {"invoiceNumber", Left(drHeader.Field(Of String)("DocNumber"), 20)},
                {"description", Left(drHeader.Field(Of String)("CustomerID"), 255)}})
        End If
        ' The tax block is always sent, even when TaxAmount is 0.
        Transaction.Add("tax", New Dictionary(Of String, Object) From {{"amount", TaxAmount}})
        ' Of the cardholder's details, only the name, street and postal code are sent; the whole
        ' NameOnCard goes in firstName.
        Transaction.Add("billTo", New Dictionary(Of String, Object) From {
            {"firstName", Left(CreditCard.NameOnCard, 50)},
            {"address", Left(CreditCard.Address, 60)},
            {"zip", Left(CreditCard.PostalCode, 20)}})
        Return Transaction
    End Function

    ''' <summary>
    ''' Always returns True; the outcome is read from the Get...Response methods.
    ''' </summary>
    Private Function PostTransaction(Transaction As Dictionary(Of String, Object), TransactionReqID As String) As Boolean
        ' The login ID and transaction key are decrypted from the company options on every post.
        ' The caller's transaction goes inside transactionRequest.
        Dim Request As New Dictionary(Of String, Object) From {
            {"createTransactionRequest", New Dictionary(Of String, Object) From {
                {"merchantAuthentication", New Dictionary(Of String, Object) From {
                    {"name", DecryptPassword(_Session.Company.GetOptionStr("AuthorizeDotNet", "LoginID"), "DISK_PASSPHRASE_PLACEHOLDER")},
                    {"transactionKey", DecryptPassword(_Session.Company.GetOptionStr("AuthorizeDotNet", "TransactionKey"), "DISK_PASSPHRASE_PLACEHOLDER")}}},
                {"refId", Left(TransactionReqID, 20)},
                {"transactionRequest", Transaction}}}
        }
        ' The request is stored before posting, so it is kept even when the post throws. Such an
        ' exception reaches the caller of Charge, Authorize, Capture or Void.
        _State.LastRequest = JsonParser.ToJson(Request)
        ' Each post overwrites the previous reply, so an earlier exchange's result must be read
        ' before the next call.
        _State.LastResponse = New XmlRpc().PostRequestReturnString(EndpointURL, _State.LastRequest, "", "", False, "application/json", New Dictionary(Of String, String), "", "", True, _State.LastHttpStatus)
        Return True
    End Function

    ''' <summary>
    ''' responseCode 1 is approved, 2 declined, 3 error and 4 held for review. The message is the
    ''' transaction's error text, else its message, else the request's message. Returns Nothing when
    ''' the reply was not HTTP 200.
    ''' </summary>
    Private Function ReadStatus(ByRef Success As Boolean, ByRef StatusCode As String, ByRef StatusMessage As String, ByRef StatusSeverity As String) As JsonParser
        ' This catches a reply that is not HTTP 200 or has no body. For example, a 503 reply gives
        ' Success False, code 10500 and the message "HTTP 503".
        If _State.LastHttpStatus <> 200 OrElse String.IsNullOrEmpty(_State.LastResponse) Then
            Success = False
            StatusCode = "10500"
            StatusSeverity = "Error"
            StatusMessage = "HTTP " & _State.LastHttpStatus
            Return Nothing
        End If
        ' A leading byte-order mark is stripped so that the body reaches the parser as plain JSON.
        Dim Parser As New JsonParser(_State.LastResponse.TrimStart(ChrW(&HFEFF)))
        Dim ResponseCode As String = Parser.GetValue("/root/transactionResponse/responseCode")
        ' Both checks must pass. A request-level "Ok" with responseCode 4 (held for review) still
        ' counts as a failure.
        Success = Parser.GetValue("/root/messages/resultCode") = "Ok" AndAlso ResponseCode = "1"
        StatusSeverity = If(Success, "Info", "Error")
        ' Approval gives "0" and a decline gives "10401". Any other outcome, such as responseCode
        ' 3, gives "10500".
        StatusCode = If(Success, "0", If(ResponseCode = "2", "10401", "10500"))
        StatusMessage = Parser.GetValue("/root/transactionResponse/errors/item/errorText")
        If String.IsNullOrEmpty(StatusMessage) Then StatusMessage = Parser.GetValue("/root/transactionResponse/messages/item/description")
        If String.IsNullOrEmpty(StatusMessage) Then StatusMessage = Parser.GetValue("/root/messages/message/item/text")
        ' Only declines get this prefix, placed ahead of whichever message was found.
        If ResponseCode = "2" Then StatusMessage = "The transaction was declined. " & StatusMessage
        Return Parser
    End Function

    ''' <summary>
    ''' Codes not listed, including an empty or missing code, give NotAvailable.
    ''' </summary>
    Private Function GetAVSStreet(Code As String) As ENVerificationMatch
        Select Case Code
            Case "A", "Y", "X" : Return ENVerificationMatch.Pass
            Case "N", "W", "Z" : Return ENVerificationMatch.Fail
            Case Else : Return ENVerificationMatch.NotAvailable
        End Select
    End Function

    Private Function GetAVSZip(Code As String) As ENVerificationMatch
        Select Case Code
            ' The zip lookup is the counterpart of the street lookup: "W" and "Z" pass here but
            ' fail for the street, and "A" does the reverse.
            Case "W", "X", "Y", "Z" : Return ENVerificationMatch.Pass
            Case "A", "N" : Return ENVerificationMatch.Fail
            Case Else : Return ENVerificationMatch.NotAvailable
        End Select
    End Function

    Private Function GetCVVMatch(Code As String) As ENVerificationMatch
        ' Only "M" and "N" give a definite result. Any other code, or none, gives NotAvailable.
        Select Case Code
            Case "M" : Return ENVerificationMatch.Pass
            Case "N" : Return ENVerificationMatch.Fail
            Case Else : Return ENVerificationMatch.NotAvailable
        End Select
    End Function
End Class
End Namespace
