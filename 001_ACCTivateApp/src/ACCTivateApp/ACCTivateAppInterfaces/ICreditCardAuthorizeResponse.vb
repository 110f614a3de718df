Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Authorization result: a Success flag, status code, message and severity as strings, and
	''' ENVerificationMatch results for the street, zip and CVV checks.
	''' </summary>
	Public Interface ICreditCardAuthorizeResponse
		Property AuthCode As String
		Property AVSStreet As ENVerificationMatch
		Property AVSZip As ENVerificationMatch
		Property CCTransID As String
		Property CVVMatch As ENVerificationMatch
		Property StatusCode As String
		Property StatusMessage As String
		Property StatusSeverity As String
		Property Success As Boolean
	End Interface
End Namespace
