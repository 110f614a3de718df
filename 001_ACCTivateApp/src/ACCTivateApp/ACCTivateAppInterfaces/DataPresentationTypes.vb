Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Customer is pinned at 0, so NotSet is the only negative value and later members count up in
	''' order; reordering them changes their numbers.
	''' </summary>
	Public Enum DataPresentationTypes
		NotSet = -1
		Customer = 0
		Vendor
		Product
		Order
		Invoice
		PurchaseOrder
		POInvoice
		Activity
		Transaction
		Inventory
		PO
		PurchaseInvoice
		Purchase_Detail
		SalesDocument
		ActivityDetail
		[Default]
		CustomerList
		VendorList
		ProductList
		OrderList
		InvoiceList
		POList
		POInvoiceList
		ActivityList
		TransactionList
		BankingList
		BusinessActivityList
		PayablesList
		ReceiptList
		''' <summary>
		''' Alias for Transaction's value 8, just as dptActivity below repeats Activity's value 7.
		''' </summary>
		dpType_Transaction = Transaction
		dptActivity = Activity
	End Enum
End Namespace
