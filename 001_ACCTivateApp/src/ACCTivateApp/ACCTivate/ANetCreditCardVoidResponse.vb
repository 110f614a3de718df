' Holds the result of voiding a transaction through ICreditCardVoidResponse: only the success
' flag, the three status strings and VoidTransID, with no auth code, verification or settlement
' fields.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    Public Class ANetCreditCardVoidResponse
        Implements ICreditCardVoidResponse

        Public Property Success As Boolean Implements ICreditCardVoidResponse.Success
        Public Property StatusCode As String Implements ICreditCardVoidResponse.StatusCode
        Public Property StatusMessage As String Implements ICreditCardVoidResponse.StatusMessage
        Public Property StatusSeverity As String Implements ICreditCardVoidResponse.StatusSeverity
        Public Property VoidTransID As String Implements ICreditCardVoidResponse.VoidTransID
    End Class
End Namespace
