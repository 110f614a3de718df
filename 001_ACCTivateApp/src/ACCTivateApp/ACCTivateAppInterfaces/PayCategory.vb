Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Unknown equals None, which is 0, and tbiCreditCard equals CreditCard, which is 3.
	''' </summary>
	Public Enum PayCategory
		None = 0
		Unknown = None
		Cash = 1
		Check = 2
		CreditCard = 3
		tbiCreditCard = CreditCard
	End Enum
End Namespace
