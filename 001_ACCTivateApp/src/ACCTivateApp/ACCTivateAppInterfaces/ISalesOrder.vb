Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Many date, amount and count fields are read-only Object properties paired with a Set method
	''' taking Object, such as StatusDate with SetStatusDate. Those values are written through the
	''' method, not the property. Money fields typed as Decimal carry MarshalAs Currency attributes
	''' on their return values.
	''' </summary>
	Public Interface ISalesOrder
		''' <summary>
		''' StatusDate is typed as Object, unlike EntryDate further down, which is a Date.
		''' </summary>
		ReadOnly Property StatusDate As Object
		Sub SetStatusDate(Value As Object)
		Property OrderStatus As String
		ReadOnly Property StatusChangedBy As String
		Property GUIDOrderWorkFlowStatus As String
		Property OrderWorkFlowStatus As String
		Property WorkFlowStatusChangedBy As String
		ReadOnly Property WorkFlowStatusDate As Object
		Sub SetWorkFlowStatusDate(Value As Object)
		Property ContractID As String
		Property TermsCodePK As String
		Property TermsCode As String
		Property DiscountType As String
		Property MarketingCode As String
		Property PONumber As String
		Property TrackingNumber As String
		Property NextInvoiceNumber As String
		Property NextShipmentNumber As Integer
		Property DeliveredBy As String
		Property DeliveredTo As String
		''' <summary>
		''' The attribute on the return type makes DeliveryMiles marshal as an OLE Currency value
		''' over COM.
		''' </summary>
		Property DeliveryMiles As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		ReadOnly Property DeliveryDate As Object
		Sub SetDeliveryDate(Value As Object)
		Property Reference As String
		Property Reference2 As String
		Property GUIDClass As String
		Property ClassID As String
		Property BranchID As String
		Property SalespersonPK As String
		Property SalespersonID As String
		Property EnteredBy As String
		''' <summary>
		''' SetEntryDate has no property beside it. EntryDate is declared later as a read-only Date,
		''' so it is set only through this method.
		''' </summary>
		Sub SetEntryDate(Value As Object)
		ReadOnly Property UpdatedDate As Object
		Sub SetUpdatedDate(Value As Object)
		ReadOnly Property RequestedShipDate As Object
		Sub SetRequestedShipDate(Value As Object)
		ReadOnly Property QuotedDaysToShip As Object
		Sub SetQuotedDaysToShip(Value As Object)
		ReadOnly Property ShipmentPromisedDate As Object
		Sub SetShipmentPromisedDate(Value As Object)
		ReadOnly Property DontShipAfterDate As Object
		Sub SetDontShipAfterDate(Value As Object)
		ReadOnly Property DontShipBeforeDate As Object
		Sub SetDontShipBeforeDate(Value As Object)
		''' <summary>
		''' The ship-to key, ID, override flag and each ship-to address line are writable one by
		''' one. The combined ShipToAddress below is read-only and typed IAddressBase.
		''' </summary>
		Property ShipToPK As String
		ReadOnly Property PackageWeight As Object
		Sub SetPackageWeight(Value As Object)
		Property GUIDBranch As String
		Property JobNumber As String
		ReadOnly Property EntryDate As Date
		Property GUIDLocation As String
		Property ShipToID As String
		Property ShipToOverride As Boolean
		Property ShipToDescription As String
		Property ShipToAttention As String
		Property ShipToAddress1 As String
		Property ShipToAddress2 As String
		Property ShipToAddress3 As String
		Property ShipToAddress4 As String
		Property ShipToCity As String
		Property ShipToState As String
		Property ShipToZip As String
		Property ShipToCountry As String
		''' <summary>
		''' Unlike ShipToOverride, SoldToOverride is read-only, and the sold-to address is reachable
		''' here only through SoldToAddress.
		''' </summary>
		ReadOnly Property SoldToOverride As Boolean
		ReadOnly Property ShipToAddress As IAddressBase
		ReadOnly Property SoldToAddress As IAddressBase
		''' <summary>
		''' DiscountAmount is a writable Decimal marshalled as Currency over COM.
		''' </summary>
		Property DiscountAmount As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		ReadOnly Property PendingShippingCharges As Object
		Sub SetPendingShippingCharges(ByVal Value As Object)
		ReadOnly Property TaxPercent As Object
		Sub SetTaxPercent(ByVal Value As Object)
		ReadOnly Property FreightTaxPercent As Object
		Sub SetFreightTaxPercent(ByVal Value As Object)
		ReadOnly Property MethodOfPayment As Object
		Sub SetMethodOfPayment(ByVal Value As Object)
		''' <summary>
		''' PaymentCategory is read-only and uses the PayCategory enum, where None and Unknown are
		''' both 0.
		''' </summary>
		ReadOnly Property PaymentCategory As PayCategory
		''' <summary>
		''' CreditCardNumber is write-only, so a number can be put on the order but not read back
		''' through this property. The Cust credit-card fields further down are read-only.
		''' </summary>
		WriteOnly Property CreditCardNumber As String
		Property CreditCardExpirationDate As String
		Property CreditCardName As String
		Property CreditCardAddress As String
		Property CreditCardPostalCode As String
		''' <summary>
		''' AmtPaid is writable both here as a Decimal and through SetAmtPaid, which takes an
		''' Object.
		''' </summary>
		Property AmtPaid As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		''' <summary>
		''' TotalAmount is read-only, while SubTotal and SalesTax can be set directly.
		''' </summary>
		ReadOnly Property TotalAmount As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		Property SubTotal As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		Property SalesTax As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Decimal
		Property CreditApprovedBy As String
		ReadOnly Property CreditApprovalDate As Object
		Sub SetCreditApprovalDate(ByVal Value As Object)
		Property ManualHold As Boolean
		Property HoldReleasedBy As String
		ReadOnly Property HoldReleasedDate As Object
		Sub SetHoldReleasedDate(ByVal Value As Object)
		''' <summary>
		''' GUIDOrderDetails is optional and is Nothing when left out.
		''' </summary>
		Sub SyncBridges(Optional ByVal GUIDOrderDetails As System.Collections.ArrayList = Nothing)
		''' <summary>
		''' When omitted, NoWebserviceCalls is False; passing True is the only way to set it.
		''' </summary>
		Sub Recompute(Optional ByVal NoWebserviceCalls As Boolean = False)
		Sub SetAmtPaid(Value As Object)
		Property PickTicketPrinted As Boolean
		Property ShippingDocumentPrinted As Boolean
		ReadOnly Property GUIDCurrency As String
		ReadOnly Property CustomerCurrency As ICurrencyType
		ReadOnly Property CustomerComment As String
		ReadOnly Property CustomerPopUpNotes As Boolean
		ReadOnly Property ShipToComment As String
		ReadOnly Property ShipToPopUpNotes As Boolean
		''' <summary>
		''' The customer credit-card fields are all read-only, with CustDisplayCCNumber kept
		''' separate from CustCCNumber.
		''' </summary>
		ReadOnly Property CustCCNumber As String
		ReadOnly Property CustDisplayCCNumber As String
		ReadOnly Property CustCCExpDate As String
		ReadOnly Property CustCCName As String
		ReadOnly Property CustCCAddress As String
		ReadOnly Property CustCCZIP As String
		Property InvoiceFormat As String
		ReadOnly Property NumberOfPackages As Object
		Sub SetNumberOfPackages(Value As Object)
		ReadOnly Property EDIStoreNumber As String
		ReadOnly Property GUIDPartner As String
		''' <summary>
		''' Exported940 is read-only here, and ClearExported940 is the only member that changes it.
		''' </summary>
		ReadOnly Property Exported940 As Boolean
		Sub ClearExported940()
		''' <summary>
		''' CCAuthAmount can be written through both SetCCAuthAmount and its own setter, each taking
		''' an Object.
		''' </summary>
		Sub SetCCAuthAmount(Value As Object)
		Property CCAuthAmount As Object
		Property CustomerType As String
		Property GUIDRelatedOrder As String
		ReadOnly Property RelatedOrderNumber As String
		''' <summary>
		''' ContactRS returns an ADODB.Recordset, so callers of this member work with the ADO COM
		''' library.
		''' </summary>
		ReadOnly Property ContactRS As ADODB.Recordset
		ReadOnly Property ContactPK As String
		ReadOnly Property ContactIsDefault As Boolean
		Sub SetDefaults()
		''' <summary>
		''' ApplyShippingCharges returns an ISalesOrderDetail line rather than an amount.
		''' </summary>
		Function ApplyShippingCharges() As ISalesOrderDetail
		Property GUIDTemplate As String
		Property TemplateID As String
		Property WebOrderNumber As String
		Property WebOrderID As String
		ReadOnly Property CustomerTypePK As String
		Property OrderType As String
		ReadOnly Property StatusText As String
		Property LostBusinessCode As String
		Property LostBusinessComment As String
	End Interface
End Namespace
