Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Numeric, price and quantity fields follow the same pattern as the order: read-only Object
	''' properties written through Set methods. A detail reaches its order through SalesOrder, its
	''' Parent detail through Parent, nested lines through Subcomponents and its lots through
	''' SalesOrderDetailLots.
	''' </summary>
	Public Interface ISalesOrderDetail
		''' <summary>
		''' InDatabase, MarkedAsDeleted and Delete are separate members, so being marked as deleted
		''' and being stored are reported independently.
		''' </summary>
		ReadOnly Property InDatabase As Boolean
		Sub Delete()
		Property WarehouseID As String
		Function IsWarehouseRequired() As Boolean
		Property Taxable As Boolean
		Property Discountable As Boolean
		Property InventoryControlType As String
		Property DisplayUnit As String
		Property ProductClassID As String
		Property Exported940 As Boolean
		Property Exported940Date As Object
		ReadOnly Property MarkedAsDeleted As Boolean
		ReadOnly Property AssemblyType As String
		ReadOnly Property MaintainInventoryType As Integer
		ReadOnly Property ProductPriceCategory As String
		ReadOnly Property CostMethod As String
		ReadOnly Property ProductPopup As Boolean
		ReadOnly Property ProductNote As String
		ReadOnly Property HasSubstitutions As Boolean
		ReadOnly Property Color As String
		ReadOnly Property Size As String
		''' <summary>
		''' Parent is another ISalesOrderDetail. Together with GUIDParentOrderDetail and
		''' ComponentLevel, this lets detail lines nest under one another.
		''' </summary>
		ReadOnly Property Parent As ISalesOrderDetail
		ReadOnly Property Bookmark As Object
		ReadOnly Property DataRow As Object
		''' <summary>
		''' FindLotSerialForSameProduct takes a LotSerial string and returns a single
		''' ISalesOrderDetailLot.
		''' </summary>
		Function FindLotSerialForSameProduct(ByVal LotSerial As String) As ISalesOrderDetailLot
		''' <summary>
		''' New detail lines and lots are created through the existing detail itself, not through a
		''' separate factory.
		''' </summary>
		Function CreateSalesOrderDetail() As ISalesOrderDetail
		Function CreateSalesOrderDetailLot() As ISalesOrderDetailLot
		ReadOnly Property SalesOrderDetailLots As ISalesOrderDetailLots
		ReadOnly Property SalesOrder As ISalesOrder
		Property GUIDIssue As String
		ReadOnly Property GUIDOrder As String
		ReadOnly Property GUIDOrderDetail As String
		ReadOnly Property GUIDParentOrderDetail As String
		ReadOnly Property ComponentLevel As Integer
		Property LineType As String
		Property GUIDWarehouse As String
		''' <summary>
		''' SetProduct takes GUIDProduct and ProductID in one call; each is also a writable property
		''' of its own.
		''' </summary>
		Sub SetProduct(ByVal GUIDProduct As String, ByVal ProductID As String)
		Property GUIDProduct As String
		Property GUIDSubstituteForProduct As String
		Property ProductID As String
		Property Description As String
		ReadOnly Property Unit As String
		Property GUIDWHLocation As String
		Property Reference As String
		Property GUIDTaxCode As String
		Property TaxCode As String
		ReadOnly Property Price As Object
		Sub SetPrice(ByVal Value As Object)
		''' <summary>
		''' PriceUnit and PriceCode are optional and become empty strings when omitted. DisplayPrice
		''' is an untyped Object.
		''' </summary>
		Sub SetPricing(ByVal DisplayPrice As Object, Optional ByVal PriceUnit As String = "", Optional ByVal PriceCode As String = "")
		Property PriceCode As String
		Property PriceUnit As String
		''' <summary>
		''' PriceUnitFactor is read-only and written through SetPriceUnitFactor, while
		''' PriceUnitFactorType is a plain string property.
		''' </summary>
		ReadOnly Property PriceUnitFactor As Object
		Sub SetPriceUnitFactor(ByVal Value As Object)
		Property PriceUnitFactorType As String
		ReadOnly Property DisplayPrice As Object
		Sub SetDisplayPrice(ByVal Value As Object)
		ReadOnly Property LineTaxPrice As Object
		Sub SetLineTaxPrice(ByVal Value As Object)
		ReadOnly Property DisplayAmount As Object
		Sub SetDisplayAmount(ByVal Value As Object)
		ReadOnly Property LineDiscountPercent As Object
		Sub SetLineDiscountPercent(ByVal Value As Object)
		Property SalesCategory As String
		ReadOnly Property SchedLineTaxAmount As Object
		Sub SetSchedLineTaxAmount(ByVal Value As Object)
		Property Specification As String
		Property VariableWeight As Boolean
		ReadOnly Property Weight As Object
		Sub SetWeight(ByVal Value As Object)
		Property VariableLength As Boolean
		ReadOnly Property Length As Object
		Sub SetLength(ByVal Value As Object)
		ReadOnly Property Amount As Object
		Sub SetAmount(ByVal Value As Object)
		Property SpecialInstructions As String
		Property Note As String
		Property Freight As Boolean
		Property ToBeBilled As Boolean
		ReadOnly Property LineNumber As Object
		Sub SetLineNumber(ByVal Value As Object)
		ReadOnly Property SubLineNumber As Object
		Sub SetSubLineNumber(ByVal Value As Object)
		ReadOnly Property LineTaxAmount As Object
		Sub SetLineTaxAmount(ByVal Value As Object)
		Property Completed As Boolean
		ReadOnly Property GUIDPODetail As String
		ReadOnly Property GUIDPO As String
		''' <summary>
		''' The display quantities (ordered, scheduled, picked) each have a Qty counterpart further
		''' down. Every one of them has its own Set method.
		''' </summary>
		ReadOnly Property DisplayQtyOrdered As Object
		Sub SetDisplayQtyOrdered(ByVal Value As Object)
		ReadOnly Property DisplayQtyScheduled As Object
		Sub SetDisplayQtyScheduled(ByVal Value As Object)
		ReadOnly Property DisplayQtyPicked As Object
		Sub SetDisplayQtyPicked(ByVal Value As Object)
		ReadOnly Property QtyOrdered As Object
		Sub SetQtyOrdered(ByVal Value As Object)
		ReadOnly Property QtyScheduled As Object
		Sub SetQtyScheduled(ByVal Value As Object)
		''' <summary>
		''' QtyInvoiced and QtyShipped have no Display counterpart, unlike the ordered, scheduled
		''' and picked quantities.
		''' </summary>
		ReadOnly Property QtyInvoiced As Object
		Sub SetQtyInvoiced(ByVal Value As Object)
		ReadOnly Property QtyShipped As Object
		Sub SetQtyShipped(ByVal Value As Object)
		ReadOnly Property QtyPicked As Object
		Sub SetQtyPicked(ByVal Value As Object)
		ReadOnly Property SchedAmount As Object
		Sub SetSchedAmount(ByVal Value As Object)
		ReadOnly Property SchedInvoiceDiscountAmount As Object
		Sub SetSchedInvoiceDiscountAmount(ByVal Value As Object)
		ReadOnly Property InvoiceDiscountAmount As Object
		Sub SetInvoiceDiscountAmount(ByVal Value As Object)
		Property GUIDProductClass As String
		Property ProductTaxID As String
		''' <summary>
		''' ResetPrice takes no arguments, unlike SetPrice and SetPricing.
		''' </summary>
		Sub ResetPrice()
		''' <summary>
		''' Subcomponents returns an ISalesOrderDetails collection whose items are themselves
		''' ISalesOrderDetail lines.
		''' </summary>
		ReadOnly Property Subcomponents As ISalesOrderDetails
	End Interface
End Namespace
