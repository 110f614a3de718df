Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Charge result combining the authorize response's verification fields with the capture
	''' response's settlement fields; its transaction ID is named ChargeTransID, and ClientTransID
	''' appears only in this response type.
	''' </summary>
	Public Interface ICreditCardChargeResponse
		Property AuthCode As String
		Property AVSStreet As ENVerificationMatch
		Property AVSZip As ENVerificationMatch
		Property ChargeTransID As String
		Property CVVMatch As ENVerificationMatch
		Property MerchAcctNum As String
		Property PaymentGroupingCode As String
		Property ReconBatchID As String
		Property StatusCode As String
		Property StatusMessage As String
		Property StatusSeverity As String
		Property Success As Boolean
		Property TxnAuthStamp As Integer
		Property TxnAuthTime As DateTime
		Property ClientTransID As String
	End Interface
End Namespace
