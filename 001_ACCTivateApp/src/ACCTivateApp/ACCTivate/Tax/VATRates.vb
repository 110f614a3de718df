Imports ADODB

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' VAT of an amount from its tax code's rates. A tax code's rate is the sum of the rates of its
''' sales or purchase tax category.
''' </summary>
Public Module VATRates

    ''' <summary>
    ''' One row per tax code: GUIDTaxCode, SalesRate, PurchaseRate and whether each category is
    ''' exempt for freight. Read once and passed to RoundedVATUsingTaxRateRS for each line.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function GetVATCodeRates(ByVal Session As Session) As Recordset
        Return Session.Connections.ReturnDisconnectedReadonlyRS(
            "SELECT c.GUIDTaxCode," &
            " (SELECT COALESCE(SUM(t.TaxRate), 0) FROM tbTaxCatDefinition AS d INNER JOIN tbTaxID AS t ON t.GUIDTaxID = d.GUIDTaxID WHERE d.GUIDTaxCategory = c.SalesGUIDTaxCategory) AS SalesRate," &
            " (SELECT COALESCE(SUM(t.TaxRate), 0) FROM tbTaxCatDefinition AS d INNER JOIN tbTaxID AS t ON t.GUIDTaxID = d.GUIDTaxID WHERE d.GUIDTaxCategory = c.PurchaseGUIDTaxCategory) AS PurchaseRate," &
            " COALESCE(sc.ExemptForFreight, 0) AS SalesExemptForFreight, COALESCE(pc.ExemptForFreight, 0) AS PurchaseExemptForFreight" &
            " FROM tbTaxCode AS c LEFT JOIN tbTaxCategory AS sc ON sc.GUIDTaxCategory = c.SalesGUIDTaxCategory LEFT JOIN tbTaxCategory AS pc ON pc.GUIDTaxCategory = c.PurchaseGUIDTaxCategory")
    End Function

    ''' <summary>
    ''' The VAT on Amount at the tax code's sales or purchase rate, rounded to Rounding decimals.
    ''' With AmountIncludesTax the VAT is backed out of the amount: 120 at 20% gives 20. No VAT
    ''' outside VAT companies, for an unknown code, or on freight where the category is exempt.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function RoundedVATUsingTaxRateRS(ByVal IsVAT As Boolean, ByVal rsCodeRates As Recordset, ByVal Amount As Decimal, ByVal GUIDTaxCode As String,
                                             ByVal AmountIncludesTax As Boolean, ByVal Freight As Boolean, ByVal Purchase As Boolean, ByVal Rounding As Integer) As Decimal
        If Not IsVAT OrElse GUIDTaxCode = "" OrElse Not rsCodeRates.HasRecords(True, False) Then Return 0D
        Dim Rate As Decimal = 0D
        rsCodeRates.MoveFirst()
        Do Until rsCodeRates.EOF
            If Common.ToGuid(rsCodeRates.Fields("GUIDTaxCode").Value).Equals(Common.ToGuid(GUIDTaxCode)) Then
                If Not (Freight AndAlso CBool(rsCodeRates.Fields(If(Purchase, "PurchaseExemptForFreight", "SalesExemptForFreight")).Value)) Then
                    Rate = CDec(rsCodeRates.Fields(If(Purchase, "PurchaseRate", "SalesRate")).Value)
                End If
                Exit Do
            End If
            rsCodeRates.MoveNext()
        Loop
        Dim VAT As Decimal = If(AmountIncludesTax, Amount - Amount / (1 + Rate / 100), Amount * Rate / 100)
        Return Common.SymArithRound(VAT, Rounding)
    End Function

    ''' <summary>
    ''' The amount with the tax of the code's sales (Sales True) or purchase category added,
    ''' rounded as a price. A code without a category adds nothing.
    ''' </summary>
    Public Function AddTaxToAmount(ByVal Session As Session, ByVal Amount As Decimal, ByVal GUIDTaxCode As String, ByVal Sales As Boolean) As Decimal
        Return Amount + TaxOfAmount(Session, Amount, GUIDTaxCode, Sales, False)
    End Function

    ''' <summary>
    ''' The amount with that tax backed out: 108 at 8% gives 100.
    ''' </summary>
    Public Function RemoveTaxFromAmount(ByVal Session As Session, ByVal Amount As Decimal, ByVal GUIDTaxCode As String, ByVal Sales As Boolean) As Decimal
        Return Amount - TaxOfAmount(Session, Amount, GUIDTaxCode, Sales, True)
    End Function

    Private Function TaxOfAmount(ByVal Session As Session, ByVal Amount As Decimal, ByVal GUIDTaxCode As String, ByVal Sales As Boolean, ByVal AmountIncludesTax As Boolean) As Decimal
        If GUIDTaxCode = "" Then Return 0D
        Dim TaxCode As DataRow = Session.Company.GetTaxCodeFromGUIDTaxCode(GUIDTaxCode)
        If TaxCode Is Nothing OrElse IsDBNull(TaxCode(If(Sales, "SalesGUIDTaxCategory", "PurchaseGUIDTaxCategory"))) Then Return 0D
        Dim Category As String = Common.ToStringGuid(TaxCode(If(Sales, "SalesGUIDTaxCategory", "PurchaseGUIDTaxCategory")))
        Return New Tax.CategoryData(Session, Category).CalculateTax(False, Amount, Tax.AmountTypeEnum.Price, AmountIncludesTax)
    End Function

End Module

End Namespace
