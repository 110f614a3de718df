Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' DefaultTaxCalculator passes the document's value on, while VATRates always passes Price.
	''' </summary>
	Public Enum AmountTypeEnum
		Other
		Subtotal
		Price
	End Enum
End Namespace
