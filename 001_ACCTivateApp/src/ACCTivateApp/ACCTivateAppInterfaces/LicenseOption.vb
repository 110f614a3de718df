Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' A licence bit. Value N is the option whose name is entry N - 1 of the option names in
	''' ApplicationLicense; several names stand for the same option.
	''' </summary>
	Public Enum LicenseOption
		''' <summary>
		''' Values start at 2 and skip 1, 16, 18, 28 to 30, 35 and 36. Following the summary,
		''' Inventory (3) is entry 2 of the option names and Purchasing (4) is entry 3.
		''' </summary>
		CustomerInfo = 2
		''' <summary>
		''' An alias has the same value as the name it equals, so Customers and Customer compare
		''' equal to CustomerInfo, and formatting such a value cannot tell these names apart.
		''' </summary>
		Customers = CustomerInfo
		Customer = CustomerInfo
		Inventory = 3
		Products = Inventory
		Purchasing = 4
		Purchases = Purchasing
		''' <summary>
		''' ACCESS_PURCHASEORDERS, AdvancedPurchasing and DropShipTracking are the same option as
		''' Purchasing, 4.
		''' </summary>
		ACCESS_PURCHASEORDERS = Purchasing
		AdvancedPurchasing = Purchasing
		DropShipTracking = Purchasing
		OrderProcessing = 5
		SalesOrderProcessing = OrderProcessing
		Orders = OrderProcessing
		Sales_Service = OrderProcessing
		CashAndCarry = OrderProcessing
		APIIntegration = 6
		''' <summary>
		''' All of the location and bin-location names are aliases of APIIntegration, 6, so checking
		''' any of them checks that single option.
		''' </summary>
		LocationTracking = APIIntegration
		Inventory_LocationTracking = APIIntegration
		MultipleLocations = APIIntegration
		MultipleBinLocations = APIIntegration
		MPBL = APIIntegration
		ACCESS_MULTIPLEBINLOCATIONS = APIIntegration
		VariableAssembly = 7
		ProductManufacturing = VariableAssembly
		ProductionMgmt = VariableAssembly
		VariableComponents = VariableAssembly
		mfgsn = VariableAssembly
		Work_Orders = VariableAssembly
		''' <summary>
		''' Kitting (8), KittingBundling (17) and KittingAssortmentPacks (34) are three distinct
		''' values, while OrderProcessing_CustomKitting is only an alias of Kitting.
		''' </summary>
		Kitting = 8
		OrderProcessing_CustomKitting = Kitting
		ShipStationIntegration = 9
		ShipWorkstation = ShipStationIntegration
		LotTracking = 10
		CommissionsSalesSupport = 11
		ShoppingCart = 12
		eCommerceTools = ShoppingCart
		PurchasingWorkflow = 13
		JobManagement = PurchasingWorkflow
		Issues = 14
		IssueTracking = Issues
		BackOfficeAdmin = Issues
		Automation = Issues
		PurchaseOrderWizard = 15
		ProductOrderSalesDemandAndForecast = PurchaseOrderWizard
		KittingBundling = 17
		''' <summary>
		''' The two scheduling names are distinct options, 19 and 24.
		''' </summary>
		SchedulingJobIntegration = 19
		HandheldReceiving = 20
		HandHeldOrderFulfillmentPicking = 21
		''' <summary>
		''' The handheld names map to several distinct values: receiving 20, picking 21, HandHeld
		''' 22, packing 23 and shipping 27.
		''' </summary>
		HandHeld = 22
		AcctivateMobileBLL = HandHeld
		HandHeldOrderFulfillmentPacking = 23
		SchedulingJobBillingIntegration = 24
		EDISales = 25
		EDI = EDISales
		Shipping = 26
		Packaging = Shipping
		TabletPackageVerification = Shipping
		HandheldShipping = 27
		LandedCost = 31
		Trial = 32
		EDIWarehouse = 33
		KittingAssortmentPacks = 34
		Sypris = 37
		SmartVault = Sypris
		''' <summary>
		''' The four names with value 38 are one option.
		''' </summary>
		AvalaraAvataxIntegration = 38
		AvaTax = AvalaraAvataxIntegration
		Avalara = AvalaraAvataxIntegration
		AvalaraAddressValidation = AvalaraAvataxIntegration
		LotTraceability = 39
	End Enum
End Namespace
