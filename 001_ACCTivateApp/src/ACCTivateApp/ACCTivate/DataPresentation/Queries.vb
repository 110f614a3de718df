' Holds the SQL sources for several record lists as constants: column lists for filtering and
' searching, plus table names or derived-table queries that add computed columns such as
' StatusLabel. Activity and customer methods pass these constants to the shared helpers
' GetTableCountAsync, GetListAsync and GetTableFilterColumnsAsync. A count call and its matching
' list call get the same search terms, filter and extra join, so their totals agree. The customer
' methods also read m_User to restrict rows by salesperson, hide credit columns and reformat
' balances for multicurrency companies. GetActivityTimelineInfo builds the union definitions that
' merge notes, emails and log entries into one activity timeline.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.BusinessLogic.UserData
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.Helpers
Imports System.Threading

Namespace ACCTivateApp.ACCTivate.DataPresentation
Partial Public Class Queries

#Region "Activity Panel Definitions"
    ''' <summary>
    ''' Every name here must be an output column of the ActivityTableName derived table. That is why
    ''' the related-item fields use their aliases (RelatedItemName, RelatedItemPhone and so on) and
    ''' not the column names of BusinessActivityRelatedItems.
    ''' </summary>
    Private Const ActivityFilterColumns As String = "ActivityID,ActivityType,CodeDescription,Priority,Resolution,Status,Completed,AssignedTo,DateOpened,OpenedBy,DateDue,DatePromised,PromisedBy,AppointmentDate,AppointmentBy,DateClosed,ClosedBy,Description,Discussion,ResolutionDiscussion,EstimatedHours,EstimatedAmount,Reference,Reference2,LastActionDate,LastActionBy,LastAction,LastActionType,RelatedItemName,RelatedItemDescription,RelatedItemContactName,RelatedItemPhone,RelatedItemEmail"
    ''' <summary>
    ''' Derived table aliased as "a". The LEFT JOIN brings in only related items flagged
    ''' PrimaryReference=1, so an activity with no primary related item still appears, with NULL
    ''' related-item columns. StatusLabel is 'Overdue' only for an incomplete activity whose DateDue
    ''' is before today: a due date three days ago gives DATEDIFF 3 &gt; 0. A NULL DateDue makes
    ''' DATEDIFF NULL, so the label stays NULL.
    ''' </summary>
    Private Const ActivityTableName As String = _
        "(SELECT " & _
            "a.GUIDIssue," & _
            "a.ActivityID," & _
            "a.ActivityType," & _
            "a.CodeDescription," & _
            "a.Priority," & _
            "a.Resolution," & _
            "a.Status," & _
            "a.Completed," & _
            "a.AssignedToName," & _
            "a.AssignedTo," & _
            "a.DateOpened," & _
            "a.OpenedBy," & _
            "a.DateDue," & _
            "a.DatePromised," & _
            "a.PromisedBy," & _
            "a.AppointmentDate," & _
            "a.AppointmentBy," & _
            "a.DateClosed," & _
            "a.ClosedBy," & _
            "a.ClosedByName," & _
            "a.Description," & _
            "a.Discussion," & _
            "a.ResolutionDiscussion," & _
            "a.EstimatedHours," & _
            "a.EstimatedAmount," & _
            "a.Reference," & _
            "a.Reference2," & _
            "a.LastActionDate," & _
            "a.LastActionBy," & _
            "a.LastAction," & _
            "a.LastActionType," & _
            "r.RelatedItem AS RelatedItemName," & _
            "r.RelatedItemDescription," & _
            "r.ContactName AS RelatedItemContactName," & _
            "r.Phone AS RelatedItemPhone," & _
            "r.Email AS RelatedItemEmail," & _
            "CASE WHEN Completed=0 AND DATEDIFF(d,a.DateDue,GETDATE())>0 THEN 'Overdue' ELSE NULL END AS StatusLabel " & _
         "FROM BusinessActivity AS a LEFT JOIN BusinessActivityRelatedItems AS r ON a.GUIDIssue = r.GUIDIssue AND r.PrimaryReference=1) AS a"
#End Region

