Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' DefaultTaxCalculator implements this by writing each detail's TaxAmount in place.
	''' </summary>
	Public Interface ITaxCalculator
		Sub CalculateTax(ByVal Session As Session, ByVal Doc As ITaxableDocument)
	End Interface
End Namespace
