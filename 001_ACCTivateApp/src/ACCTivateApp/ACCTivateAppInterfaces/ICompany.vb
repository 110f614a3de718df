Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface ICompany
		''' <summary>
		''' Read-write access-token string for a payments service; it is a credential.
		''' </summary>
		Property IntuitPaymentsAccessToken As String
	End Interface
End Namespace