#Region "Customer Panel Definitions"
    Public Const CustomerLocalFiltering As Boolean = False
    ''' <summary>
    ''' Column names available to ad hoc filters on the customer list. GetCustomerFilterColumnsAsync
    ''' strips BalDue from this string for users without credit-info permission.
    ''' </summary>
    Private Const CustomerFilterColumns As String = "CustomerID,CompanyName,Name,Salutation,FirstName,MiddleName,LastName,Suffix,Address,Address2,Address3,Address4,City,State,Zip,Country,Phone,PhoneDesc,Fax,FaxDesc,Email,EmailDesc,AltPhone,AltPhoneDesc,Mobile,MobileDesc,Pager,PagerDesc,StateSalesTaxId,TaxIncluded,LocationId,CreditLimit,CreditHold,PreferredPaymentMethod,Status,CCDisplayNumber,CCExpMonth,CCExpYear,CCName,CCAddress,CCPostalCode,AccountNumber,Comment,PopupNotes,CreatedBy,CreatedDate,UpdatedBy,UpdatedDate,CustomerTaxID,FullName,FullAddress,ARAcntId,WebAddress,DateOpened,LastCreditReview,OwnershipStyle,AnnualSales,CreditRating,CreditRatingSource,ClosingAgeHistory,PriceCode,TradeDiscountPct,InvoiceText,Login,DefaultReference,DefaultReference2,AlternateCustomerID,MarketingCode,IgnoreOverdueInvoices,BranchID,BranchName,CustomerType,SalespersonID,SalespersonName,ReferredBy,TaxCodeName,TaxCodeDescription,Taxable,TermsCode,OrderCount,LastSalesOrderDate,AvgCollectionDays,BalDue,CurrencyName,CurrencyCode,TemplateID,WebCustomerID,SyncAsCustomerID,FirstInvoiceDate,CreditStatus"
    ''' <summary>
    ''' Columns that free-text search terms are matched against. The same string goes to both the
    ''' count and list calls, so both see the same matches.
    ''' </summary>
    Private Const CustomerSearchColumns As String = "CustomerID, CompanyName, Email, Phone, PhoneDigits, City, State, Zip, Country, CurrencyCode"
    ''' <summary>
    ''' Refers to the CustomerID column exposed by CustomerTableName, where the derived table
    ''' selects FullName under that name.
    ''' </summary>
    Private Const CustomerSortColumn As String = "CustomerID"
    ''' <summary>
    ''' CreditStatus comes from the return code of dbo.fnCustomerHoldStatus: 3 gives 'Credit Hold',
    ''' 2 gives 'Overdue', 1 gives 'Over Limit'. Any other code falls through to the Status check,
    ''' where 0 gives 'Inactive' and everything else gives NULL. A hold code therefore takes
    ''' precedence over an inactive status.
    ''' </summary>
    Private Const CustomerTableName As String = "(SELECT *,FullName As CustomerID,CASE dbo.fnCustomerHoldStatus(GUIDCustomer,0,NULL) WHEN 3 THEN 'Credit Hold' WHEN 2 THEN 'Overdue' WHEN 1 THEN 'Over Limit' ELSE CASE Status WHEN 0 THEN 'Inactive' ELSE NULL END END AS CreditStatus FROM Customer) AS c"
    ''' <summary>
    ''' ReadOnly, so the reference can only be assigned in a constructor or initializer. The list
    ''' contents themselves can still be changed.
    ''' </summary>
    Private ReadOnly _CustomerTimelineInfo As List(Of UnionTypeDefinition)
