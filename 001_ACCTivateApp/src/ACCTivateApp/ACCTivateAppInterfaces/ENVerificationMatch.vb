Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Implicit numbering makes NotAvailable 0, which is the value of an unset field.
	''' </summary>
	Public Enum ENVerificationMatch
		NotAvailable
		Pass
		Fail
	End Enum
End Namespace
