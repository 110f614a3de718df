Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The hold status that dbo.fnCustomerHoldStatus returns; -1 when the customer is not found.
	''' </summary>
	Public Enum CreditStatus
		UnknownCustomer = -1
	End Enum
End Namespace
