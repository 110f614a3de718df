' Carries the outcome of a card authorization behind ICreditCardAuthorizeResponse. It holds the
' approval code, the transaction id, the address and CVV check results, and status fields, all as
' settable properties with no logic of their own.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class IntuitCreditCardAuthorizeResponse
        Implements ICreditCardAuthorizeResponse

        Public Property AuthCode As String Implements ICreditCardAuthorizeResponse.AuthCode
        Public Property AVSStreet As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSStreet
        Public Property AVSZip As ENVerificationMatch Implements ICreditCardAuthorizeResponse.AVSZip
        Public Property CCTransID As String Implements ICreditCardAuthorizeResponse.CCTransID
        Public Property CVVMatch As ENVerificationMatch Implements ICreditCardAuthorizeResponse.CVVMatch
        ''' <summary>
        ''' These members have no access modifier, which in a class makes them Public, so they are
        ''' as visible as the ones above.
        ''' </summary>
        Property StatusCode As String Implements ICreditCardAuthorizeResponse.StatusCode
        Property StatusMessage As String Implements ICreditCardAuthorizeResponse.StatusMessage
        Property StatusSeverity As String Implements ICreditCardAuthorizeResponse.StatusSeverity
        Property Success As Boolean Implements ICreditCardAuthorizeResponse.Success
    End Class
End Namespace
