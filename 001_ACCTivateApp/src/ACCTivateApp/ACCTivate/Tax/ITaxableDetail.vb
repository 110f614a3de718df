Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' DefaultTaxCalculator reads only Taxable, TaxCategoryPK, Freight and TaxBasis, and writes
	''' TaxAmount.
	''' </summary>
	Public Interface ITaxableDetail
		ReadOnly Property Freight As Boolean
		ReadOnly Property LineNumber As Integer
		Property TaxAmount As CategoryAmount
		ReadOnly Property Quantity As Decimal
		ReadOnly Property ProductID As String
		ReadOnly Property Description As String
		ReadOnly Property TaxBasis As Decimal
		ReadOnly Property GUIDProductClass As String
		ReadOnly Property ProductClassID As String
		''' <summary>
		''' Keys a per-call cache, so lines sharing a category load CategoryData once.
		''' </summary>
		ReadOnly Property TaxCategoryPK As String
		''' <summary>
		''' When False, TaxAmount is set to zero without reading the category.
		''' </summary>
		ReadOnly Property Taxable As Boolean
		ReadOnly Property WarehouseID As String
		ReadOnly Property WarehouseAddress As IReadonlyAddress
	End Interface
End Namespace
