Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Several names share each value: None and CCPNone are 0, ANet is 1, and three names share 2.
	''' </summary>
	Public Enum ENCCProcessor
		CCPNone = 0
		None = CCPNone
		CCPAuthorizeDotNet = 1
		ANet = CCPAuthorizeDotNet
		CCPIntuit = 2
		Intuit = CCPIntuit
		Intuit_OnlinePayments = CCPIntuit
	End Enum
End Namespace
