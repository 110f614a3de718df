Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Capture result; unlike the authorize response it has no address or CVV match fields, and it
	''' adds merchant account, grouping and reconciliation batch identifiers.
	''' </summary>
	Public Interface ICreditCardCaptureResponse
		Property AuthCode As String
		Property CCTransID As String
		Property MerchAcctNum As String
		Property PaymentGroupingCode As String
		Property ReconBatchID As String
		Property StatusCode As String
		Property StatusMessage As String
		Property StatusSeverity As String
		Property Success As Boolean
		Property TxnAuthStamp As Integer
		Property TxnAuthTime As DateTime
	End Interface
End Namespace
