' Reports whether a void succeeded, with a status code, message and severity and the id of the
' void transaction, behind ICreditCardVoidResponse.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class IntuitCreditCardVoidResponse
        Implements ICreditCardVoidResponse

        Public Property Success As Boolean Implements ICreditCardVoidResponse.Success
        ''' <summary>
        ''' Members without an access modifier are Public by default.
        ''' </summary>
        Property StatusCode As String Implements ICreditCardVoidResponse.StatusCode
        Property StatusMessage As String Implements ICreditCardVoidResponse.StatusMessage
        Property StatusSeverity As String Implements ICreditCardVoidResponse.StatusSeverity
        Property VoidTransID As String Implements ICreditCardVoidResponse.VoidTransID
    End Class
End Namespace