#End Region

    ''' <summary>
    ''' Read by every customer method for RestrictBySalesperson, SalespersonPK, access permissions
    ''' and the company multicurrency flag. Those methods dereference it directly, so it must be set
    ''' before any of them runs.
    ''' </summary>
    Private m_User As User

#Region "Invoice Panel Definitions"
    ''' <summary>
    ''' The leading comma lets this string be concatenated directly after another column list.
    ''' InvoiceFilterColumns already ends with the same run of names.
    ''' </summary>
    Private Const InvoiceFilterColumnsExtra As String = ",SalespersonName,ContactName,ContactFAX,TaxCode,TaxCodeDescription,DiscountType,Routing,StopNumber,InDispute,TaxIncluded,CustomerTaxID,CompanyTaxID,BillToAddress3,BillToAddress4,ShipToAddress3,ShipToAddress4,SalespersonName,Class,CurrencyCode"
    Private Const InvoiceFilterColumns As String = "InvoiceNumber,OrderNumber,InvoiceDate,Type,DatePosted,Printed,DatePrinted,BranchID,OrderDate,EntryDate,EnteredBy,CreditApprovedBy,CreditApprovalDate,ShipVia,FOB,RequestedShipDate,ShipmentPromisedDate,BackorderCriteria,ManualHold,HoldReleasedBy,HoldReleasedDate,NumberShipments,LastShipmentDate,Completed,DateCompleted,CustomerID,BillToName,BillToAddress1,BillToAddress2,BillToCity,BillToState,BillToZip,BillToCountry,ShipToAttn,ShipToAddress1,ShipToAddress2,ShipToCity,ShipToState,ShipToZip,ShipToCountry,PO,TaxID,SubTotal,InvoiceDiscountPct,DiscountAmount,TaxPct,FrtTaxPct,SalesTax,ShippingCharge,TotalAmount,Reference,TermsCode,TermsDescription,DiscountDate,DiscountAvailable,DueDate,ContractID,DeliveredTo,DeliveredBy,DeliveryDate,DeliveryMiles,NumberOfPackages,PackageWeight,ShippingInstructions,SpecialInstructions,Comment,InvoiceText,Note,AmtPaid,BankId,CCExpDate,CheckNo,MethodOfPayment,ShipToPhoneNumber,TrackingNumber,ContactEMailAddress,ContactPhoneNumber,TransactionPeriod,TransactionYear,Carrier,CarrierService,JobNumber,Reference2,ExportDate,Exported,RetainageAmount,RetainageBilled,ContractDate,ScheduleOfValuesType,InvoiceReportID,InvoiceDetailReportID,InvoiceStyle,PreviousAmount,PreviousRetainage,UpdatedDate,OrderNumber,JobID,LocationID,SalespersonID,CreatedDate,CreatedBy,UpdatedBy,InvoiceFormat,MarketingCode,SalespersonName,ContactName,ContactFAX,TaxCode,TaxCodeDescription,DiscountType,Routing,StopNumber,InDispute,TaxIncluded,CustomerTaxID,CompanyTaxID,BillToAddress3,BillToAddress4,ShipToAddress3,ShipToAddress4,SalespersonName,Class,CurrencyCode"
    Private Const InvoiceSearchColumns As String = "InvoiceNumber, CustomerID, BillToName, ContactName, ContactEmailAddress, ContactPhoneNumber,PhoneDigits, BillToCity, BillToState, BillToCountry"
    ''' <summary>
    ''' A plain table name, unlike the derived tables for orders, POs and products, so no
    ''' StatusLabel is computed for invoices here.
    ''' </summary>
    Private Const InvoiceTableName As String = "Invoice"
#End Region

#Region "Order Panel Definitions"
    ''' <summary>
    ''' The leading comma lets this string be concatenated directly after another column list.
    ''' </summary>
    Private Const OrderFilterColumnsExtra As String = ",SalespersonName,Class,CurrencyCode"
    Private Const OrderFilterColumns As String = "OrderNumber,Type,OrderDate,EntryDate,EnteredBy,OrderStatus,StatusDate,StatusChangedBy,Completed,InvoiceFormat,Printed,PickTicketPrinted,ShippingDocumentPrinted,CreditApprovedBy,CreditApprovalDate,ShipVia,FOB,RequestedShipDate,ShipmentPromisedDate,DontShipBefore,DontShipAfter,QuotedDaysToShip,BackorderCriteria,ManualHold,HoldReleasedBy,HoldReleasedDate,LastShipmentDate,SoldToOverride,SoldToName,ShipToOverride,ShipToAttn,ShipToDescription,ShipWorkstationExportDate,PO,Taxable,TaxPct,FrtTaxPct,TaxPercentText,SchedSubTotal,SchedDiscountAmount,SchedSalesTax,SchedShippingCharge,SchedTotalAmount,SubTotal,DiscountType,InvoiceDiscountPct,DiscountAmount,SalesTax,TotalAmount,Reference,TermsDescription,SchedTermsDiscountAvailable,NextInvoiceNumber,ContractID,JobNumber,DeliveredTo,DeliveredBy,DeliveryDate,DeliveryMiles,NumberOfPackages,PackageWeight,ShippingInstructions,SpecialInstructions,Comment,LostBusinessCode,LostBusinessComment,Note,TrackingNumber,Reference2,ContactName,ContactPhoneNumber,ContactFax,ContactEMailAddress,PendingShippingCharges,AmtPaid,BankId,CCExpDate,CheckNo,DiscAmt,MethodOfPayment,ReadyToInvoice,InvoicingError,InvoicingErrorMessage,Carrier,CarrierService,NextShipmentNumber,MarketingCode,WorkFlowStatusChangedBy,WorkFlowStatusDate,BeingPickedBy,StopNumber,WebOrderNumber,WebOrderID,UpdatedBy,UpdatedDate,OriginType,OriginID,RelatedOrderNumber,BranchID,CustomerID,LocationID,TaxCatID,SoldToAddress,ShipToAddress,TotalShippingCharges,TermsCode,WorkFlowStatus,Route,TemplateID,WebOrder,SalespersonName,Class,CurrencyCode"
    ''' <summary>
    ''' StatusLabel is searchable because OrderTableName computes it, so searching for "Late" can
    ''' match overdue orders.
    ''' </summary>
    Private Const OrderSearchColumns As String = "OrderNumber, CustomerID, SoldToName, ContactName, ContactEmailAddress, ContactPhoneNumber,PhoneDigits, SoldToCity, SoldToState, SoldToCountry, StatusLabel"
    ''' <summary>
    ''' 'Late' uses ShipmentPromisedDate when it is set and falls back to RequestedShipDate
    ''' otherwise. Example: no promised date and a requested date two days ago gives DATEDIFF 2 &gt;
    ''' 0, so the order is 'Late'. A completed order, or one with both dates NULL, gets NULL.
    ''' </summary>
    Private Const OrderTableName As String = "(SELECT *,CASE WHEN Completed=0 AND DATEDIFF(d,COALESCE(ShipmentPromisedDate,RequestedShipDate),GETDATE())>0 THEN 'Late' ELSE NULL END AS StatusLabel FROM Orders) AS o"
    Private ReadOnly _OrderTimelineInfo As List(Of UnionTypeDefinition)
#End Region

#Region "PO Panel Definitions"
    Private Const POFilterColumnsExtra As String = ",ForeignApprovedInvoiceDiscountAmount,ForeignSubTotalAmountApproved,ForeignTotalAmount,ForeignTotalAmountApproved,ForeignTotalAmountInvoiced,ForeignTotalAmountOutstanding,ForeignTotalAmountReceived,ForeignTotalOtherAmount,ForeignSalesTax,ForeignSalesTaxAmountApproved,ShipToAddress3,ShipToAddress4,SupplierBillAddress1,SupplierBillAddress2,SupplierBillAddress3,SupplierBillAddress4,SupplierBillCity,SupplierBillState,SupplierBillZip,SupplierBillCountry,SupplierBillAddress,SupplierAddress3,SupplierAddress4,ExchangeRate,TaxIncluded,CurrencyCode,CompanyTaxID,SalesTax,SalesTaxAmountApproved"
    Private Const POFilterColumns As String = "ApprovedBy,ApprovedInvoiceDate,ApprovedInvoiceDiscountAmount,ApprovedInvoiceDiscountDate,ApprovedInvoiceDueDate,ApprovedInvoiceNumber,DateApproved,DateCompleted,DateEntered,DateIssued,DatePrinted,DateRequested,DontShipAfter,DontShipBefore,EnteredBy,FOB,IssuedBy,Notes,PONumber,POStatus,Printed,PromisedDate,RequestDate,RequestedBy,ShipToAddress1,ShipToAddress2,ShipToAttention,ShipToCity,ShipToCountry,ShipToName,ShipToOverride,ShipToState,ShipToZip,ShipVia,SpecialInstructions,StatusChangedBy,StatusDate,SubTotalAmountApproved,SupplierName,SupplierOverride,SupplierAddress1,SupplierAddress2,SupplierCity,SupplierState,SupplierZip,SupplierCountry,TaxExempt,TotalAmount,TotalAmountApproved,TotalAmountInvoiced,TotalAmountOutstanding,TotalAmountReceived,TotalOtherAmount,Type,Reference,RelatedDocument,VendCustID,Contact,Phone,FAX,Email,VendorID,SalesOrderNumber,SupplierAddress,ShipToAddress,Terms,VendorType,APAccountID,PurchaseAccountID,Warehouse,ForeignApprovedInvoiceDiscountAmount,ForeignSubTotalAmountApproved,ForeignTotalAmount,ForeignTotalAmountApproved,ForeignTotalAmountInvoiced,ForeignTotalAmountOutstanding,ForeignTotalAmountReceived,ForeignTotalOtherAmount,ForeignSalesTax,ForeignSalesTaxAmountApproved,ShipToAddress3,ShipToAddress4,SupplierBillAddress1,SupplierBillAddress2,SupplierBillAddress3,SupplierBillAddress4,SupplierBillCity,SupplierBillState,SupplierBillZip,SupplierBillCountry,SupplierBillAddress,SupplierAddress3,SupplierAddress4,ExchangeRate,TaxIncluded,CurrencyCode,CompanyTaxID,SalesTax,SalesTaxAmountApproved"
    Private Const POSearchColumns As String = "PONumber, VendorID, SupplierCity, SupplierState, SupplierZip, SupplierCountry, SalesOrderNumber, StatusLabel"
    ''' <summary>
    ''' Overdue needs POStatus to be neither 'C' nor 'X' and DateRequested to be before today. If
    ''' POStatus is NULL, both comparisons are unknown in SQL, so the label stays NULL.
    ''' </summary>
    Private Const POTableName As String = "(SELECT *,CASE WHEN POStatus<>'C' AND POStatus<>'X' AND DATEDIFF(d,DateRequested,GETDATE())>0 THEN 'Overdue' ELSE NULL END AS StatusLabel FROM PO) AS p"
    Private ReadOnly _POTimelineInfo As List(Of UnionTypeDefinition)
#End Region

#Region "PO Invoice Panel Definitions"
    Private Const POInvoiceFilterColumnsExtra As String = ",ForeignAmount,ForeignDiscountAmount,Balance,SupplierAddress3,SupplierAddress4,ShipToAddress3,ShipToAddress4,SalesTax,TaxIncluded,CurrencyName,CurrencyCode"
    Private Const POInvoiceFilterColumns As String = "Amount,DiscountAmount,DiscountDate,DueDate,FOB,InvoiceDate,InvoiceNumber,PONumber,ShipToAddress1,ShipToAddress2,ShipToAttention,ShipToCity,ShipToCountry,ShipToName,ShipToOverride,ShipToState,ShipToZip,ShipVia,SupplierAddress1,SupplierAddress2,SupplierCity,SupplierCountry,SupplierName,SupplierOverride,SupplierState,SupplierZip,TaxExempt,TransactionDate,TimeCreated,TimeModified,VendorID,SupplierAddress,ShipToAddress,Type,VendorType,Terms,APAccountID,Warehouse,ForeignAmount,ForeignDiscountAmount,Balance,SupplierAddress3,SupplierAddress4,ShipToAddress3,ShipToAddress4,SalesTax,TaxIncluded,CurrencyName,CurrencyCode"
    ''' <summary>
    ''' Search on PO invoices covers just these three identifier columns.
    ''' </summary>
    Private Const POInvoiceSearchColumns As String = "InvoiceNumber,PONumber,VendorID"
    Private Const POInvoiceTableName As String = "POInvoice"
