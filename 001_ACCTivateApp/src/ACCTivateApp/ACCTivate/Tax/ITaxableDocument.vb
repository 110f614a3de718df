Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' DefaultTaxCalculator uses only GetDetails, AmountType and TaxIncluded from this document.
	''' </summary>
	Public Interface ITaxableDocument
		ReadOnly Property BranchID As String
		ReadOnly Property BranchAddress As IReadonlyAddress
		ReadOnly Property CustomerID As String
		ReadOnly Property CurrencyCode As String
		ReadOnly Property ExchangeRate As Decimal
		ReadOnly Property DocDate As Date
		ReadOnly Property TaxDate As Date
		ReadOnly Property PONumber As String
		ReadOnly Property DocNumber As String
		ReadOnly Property DocType As DocType
		''' <summary>
		''' Enumerated once per calculation, and each returned detail receives its TaxAmount in
		''' place.
		''' </summary>
		ReadOnly Property GetDetails As List(Of ITaxableDetail)
		ReadOnly Property ShipTo As IReadonlyAddress
		ReadOnly Property AmountType As AmountTypeEnum
		ReadOnly Property TaxExemptionNumber As String
		ReadOnly Property TaxExemptEntityUseCode As String
		''' <summary>
		''' True means amounts already include tax, so CategoryData backs the tax out rather than
		''' adding it.
		''' </summary>
		ReadOnly Property TaxIncluded As Boolean
		ReadOnly Property SoldTo As IReadonlyAddress
	End Interface
End Namespace
