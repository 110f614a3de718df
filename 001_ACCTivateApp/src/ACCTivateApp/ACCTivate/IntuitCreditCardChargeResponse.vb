' Carries the result of a single charge request behind ICreditCardChargeResponse. It combines what
' the authorize and capture responses hold separately: verification results, settlement
' identifiers, timing and a client-side transaction id. All members are auto-implemented
' properties, so the object records only what its creator assigns.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class IntuitCreditCardChargeResponse
        Implements ICreditCardChargeResponse


        ''' <summary>
        ''' Success defaults to False, so a response that is never filled in reads as failed.
        ''' </summary>
        Public Property Success As Boolean Implements ICreditCardChargeResponse.Success
        Public Property AuthCode As String Implements ICreditCardChargeResponse.AuthCode
        ''' <summary>
        ''' The AVS and CVV results read as the zero value of ENVerificationMatch until they are
        ''' assigned.
        ''' </summary>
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
        Public Property TxnAuthStamp As Integer Implements ICreditCardChargeResponse.TxnAuthStamp
        Public Property TxnAuthTime As Date Implements ICreditCardChargeResponse.TxnAuthTime
        ''' <summary>
        ''' Together with ChargeTransID, this is the only member not found on the authorize or
        ''' capture response.
        ''' </summary>
        Public Property ClientTransID As String Implements ICreditCardChargeResponse.ClientTransID
    End Class
End Namespace
