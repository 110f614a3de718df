' Computes sales tax for a document through the Avalara AvaTax adapter, and cancels documents
' there when they are voided. CalculateTax builds one GetTaxRequest with a line per document
' detail and sends it through a TaxSvc that NewTaxSvc fills from the company's Avalara options. It
' then writes each returned line tax back onto the matching detail by line number. Documents
' without a customer go to DefaultTaxCalculator instead. Invoices and credit invoices are
' committed, and VoidDocument cancels a document by company code, type and number.
Namespace ACCTivateApp.ACCTivate.Tax

Public Class AvalaraTaxCalculator 
	Implements ITaxCalculator, IVoidDocument

	Friend Shared Function Client() As String
		Dim Ver As Version = Common.GetACCTivateVersion()
		Return Common.ProductName + "," + CStr(Ver.Major) + "." + CStr(Ver.Minor) + "." + CStr(Ver.Build) + "," + CStr(Ver.Revision) + "," + Common.ProductName + "," + CStr(Ver.Major) + "." + CStr(Ver.Minor) + "." + CStr(Ver.Build) + "," + CStr(Ver.Revision)
	End Function

	Friend Shared Function IsConfigured(ByVal Session As Session) As Boolean
		' True only when account number, licence key and URL are all non-empty; the company code
		' option is not part of this check.
		Return CStr(Session.Company.GetOptionStr("Avalara", "AccountNumber")) <> "" AndAlso CStr(Session.Company.GetOptionStr("Avalara", "LicenseKey")) <> "" AndAlso CStr(Session.Company.GetOptionStr("Avalara", "URL")) <> ""
	End Function

	Friend Shared Function NewTaxSvc(ByVal Session As Session) As Avalara.AvaTax.Adapter.TaxService.TaxSvc
		Dim Service = New Avalara.AvaTax.Adapter.TaxService.TaxSvc()
		Service.Configuration.Security.Account = Session.Company.GetOptionStr("Avalara", "AccountNumber")
		Service.Configuration.Security.License = Session.Company.GetOptionStr("Avalara", "LicenseKey")
		Service.Configuration.Url = Session.Company.GetOptionStr("Avalara", "URL")
		Service.Configuration.ViaUrl = Service.Configuration.Url
		Service.Profile.Client = AvalaraTaxCalculator.Client()

		Return Service
	End Function

	Friend Function ToDocType(ByVal DocType As DocType) As Avalara.AvaTax.Adapter.TaxService.DocumentType
		Select Case DocType
			Case DocType.CreditInvoice
				Return Avalara.AvaTax.Adapter.TaxService.DocumentType.ReturnInvoice
			Case DocType.CreditMemo
				Return Avalara.AvaTax.Adapter.TaxService.DocumentType.ReturnOrder
			Case DocType.Invoice
				Return Avalara.AvaTax.Adapter.TaxService.DocumentType.SalesInvoice
			Case DocType.Order
				Return Avalara.AvaTax.Adapter.TaxService.DocumentType.SalesOrder
			Case Else
				' Any other document type is cast from -1, which matches none of the four document
				' types mapped above.
				Return CType(-1, Avalara.AvaTax.Adapter.TaxService.DocumentType)
		End Select

	End Function

	Public Sub CalculateTax(ByVal Session As Session, ByVal Doc As ITaxableDocument) Implements ITaxCalculator.CalculateTax
		' For orders, Operations.HandleNoTaxableAmounts decides first; when it returns True no
		' request is built or sent.
		If Doc.DocType = DocType.Order AndAlso Operations.HandleNoTaxableAmounts(Doc) Then Return

		' With no customer ID there is no CustomerCode to send, so tax is computed locally by
		' DefaultTaxCalculator.
		If Doc.CustomerID = "" Then
			Dim Calculator As DefaultTaxCalculator = New DefaultTaxCalculator
			Calculator.CalculateTax(Session, Doc)
		Else
			Dim Lines As New Dictionary(Of String, ITaxableDetail)
			Dim Request As New Avalara.AvaTax.Adapter.TaxService.GetTaxRequest()
			Request.CompanyCode = Session.Company.GetOptionStr("Avalara", "CompanyCode")
			Request.DocCode = Doc.DocNumber
			Request.DocDate = Doc.DocDate
			' Credit types override the tax date with Doc.TaxDate, so the return is taxed as of
			' that date while DocDate stays the document's own date.
			If Common.IsIn(Doc.DocType, DocType.CreditMemo, DocType.CreditInvoice) Then
				Request.TaxOverride.TaxDate = Doc.TaxDate
				Request.TaxOverride.TaxOverrideType = Avalara.AvaTax.Adapter.TaxService.TaxOverrideType.TaxDate
				Request.TaxOverride.Reason = "Credit Memo"
			End If
			Request.DetailLevel = Avalara.AvaTax.Adapter.TaxService.DetailLevel.Line
			Request.PurchaseOrderNo = Doc.PONumber
			Request.DocType = ToDocType(Doc.DocType)
			' CustomerCode is cut to the first 50 characters of the customer ID.
			Request.CustomerCode = Left(Doc.CustomerID, 50)
			Request.CurrencyCode = Doc.CurrencyCode
			Request.ExchangeRate = Doc.ExchangeRate
			Request.ExemptionNo = Doc.TaxExemptionNumber
			' The entity use code is sent only alongside an exemption number; without one,
			' CustomerUsageType stays unset.
			If Request.ExemptionNo <> "" Then Request.CustomerUsageType = Doc.TaxExemptEntityUseCode
			Request.LocationCode = Doc.BranchID
			' Only invoices and credit invoices set Commit; orders and credit memos are sent
			' uncommitted.
			If Common.IsIn(Doc.DocType, DocType.Invoice, DocType.CreditInvoice) Then
				Request.Commit = True
			End If

			For Each LI As ITaxableDetail In Doc.GetDetails
				' Avalara documentation is unclear whether both the revenue and tax amounts
				' must have the same sign.  Suspecting they must (and, in my testing, always
				' did), enforce this.
				Dim Sign As Integer = Math.Sign(LI.TaxBasis)
				' A zero basis counts as positive, so Sign is always 1 or -1.
				If Sign = 0 Then Sign = 1

				Dim Line As New Avalara.AvaTax.Adapter.TaxService.Line
				Line.No = CStr(LI.LineNumber)
				Line.ItemCode = LI.ProductID
				Line.Qty = Math.Abs(LI.Quantity)
				Line.Description = LI.Description
				' Abs times sign gives back TaxBasis, so a return line keeps its negative amount
				' while Qty goes positive: basis -25 with quantity -2 sends Qty 2 and Amount -25.
				Line.Amount = Math.Abs(LI.TaxBasis) * Sign
				Line.TaxCode = LI.ProductClassID
				Line.TaxIncluded = Doc.TaxIncluded
				' The origin is the line's warehouse address, else the document's branch address;
				' with neither, OriginAddress is left unset.
				If LI.WarehouseAddress IsNot Nothing Then
					Line.OriginAddress = New Avalara.AvaTax.Adapter.AddressService.Address
					AvalaraAddressValidator.SetAddress(Line.OriginAddress, LI.WarehouseAddress)
				ElseIf Doc.BranchAddress IsNot Nothing Then
					Line.OriginAddress = New Avalara.AvaTax.Adapter.AddressService.Address
					AvalaraAddressValidator.SetAddress(Line.OriginAddress, Doc.BranchAddress)
				End If
				Line.DestinationAddress = New Avalara.AvaTax.Adapter.AddressService.Address
				' The destination is the ship-to address unless it is empty, in which case the
				' sold-to address is used.
				AvalaraAddressValidator.SetAddress(Line.DestinationAddress, If(Not Doc.ShipTo.IsEmpty, Doc.ShipTo, Doc.SoldTo))
				Request.Lines.Add(Line)
				' Keyed by the same text as Line.No, so returned tax lines can be matched back;
				' two details with the same line number make Add throw.
				Lines.Add(CStr(LI.LineNumber), LI)
			Next

			' A document with no details sends nothing and leaves every tax amount as it was.
			If Lines.Count = 0 Then
				Return
			End If

			Dim Service As Avalara.AvaTax.Adapter.TaxService.TaxSvc = NewTaxSvc(Session)
			Dim Result As Avalara.AvaTax.Adapter.TaxService.GetTaxResult = Service.GetTax(Request)

			If Result.ResultCode = Avalara.AvaTax.Adapter.SeverityLevel.Exception Or Result.ResultCode = Avalara.AvaTax.Adapter.SeverityLevel.Error Then
				If Common.IsIn(Doc.DocType, DocType.Invoice, DocType.CreditInvoice) Then
					If Result.Messages.Count = 1 Then
						' A lone DocStatusError on an invoice or credit invoice is reported as a
						' duplicate document number; any other error falls through to the generic
						' message below.
						If Result.Messages.Item(0).Name = "DocStatusError" Then
							Throw New ACCTivateException("Cannot create invoice '" + Doc.DocNumber + "' because " + If(Doc.DocType = DocType.Invoice, "an invoice", "a credit memo") + " with that number already exists in Avalara.", -1610612724)
						End If
					End If
				End If
				Throw New ACCTivateException("Avalara returned an exception: " + MessagesToString(Result.Messages), -1610612724)
			End If

			For Each TaxLine As Avalara.AvaTax.Adapter.TaxService.TaxLine In Result.TaxLines
				' Each returned TaxLine.No is looked up among the keys added above, and its tax is
				' written onto that detail.
				Lines(TaxLine.No).TaxAmount = (TaxLine.Tax)
			Next
		End If

	End Sub

	Friend Shared Function MessagesToString(ByVal Messages As Avalara.AvaTax.Adapter.Messages) As String
		Dim Lines As New List(Of String)
		For Each Msg As Avalara.AvaTax.Adapter.Message In Messages
			Lines.Add(Msg.Summary)
		Next
		' One summary per line, separated by CR LF; an empty message collection yields an empty
		' string.
		Return Join(Lines.ToArray, vbCrLf)
	End Function

	Private Sub DeleteDocument(ByVal Service As Avalara.AvaTax.Adapter.TaxService.TaxSvc, ByVal Request As Avalara.AvaTax.Adapter.TaxService.CancelTaxRequest)
		Dim Result As Avalara.AvaTax.Adapter.TaxService.CancelTaxResult = Service.CancelTax(Request)

		If Not Common.IsIn(Result.ResultCode, Avalara.AvaTax.Adapter.SeverityLevel.Success, Avalara.AvaTax.Adapter.SeverityLevel.Warning) Then
			' Success and warnings pass; a single DocumentNotFoundError is also accepted, so
			' cancelling a document Avalara does not hold is not a failure.
			If Result.ResultCode = Avalara.AvaTax.Adapter.SeverityLevel.Error AndAlso Result.Messages.Count = 1 AndAlso Result.Messages.Item(0).Name = "DocumentNotFoundError" Then
				' Accept this
			Else
				Throw New ACCTivateException(MessagesToString(Result.Messages))
			End If
		End If
	End Sub

	Public Sub VoidDocument(Session As Session, DocType As DocType, DocNumber As String) Implements IVoidDocument.VoidDocument
		Dim Request As New Avalara.AvaTax.Adapter.TaxService.CancelTaxRequest
		Request.CompanyCode = Session.Company.GetOptionStr("Avalara", "CompanyCode")
		Request.DocType = ToDocType(DocType)
		Request.DocCode = DocNumber
		Request.CancelCode = Avalara.AvaTax.Adapter.TaxService.CancelCode.DocDeleted

		Dim Service As Avalara.AvaTax.Adapter.TaxService.TaxSvc = NewTaxSvc(Session)
		' Because DeleteDocument accepts a lone not-found error, the repeated call below does not
		' fail when the first call already removed the document.
		DeleteDocument(Service, Request)
		' Delete again, to remove reconciled documents.
		DeleteDocument(Service, Request)
	End Sub

	Public Shared Sub TestConnection(Session As Session, AccountNumber As String, LicenseKey As String, URL As String, CompanyCode As String)

		Dim TestAddress As ACCTivateAppInterfaces.IAddressBase = New ACCTivate.Address(Session.User, "LBJ PRESIDENTIAL LIBRARY", "2313 RED RIVER ST", "", "", "AUSTIN", "TX", "78705-5737", "")

		' The given account, key and URL are checked by validating one fixed address; any failure
		' surfaces from the validator.
		AvalaraAddressValidator.ValidateAddress(Session, AccountNumber, LicenseKey, URL, TestAddress)

	End Sub

End Class

End Namespace
