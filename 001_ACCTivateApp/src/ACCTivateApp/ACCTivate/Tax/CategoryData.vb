' Holds one tax category's row and rate rows, and computes tax from them. The constructor loads
' both, from the caller's arguments or from the database. It then precomputes the tax on an amount
' of 1, with and without freight, which the two read-only properties return. CalculateTax walks
' the rate rows in order, so tax-on-tax rates compound on the tax found by earlier rows.
Namespace ACCTivateApp.ACCTivate.Tax

Public Class CategoryData
	Private Company As Company
	Private Connections As Connections

	Private TaxCategoryRow As DataRow
	Private TaxIDs As DataTable
	Private mTaxCategoryPK As String
	Private mSalesTaxPercent As Decimal
	Private mFrtSalesTaxPercent As Decimal

	Public Sub New(Company As Company, Connections As Connections, TaxCategoryPK As String, Optional TaxCategoryRow As DataRow = Nothing, Optional TaxIDs As DataTable = Nothing)
		Me.Company = Company
		Me.Connections = Connections
		LookupTaxPercent(TaxCategoryPK, TaxCategoryRow, TaxIDs)
	End Sub

	Public Sub New(Session As Session, TaxCategoryPK As String, Optional TaxCategoryRow As DataRow = Nothing, Optional TaxIDs As DataTable = Nothing)
		Me.New(Session.Company, Session.Connections, TaxCategoryPK, TaxCategoryRow, TaxIDs)
	End Sub

	Private Sub LookupTaxPercent(TaxCategoryPK As String, TaxCategoryRow As DataRow, TaxIDs As DataTable)

		If TaxCategoryPK = "" Then
			' An empty key is replaced by a fixed GUID, and that GUID is used both for the lookup
			' and as the cached key.
			TaxCategoryPK = "{00000000-0000-0000-0000-000000000000}"
		End If

		' Skips reloading when the same key is already loaded along with a category row.
		If TaxCategoryPK = mTaxCategoryPK And Me.TaxCategoryRow IsNot Nothing Then Return

		If TaxCategoryRow Is Nothing Then
			Me.TaxCategoryRow = Company.GetTaxCategoryFromTaxCategoryPK(TaxCategoryPK)
		Else
			Me.TaxCategoryRow = TaxCategoryRow
		End If

		If TaxIDs Is Nothing Then
			Me.TaxIDs = GetTaxIDsByCategory(Connections, TaxCategoryPK)
		Else
			Me.TaxIDs = TaxIDs
		End If

		mTaxCategoryPK = TaxCategoryPK
		' With Amount 1 and no rounding the result is the combined rate as a fraction: a single 8
		' percent rate gives 0.08.
		mSalesTaxPercent = CalculateTax(False, 1, AmountTypeEnum.Other)
		mFrtSalesTaxPercent = CalculateTax(True, 1, AmountTypeEnum.Other)
	End Sub

	Public Function CalculateTax(ByVal Freight As Boolean, ByVal Amount As Decimal, ByVal RoundingOption As AmountTypeEnum, Optional AmountIncludesTax As Boolean = False) As Decimal
		Dim DecimalsForTax As Integer = If(Company.IsVAT, 3, 2)
		Dim row As DataRow
		Dim FoundTax As Decimal
		Dim CalcTax As Decimal
		Dim TaxableRate As Boolean

		Dim ttoday As Date = Date.Today

		If Me.TaxCategoryRow IsNot Nothing Then
			' Freight is taxed unless the category row sets ExemptForFreight; with no category
			' row, freight is taxed.
			TaxableRate = Not Me.TaxCategoryRow.Field(Of Boolean)("ExemptForFreight")
		Else
			TaxableRate = True
		End If

		For Each row In Me.TaxIDs.Rows
			' A null EffectiveDate counts as today, so the rate applies; rows dated after today
			' are skipped.
			If Common.DefaultIfNull(row("EffectiveDate"), ttoday) <= ttoday Then
				If Not Freight OrElse TaxableRate Then
					If Not AmountIncludesTax Then
						' Rates 5 then 2 (tax-on-tax) on 100 give 5, then (100 + 5) * 2 / 100 =
						' 2.1, for a total of 7.1.
						CalcTax = If(FalseIfNull(row("IsTaxOnTax")), Amount + FoundTax, Amount) * Common.ZeroIfNull(row("TaxRate")) / 100
						If RoundingOption = AmountTypeEnum.Subtotal Then CalcTax = Common.SymArithRound(CalcTax, DecimalsForTax)
					Else
						' Here each row adds to an effective percent on a base of 100; the same
						' two rates give 5 + 2.1 = 7.1 percent.
						CalcTax = If(FalseIfNull(row("IsTaxOnTax")), 100 + FoundTax, 100) * Common.ZeroIfNull(row("TaxRate")) / 100
					End If
					FoundTax += CalcTax
				End If
			End If
		Next

		If AmountIncludesTax Then
			' Backs the tax out of a gross amount: 107.1 - 107.1 / 1.071 = 7.1.
			FoundTax = Amount - (Amount / (1 + (FoundTax / 100)))
			If RoundingOption = AmountTypeEnum.Subtotal Then FoundTax = Common.SymArithRound(FoundTax, DecimalsForTax)
		End If

		' Price rounds the total to the company's cost decimals; Subtotal instead rounds each row
		' to 2 decimals, or 3 for VAT; Other never rounds.
		If RoundingOption = AmountTypeEnum.Price Then
			FoundTax = Common.SymArithRound(FoundTax, Company.GetMaxDecimalsForCosts())
		End If
		Return FoundTax
	End Function


	Public ReadOnly Property SalesTaxPercent As Decimal
		Get
			Return mSalesTaxPercent
		End Get
	End Property

	Public ReadOnly Property FrtSalesTaxPercent As Decimal
		Get
			Return mFrtSalesTaxPercent
		End Get
	End Property
End Class

End Namespace
