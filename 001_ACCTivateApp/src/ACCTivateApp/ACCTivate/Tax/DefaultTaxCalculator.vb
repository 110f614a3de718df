Namespace ACCTivateApp.ACCTivate.Tax

''' <summary>
''' Computes tax locally from the rates of each line's tax category (see CategoryData). Lines that
''' are not taxable get no tax. Makes no web-service calls.
''' </summary>
Public Class DefaultTaxCalculator
    Implements ITaxCalculator

    Public Sub CalculateTax(ByVal Session As Session, ByVal Doc As ITaxableDocument) Implements ITaxCalculator.CalculateTax
        Dim Categories As New Dictionary(Of String, CategoryData)
        For Each Detail As ITaxableDetail In Doc.GetDetails
            If Detail.Taxable Then
                If Not Categories.ContainsKey(Detail.TaxCategoryPK) Then Categories.Add(Detail.TaxCategoryPK, New CategoryData(Session, Detail.TaxCategoryPK))
                Detail.TaxAmount = Categories(Detail.TaxCategoryPK).CalculateTax(Detail.Freight, Detail.TaxBasis, Doc.AmountType, Doc.TaxIncluded)
            Else
                Detail.TaxAmount = 0D
            End If
        Next
    End Sub
End Class

End Namespace
