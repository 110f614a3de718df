Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Charge, Authorize, Capture and Void each return only a Boolean. Their fuller results are
	''' exposed by separate functions returning ICreditCardChargeResponse,
	''' ICreditCardAuthorizeResponse, ICreditCardCaptureResponse and ICreditCardVoidResponse. State
	''' is an untyped read-write Object alongside the read-only OAuth settings and Processor.
	''' </summary>
	Public Interface IProcessCreditCard
		ReadOnly Property OAuthClientID As String
		ReadOnly Property OAuthClientSecret As String
		ReadOnly Property OAuthDiscoveryURL As String
		ReadOnly Property Processor As ENCCProcessor
		Property State As Object
		Function NewCCInfo() As ICreditCard
		Function Charge(CreditCard As ICreditCard, GUIDInvoice As String, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean
		Function GetChargeResponse() As ICreditCardChargeResponse
		Function Authorize(CreditCard As ICreditCard, GUIDOrder As String, TransactionReqID As String, Amount As Decimal, TaxAmount As Decimal) As Boolean
		Function GetAuthorizeResponse() As ICreditCardAuthorizeResponse
		''' <summary>
		''' Across COM interop, the MarshalAs attribute passes Amount as an OLE Currency value. The
		''' amounts of Charge and Authorize carry no such attribute.
		''' </summary>
		Function Capture(TransactionReqID As String, InvoiceNumber As String, CCTransID As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Currency)> Amount As Decimal) As Boolean
		Function GetCaptureResponse() As ICreditCardCaptureResponse
		Function Void(ChargeTransID As String, TransactionReqID As String) As Boolean
		Function GetVoidResponse() As ICreditCardVoidResponse
		ReadOnly Property ManualTicketURL As String
		''' <summary>
		''' Two members take session tickets. SetManualSessionTicket takes a ticket string, while
		''' GetSessionTicket takes nothing and reports success as a Boolean.
		''' </summary>
		Sub SetManualSessionTicket(ManualTicket As String)
		Function GetSessionTicket() As Boolean
	End Interface
End Namespace
