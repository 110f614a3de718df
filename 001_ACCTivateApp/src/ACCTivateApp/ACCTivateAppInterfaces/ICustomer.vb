Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Customer record contract: plain strings and booleans are read-write properties, while values
	''' typed as Object are read-only and change only through a matching Set method.
	''' </summary>
	Public Interface ICustomer
		''' <summary>
		''' MarkedAsDeleted, InDatabase and GUIDCustomer have neither a setter nor a Set method
		''' here, so callers cannot assign them through this contract.
		''' </summary>
		ReadOnly Property MarkedAsDeleted As Boolean
		ReadOnly Property InDatabase As Boolean
		ReadOnly Property GUIDCustomer As String
		Property CustId As String
		Property Name As String
		Property Address As String
		Property Address2 As String
		Property City As String
		Property State As String
		Property Zip As String
		Property Country As String
		Property StateSalesTaxId As String
		''' <summary>
		''' CreditLimit follows the Object-read, Set-method pattern, as do CCExpMonth, CCExpYear,
		''' PaymentMethod, DateOpened, LastCreditReview, AnnualSales and TradeDiscountPct.
		''' </summary>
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
		''' <summary>
		''' PaymentMethod is an Object read through this property, while GUIDPaymentMethod is a
		''' separate settable String.
		''' </summary>
		ReadOnly Property PaymentMethod As Object
		Sub SetPaymentMethod(ByVal Value As Object)
		''' <summary>
		''' Phone and each later contact value (Email, Fax, Mobile, Pager, AltPhone) has a companion
		''' Desc string property.
		''' </summary>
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
		''' <summary>
		''' Several references appear twice, as a GUID and as a readable ID or code, for example
		''' GUIDBranch and BranchId or GUIDTerms and TermsCode; the contract itself does not link
		''' the two.
		''' </summary>
		Property GUIDPartner As String
		Property GUIDBranch As String
		Property BranchId As String
		Property GUIDReferredBy As String
		Property ReferredByType As String
		Property ReferredBy As String
		Property CustomerType As String
		Property TermsCode As String
		''' <summary>
		''' Takes a candidate CustomerID and returns a String result, as a Function rather than a
		''' property setter.
		''' </summary>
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
		''' <summary>
		''' SyncAsGUIDCustomer and SyncAsCustomerID form a further GUID and ID pair, distinct from
		''' GUIDCustomer and CustId.
		''' </summary>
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