#End Region

#Region "Product Panel Definitions"
    Private Const ProductAdditionalColumns As String = ""
    Private Const ProductFilterColumns As String = "ProductID,Unit,Weight,Length,VariableWeight,VariableLength,ProductPriceCategory,PriceByCategory,LeadTime,SalesCategory,Discontinued,CostMethod,ProductType,ControlType,AssemblyType,CountCycle,CreatedBy,UpdatedBy,Active,Note,Popup,Color,Height,Size,VariableHeight,VariableVolume,VariableWidth,Volume,Width,TechnicalSpecifications,WebAddress,Description,NotForResale,AvailOnWeb,ShipCompleteLots,PONote,POPopup,AltWeight,AltLength,AltHeight,AltWidth,AltVolume,InnerPackQty,OuterPackQty,SalesUnit,PurchaseUnit,PackageUnit,CreatedDate,UpdatedDate,LandedCostFactor,AltDescription,AlternateProductID,UPC,PiecesPerStockUnit,ProductClassID,ItemType,Keywords,ExternalDocument,AlternateUnit,AlternateUnitConversionFactor,PreferredVendorID,ListPrice,ListPriceType,ListPriceUnit,ListPriceTaxIncluded,Taxable"
    Private Const ProductSearchColumns As String = "ProductID, Description, AlternateProductID, ProductClassID, Keywords, UPC, StatusLabel"
    ''' <summary>
    ''' Keeps one row per product. ROW_NUMBER restarts for each GUIDProduct, ordered by WarehouseID,
    ''' and the outer WHERE rn=1 keeps the lowest warehouse, so LastCost, StdCost and UnitCost come
    ''' from that warehouse. A product with no warehouse rows still survives the LEFT JOINs as a
    ''' single row with NULL cost columns. StatusLabel checks Status=0 first, so an inactive
    ''' discontinued product reads 'Inactive'. TechSpec is exposed as varchar(max) under the name
    ''' TechnicalSpecifications.
    ''' </summary>
    Private Const ProductTableName As String = "(SELECT * FROM (SELECT Product.GUIDProduct,ProductID,Unit,Weight,Length,VariableWeight,VariableLength,ProductPriceCategory,PriceByCategory,LeadTime,SalesCategory,Discontinued,CostMethod,ProductType,InventoryControlType AS ControlType,AssemblyType,CountCycle,CreatedBy,UpdatedBy,Status AS Active,Product.Note,Popup,Color,Height,Size,VariableHeight,VariableVolume,VariableWidth,Volume,Width,CAST(TechSpec AS varchar(max)) AS TechnicalSpecifications,WebAddress,Product.Description,NotForResale,AvailOnWeb,ShipCompleteLots,PONote,POPopup,AltWeight,AltLength,AltHeight,AltWidth,AltVolume,InnerPackQty,OuterPackQty,SalesUnit,PurchaseUnit,PackageUnit,CreatedDate,UpdatedDate,LandedCostFactor,AltDescription,AlternateProductID,UPC,PiecesPerStockUnit,ProductClassID,ItemType,Keywords,ExternalDocument,AlternateUnit,AlternateUnitConversionFactor,PreferredVendorID,ListPrice,ListPriceType,ListPriceUnit,ListPriceTaxIncluded,Taxable,CASE WHEN Status=0 THEN 'Inactive' WHEN Discontinued=1 THEN 'Discontinued' ELSE NULL END AS StatusLabel,pw.GUIDWarehouse,pw.LastCost,pw.StdCost,pw.UnitCost,ROW_NUMBER() OVER (PARTITION BY Product.GUIDProduct ORDER BY w.WarehouseID) AS rn FROM Product LEFT JOIN tbProductWarehouse AS pw ON pw.GUIDProduct=Product.GUIDProduct LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=pw.GUIDWarehouse) AS t WHERE rn=1) AS p"
    Private ReadOnly _ProductTimelineInfo As List(Of UnionTypeDefinition)
