' Defines plain data classes for credit card work: one card and one result class each for charge,
' authorization, capture and void, each behind its matching interface. Every member is an
' auto-implemented property with no validation, except ExpirationDate. That one builds a
' four-digit month-year string from two integer properties. Each response class pairs a Success
' flag with status code, message and severity strings, alongside its own transaction fields.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Public Class QBMSCreditCard
    Implements ICreditCard

    Public Property Address As String Implements ICreditCard.Address
    ''' <summary>
    ''' Kept as a string, so a value with leading zeros such as 012 is preserved, which an Integer
    ''' would drop.
    ''' </summary>
    Public Property CVV As String Implements ICreditCard.CVV
    Public Property ExpirationMonth As Integer Implements ICreditCard.ExpirationMonth
    Public Property ExpirationYear As Integer Implements ICreditCard.ExpirationYear
    Public ReadOnly Property ExpirationDate As String Implements ICreditCard.ExpirationDate
        Get
            ' Formats as MMYY with zero padding: month 3 and year 2027 give 2027 Mod 100 = 27 and
            ' the string 0327, and year 7 gives 0307. The d2 format sets a minimum width, not a
            ' maximum.
            Return String.Format("{0:d2}{1:d2}", ExpirationMonth, ExpirationYear Mod 100)
        End Get
    End Property
    Public Property NameOnCard As String Implements ICreditCard.NameOnCard
    Public Property Number As String Implements ICreditCard.Number
    Public Property PostalCode As String Implements ICreditCard.PostalCode
End Class

''' <summary>
''' Charge result; fields left unset keep their defaults: Nothing for strings, False for Success, 0
''' for TxnAuthStamp, and the zero value of ENVerificationMatch and Date.
''' </summary>
Public Class QBMSCreditCardChargeResponse
    Implements ICreditCardChargeResponse

    Public Property Success As Boolean Implements ICreditCardChargeResponse.Success
    Public Property AuthCode As String Implements ICreditCardChargeResponse.AuthCode
    Public Property AVSStreet As ENVerificationMatch Implements ICreditCardChargeResponse.AVSStreet
    Public Property AVSZip As ENVerificationMatch Implements ICreditCardChargeResponse.AVSZip
    Public Property ChargeTransID As String Implements ICreditCardChargeResponse.ChargeTransID
    Public Property ClientTransID As String Implements ICreditCardChargeResponse.ClientTransID
    Public Property CVVMatch As ENVerificationMatch Implements ICreditCardChargeResponse.CVVMatch
    Public Property MerchAcctNum As String Implements ICreditCardChargeResponse.MerchAcctNum
    Public Property PaymentGroupingCode As String Implements ICreditCardChargeResponse.PaymentGroupingCode
    Public Property ReconBatchID As String Implements ICreditCardChargeResponse.ReconBatchID
    Public Property StatusCode As String Implements ICreditCardChargeResponse.StatusCode
    Public Property StatusMessage As String Implements ICreditCardChargeResponse.StatusMessage
    Public Property StatusSeverity As String Implements ICreditCardChargeResponse.StatusSeverity
    Public Property TxnAuthStamp As Integer Implements ICreditCardChargeResponse.TxnAuthStamp
    Public Property TxnAuthTime As Date Implements ICreditCardChargeResponse.TxnAuthTime
End Class

''' <summary>
''' Authorization result; unlike the charge result it has no merchant account, grouping code, batch
''' or auth-stamp fields, and its transaction id is named CCTransID.
''' </summary>
Public Class QBMSCreditCardAuthorizeResponse
    Implements ICreditCardAuthorizeResponse

    Public Property AuthCode As String Implements ICreditCardAuthorizeResponse.AuthCode
    Public Property AVSStreet As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSStreet
    Public Property AVSZip As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSZip
    Public Property CCTransID As String Implements ICreditCardAuthorizeResponse.CCTransID
    Public Property CVVMatch As ENVerificationMatch Implements ICreditCardAuthorizeResponse.CVVMatch
    Public Property StatusCode As String Implements ICreditCardAuthorizeResponse.StatusCode
    Public Property StatusMessage As String Implements ICreditCardAuthorizeResponse.StatusMessage
    Public Property StatusSeverity As String Implements ICreditCardAuthorizeResponse.StatusSeverity
    Public Property Success As Boolean Implements ICreditCardAuthorizeResponse.Success
End Class

''' <summary>
''' Capture result; it shares merchant account, grouping code, batch id, auth stamp and auth time
''' with the charge result, but has no AVS or CVV match fields.
''' </summary>
Public Class QBMSCreditCardCaptureResponse
    Implements ICreditCardCaptureResponse

    Public Property AuthCode As String Implements ICreditCardCaptureResponse.AuthCode
    Public Property CCTransID As String Implements ICreditCardCaptureResponse.CCTransID
    Public Property MerchAcctNum As String Implements ICreditCardCaptureResponse.MerchAcctNum
    Public Property PaymentGroupingCode As String Implements ICreditCardCaptureResponse.PaymentGroupingCode
    Public Property ReconBatchID As String Implements ICreditCardCaptureResponse.ReconBatchID
    Public Property StatusCode As String Implements ICreditCardCaptureResponse.StatusCode
    Public Property StatusMessage As String Implements ICreditCardCaptureResponse.StatusMessage
    Public Property StatusSeverity As String Implements ICreditCardCaptureResponse.StatusSeverity
    Public Property Success As Boolean Implements ICreditCardCaptureResponse.Success
    Public Property TxnAuthStamp As Integer Implements ICreditCardCaptureResponse.TxnAuthStamp
    Public Property TxnAuthTime As Date Implements ICreditCardCaptureResponse.TxnAuthTime
End Class

''' <summary>
''' Void result, the smallest of the four: only the success flag, the status strings and
''' VoidTransID, with no auth code or verification fields.
''' </summary>
Public Class QBMSCreditCardVoidResponse
    Implements ICreditCardVoidResponse

    Public Property Success As Boolean Implements ICreditCardVoidResponse.Success
    Public Property StatusCode As String Implements ICreditCardVoidResponse.StatusCode
    Public Property StatusMessage As String Implements ICreditCardVoidResponse.StatusMessage
    Public Property StatusSeverity As String Implements ICreditCardVoidResponse.StatusSeverity
    Public Property VoidTransID As String Implements ICreditCardVoidResponse.VoidTransID
End Class
End Namespace
