Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Void result holding only status fields and VoidTransID, with no authorization or
	''' verification data.
	''' </summary>
	Public Interface ICreditCardVoidResponse
		Property Success As Boolean
		Property StatusCode As String
		Property StatusMessage As String
		Property StatusSeverity As String
		Property VoidTransID As String
	End Interface
End Namespace
