' Holds the outcome of capturing a card payment, exposed through ICreditCardCaptureResponse.
' Unlike the authorize result, it has no AVS or CVV checks. Instead it adds settlement details:
' merchant account, grouping code, reconciliation batch, and the auth stamp and time. Every member
' is a plain auto-property with no validation.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class ANetCreditCardCaptureResponse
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
        ''' <summary>
        ''' Integer and DateTime are value types, so an unassigned stamp reads 0 and an unassigned
        ''' time reads DateTime.MinValue rather than Nothing.
        ''' </summary>
        Public Property TxnAuthStamp As Integer Implements ICreditCardCaptureResponse.TxnAuthStamp
        Public Property TxnAuthTime As DateTime Implements ICreditCardCaptureResponse.TxnAuthTime
    End Class
End Namespace
