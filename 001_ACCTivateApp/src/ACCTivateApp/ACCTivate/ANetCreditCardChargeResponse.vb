' Holds the outcome of a single charge, exposed through ICreditCardChargeResponse. It carries
' every field of the authorize result (auth code, AVS street and zip, CVV) plus every settlement
' field of the capture result, so one object describes an authorize and capture done in one step.
' Its transaction ID is named ChargeTransID rather than CCTransID, and of these response classes
' it alone adds ClientTransID.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class ANetCreditCardChargeResponse
        Implements ICreditCardChargeResponse

        Public Property AuthCode As String Implements ICreditCardChargeResponse.AuthCode
        Public Property AVSStreet As ENVerificationMatch Implements ICreditCardChargeResponse.AVSStreet
        Public Property AVSZip As ENVerificationMatch Implements ICreditCardChargeResponse.AVSZip
        Public Property ChargeTransID As String Implements ICreditCardChargeResponse.ChargeTransID
        Public Property CVVMatch As ENVerificationMatch Implements ICreditCardChargeResponse.CVVMatch
        Public Property MerchAcctNum As String Implements ICreditCardChargeResponse.MerchAcctNum
        Public Property PaymentGroupingCode As String Implements ICreditCardChargeResponse.PaymentGroupingCode
        Public Property ReconBatchID As String Implements ICreditCardChargeResponse.ReconBatchID
        Public Property StatusCode As String Implements ICreditCardChargeResponse.StatusCode
        Public Property StatusMessage As String Implements ICreditCardChargeResponse.StatusMessage
        Public Property StatusSeverity As String Implements ICreditCardChargeResponse.StatusSeverity
        ''' <summary>
        ''' False by default, so a charge whose result was never recorded reads as a failure.
        ''' </summary>
        Public Property Success As Boolean Implements ICreditCardChargeResponse.Success
        Public Property TxnAuthStamp As Integer Implements ICreditCardChargeResponse.TxnAuthStamp
        Public Property TxnAuthTime As DateTime Implements ICreditCardChargeResponse.TxnAuthTime
        Public Property ClientTransID As String Implements ICreditCardChargeResponse.ClientTransID
    End Class
End Namespace
