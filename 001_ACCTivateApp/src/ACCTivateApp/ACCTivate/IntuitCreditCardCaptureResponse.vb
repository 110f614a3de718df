' Carries the result of a capture request behind ICreditCardCaptureResponse. It holds the
' transaction and settlement identifiers, status fields and the authorization stamp and time. It
' has no logic, so the code that fills it decides which fields are set.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Public Class IntuitCreditCardCaptureResponse
    Implements ICreditCardCaptureResponse


    Public Property AuthCode As String Implements ICreditCardCaptureResponse.AuthCode
    Public Property CCTransID As String Implements ICreditCardCaptureResponse.CCTransID
    Public Property MerchAcctNum As String Implements ICreditCardCaptureResponse.MerchAcctNum
    Public Property PaymentGroupingCode As String Implements ICreditCardCaptureResponse.PaymentGroupingCode
    Public Property ReconBatchID As String Implements ICreditCardCaptureResponse.ReconBatchID
    ''' <summary>
    ''' The status code, message and severity are free-form strings, and Success is a separate
    ''' Boolean that is not derived from them here.
    ''' </summary>
    Public Property StatusCode As String Implements ICreditCardCaptureResponse.StatusCode
    Public Property StatusMessage As String Implements ICreditCardCaptureResponse.StatusMessage
    Public Property StatusSeverity As String Implements ICreditCardCaptureResponse.StatusSeverity
    Public Property Success As Boolean Implements ICreditCardCaptureResponse.Success
    ''' <summary>
    ''' Integer and Date are value types, so an unset TxnAuthStamp reads as 0 and an unset
    ''' TxnAuthTime reads as Date's default rather than Nothing.
    ''' </summary>
    Public Property TxnAuthStamp As Integer Implements ICreditCardCaptureResponse.TxnAuthStamp
    Public Property TxnAuthTime As Date Implements ICreditCardCaptureResponse.TxnAuthTime
End Class
End Namespace
