Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface ICustomer
		Property CustListID As String
		Property BillingRate As String
		ReadOnly Property ExtraFieldsArray As Object
		Sub SetExtraFieldsArray(ByVal value As Object)
		Property DunningSet As Integer
		Property UnimplementedStringProp As String
		ReadOnly Property UnimplementedObjectProp As Object
		Property UnimplementedIntegerProp As Integer
		ReadOnly Property SoldToAddress As ACCTivate.Documents.CustomerSoldToAddress
		Sub Delete()
		ReadOnly Property MarkedAsDeleted As Boolean
		ReadOnly Property InDatabase As Boolean
		Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
		Sub Update()
		Sub Update(ByVal DisableJITSync As Boolean)
		ReadOnly Property GUIDCustomer As String
		Property CustId As String
		Property Name As String
		Property Address As String
		Property Address2 As String
		Property City As String
		Property State As String
		Property Zip As String
		Property Country As String
		Property EMailAddress As String
		Property CntySalesTaxId As String
		Property CustPriceCatId As String
		Property FedExciseId As String
		Property FEIN As String
		ReadOnly Property FinanceChg As Object
		Sub SetFinanceChg(ByVal Value As Object)
		ReadOnly Property HighBalance As Object
		Sub SetHighBalance(ByVal Value As Object)
		ReadOnly Property HighBalanceDate As Object
		Sub SetHighBalanceDate(ByVal Value As Object)
		ReadOnly Property MiscFedTaxId As Object
		Sub SetMiscFedTaxId(ByVal Value As Object)
		ReadOnly Property MiscMunTaxId As Object
		Sub SetMiscMunTaxId(ByVal Value As Object)
		ReadOnly Property MiscStateTaxId As Object
		Sub SetMiscStateTaxId(ByVal Value As Object)
		ReadOnly Property MunSalesTaxId As Object
		Sub SetMunSalesTaxId(ByVal Value As Object)
		ReadOnly Property OverdueInvoices As Object
		Sub SetOverdueInvoices(ByVal Value As Object)
		ReadOnly Property PartialShip As Object
		Sub SetPartialShip(ByVal Value As Object)
		ReadOnly Property PrintStmt As Object
		Sub SetPrintStmt(ByVal Value As Object)
		Property SortName As String
		Property StateExciseId As String
		ReadOnly Property TaxCntySale As Object
		Sub SetTaxCntySale(ByVal Value As Object)
		ReadOnly Property TaxFedExc As Object
		Sub SetTaxFedExc(ByVal Value As Object)
		ReadOnly Property TaxFedMisc As Object
		Sub SetTaxFedMisc(ByVal Value As Object)
		ReadOnly Property TaxMunMisc As Object
		Sub SetTaxMunMisc(ByVal Value As Object)
		ReadOnly Property TaxMunSale As Object
		Sub SetTaxMunSale(ByVal Value As Object)
		ReadOnly Property TaxStExc As Object
		Sub SetTaxStExc(ByVal Value As Object)
		ReadOnly Property TaxStMisc As Object
		Sub SetTaxStMisc(ByVal Value As Object)
		ReadOnly Property TaxStSale As Object
		Sub SetTaxStSale(ByVal Value As Object)
		Property TransClass1 As String
		Property TransClass2 As String
		Property StateSalesTaxId As String
		ReadOnly Property CreditLimit As Object
		Sub SetCreditLimit(ByVal value As Object)
		Property CreditHold As Boolean
		Property IgnoreOverdueInvoices As Boolean
		Property Status As Boolean
		Property CCNumber As String
		ReadOnly Property CCExpMonth As Object
		Sub SetCCExpMonth(ByVal value As Object)
		ReadOnly Property CCExpYear As Object
		Sub SetCCExpYear(ByVal value As Object)
		Property CCName As String
		Property CCAddress As String
		Property CCPostalCode As String
		Property Salutation As String
		Property FirstName As String
		Property MiddleName As String
		Property LastName As String
		Property Suffix As String
		ReadOnly Property PaymentMethod As Object
		Sub SetPaymentMethod(ByVal Value As Object)
		Property Phone As String
		Property PhoneDesc As String
		Property WebAddress As String
		ReadOnly Property DateOpened As Object
		Sub SetDateOpened(ByVal value As Object)
		ReadOnly Property LastCreditReview As Object
		Sub SetLastCreditReview(ByVal value As Object)
		Property OwnershipStyle As String
		ReadOnly Property AnnualSales As Object
		Sub SetAnnualSales(ByVal value As Object)
		Property CreditRating As String
		Property CreditRatingSource As String
		Property ClosingAgeHistory As String
		Property PriceCode As String
		ReadOnly Property TradeDiscountPct As Object
		Sub SetTradeDiscountPct(ByVal value As Object)
		Property InvoiceText As String
		Property Login As String
		Property Password As String
		Property DefaultReference As String
		Property DefaultReference2 As String
		Property AlternateCustomerID As String
		Property MarketingCode As String
		Property GUIDPartner As String
		Property GUIDBranch As String
		Property BranchId As String
		Property GUIDReferredBy As String
		Property ReferredByType As String
		Property ReferredBy As String
		Property PhoneType As Integer
		Property PhoneTypeDesc As String
		Property Phone2 As String
		Property Phone2Desc As String
		Property Phone2Type As Integer
		Property Phone2TypeDesc As String
		Property Phone3 As String
		Property Phone3Desc As String
		Property Phone3Type As Integer
		Property Phone3TypeDesc As String
		Property Phone4 As String
		Property Phone4Desc As String
		Property Phone4Type As Integer
		Property Phone4TypeDesc As String
		Property CustomerType As String
		Property SellerId As String
		Property TermsCode As String
		Property ARAcntId As String
		Function CreateUniqueCustomerID(ByVal CustomerID As String) As String
		Property GUIDTemplate As String
		Property TemplateID As String
		Property WebCustomerID As String
		Property CompanyName As String
		Property Address3 As String
		Property Address4 As String
		Property Email As String
		Property EmailDesc As String
		Property Fax As String
		Property FaxDesc As String
		Property Mobile As String
		Property MobileDesc As String
		Property Pager As String
		Property PagerDesc As String
		Property AltPhone As String
		Property AltPhoneDesc As String
		Property SyncAsGUIDCustomer As String
		Property SyncAsCustomerID As String
		Property Comment As String
		Property PopupNotes As Boolean
		Property GUIDPaymentMethod As String
		Property AccountNumber As String
		Property TaxIncluded As Boolean
		Property Currency As String
		Property GUIDCurrency As String
		Property TradingPartner As String
		Property GUIDSalesperson As String
		Property SalespersonId As String
		Property GUIDTaxCode As String
		Property TaxCode As String
		Property GUIDCustomerType As String
		Property GUIDTerms As String
	End Interface
End Namespace
