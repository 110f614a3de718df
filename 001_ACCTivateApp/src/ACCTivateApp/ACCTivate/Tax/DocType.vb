Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' Paired with DocNumber to identify a document, as VoidDocument takes both.
	''' </summary>
	Public Enum DocType
		Order
		Invoice
		CreditMemo
		CreditInvoice
	End Enum
End Namespace