#End Region

#Region "Transaction Panel Definitions"
    Private Const TransactionFilterColumns As String = "RegNumber,TransactionNumber,RegDate,TransactionDate,TransactionType,OpenedBy,Description,PostedToINV,PostedToINVBy,DatePostedToINV,Note,TransactionPeriod,TransactionYear,ParentRegNumber,VoidedDate,VoidedBy,VendorName,PONumber,Reference,Document,Warehouse,DestWarehouse"
    ''' <summary>
    ''' RegTrans is the composite register-transaction key built in TransactionTableName.
    ''' </summary>
    Private Const TransactionSearchColumns As String = "RegTrans,RegDesc,TransactionDate,StatusLabel"
    ''' <summary>
    ''' Maps each single-letter register source code to display text. Any code not listed passes
    ''' through unchanged.
    ''' </summary>
    Private Const TransactionRegDesc As String = "CASE TransactionType WHEN 'A' THEN 'Adjustment' WHEN 'I' THEN 'Issue' WHEN 'L' THEN 'Landed Cost' WHEN 'N' THEN 'Count' WHEN 'P' THEN 'Assembly' WHEN 'R' THEN 'Receipt' WHEN 'V' THEN 'Balance Adjustment' WHEN 'X' THEN 'Transfer' ELSE TransactionType END"
    ''' <summary>
    ''' RegTrans appends "-TransactionNumber" only when the register has some transaction numbered
    ''' other than 1. Example: register 42 with transactions 1 and 2 yields '42-1' and '42-2', while
    ''' register 43 with only transaction 1 yields '43'. tbWarehouse is joined twice, once for the
    ''' source warehouse and once for the destination. StatusLabel checks VoidedDate first, so a
    ''' voided unposted row reads 'Voided', and rows that are neither voided nor draft get an empty
    ''' string.
    ''' </summary>
    Private Const TransactionTableName As String = "(SELECT CAST(it.RegNumber AS varchar(10))+CASE WHEN EXISTS(SELECT * FROM tbINVTransaction WHERE RegNumber=ir.RegNumber AND TransactionNumber<>1) THEN '-'+CAST(it.TransactionNumber AS varchar(10)) ELSE '' END AS RegTrans,it.GUIDINVTransaction,it.RegNumber,it.TransactionNumber,it.VendorName,it.PONumber,it.Reference,it.Document,it.Description,it.Note,it.DocumentDate,ir.Source AS TransactionType,ir.RegDate,ir.TransactionDate,ir.OpenedBy,ir.PostedToINV,ir.PostedToINVBy,ir.DatePostedToINV,ir.ParentRegNumber,ir.TransactionPeriod,ir.TransactionYear,ir.VoidedDate,ir.VoidedBy,w.WarehouseID AS Warehouse,wt.WarehouseID AS DestWarehouse,CASE WHEN ir.VoidedDate IS NOT NULL THEN 'Voided' WHEN ir.PostedToINV=0 THEN 'Draft' ELSE '' END AS StatusLabel FROM tbINVTransaction AS it INNER JOIN tbINVRegister AS ir ON ir.RegNumber=it.RegNumber LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=it.GUIDWarehouse LEFT JOIN tbWarehouse AS wt ON wt.GUIDWarehouse=it.GUIDToWarehouse) AS r"
#End Region

#Region "Vendor Panel Definitions"
    Public Const VendorLocalFiltering As Boolean = False
    Private Const VendorFilterColumns As String = "VendorID,Name,Address1,Address2,Address3,Address4,City,State,Zip,Country,Phone,VendCustID,Salutation,FirstName,LastName,Suffix,Mobile,Pager,AltPhone,Fax,Email,Contact,AltContact,NameOnCheck,Notes,AccountNumber,Creditlimit,VendorTaxIdent,IsVendorEligibleFor1099,Balance,Active,TimeCreated,TimeModified,MiddleName,IsTaxOnTax,ShipAddress1,ShipAddress2,ShipAddress3,ShipAddress4,ShipCity,ShipState,ShipZip,ShipCountry,VendorType"
    Private Const VendorSearchColumns As String = "VendorID,Address1,Name,City,State,Zip,Country,Type,Phone,PhoneDigits,StatusLabel,CurrencyCode"
    ''' <summary>
    ''' The LEFT JOINs keep vendors that have no vendor type or currency, with NULL VendorType or
    ''' CurrencyCode. StatusLabel is 'Inactive' only when Active=0.
    ''' </summary>
    Private Const VendorTableName As String = "(SELECT v.*,vt.Name AS VendorType,c.CurrencyCode,CASE WHEN v.Active=0 THEN 'Inactive' ELSE NULL END AS StatusLabel FROM tbVendor AS v LEFT JOIN tbVendorType AS vt ON vt.GUIDVendorType=v.GUIDVendorType LEFT JOIN tbCurrency AS c ON c.GUIDCurrency=v.GUIDCurrency) AS v"
    Private ReadOnly _VendorTimelineInfo As List(Of UnionTypeDefinition)
#End Region

    ''' <summary>
    ''' Returns the number of activities matching the search terms and filter, for the same source
    ''' the list method pages through. No extra join condition and no parameters are passed. The
    ''' count comes back boxed in Task(Of Object).
    ''' </summary>
    Public Function GetActivityCountAsync(ByVal SearchTerms As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of Object)

        Return GetTableCountAsync(SearchTerms, FilterExpression, ActivitySearchColumns, ActivityAdditionalColumns, "", Nothing, ActivityTableName, False, CancellationToken)

    End Function

    ''' <summary>
    ''' Start and Count select the page window, and the sort is on ActivityID in the direction given
    ''' by SortAscending. The parameter list is passed as Nothing typed as List(Of
    ''' IDbDataParameter), so the call binds by that parameter type.
    ''' </summary>
    Public Function GetActivityListAsync(ByVal Start As Integer, ByVal Count As Integer, ByVal SortAscending As Boolean, ByVal SearchTerms As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of List(Of ListItem))

        Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, ActivitySearchColumns, "ActivityID", ActivityPanelColumns, ActivityAdditionalColumns, "", "", CType(Nothing, List(Of IDbDataParameter)), ActivityTableName, False, False, CancellationToken)

    End Function

    ''' <summary>
    ''' Filter columns are resolved against the derived activity table, so computed and aliased
    ''' names such as RelatedItemEmail are available.
    ''' </summary>
    Public Function GetActivityFilterColumnsAsync(ByVal CancellationToken As CancellationToken) As Task(Of DataTable)

        Return GetTableFilterColumnsAsync(ActivityTableName, ActivityFilterColumns, False, CancellationToken)

    End Function

    Private Shared Function GetActivityTimelineInfo() As List(Of UnionTypeDefinition)
        Dim TypeCollection As New List(Of UnionTypeDefinition)
        Dim columnMap As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
        Dim noteCols As List(Of String)
        Dim tblFrom As String

        With columnMap
            .Add("RecordType", "DocType")
            .Add("GUID", "GUIDNotes")
            .Add("SortTimestamp", "DateAdded")
            .Add("Note", Nothing)
            .Add("AddedBy", Nothing)
            .Add("ReminderDate", Nothing)
            .Add("AssignedTo", Nothing)
            ' Evaluates to 1 only when the reminder time has passed and the note is not completed.
            ' A NULL ReminderDate makes the comparison unknown, so the result is 0.
            .Add("ReminderOverdue", "CAST(CASE WHEN ReminderDate < GETDATE() AND Completed=0 THEN 1 ELSE 0 END AS bit)")
            .Add("NoteCompleted", "Completed")
            .Add("Priority", Nothing)
            .Add("EmailSubject", Nothing)
            .Add("EmailTo", Nothing)
            .Add("EmailFrom", Nothing)
            ' SELECT 1 WHERE EXISTS returns no row when no document links to this note, and the
            ' scalar subquery is then NULL. COALESCE turns that NULL into 0 before the cast, so
            ' the bit is never NULL.
            .Add("HasAttachment", "CAST(COALESCE((SELECT 1 WHERE EXISTS(SELECT * FROM tbDocument WHERE GUIDLink=n.GUIDNotes And LinkType=n.DocType)),0) AS bit)")
        End With
        noteCols = New List(Of String)
        With noteCols
            .Add("Note")
            .Add("EmailSubject")
            .Add("EmailTo")
            .Add("EmailFrom")
        End With
        ' The text after FROM, including its WHERE clause. It keeps only notes linked to
        ' @GUIDIssue whose DocType is 'E' or 'N' and whose NoteType is 'S'; String.Format places
        ' 'S' into the SQL as a literal.
        tblFrom = String.Format("tbNotes n WHERE [GUIDLink]=@GUIDIssue AND DocType IN ('E','N') AND NoteType='{0}'", "S")
        TypeCollection.Add(New UnionTypeDefinition("N", "Notes and Email", tblFrom, columnMap, noteCols))


        'Log Items
        columnMap = New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
        With columnMap
            ' The literal 'L' matches the "L" type code passed to the UnionTypeDefinition below,
            ' so every log row is tagged with its type.
            .Add("RecordType", "'L'")
            ' Log rows carry the issue's GUID, not a per-entry key, so all entries of one issue
            ' share this value.
            .Add("GUID", "[GUIDIssue]")
            .Add("SortTimestamp", "l.[DateTime]")
            .Add("ChangedBy", "l.[ChangedBy]")
            .Add("DataChanged", "l.[DataChanged]")
            .Add("ChangedFrom", "l.[ChangedFrom]")
            .Add("ChangedTo", "l.[ChangedTo]")
            .Add("Note", "l.[Note]")
        End With
        noteCols = New List(Of String)
        With noteCols
            .Add("l.[ChangedBy]")
            .Add("l.[DataChanged]")
            .Add("l.[ChangedFrom]")
            .Add("l.[ChangedTo]")
            .Add("l.[Note]")
        End With
        ' tbIssueStatusCode is LEFT JOINed, so log entries without a status code are still
        ' included.
        tblFrom = "[tbIssueLog] l LEFT JOIN [tbIssueStatusCode] c ON c.[GUIDStatusCode]=l.[GUIDStatusCode] WHERE [GUIDIssue]=@GUIDIssue"
        TypeCollection.Add(New UnionTypeDefinition("L", "Log Items", tblFrom, columnMap, noteCols))

        Return TypeCollection
    End Function

    ''' <summary>
    ''' Turns the activity timeline definitions into string pairs via GetTimelineTypes.
    ''' </summary>
    Public Function GetActivityTimelineTypes() As List(Of Tuple(Of String, String))

        Return GetTimelineTypes(_ActivityTimelineInfo)

    End Function

    Public Function GetCustomerCountAsync(ByVal SearchTerms As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of Object)
        Dim FilterJoin As String = ""
        Dim FilterParameters As List(Of IDbDataParameter) = Nothing

        If m_User.RestrictBySalesperson Then
            FilterJoin = String.Format("{0}=@SalespersonPK", "GUIDSalesperson")
            FilterParameters = New List(Of IDbDataParameter) From {
                New SqlParameter("@SalespersonPK", m_User.SalespersonPK)
            }
        End If

        Return GetTableCountAsync(SearchTerms, FilterExpression, CustomerSearchColumns, CustomerAdditionalColumns, FilterJoin, FilterParameters, CustomerTableName, Common.IsVELVATRA(), CancellationToken)
    End Function

    Public Function GetCustomerListAsync(ByVal Start As Integer, ByVal Count As Integer, ByVal SortAscending As Boolean, ByVal SearchTerms As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of List(Of ListItem))
        Dim FilterJoin As String = ""
        Dim FilterParameters As List(Of IDbDataParameter) = Nothing
        Dim PostProcessor As ListPostProcessor = Nothing
        ' Clone returns Object, so CType turns it back into String(). The copy is what the
        ' permission branch below may change.
        Dim PanelColumns As String() = CType(CustomerPanelColumns.Clone(), String())

        If m_User.RestrictBySalesperson Then
            FilterJoin = String.Format("{0}=@SalespersonPK", "GUIDSalesperson")
            FilterParameters = New List(Of IDbDataParameter) From {
                New SqlParameter("@SalespersonPK", m_User.SalespersonPK)
            }
        End If

        If m_User.GetAccessPermission("CustomerInfo", "CreditInfo") = Common.AccessPermissionType.NoPermission Then
            ' Blanks the third panel column for users with no credit-info permission, so that slot
            ' comes back as NULL. This branch also skips the multicurrency post processor, so no
            ' balance text is built for these users. The change is written into a per-call copy,
            ' not into the Shared array itself.
            PanelColumns(2) = "NULL"
        ElseIf m_User.Company.IsMulticurrencyEnabled Then
            ' AddressOf binds the instance method, so the delegate runs against this Queries
            ' object when GetListAsync invokes it.
            PostProcessor = AddressOf CustomerListPostProcessor
        End If

        ' Passes the same FilterJoin and FilterParameters as the count method and sorts on
        ' CustomerSortColumn. PostProcessor is Nothing unless the multicurrency branch above ran.
        Return GetListAsync(Start, Count, SortAscending, SearchTerms, FilterExpression, CustomerSearchColumns, CustomerSortColumn, PanelColumns, CustomerAdditionalColumns, "", FilterJoin, FilterParameters, CustomerTableName, False, Common.IsVELVATRA(), PostProcessor, CancellationToken)
    End Function

    ''' <summary>
    ''' Replaces the numeric UpperRight column with text made of the currency code and the amount.
    ''' Example: CurrencyCode "USD" and UpperRight 1234.5 give "USD 1,234.50". A NULL amount formats
    ''' as empty, giving "USD ". The table must already have CurrencyCode and a decimal UpperRight
    ''' column, or Field throws.
    ''' </summary>
    Private Sub CustomerListPostProcessor(Table As System.Data.DataTable)
        Dim row As DataRow

        Table.Columns.Add("BalDueStr", GetType(String))
        For Each row In Table.Rows
            row("BalDueStr") = String.Format("{0} {1:#,0.00}", row.Field(Of String)("CurrencyCode"), row.Field(Of Decimal?)("UpperRight"))
        Next

        ' The old column has to be removed before the rename, because a DataTable rejects two
        ' columns with the same name.
        Table.Columns.Remove("UpperRight")
        Table.Columns("BalDueStr").ColumnName = "UpperRight"
    End Sub

    ''' <summary>
    ''' Builds the filterable column list for the customer list based on the current user's
    ''' permissions.
    ''' </summary>
    Public Function GetCustomerFilterColumnsAsync(ByVal CancellationToken As CancellationToken) As Task(Of DataTable)
        Dim ColumnList As String

        If m_User.GetAccessPermission("CustomerInfo", "CreditInfo") = Common.AccessPermissionType.NoPermission Then
            ' BalDue sits in the middle of the list, so it is preceded by a comma, and this
            ' removes the name together with its separator. Users without credit-info permission
            ' therefore cannot filter on the balance.
            ColumnList = CustomerFilterColumns.Replace(",BalDue", "")
        Else
            ColumnList = CustomerFilterColumns
        End If
        Return GetTableFilterColumnsAsync(CustomerTableName, ColumnList, Common.IsVELVATRA(), CancellationToken)
    End Function
End Class
End Namespace
