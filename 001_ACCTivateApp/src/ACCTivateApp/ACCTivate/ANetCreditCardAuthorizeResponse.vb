' Holds the outcome of a card authorization as read-write auto-properties exposed through
' ICreditCardAuthorizeResponse, so callers can depend on the interface alone. No logic runs here,
' and each value stays at its type's default until something assigns it.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class ANetCreditCardAuthorizeResponse
        Implements ICreditCardAuthorizeResponse


        Public Property AuthCode As String Implements ICreditCardAuthorizeResponse.AuthCode
        Public Property AVSStreet As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSStreet
        Public Property AVSZip As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSZip
        Public Property CCTransID As String Implements ICreditCardAuthorizeResponse.CCTransID
        Public Property CVVMatch As ENVerificationMatch Implements ICreditCardAuthorizeResponse.CVVMatch
        Public Property StatusCode As String Implements ICreditCardAuthorizeResponse.StatusCode
        Public Property StatusMessage As String Implements ICreditCardAuthorizeResponse.StatusMessage
        Public Property StatusSeverity As String Implements ICreditCardAuthorizeResponse.StatusSeverity
        ''' <summary>
        ''' Defaults to False, so an instance that nobody fills in reads as a failed authorization.
        ''' </summary>
        Public Property Success As Boolean Implements ICreditCardAuthorizeResponse.Success
    End Class
End Namespace
