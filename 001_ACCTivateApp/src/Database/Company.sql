-- Company database procedures, in PostgreSQL form for the SQL Server stand-in (stubs/SqlServer);
-- the tables are in _AcctIntacct.ini. A T-SQL procedure is a function here with its parameters in
-- the same order, its OUTPUT parameters as OUT parameters.
-- GetNextNumber @NumberType, @NextNumber OUTPUT: hands out the next number of a type, as
-- Prefix + NextNumber padded with zeros to the digit count of HighNumber + Suffix, and advances
-- the counter (back to LowNumber after HighNumber unless NoWrap).
CREATE FUNCTION GetNextNumber(NumberType varchar, OUT NextNumber varchar) LANGUAGE plpgsql AS $$
DECLARE
  n tbNumbers%ROWTYPE;
  width integer;
BEGIN
  SELECT * INTO n FROM tbNumbers t WHERE t.NumberType = GetNextNumber.NumberType FOR UPDATE;
  IF NOT FOUND THEN RETURN; END IF;
  width := floor(log10(n.HighNumber) + 1);
  NextNumber := COALESCE(n.Prefix, '') || COALESCE(right(repeat('0', width) || n.NextNumber, width), n.NextNumber::text) || COALESCE(n.Suffix, '');
  UPDATE tbNumbers t SET NextNumber = CASE WHEN n.NextNumber >= n.HighNumber AND COALESCE(n.NoWrap, 0) = 0 THEN n.LowNumber ELSE n.NextNumber + 1 END
    WHERE t.NumberType = n.NumberType;
END$$;
-- The number series of the documents that the program numbers: sales orders, shipments, pick
-- lists, inventory sessions (register numbers, digits only), lot traces and Intacct journals.
INSERT INTO tbNumbers (NumberType, NextNumber, LowNumber, HighNumber, NoWrap) VALUES ('SalesOrder', 1, 1, 999999, 0),
  ('Shipment', 1, 1, 999999, 0), ('Picklist', 1, 1, 999999, 0), ('Inventory', 1, 1, 999999, 0), ('Trace', 1, 1, 999999, 0), ('Journal', 1, 1, 999999, 0);
-- CustomerCreditStatus: a customer's credit status, '' when nothing holds its orders (the 940
-- export sends an order when this is '' or the order's credit was approved); in its plainest form
-- the customer's credit hold.
CREATE VIEW CustomerCreditStatus AS
  SELECT GUIDCustomer, CustId, (CASE WHEN COALESCE(CreditHold, 0) <> 0 THEN 'Credit Hold' ELSE '' END)::citext AS CreditStatus
  FROM tbCustomer;

-- ImpExpDocumentColumn: the columns of the import/export documents, as the imports read them.
CREATE VIEW ImpExpDocumentColumn AS SELECT * FROM tbImpExpDocumentColumn;

-- fnCustomerFullName(GUIDCustomer): the name a customer goes by: its Name, else its company name,
-- else its first, middle and last names.
CREATE FUNCTION fnCustomerFullName(GUIDCustomer uuid) RETURNS citext LANGUAGE sql STABLE AS $$
  SELECT COALESCE(NULLIF(c.Name, ''), NULLIF(c.CompanyName, ''), concat_ws(' ', c.FirstName, c.MiddleName, c.LastName))::citext
  FROM tbCustomer c WHERE c.GUIDCustomer = fnCustomerFullName.GUIDCustomer
$$;

-- ProductAltUnit: each product's units with their factors (and factor basis and discreteness)
-- to its stocking unit, the stocking unit itself with factor 1.
CREATE VIEW ProductAltUnit AS
  SELECT p.GUIDProduct, p.Unit AS StockingUnits, p.Unit, 1::numeric AS Factor, NULL AS FactorBasis, NULL AS Discrete FROM tbProduct p
  UNION ALL SELECT p.GUIDProduct, pu.BaseUnit, pu.Unit, pu.Factor, pu.FactorBasis, pu.Discrete
  FROM tbProduct p INNER JOIN tbProductUnit pu ON pu.BaseUnit = p.Unit AND pu.Unit <> p.Unit;

-- ProductAltID: each product's alternate ID and UPC (tbProductAlt, XrefType ALT and UPC, the
-- primary one first; the UPC else the product's own).
CREATE VIEW ProductAltID AS
  SELECT p.GUIDProduct,
    (SELECT a.AltProductID FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'ALT' ORDER BY a."primary" DESC LIMIT 1) AS AlternateProductID,
    COALESCE((SELECT a.AltProductID FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'UPC' ORDER BY a."primary" DESC LIMIT 1), p.UPC) AS UPC
  FROM tbProduct p;

-- INVTransactionDetail: the inventory transaction lines with their lot/serial number and the
-- name of their transaction type.
CREATE VIEW INVTransactionDetail AS
  SELECT itd.*, ls.Number AS LotNumber,
    CASE itd.TransactionType WHEN 'A' THEN 'Adjustment' WHEN 'P' THEN 'Assembly' WHEN 'C' THEN 'Assembly Component'
      WHEN 'V' THEN 'Balance Adjustment' WHEN 'N' THEN 'Count' WHEN 'I' THEN 'Issue' WHEN 'L' THEN 'Landed Cost'
      WHEN 'R' THEN 'Receipt' WHEN 'X' THEN 'Transfer' END AS TransactionTypeDescription
  FROM tbINVTransactionDetail itd LEFT JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = itd.GUIDINVLotSerial;

-- Picklist: the pick lists with the name of their status and their warehouse's ID.
CREATE VIEW Picklist AS
  SELECT pl.*, (CASE pl.PicklistStatus WHEN 'O' THEN 'Ready to Pick' WHEN 'B' THEN 'In Progress' WHEN 'H' THEN 'On Hold'
      WHEN 'C' THEN 'Picked' WHEN 'P' THEN 'Partially Invoiced' WHEN 'I' THEN 'Invoiced' WHEN 'X' THEN 'Cancelled' ELSE '' END)::citext AS StatusDescription,
    w.WarehouseID AS Warehouse
  FROM tbPicklist pl LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = pl.GUIDWarehouse;

-- PODetail: the PO lines with their product's ID and unit, and the quantity still to receive:
-- what was ordered less the posted receipts, not below 0.
CREATE VIEW PODetail AS
  SELECT pod.*, p.ProductID, p.Unit, GREATEST(COALESCE(pod.QuantityOrdered, 0) - COALESCE((SELECT SUM(itd.Quantity) FROM tbINVTransactionDetail itd
    WHERE itd.GUIDPODetail = pod.GUIDPODetail AND itd.PostedToINV = 1), 0), 0) AS QuantityOutstanding
  FROM tbPODetail pod LEFT JOIN tbProduct p ON p.GUIDProduct = pod.GUIDProduct;

-- fnCustomerHoldStatus(GUIDCustomer, Extra, GUIDOrderToIgnore): 3 credit hold, 2 an invoice past due,
-- 1 over its credit limit with Extra and its open orders (but the one ignored), else 0; -1 for an
-- unknown customer.
CREATE FUNCTION fnCustomerHoldStatus(GUIDCustomer uuid, Extra numeric, GUIDOrderToIgnore uuid) RETURNS integer LANGUAGE sql STABLE AS $$
  SELECT COALESCE((SELECT CASE WHEN COALESCE(c.CreditHold, 0) <> 0 THEN 3
    WHEN EXISTS (SELECT 1 FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer AND i.DueDate < localtimestamp AND i.TotalAmount > COALESCE(i.AmtPaid, 0)) THEN 2
    WHEN COALESCE(c.CreditLimit, 0) > 0 AND COALESCE(Extra, 0)
      + COALESCE((SELECT SUM(i.TotalAmount - COALESCE(i.AmtPaid, 0)) FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer), 0)
      + COALESCE((SELECT SUM(o.TotalAmount - COALESCE(o.AmtPaid, 0)) FROM tbOrders o WHERE o.GUIDCustomer = c.GUIDCustomer AND o.Type = 'O'
          AND COALESCE(o.Completed, 0) = 0 AND o.GUIDOrder IS DISTINCT FROM GUIDOrderToIgnore), 0) > c.CreditLimit THEN 1
    ELSE 0 END FROM tbCustomer c WHERE c.GUIDCustomer = fnCustomerHoldStatus.GUIDCustomer), -1)
$$;

-- The browser's lists and details read these views: each table with the IDs, names and amounts
-- of the records it points to; Foreign amounts are in the document's currency (divided by its
-- exchange rate).
CREATE VIEW Customer AS
  SELECT c.*, fnCustomerFullName(c.GUIDCustomer) AS FullName, cur.CurrencyCode,
    (SELECT SUM(i.TotalAmount - COALESCE(i.AmtPaid, 0)) FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer) AS BalDue,
    concat_ws(E'\n', c.Address, c.Address2, c.Address3, c.Address4, concat_ws(' ', c.City, c.State, c.Zip), c.Country)::citext AS FullAddress,
    ci.WebAddress, ci.DateOpened, ci.LastCreditReview, ci.OwnershipStyle, ci.AnnualSales, ci.CreditRating, ci.CreditRatingSource, ci.ClosingAgeHistory,
    ci.PriceCode, ci.TradeDiscountPct, ci.InvoiceText, ci.Login, ci.DefaultReference, ci.DefaultReference2, ci.AlternateCustomerID, ci.MarketingCode,
    ci.IgnoreOverdueInvoices, ci.WebCustomerID, gl.Account AS ARAcntId, b.BranchID, b.Name AS BranchName, ct.CustomerType, sp.SalespersonID,
    sp.Name AS SalespersonName, rc.CustId AS ReferredBy, tc.Name AS TaxCodeName, tc.Description AS TaxCodeDescription, tc.Taxable, t.TermsCode,
    cur.CurrencyCode AS CurrencyName, tpl.TemplateID, sa.CustId AS SyncAsCustomerID,
    (SELECT COUNT(*) FROM tbOrders o WHERE o.GUIDCustomer = c.GUIDCustomer AND o.Type = 'O')::integer AS OrderCount,
    (SELECT MAX(o.OrderDate) FROM tbOrders o WHERE o.GUIDCustomer = c.GUIDCustomer AND o.Type = 'O') AS LastSalesOrderDate,
    (SELECT MIN(i.InvoiceDate) FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer) AS FirstInvoiceDate,
    (SELECT AVG(date_part('day', p.TxnDate - i.InvoiceDate))::numeric FROM tbInvoice i INNER JOIN tbCustomerPaymentInvoice cpi ON cpi.GUIDInvoice = i.GUIDInvoice
      INNER JOIN tbCustomerPayment p ON p.GUIDCustomerPayment = cpi.GUIDCustomerPayment WHERE i.GUIDCustomer = c.GUIDCustomer) AS AvgCollectionDays
  FROM tbCustomer c LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency LEFT JOIN tbCustomerInfo ci ON ci.GUIDCustomer = c.GUIDCustomer
    LEFT JOIN tbBranch b ON b.GUIDBranch = ci.GUIDBranch LEFT JOIN tbGLAccount gl ON gl.GUIDAccount = b.GUIDARAccount
    LEFT JOIN tbCustomerTypeInfo ct ON ct.GUIDCustomerType = c.GUIDCustomerType LEFT JOIN tbSalespersonInfo sp ON sp.GUIDSalesperson = c.GUIDSalesperson
    LEFT JOIN tbCustomer rc ON rc.GUIDCustomer = ci.GUIDReferredBy LEFT JOIN tbTaxCode tc ON tc.GUIDTaxCode = c.GUIDTaxCode
    LEFT JOIN tbTermsCode t ON t.GUIDTerms = c.GUIDTerms LEFT JOIN tbImport tpl ON tpl.GUIDTemplate = ci.GUIDTemplate
    LEFT JOIN tbCustomer sa ON sa.GUIDCustomer = c.SyncAsGUIDCustomer;

CREATE VIEW Invoice AS
  SELECT i.*, i.TotalAmount - COALESCE(i.AmtPaid, 0) AS Balance, right(repeat('0', 40) || i.InvoiceNumber, 40)::citext AS InvoiceNumberSort,
    concat_ws(E'\n', i.BillToAddress1, i.BillToAddress2, i.BillToAddress3, i.BillToAddress4, concat_ws(' ', i.BillToCity, i.BillToState, i.BillToZip), i.BillToCountry)::citext AS BillToAddress,
    concat_ws(E'\n', i.ShipToAddress1, i.ShipToAddress2, i.ShipToAddress3, i.ShipToAddress4, concat_ws(' ', i.ShipToCity, i.ShipToState, i.ShipToZip), i.ShipToCountry)::citext AS ShipToAddress,
    COALESCE(i.SubTotal / NULLIF(i.ExchangeRate, 0), i.SubTotal) AS ForeignSubTotal,
    COALESCE(i.DiscountAmount / NULLIF(i.ExchangeRate, 0), i.DiscountAmount) AS ForeignDiscountAmount,
    COALESCE(i.SalesTax / NULLIF(i.ExchangeRate, 0), i.SalesTax) AS ForeignSalesTax,
    COALESCE(i.ShippingCharge / NULLIF(i.ExchangeRate, 0), i.ShippingCharge) AS ForeignShippingCharge,
    COALESCE(i.TotalAmount / NULLIF(i.ExchangeRate, 0), i.TotalAmount) AS ForeignTotalAmount,
    COALESCE(i.DiscountAvailable / NULLIF(i.ExchangeRate, 0), i.DiscountAvailable) AS ForeignDiscountAvailable,
    COALESCE(i.AmtPaid / NULLIF(i.ExchangeRate, 0), i.AmtPaid) AS ForeignAmtPaid,
    COALESCE((i.TotalAmount - COALESCE(i.AmtPaid, 0)) / NULLIF(i.ExchangeRate, 0), i.TotalAmount - COALESCE(i.AmtPaid, 0)) AS ForeignBalance,
    cur.CurrencyCode, cur.CurrencyCode AS CurrencyName, cl.FullName AS Class
  FROM tbInvoice i LEFT JOIN tbCustomer c ON c.GUIDCustomer = i.GUIDCustomer LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency
    LEFT JOIN tbClass cl ON cl.GUIDClass = i.GUIDClass;

CREATE VIEW InvoiceDetail AS SELECT * FROM tbInvoiceDetail;

CREATE VIEW Orders AS
  SELECT o.*, c.CustId AS CustomerID, cur.CurrencyCode,
    (CASE o.OrderStatus WHEN 'Q' THEN 'Quote' WHEN '?' THEN 'Rejected' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'K' THEN 'Backordered' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END)::citext AS OrderStatusDescription,
    concat_ws(E'\n', o.SoldToAddress1, o.SoldToAddress2, o.SoldToAddress3, o.SoldToAddress4, concat_ws(' ', o.SoldToCity, o.SoldToState, o.SoldToZip), o.SoldToCountry)::citext AS SoldToAddress,
    concat_ws(E'\n', o.ShipToAddress1, o.ShipToAddress2, o.ShipToAddress3, o.ShipToAddress4, concat_ws(' ', o.ShipToCity, o.ShipToState, o.ShipToZip), o.ShipToCountry)::citext AS ShipToAddress,
    COALESCE((SELECT SUM(i.ShippingCharge) FROM tbInvoice i WHERE i.GUIDOrder = o.GUIDOrder), 0) + COALESCE(o.PendingShippingCharges, 0) AS TotalShippingCharges,
    ro.OrderNumber AS RelatedOrderNumber, b.BranchID, cs.LocationID, tcat.TaxCatID, t.TermsCode, w.Description AS WorkFlowStatus, r.Route, tpl.TemplateID,
    (CASE WHEN o.WebOrderNumber IS NULL THEN 0 ELSE 1 END)::smallint AS WebOrder, sp.Name AS SalespersonName, cl.FullName AS Class
  FROM tbOrders o LEFT JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency
    LEFT JOIN tbOrders ro ON ro.GUIDOrder = o.GUIDRelatedOrder LEFT JOIN tbBranch b ON b.GUIDBranch = o.GUIDBranch LEFT JOIN tbCustomerShip cs ON cs.GUIDLocation = o.GUIDLocation
    LEFT JOIN tbTaxCategory tcat ON tcat.GUIDTaxCategory = o.GUIDTaxCategory LEFT JOIN tbTermsCode t ON t.GUIDTerms = o.GUIDTerms
    LEFT JOIN tbOrderWorkFlowStatus w ON w.GUIDOrderWorkFlowStatus = o.GUIDOrderWorkFlowStatus LEFT JOIN tbRoute r ON r.GUIDRoute = o.GUIDRoute
    LEFT JOIN tbImport tpl ON tpl.GUIDTemplate = o.GUIDTemplate LEFT JOIN tbSalespersonInfo sp ON sp.GUIDSalesperson = o.GUIDSalesperson
    LEFT JOIN tbClass cl ON cl.GUIDClass = o.GUIDClass;

CREATE VIEW PO AS
  SELECT p.*, v.VendorID, v.Name AS SupplierName, v.Address1 AS SupplierAddress1, v.Address2 AS SupplierAddress2, v.City AS SupplierCity, v.State AS SupplierState,
    v.Zip AS SupplierZip, v.Country AS SupplierCountry, o.OrderNumber AS SalesOrderNumber, cur.CurrencyCode,
    (CASE p.POStatus WHEN 'E' THEN 'Entered' WHEN 'Q' THEN 'Quote' WHEN 'A' THEN 'Pending Approval' WHEN 'I' THEN 'Issued' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END)::citext AS POStatusDescription,
    v.Address3 AS SupplierAddress3, v.Address4 AS SupplierAddress4, v.VendCustID, vt.Name AS VendorType, t.TermsCode AS Terms, ap.Account AS APAccountID, pa.Account AS PurchaseAccountID, w.WarehouseID AS Warehouse,
    v.Address1 AS SupplierBillAddress1, v.Address2 AS SupplierBillAddress2, v.Address3 AS SupplierBillAddress3, v.Address4 AS SupplierBillAddress4,
    v.City AS SupplierBillCity, v.State AS SupplierBillState, v.Zip AS SupplierBillZip, v.Country AS SupplierBillCountry,
    concat_ws(E'\n', v.Address1, v.Address2, v.Address3, v.Address4, concat_ws(' ', v.City, v.State, v.Zip), v.Country)::citext AS SupplierAddress,
    concat_ws(E'\n', v.Address1, v.Address2, v.Address3, v.Address4, concat_ws(' ', v.City, v.State, v.Zip), v.Country)::citext AS SupplierBillAddress,
    concat_ws(E'\n', p.ShipToAddress1, p.ShipToAddress2, p.ShipToAddress3, p.ShipToAddress4, concat_ws(' ', p.ShipToCity, p.ShipToState, p.ShipToZip), p.ShipToCountry)::citext AS ShipToAddress,
    COALESCE(p.TotalAmount / NULLIF(p.ExchangeRate, 0), p.TotalAmount) AS ForeignTotalAmount,
    COALESCE(p.TotalAmountApproved / NULLIF(p.ExchangeRate, 0), p.TotalAmountApproved) AS ForeignTotalAmountApproved,
    COALESCE(p.SubTotalAmountApproved / NULLIF(p.ExchangeRate, 0), p.SubTotalAmountApproved) AS ForeignSubTotalAmountApproved,
    COALESCE(p.ApprovedInvoiceDiscountAmount / NULLIF(p.ExchangeRate, 0), p.ApprovedInvoiceDiscountAmount) AS ForeignApprovedInvoiceDiscountAmount,
    COALESCE(p.TotalAmountInvoiced / NULLIF(p.ExchangeRate, 0), p.TotalAmountInvoiced) AS ForeignTotalAmountInvoiced,
    COALESCE(p.TotalAmountReceived / NULLIF(p.ExchangeRate, 0), p.TotalAmountReceived) AS ForeignTotalAmountReceived,
    COALESCE(p.TotalAmountOutstanding / NULLIF(p.ExchangeRate, 0), p.TotalAmountOutstanding) AS ForeignTotalAmountOutstanding,
    COALESCE(p.TotalOtherAmount / NULLIF(p.ExchangeRate, 0), p.TotalOtherAmount) AS ForeignTotalOtherAmount,
    COALESCE(p.SalesTax / NULLIF(p.ExchangeRate, 0), p.SalesTax) AS ForeignSalesTax,
    COALESCE(p.SalesTaxAmountApproved / NULLIF(p.ExchangeRate, 0), p.SalesTaxAmountApproved) AS ForeignSalesTaxAmountApproved
  FROM tbPO p LEFT JOIN tbVendor v ON v.GUIDVendor = p.GUIDVendor LEFT JOIN tbOrders o ON o.GUIDOrder = p.GUIDOrder LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = v.GUIDCurrency
    LEFT JOIN tbVendorType vt ON vt.GUIDVendorType = v.GUIDVendorType LEFT JOIN tbTermsCode t ON t.GUIDTerms = p.GUIDTerms
    LEFT JOIN tbGLAccount ap ON ap.GUIDAccount = p.GUIDAPAccount LEFT JOIN tbGLAccount pa ON pa.GUIDAccount = p.GUIDPurchaseAccount LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = p.GUIDWarehouse;

CREATE VIEW POInvoice AS
  SELECT i.*, v.Name AS SupplierName, p.PONumber, cur.CurrencyCode, cur.CurrencyCode AS CurrencyName,
    v.Address1 AS SupplierAddress1, v.Address2 AS SupplierAddress2, v.Address3 AS SupplierAddress3, v.Address4 AS SupplierAddress4,
    v.City AS SupplierCity, v.State AS SupplierState, v.Zip AS SupplierZip, v.Country AS SupplierCountry,
    concat_ws(E'\n', v.Address1, v.Address2, v.Address3, v.Address4, concat_ws(' ', v.City, v.State, v.Zip), v.Country)::citext AS SupplierAddress,
    concat_ws(E'\n', i.ShipToAddress1, i.ShipToAddress2, i.ShipToAddress3, i.ShipToAddress4, concat_ws(' ', i.ShipToCity, i.ShipToState, i.ShipToZip), i.ShipToCountry)::citext AS ShipToAddress,
    vt.Name AS VendorType, t.TermsCode AS Terms, ap.Account AS APAccountID, w.WarehouseID AS Warehouse,
    COALESCE(i.Amount / NULLIF(i.ExchangeRate, 0), i.Amount) AS ForeignAmount,
    COALESCE(i.DiscountAmount / NULLIF(i.ExchangeRate, 0), i.DiscountAmount) AS ForeignDiscountAmount
  FROM tbPOInvoice i LEFT JOIN tbVendor v ON v.GUIDVendor = i.GUIDVendor LEFT JOIN tbPO p ON p.GUIDPO = i.GUIDPO LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = v.GUIDCurrency
    LEFT JOIN tbVendorType vt ON vt.GUIDVendorType = v.GUIDVendorType LEFT JOIN tbTermsCode t ON t.GUIDTerms = i.GUIDTerms
    LEFT JOIN tbGLAccount ap ON ap.GUIDAccount = i.GUIDAPAccount LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = i.GUIDWarehouse;

-- Product: a product's UPC is its UPC alternate ID, else its own.
CREATE VIEW Product AS
  SELECT (jsonb_populate_record(p, jsonb_build_object('upc', COALESCE((SELECT min(a.AltProductID) FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'UPC'), p.UPC)))).*,
    pc.ProductClassID, v.VendorID AS PreferredVendorID,
    (SELECT min(a.AltProductID) FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'ALT') AS AlternateProductID,
    (CASE p.MaintainInventoryType WHEN 0 THEN 'Non-inventoried' WHEN 1 THEN 'Inventoried' WHEN 2 THEN 'Drop Ship only' WHEN 3 THEN 'Special Order only'
      WHEN 100 THEN 'Labor' WHEN 101 THEN 'Other charge' WHEN 102 THEN 'Shipping' END)::citext AS ItemType
  FROM tbProduct p LEFT JOIN tbProductClass pc ON pc.GUIDProductClass = p.GUIDProductClass LEFT JOIN tbVendor v ON v.GUIDVendor = p.GUIDPreferredVendor;

-- ProductAnalysisByMonth: each product's shipments due in each warehouse, by the month (its last
-- day) they were due in: the lines of sales orders due to ship (by the date promised, else the one
-- requested), on time when a shipment of the line went by then; the lines of POs due to come in
-- (by the date promised, else the one requested), on time when a posted receipt of the line came by then.
CREATE VIEW ProductAnalysisByMonth AS
  SELECT s.GUIDProduct, s.GUIDWarehouse, (date_trunc('month', s.Due) + interval '1 month - 1 day')::timestamp AS MonthEnd,
    SUM(s.Cust)::integer AS CustShipmentsRequested, SUM(s.Cust * s.OnTime)::integer AS CustShipmentsOnTime,
    SUM(1 - s.Cust)::integer AS VendorShipmentsRequested, SUM((1 - s.Cust) * s.OnTime)::integer AS VendorShipmentsOnTime
  FROM (SELECT od.GUIDProduct, od.GUIDWarehouse, COALESCE(o.ShipmentPromisedDate, o.RequestedShipDate) AS Due, 1 AS Cust,
      CASE WHEN EXISTS (SELECT 1 FROM tbShipmentItem si INNER JOIN tbShipmentOrder so ON so.GUIDShipmentOrder = si.GUIDShipmentOrder
        INNER JOIN tbShipment sh ON sh.GUIDShipment = so.GUIDShipment WHERE si.GUIDOrderDetail = od.GUIDOrderDetail
        AND sh.ShipmentDate <= COALESCE(o.ShipmentPromisedDate, o.RequestedShipDate)) THEN 1 ELSE 0 END AS OnTime
    FROM tbOrderDetail od INNER JOIN tbOrders o ON o.GUIDOrder = od.GUIDOrder WHERE o.Type = 'O' AND od.GUIDProduct IS NOT NULL
    UNION ALL SELECT pod.GUIDProduct, p.GUIDWarehouse, COALESCE(p.PromisedDate, p.DateRequested), 0,
      CASE WHEN EXISTS (SELECT 1 FROM tbINVTransactionDetail d WHERE d.GUIDPODetail = pod.GUIDPODetail AND d.PostedToINV = 1
        AND d.TransactionDate <= COALESCE(p.PromisedDate, p.DateRequested)) THEN 1 ELSE 0 END
    FROM tbPODetail pod INNER JOIN tbPO p ON p.GUIDPO = pod.GUIDPO WHERE COALESCE(p.POStatus, '') <> 'X' AND pod.GUIDProduct IS NOT NULL) s
  WHERE s.Due IS NOT NULL
  GROUP BY s.GUIDProduct, s.GUIDWarehouse, date_trunc('month', s.Due);

-- PicklistOrder: each order on a pick list with the list's status, and NothingPicked (1 while no
-- line of the order on that list has a quantity picked).
CREATE VIEW PicklistOrder AS
  SELECT plo.*, pl.PicklistID, pl.PicklistStatus, CASE WHEN EXISTS (SELECT * FROM tbPicklistDetail pld WHERE pld.GUIDPicklist = plo.GUIDPicklist
    AND pld.GUIDOrder = plo.GUIDOrder AND COALESCE(pld.QtyPicked, 0) <> 0) THEN 0 ELSE 1 END AS NothingPicked
  FROM tbPicklistOrder plo INNER JOIN tbPicklist pl ON pl.GUIDPicklist = plo.GUIDPicklist;

-- OrderDetail: the order lines with their bin Location (the line's own, else the product's in the
-- line's warehouse) and the quantities ordered and scheduled in the display unit; OrderDetailLot: the lots picked for them with their order, lot number, expiry,
-- reference and specification. The handheld's order entry and picking, and the shipping export.
CREATE VIEW OrderDetail AS
  SELECT od.*, od.QtyOrdered / COALESCE(NULLIF(od.DisplayUnitFactor, 0), 1) AS DisplayQtyOrdered,
    od.QtyScheduled / COALESCE(NULLIF(od.DisplayUnitFactor, 0), 1) AS DisplayQtyScheduled,
    COALESCE(wl.Description, (SELECT pw.Location FROM tbProductWarehouse pw WHERE pw.GUIDProduct = od.GUIDProduct AND pw.GUIDWarehouse = od.GUIDWarehouse LIMIT 1)) AS Location
  FROM tbOrderDetail od LEFT JOIN tbWHLocation wl ON wl.GUIDWHLocation = od.GUIDWHLocation;

CREATE VIEW OrderDetailLot AS
  SELECT odl.*, od.GUIDOrder, ls.Number AS LotNumber, ls.ExpirationDate, ls.Reference, ls.Specification
  FROM tbOrderDetailLot odl INNER JOIN tbOrderDetail od ON od.GUIDOrderDetail = odl.GUIDOrderDetail
    LEFT JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = odl.GUIDINVLotSerial;

-- PicklistDetail: each pick list line with what the desktop's PicklistDetail shows of it: its
-- order's number and line, the product, and the bin Location (the line's own, else its order
-- line's); PicklistDetailLot: each lot of a line with its number, expiry, reference and
-- specification. The handheld picks from these.
CREATE VIEW PicklistDetail AS
  SELECT pld.*, o.OrderNumber, od.LineNumber AS OrderLineNumber, od.GUIDProduct, p.ProductID, od.Description, od.Unit, p.UPC,
    p.InventoryControlType, COALESCE(wl.Description, od.Location) AS Location
  FROM tbPicklistDetail pld LEFT JOIN tbOrders o ON o.GUIDOrder = pld.GUIDOrder LEFT JOIN OrderDetail od ON od.GUIDOrderDetail = pld.GUIDOrderDetail
    LEFT JOIN Product p ON p.GUIDProduct = od.GUIDProduct LEFT JOIN tbWHLocation wl ON wl.GUIDWHLocation = pld.GUIDWHLocation;

CREATE VIEW PicklistDetailLot AS
  SELECT pdl.*, ls.Number AS LotNumber, ls.ExpirationDate, ls.Reference, ls.Specification
  FROM tbPicklistDetailLot pdl LEFT JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = pdl.GUIDINVLotSerial;

-- The order workflow statuses that pick lists set by their GUIDs (Documents/Picklist.vb), with
-- the codes the pick list and handheld code test: R ready to pick, N not ready, P pick pending, I
-- pick in progress, D picked, H pick on hold.
INSERT INTO tbOrderWorkFlowStatus (GUIDOrderWorkFlowStatus, WorkFlowStatus, Description, Abbreviation) VALUES
  ('B252DE42-8847-4392-9182-4104E6F9AE55', 'R', 'Ready To Pick', 'Ready'), ('FB76FC0A-DAFB-4D9B-BD39-C3870F498ED9', 'N', 'Not Ready To Pick', 'Not Ready'),
  ('F4F16A1E-1C71-4D42-AE2A-C90F46665EE0', 'P', 'Pick Pending', 'Pending'), ('C805B689-57BD-4386-B122-D460B9D06B25', 'I', 'Pick In Progress', 'Picking'),
  ('096F7F59-3881-482D-B7E4-11FDEE7ABEBF', 'D', 'Picked', 'Picked'), ('DF58E305-4A71-41DF-A66F-868333C42E7C', 'H', 'Pick On Hold', 'On Hold');

-- fnFindProduct2(ID, GUIDCustomer, XrefType, GUIDLink, MatchAlternateID, GUIDVendor): the products
-- that a scanned or typed ID names, the best match first by Priority: 1 its product ID; with
-- MatchAlternateID also 2 its UPC (its own or a UPC alternate ID, leading zeros aside, so that a
-- GTIN-14 finds a 12-digit UPC) and 3 another alternate ID (of XrefType and GUIDLink when given,
-- as Product.GetProductRecordADODotNet matches them); 4 the customer's or the vendor's own ID of
-- the product (tbProductCustomer, tbProductSupplier).
CREATE FUNCTION fnFindProduct2(ID citext, GUIDCustomer uuid, XrefType citext, GUIDLink uuid, MatchAlternateID integer, GUIDVendor uuid)
  RETURNS TABLE (GUIDProduct uuid, ProductID citext, Priority integer) LANGUAGE sql STABLE AS $$
  SELECT p.GUIDProduct, p.ProductID, m.Priority FROM tbProduct p CROSS JOIN LATERAL (
    SELECT 1 WHERE p.ProductID = fnFindProduct2.ID
    UNION ALL SELECT 2 WHERE fnFindProduct2.MatchAlternateID <> 0 AND ltrim(p.UPC, '0') = NULLIF(ltrim(fnFindProduct2.ID, '0'), '')
    UNION ALL SELECT CASE WHEN a.XrefType = 'UPC' THEN 2 ELSE 3 END FROM tbProductAlt a WHERE fnFindProduct2.MatchAlternateID <> 0 AND a.GUIDProduct = p.GUIDProduct
      AND CASE WHEN a.XrefType = 'UPC' THEN ltrim(a.AltProductID, '0') = NULLIF(ltrim(fnFindProduct2.ID, '0'), '') ELSE a.AltProductID = fnFindProduct2.ID END
      AND (fnFindProduct2.XrefType IS NULL OR a.XrefType = fnFindProduct2.XrefType) AND (fnFindProduct2.GUIDLink IS NULL OR a.GUIDLink = fnFindProduct2.GUIDLink)
    UNION ALL SELECT 4 FROM tbProductCustomer c WHERE c.GUIDProduct = p.GUIDProduct AND c.GUIDCustomer = fnFindProduct2.GUIDCustomer AND c.CustomerProductID = fnFindProduct2.ID
    UNION ALL SELECT 4 FROM tbProductSupplier s WHERE s.GUIDProduct = p.GUIDProduct AND s.GUIDVendor = fnFindProduct2.GUIDVendor AND s.VendorProductID = fnFindProduct2.ID) m (Priority)
$$;

-- ProductWarehouseSummary: each product's warehouse row with its product and warehouse IDs and
-- its stock: QtyOnHand from the posted inventory transactions, QtyReserved and QtyBackordered from
-- the lines of open orders, Available, what is on hand and neither reserved nor backordered, and
-- QuantityOnOrder, what open POs of the warehouse have still to bring.
CREATE VIEW ProductWarehouseSummary AS
  SELECT pw.*, s.QtyOnHand, s.AvgCost, r.QtyReserved, r.QtyBackordered, s.QtyOnHand - r.QtyReserved - r.QtyBackordered AS Available,
    p.ProductID, p.Description, w.WarehouseID AS Warehouse, po.QuantityOnOrder
  FROM tbProductWarehouse pw
  LEFT JOIN tbProduct p ON p.GUIDProduct = pw.GUIDProduct LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = pw.GUIDWarehouse
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(d.Quantity), 0) AS QtyOnHand, SUM(d.Quantity * d.UnitCost) / NULLIF(SUM(d.Quantity), 0) AS AvgCost FROM tbINVTransactionDetail d
    WHERE d.GUIDProduct = pw.GUIDProduct AND d.GUIDWarehouse = pw.GUIDWarehouse AND d.PostedToINV = 1) s
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(od.QtyScheduled), 0) AS QtyReserved, COALESCE(SUM(od.QtyBackordered), 0) AS QtyBackordered
    FROM tbOrderDetail od INNER JOIN tbOrders o ON o.GUIDOrder = od.GUIDOrder WHERE od.GUIDProduct = pw.GUIDProduct
    AND od.GUIDWarehouse = pw.GUIDWarehouse AND od.LineType IN ('P', 'S') AND COALESCE(o.Type, 'O') IN ('S', 'O')
    AND COALESCE(o.OrderStatus, 'S') NOT IN ('C', 'X')) r
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(pod.QuantityOutstanding), 0) AS QuantityOnOrder FROM PODetail pod INNER JOIN tbPO h ON h.GUIDPO = pod.GUIDPO
    WHERE pod.GUIDProduct = pw.GUIDProduct AND h.GUIDWarehouse = pw.GUIDWarehouse AND COALESCE(h.POStatus, 'I') NOT IN ('C', 'X')
    AND COALESCE(pod.Complete, 0) = 0) po;

-- OrderManagementSummary: each order in the form the order-management bars filter and sum it:
-- Type and OrderStatus spelt out ('Order', 'Scheduled', ...), OriginType as Manual, EDI or Web,
-- WorkFlowStatus the description ('' when none), the printed flags 0 when unset; ScheduledCount
-- and BackorderedCount, its lines with a quantity scheduled or backordered, and Backordered, their
-- backordered share of the line amounts; PaymentAuthorizationCount and AuthorizedAmount, its
-- authorized card payments; HoldStatus, '' when nothing holds it: a manual hold, else (until its
-- credit is approved or its hold released) its customer's hold status; and CreditWarningIcon, 1
-- while that customer's hold status holds it.
CREATE VIEW OrderManagementSummary AS
  SELECT o.GUIDOrder, o.OrderNumber, o.OrderDate, o.GUIDOrderWorkFlowStatus, o.CustomerID, ct.CustomerType, o.ContactEMailAddress, o.PO, o.Reference,
    (CASE o.Type WHEN 'Q' THEN 'Quote' WHEN 'S' THEN 'Service Order' WHEN 'C' THEN 'Credit Memo' ELSE 'Order' END)::citext AS Type,
    (CASE o.OrderStatus WHEN 'Q' THEN 'Quoted' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled'
      WHEN 'K' THEN 'Backordered' WHEN 'R' THEN 'Rejected' ELSE '' END)::citext AS OrderStatus,
    (CASE o.OriginType WHEN 'E' THEN 'EDI' WHEN 'W' THEN 'Web' ELSE 'Manual' END)::citext AS OriginType, o.OriginID,
    COALESCE(o.WorkFlowStatus, '')::citext AS WorkFlowStatus, o.RequestedShipDate, o.ShipmentPromisedDate, o.SubTotal, o.SchedSubTotal, o.CurrencyCode,
    o.BranchID, o.SoldToName, o.LocationID, o.SoldToAddress, o.ShipToAddress, o.Class, o.SalespersonName, o.TermsCode, o.Route,
    o.StatusChangedBy AS StatusBy, o.WorkFlowStatusChangedBy AS WorkflowBy, o.UpdatedBy, o.UpdatedDate,
    COALESCE(o.Printed, 0)::smallint AS Printed, COALESCE(o.PickTicketPrinted, 0)::smallint AS PickTicketPrinted,
    COALESCE(o.ShippingDocumentPrinted, 0)::smallint AS ShippingDocumentPrinted, l.ScheduledCount, l.BackorderedCount, l.Backordered,
    a.PaymentAuthorizationCount, a.AuthorizedAmount,
    (CASE WHEN COALESCE(o.ManualHold, 0) <> 0 THEN 'Manual Hold'
    WHEN o.CreditApprovalDate IS NOT NULL OR o.HoldReleasedDate IS NOT NULL THEN ''
    ELSE CASE fnCustomerHoldStatus(o.GUIDCustomer, 0, NULL) WHEN 3 THEN 'Credit Hold' WHEN 2 THEN 'Overdue' WHEN 1 THEN 'Over Limit' ELSE '' END END)::citext AS HoldStatus,
    (CASE WHEN o.CreditApprovalDate IS NULL AND o.HoldReleasedDate IS NULL AND fnCustomerHoldStatus(o.GUIDCustomer, 0, NULL) > 0 THEN 1 ELSE 0 END) AS CreditWarningIcon
  FROM Orders o LEFT JOIN tbCustomerTypeInfo ct ON ct.GUIDCustomerType = o.GUIDCustomerType
  CROSS JOIN LATERAL (SELECT COUNT(CASE WHEN od.QtyScheduled > 0 THEN 1 END) AS ScheduledCount, COUNT(CASE WHEN od.QtyBackordered > 0 THEN 1 END) AS BackorderedCount,
    COALESCE(SUM(od.Amount * od.QtyBackordered / NULLIF(od.QtyOrdered, 0)), 0) AS Backordered FROM tbOrderDetail od WHERE od.GUIDOrder = o.GUIDOrder) l
  CROSS JOIN LATERAL (SELECT COUNT(*) AS PaymentAuthorizationCount, COALESCE(SUM(ca.CCAuthAmount), 0) AS AuthorizedAmount FROM tbCreditCardAuthorization ca
    WHERE ca.GUIDOrder = o.GUIDOrder AND ca.Status = 1) a;

-- UnpostedComponentSummary: what the unposted assemblies of unvoided sessions will take of each
-- component in each warehouse.
CREATE VIEW UnpostedComponentSummary AS
  SELECT d.GUIDProduct, d.GUIDWarehouse, -SUM(d.Quantity) AS Quantity
  FROM tbINVTransactionDetail d INNER JOIN tbINVRegister r ON r.RegNumber = d.RegNumber
  WHERE d.TransactionType = 'C' AND COALESCE(d.PostedToINV, 0) = 0 AND r.VoidedBy IS NULL
  GROUP BY d.GUIDProduct, d.GUIDWarehouse;

-- UnpostedComponentLotSummary: the same by lot, as the lines carry it (what they take is below 0,
-- Inventory.GetLotsCommand adds it to a lot's Available); UnpostedTransferLotSummary: what the
-- unposted transfers of unvoided sessions will take of each lot out of their From warehouse.
CREATE VIEW UnpostedComponentLotSummary AS
  SELECT d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial, SUM(d.Quantity) AS Quantity
  FROM tbINVTransactionDetail d INNER JOIN tbINVRegister r ON r.RegNumber = d.RegNumber
  WHERE d.TransactionType = 'C' AND COALESCE(d.PostedToINV, 0) = 0 AND r.VoidedBy IS NULL AND d.GUIDINVLotSerial IS NOT NULL
  GROUP BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial;

CREATE VIEW UnpostedTransferLotSummary AS
  SELECT d.GUIDProduct, t.GUIDWarehouse, d.GUIDINVLotSerial, SUM(d.Quantity) AS Quantity
  FROM tbINVTransactionDetail d INNER JOIN tbINVRegister r ON r.RegNumber = d.RegNumber
  INNER JOIN tbINVTransaction t ON t.RegNumber = d.RegNumber AND t.TransactionNumber = d.TransactionNumber
  WHERE d.TransactionType = 'X' AND COALESCE(d.PostedToINV, 0) = 0 AND r.VoidedBy IS NULL AND d.GUIDINVLotSerial IS NOT NULL
  GROUP BY d.GUIDProduct, t.GUIDWarehouse, d.GUIDINVLotSerial;

-- LotSerialInventory: each lot/serial number in each warehouse it was in, from the posted inventory
-- lines, as Inventory.GetLotsCommand reckons a lot: LotClosed -1 once nothing is on hand, else 0;
-- QtyReceived and QtyIssued, the lines that brought it in and took it out (a transfer line without
-- an amount in neither), TransactionDate the last that brought it in; Available, what is on hand
-- less what scheduled orders hold of it (until a pick list takes them up), what open pick lists
-- picked of it and what unposted assemblies and transfers will take (Transfer); UnitCost, its
-- amount over what is on hand (else over what came in); Location and PONumber, those of the last
-- line that brought it in.
CREATE VIEW LotSerialInventory AS
  SELECT ls.GUIDINVLotSerial, s.GUIDProduct, s.GUIDWarehouse, lr.GUIDWHLocation, COALESCE(wl.Description, lr.Location, ls.Location) AS Location,
    ls.Number AS LotNumber, ls.ExpirationDate, ls.Reference, ls.Specification, (CASE WHEN s.OnHand = 0 THEN -1 ELSE 0 END) AS LotClosed,
    s.TransactionDate, s.QtyReceived, s.QtyIssued, s.OnHand,
    s.OnHand - COALESCE((SELECT SUM(odl.Quantity) FROM tbOrders o INNER JOIN tbOrderDetail od ON od.GUIDOrder = o.GUIDOrder
      INNER JOIN tbOrderDetailLot odl ON odl.GUIDOrderDetail = od.GUIDOrderDetail WHERE od.GUIDProduct = s.GUIDProduct AND od.GUIDWarehouse = s.GUIDWarehouse
      AND odl.GUIDINVLotSerial = s.GUIDINVLotSerial AND odl.GUIDInvoiceDetail IS NULL AND o.OrderStatus = 'S' AND NOT EXISTS (SELECT 1 FROM tbPicklistDetail pd
      INNER JOIN tbPicklist pl ON pl.GUIDPicklist = pd.GUIDPicklist WHERE pl.PicklistStatus IN ('O', 'C', 'B') AND pd.GUIDOrderDetail = od.GUIDOrderDetail)), 0)
    - COALESCE((SELECT SUM(pdl.QtyPicked) FROM tbPicklistDetailLot pdl INNER JOIN tbPicklistDetail pd ON pd.GUIDPicklistDetail = pdl.GUIDPicklistDetail
      INNER JOIN tbOrderDetail od ON od.GUIDOrderDetail = pd.GUIDOrderDetail INNER JOIN tbPicklist pl ON pl.GUIDPicklist = pdl.GUIDPicklist
      WHERE pl.PicklistStatus IN ('O', 'C', 'B') AND od.GUIDProduct = s.GUIDProduct AND od.GUIDWarehouse = s.GUIDWarehouse AND pdl.GUIDINVLotSerial = s.GUIDINVLotSerial), 0)
    + COALESCE(uc.Quantity, 0) - COALESCE(ut.Quantity, 0) AS Available, COALESCE(ut.Quantity, 0) AS Transfer, lr.PONumber,
    COALESCE(NULLIF(s.Amount, 0), s.AmtReceived) / COALESCE(NULLIF(s.OnHand, 0), NULLIF(s.QtyIn, 0), 1) AS UnitCost, s.Amount
  FROM (SELECT d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial, COALESCE(SUM(d.Quantity), 0) AS OnHand, COALESCE(SUM(d.Amount), 0) AS Amount,
      MAX(CASE WHEN d.Quantity > 0 AND NOT (d.TransactionType = 'X' AND d.Amount IS NULL) THEN d.TransactionDate END) AS TransactionDate,
      SUM(CASE WHEN d.Quantity > 0 AND NOT (d.TransactionType = 'X' AND d.Amount IS NULL) THEN d.Quantity ELSE 0 END) AS QtyReceived,
      SUM(CASE WHEN d.Quantity <= 0 AND NOT (d.TransactionType = 'X' AND d.Amount IS NULL) THEN d.Quantity ELSE 0 END) AS QtyIssued,
      SUM(CASE WHEN d.Quantity > 0 THEN d.Quantity ELSE 0 END) AS QtyIn, SUM(CASE WHEN d.Quantity > 0 THEN COALESCE(d.Amount, 0) ELSE 0 END) AS AmtReceived
    FROM tbINVTransactionDetail d WHERE d.PostedToINV = 1 AND d.GUIDINVLotSerial IS NOT NULL GROUP BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial) s
  INNER JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = s.GUIDINVLotSerial
  LEFT JOIN LATERAL (SELECT d.GUIDWHLocation, d.Location, d.PONumber FROM tbINVTransactionDetail d WHERE d.GUIDProduct = s.GUIDProduct
    AND d.GUIDWarehouse = s.GUIDWarehouse AND d.GUIDINVLotSerial = s.GUIDINVLotSerial AND d.PostedToINV = 1 AND d.Quantity > 0
    AND d.TransactionType IN ('R', 'P', 'C', 'N', 'X') ORDER BY d.TransactionDate DESC, d.PostedTimestamp DESC, d.PKIDINVTransactionDetail DESC LIMIT 1) lr ON true
  LEFT JOIN tbWHLocation wl ON wl.GUIDWHLocation = lr.GUIDWHLocation
  LEFT JOIN UnpostedComponentLotSummary uc ON uc.GUIDProduct = s.GUIDProduct AND uc.GUIDWarehouse = s.GUIDWarehouse AND uc.GUIDINVLotSerial = s.GUIDINVLotSerial
  LEFT JOIN UnpostedTransferLotSummary ut ON ut.GUIDProduct = s.GUIDProduct AND ut.GUIDWarehouse = s.GUIDWarehouse AND ut.GUIDINVLotSerial = s.GUIDINVLotSerial;

-- LotSerialInventoryReceipts: the posted receipt lines that brought a lot/serial number in, with
-- its number.
CREATE VIEW LotSerialInventoryReceipts AS
  SELECT d.GUIDINVTransactionDetail, d.RegNumber, d.TransactionNumber, d.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, d.Location, d.GUIDINVLotSerial,
    ls.Number AS LotNumber, ls.ExpirationDate, d.TransactionDate, d.PONumber, d.Quantity, d.UnitCost, d.Amount
  FROM tbINVTransactionDetail d INNER JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = d.GUIDINVLotSerial
  WHERE d.TransactionType = 'R' AND d.PostedToINV = 1 AND d.Quantity > 0;

-- Customer payments with their method and what is left to apply (ForeignUnappliedAmount, in the
-- payment's currency); the customer's statement: its invoices and credit memos (DocumentTypeID
-- 'I' and 'C') and its payments ('P', as credits), a credit with a balance below zero.
CREATE VIEW CustomerPayment AS
  SELECT p.*, m.Name AS PaymentMethod, COALESCE(p.TotalAmount / NULLIF(p.ExchangeRate, 0), p.TotalAmount) AS ForeignTotalAmount,
    COALESCE(a.Unapplied / NULLIF(p.ExchangeRate, 0), a.Unapplied) AS ForeignUnappliedAmount
  FROM tbCustomerPayment p LEFT JOIN tbPaymentMethod m ON m.GUIDPaymentMethod = p.GUIDPaymentMethod
    LEFT JOIN LATERAL (SELECT p.TotalAmount - COALESCE(SUM(cpi.PaymentAmount), 0) AS Unapplied FROM tbCustomerPaymentInvoice cpi
      WHERE cpi.GUIDCustomerPayment = p.GUIDCustomerPayment) a ON true;

CREATE VIEW CustomerStatement AS
  SELECT i.GUIDCustomer, i.GUIDInvoice AS GUIDTransaction, (CASE WHEN i.Type = 'C' THEN 'C' ELSE 'I' END)::citext AS DocumentTypeID,
    (CASE WHEN i.Type = 'C' THEN 'Credit Memo' ELSE 'Invoice' END)::citext AS DocumentType, i.InvoiceDate AS TransactionDate, i.InvoiceNumber AS DocumentID,
    i.DueDate, i.ForeignTotalAmount AS ForeignAmount, i.ForeignBalance, i.ForeignBalance AS ForeignBalanceWithVoided
  FROM Invoice i
  UNION ALL SELECT p.GUIDCustomer, p.GUIDCustomerPayment, 'P', 'Payment', p.TxnDate, p.RefNumber, NULL, -p.ForeignTotalAmount, -p.ForeignUnappliedAmount, -p.ForeignUnappliedAmount
  FROM CustomerPayment p;

-- Business activities (tbIssue) with their type, code, priority, resolution and status
-- descriptions, the names of the users they are assigned to and closed by, and their last log
-- entry; their related items (tbIssueXref) with the ID and name of the record each links to, or
-- the item's own description (a web link's address).
CREATE VIEW BusinessActivity AS
  SELECT i.*, i.IssueID AS ActivityID, it.Description AS ActivityType, ic.Description AS CodeDescription, pc.Description AS Priority,
    rc.Description AS Resolution, sc.Description AS Status, aa.Name AS AssignedToName, ca.Name AS ClosedByName,
    l.DateTime AS LastActionDate, l.ChangedBy AS LastActionBy, l.Note AS LastAction, l.DataChanged AS LastActionType
  FROM tbIssue i LEFT JOIN tbIssueType it ON it.GUIDIssueType = i.GUIDIssueType LEFT JOIN tbIssueCode ic ON ic.GUIDIssueCode = i.GUIDIssueCode
    LEFT JOIN tbIssuePriorityCode pc ON pc.GUIDPriorityCode = i.GUIDPriorityCode LEFT JOIN tbIssueResolutionCode rc ON rc.GUIDResolutionCode = i.GUIDResolutionCode
    LEFT JOIN tbIssueStatusCode sc ON sc.GUIDStatusCode = i.GUIDStatusCode LEFT JOIN tbAccess aa ON aa.ID = i.AssignedTo LEFT JOIN tbAccess ca ON ca.ID = i.ClosedBy
    LEFT JOIN LATERAL (SELECT * FROM tbIssueLog x WHERE x.GUIDIssue = i.GUIDIssue ORDER BY x.DateTime DESC LIMIT 1) l ON true;

CREATE VIEW BusinessActivityRelatedItems AS
  SELECT x.*, r.RelatedItem, COALESCE(r.RelatedItemDescription, x.Description) AS RelatedItemDescription, COALESCE(r.RelatedItemDescription, x.Description) AS Name
  FROM tbIssueXref x LEFT JOIN LATERAL (
    SELECT CustId, fnCustomerFullName(GUIDCustomer) FROM tbCustomer WHERE x.XrefType = 'C' AND GUIDCustomer = x.GUIDLink
    UNION ALL SELECT LocationID, LocationName FROM tbCustomerShip WHERE x.XrefType = 'CL' AND GUIDLocation = x.GUIDLink
    UNION ALL SELECT OrderNumber, SoldToName FROM tbOrders WHERE x.XrefType = 'O' AND GUIDOrder = x.GUIDLink
    UNION ALL SELECT ProductID, Description FROM tbProduct WHERE x.XrefType = 'P' AND GUIDProduct = x.GUIDLink
    UNION ALL SELECT PONumber, NULL FROM tbPO WHERE x.XrefType = 'PO' AND GUIDPO = x.GUIDLink
    UNION ALL SELECT VendorID, Name FROM tbVendor WHERE x.XrefType = 'V' AND GUIDVendor = x.GUIDLink
    UNION ALL SELECT IssueID, Description FROM tbIssue WHERE x.XrefType = 'I' AND GUIDIssue = x.GUIDLink) r (RelatedItem, RelatedItemDescription) ON true;

-- LotSerialLocation: where each lot/serial number is in stock: its warehouse and bin location,
-- with the quantity there from the posted inventory transactions.
CREATE VIEW LotSerialLocation AS
  SELECT d.GUIDINVLotSerial, d.GUIDWarehouse, d.GUIDWHLocation, SUM(d.Quantity) AS Quantity
  FROM tbINVTransactionDetail d WHERE d.PostedToINV = 1 AND d.GUIDINVLotSerial IS NOT NULL
  GROUP BY d.GUIDINVLotSerial, d.GUIDWarehouse, d.GUIDWHLocation HAVING SUM(d.Quantity) > 0;

-- LocationSummary: each product's stock at each bin location of a warehouse (posted inventory
-- transactions), Available to pick.
CREATE VIEW LocationSummary AS
  SELECT d.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, SUM(d.Quantity) AS Available
  FROM tbINVTransactionDetail d WHERE d.PostedToINV = 1 GROUP BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation;

-- LotSerialLocationSummary: each lot/serial number's stock at each location of a warehouse,
-- nothing left included (posted inventory lines), all of it Available to pick;
-- LocationSummaryNoAvailability: each product's stock at each location, LocationSummary's
-- Available as OnHand.
CREATE VIEW LotSerialLocationSummary AS
  SELECT d.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, COALESCE(wl.Description, d.Location) AS Location, d.GUIDINVLotSerial, ls.Number AS LotNumber,
    SUM(d.Quantity) AS OnHand, SUM(d.Quantity) AS Available
  FROM tbINVTransactionDetail d INNER JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = d.GUIDINVLotSerial LEFT JOIN tbWHLocation wl ON wl.GUIDWHLocation = d.GUIDWHLocation
  WHERE d.PostedToINV = 1 GROUP BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, COALESCE(wl.Description, d.Location), d.GUIDINVLotSerial, ls.Number;

CREATE VIEW LocationSummaryNoAvailability AS
  SELECT GUIDProduct, GUIDWarehouse, GUIDWHLocation, Available AS OnHand FROM LocationSummary;

-- ShipmentPicklistDetail: the shipments made from each pick list line (the shipment's items of
-- the line's order detail), ShipmentNumberSort ordering the numbers by length, then text.
CREATE VIEW ShipmentPicklistDetail AS
  SELECT DISTINCT s.*, pld.GUIDPicklist, pld.GUIDPicklistDetail, lpad(s.ShipmentNumber, 25, '0') AS ShipmentNumberSort
  FROM tbShipment s INNER JOIN tbShipmentOrder so ON so.GUIDShipment = s.GUIDShipment
  INNER JOIN tbShipmentItem si ON si.GUIDShipmentOrder = so.GUIDShipmentOrder
  INNER JOIN tbPicklistDetail pld ON pld.GUIDOrderDetail = si.GUIDOrderDetail;

-- CustomerFullName: each customer's ID as a path from its top parent, "Parent:Child".
CREATE VIEW CustomerFullName AS
  WITH RECURSIVE n (GUIDCustomer, FullName) AS (
    SELECT GUIDCustomer, CustId::text FROM tbCustomer WHERE GUIDParent IS NULL
    UNION ALL SELECT c.GUIDCustomer, n.FullName || ':' || c.CustId FROM tbCustomer c INNER JOIN n ON c.GUIDParent = n.GUIDCustomer)
  SELECT GUIDCustomer, FullName::citext AS FullName FROM n;

-- OrderPendingAssemblies: the lines of open orders whose assembled product (types A, C, V) is
-- backordered, with the AssemblyQuantity still to build: the backorder less what assembly
-- transactions made for the line already hold.
CREATE VIEW OrderPendingAssemblies AS
  SELECT o.GUIDOrder, o.OrderNumber, od.GUIDOrderDetail, od.LineNumber, od.ProductID, od.GUIDProduct, od.GUIDWarehouse,
    od.QtyBackordered - COALESCE((SELECT SUM(d.AssemblyQuantity) FROM tbINVTransaction t INNER JOIN tbINVTransactionDetail d
      ON d.RegNumber = t.RegNumber AND d.TransactionNumber = t.TransactionNumber WHERE t.GUIDOrderDetail = od.GUIDOrderDetail), 0) AS AssemblyQuantity
  FROM tbOrders o INNER JOIN tbOrderDetail od ON od.GUIDOrder = o.GUIDOrder INNER JOIN tbProduct p ON p.GUIDProduct = od.GUIDProduct
  WHERE COALESCE(o.Type, 'O') IN ('S', 'O') AND COALESCE(o.OrderStatus, '') NOT IN ('C', 'X') AND od.LineType = 'P'
    AND p.AssemblyType IN ('A', 'C', 'V') AND od.QtyBackordered - COALESCE((SELECT SUM(d.AssemblyQuantity) FROM tbINVTransaction t
      INNER JOIN tbINVTransactionDetail d ON d.RegNumber = t.RegNumber AND d.TransactionNumber = t.TransactionNumber
      WHERE t.GUIDOrderDetail = od.GUIDOrderDetail), 0) > 0;

-- ProductAvailabilityByTemplate: for each import template, every product with the quantity its
-- inventory transactions bring in (in stocking and in sales units alike).
CREATE VIEW ProductAvailabilityByTemplate AS
  SELECT i.TemplateID, p.GUIDProduct, p.ProductID, COALESCE(q.Available, 0) AS Available, COALESCE(q.Available, 0) AS AvailableInSalesUnits,
    NULL::timestamp AS LastTransactionDate, NULL::timestamp AS LastModifiedDate
  FROM tbImport i CROSS JOIN tbProduct p
  LEFT JOIN (SELECT GUIDProduct, SUM(Quantity) AS Available FROM tbINVTransactionDetail GROUP BY GUIDProduct) q ON q.GUIDProduct = p.GUIDProduct;

-- The administrator the host example logs on as (host/App.config), with an empty password, stored
-- as its hash (Common.HashPassword: SHA-256 in base 64).
INSERT INTO tbAccess (ID, Name, Password, Active) VALUES ('ADM', 'Administrator', '47DEQpj8HBSa+/TImW+5JCeuQeRkm5NMpJWZG3hSuFU=', 1);
-- The permissions that the program asks a user for (User.GetAccessPermission), by group, each with
-- the Option letter a user is given (Y allowed, V read only, M modify, else none): in their plainest
-- form every one allowed. The administrator above is given each of them, as DBVerify's
-- UpdateAccessPermissions gives them.
INSERT INTO tbAccessPermissionMaster (PermissionGroup, Permission, "default") SELECT g, p, 'Y' FROM (VALUES
  ('CustomerInfo', 'CreditInfo'), ('CustomerInfo', 'Customer'), ('CustomerInfo', 'Email'), ('CustomerInfo', 'Reports'), ('CustomerInfo', 'SalesHistory'),
  ('Inventory', 'InventoryTransactions'), ('Inventory', 'Prices'), ('Inventory', 'Product'), ('Inventory', 'ProductVendors'), ('Inventory', 'ViewCost'),
  ('Inventory', 'VoidTransaction'), ('IssueTracking', 'Issue'), ('IssueTracking', 'Reports'), ('OrderProcessing', 'CreditMemo'), ('OrderProcessing', 'Order'),
  ('OrderProcessing', 'OverrideInvoiceDiscount'), ('OrderProcessing', 'OverrideScheduledQty'), ('OrderProcessing', 'PriceCodeOverride'),
  ('OrderProcessing', 'PriceOverride'), ('OrderProcessing', 'PrintInvoices'), ('OrderProcessing', 'PrintOrders'), ('OrderProcessing', 'Quote'),
  ('OrderProcessing', 'ViewInvoice'), ('Purchasing', 'DropShip'), ('Purchasing', 'IssuePO'), ('Purchasing', 'PurchaseInvoice'), ('Purchasing', 'PurchaseOrder'),
  ('Purchasing', 'SpecialOrder'), ('Purchasing', 'VendorBalance'), ('Shipping', 'Shipments')) AS m (g, p);
INSERT INTO tbAccessPermission (GUIDAccess, PermissionGroup, Permission, "option")
  SELECT a.GUIDAccess, m.PermissionGroup, m.Permission, m."default" FROM tbAccess a CROSS JOIN tbAccessPermissionMaster m;

-- fnLotSerialTrackAndTrace(Level, GUIDINVLotSerial, GUIDProduct, GUIDWarehouse, StartDate, EndDate,
-- Trace, Track): the posted inventory lines of a lot (or of every lot of a product) at Level, and
-- through assemblies: with Track the lines of the lots assembled from it (Level + 1, on), with Trace
-- those of the lots it was assembled from (Level - 1, on). A warehouse and dates narrow the lines.
-- RecordType: AP assembled product, AC assembly component, else the line's TransactionType.
CREATE FUNCTION fnLotSerialTrackAndTrace(integer, uuid, uuid, uuid, timestamp, timestamp, integer, integer)
RETURNS TABLE (Level integer, RecordType citext, GUIDRecord uuid) LANGUAGE sql STABLE AS $$
  WITH RECURSIVE lots(Level, GUIDProduct, GUIDINVLotSerial, Dir) AS (
    SELECT $1, ls.GUIDProduct, ls.GUIDINVLotSerial, 0 FROM tbINVLotSerial ls
    WHERE ($2 IS NULL OR ls.GUIDINVLotSerial = $2) AND ($3 IS NULL OR ls.GUIDProduct = $3)
    UNION
    SELECT l.Level + CASE WHEN x.TransactionType = 'P' THEN 1 ELSE -1 END, x.GUIDProduct, x.GUIDINVLotSerial, CASE WHEN x.TransactionType = 'P' THEN 1 ELSE -1 END
    FROM lots l
    JOIN tbINVTransactionDetail d ON d.GUIDProduct = l.GUIDProduct AND d.GUIDINVLotSerial = l.GUIDINVLotSerial AND d.PostedToINV = 1
    JOIN tbINVTransactionDetail x ON x.RegNumber = d.RegNumber AND x.TransactionNumber = d.TransactionNumber AND x.PostedToINV = 1 AND x.GUIDINVLotSerial IS NOT NULL
    WHERE (d.TransactionType = 'C' AND x.TransactionType = 'P' AND $8 <> 0 AND l.Dir >= 0)
       OR (d.TransactionType = 'P' AND x.TransactionType = 'C' AND $7 <> 0 AND l.Dir <= 0))
  SELECT l.Level, (CASE d.TransactionType WHEN 'P' THEN 'AP' WHEN 'C' THEN 'AC' ELSE d.TransactionType END)::citext, d.GUIDINVTransactionDetail
  FROM lots l JOIN tbINVTransactionDetail d ON d.GUIDProduct = l.GUIDProduct AND d.GUIDINVLotSerial = l.GUIDINVLotSerial AND d.PostedToINV = 1
  WHERE ($4 IS NULL OR d.GUIDWarehouse = $4) AND ($5 IS NULL OR d.TransactionDate >= $5) AND ($6 IS NULL OR d.TransactionDate < $6 + interval '1 day')
$$;

-- fnTraceRecordInfo(RecordType, GUIDRecord): the document, product, lot and place of a traced
-- inventory line. DocType A (assembly) or R (receipt) with DocID "RegNumber-TransactionNumber",
-- I for other inventory sessions.
CREATE FUNCTION fnTraceRecordInfo(citext, uuid)
RETURNS TABLE (LineType citext, DocType citext, DocID citext, DocDate timestamp, DocLineNumber integer, Qty numeric, GUIDWarehouse uuid, WarehouseID citext,
  GUIDWHLocation uuid, Location citext, GUIDProduct uuid, ProductID citext, GUIDINVLotSerial uuid, LotNumber citext) LANGUAGE sql STABLE AS $$
  SELECT (CASE $1 WHEN 'R' THEN 'Received' WHEN 'AP' THEN 'Assembled' WHEN 'AC' THEN 'Used in assembly' ELSE 'Inventory' END)::citext,
    (CASE WHEN $1 IN ('AP', 'AC') THEN 'A' WHEN $1 = 'R' THEN 'R' ELSE 'I' END)::citext, (d.RegNumber || '-' || d.TransactionNumber)::citext,
    d.TransactionDate, d.TransactionLine, d.Quantity, d.GUIDWarehouse, w.WarehouseID::citext, d.GUIDWHLocation, d.Location::citext, d.GUIDProduct, p.ProductID::citext, d.GUIDINVLotSerial, l.Number::citext
  FROM tbINVTransactionDetail d LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = d.GUIDWarehouse LEFT JOIN tbProduct p ON p.GUIDProduct = d.GUIDProduct
  LEFT JOIN tbINVLotSerial l ON l.GUIDINVLotSerial = d.GUIDINVLotSerial
  WHERE d.GUIDINVTransactionDetail = $2
$$;

-- INVLotSerialTraceDetail: the saved lines of a track-and-trace with what fnTraceRecordInfo tells of them.
CREATE VIEW INVLotSerialTraceDetail AS
  SELECT t.*, i.* FROM tbINVLotSerialTraceDetail t LEFT JOIN LATERAL fnTraceRecordInfo(t.RecordType, t.GUIDRecord) i ON true;

-- ReportAccessPermission: each logon's permission on each saved report or query (Y view, M maintain;
-- a logon with no row has none).
CREATE VIEW ReportAccessPermission AS
  SELECT rp.ReportID, a.ID AS LogonID, rp.Option AS AccessPermission
  FROM tbReportPermission rp INNER JOIN tbAccess a ON a.GUIDAccess = rp.GUIDAccess;

-- InventoryJournalDetail: the posted inventory lines that the Intacct sync carries in its journals, with
-- their session's type and the session's inventory and offset accounts as the debit and credit
-- accounts they take now, and TxnID, their journal's key once it was sent.
CREATE VIEW InventoryJournalDetail AS
  SELECT d.GUIDINVTransactionDetail, d.GUIDJournal, d.TransactionDate, d.GUIDDebitAccount, d.GUIDCreditAccount, t.DocumentType AS SessionType,
    NULL::uuid AS GUIDClass, t.GUIDGLInventoryAccount AS GUIDCurrentDebitAccount, t.GUIDGLOffsetAccount AS GUIDCurrentCreditAccount, j.TxnID
  FROM tbINVTransactionDetail d JOIN tbINVTransaction t ON t.RegNumber = d.RegNumber AND t.TransactionNumber = d.TransactionNumber
  LEFT JOIN tbJournal j ON j.GUIDJournal = d.GUIDJournal
  WHERE d.PostedToINV = 1 AND COALESCE(d.DoNotSync, 0) = 0;

-- JournalLine: the lines of a journal: each inventory line on it debits its debit account and
-- credits its credit account with its amount; TransactionType is its session's type, GUIDEntity
-- the customer of the invoice that a sales line belongs to.
CREATE VIEW JournalLine AS
  SELECT d.GUIDJournal, a.GUIDAccount, a.Amount, t.DocumentType AS TransactionType, d.Description AS Memo, i.GUIDCustomer AS GUIDEntity
  FROM tbINVTransactionDetail d JOIN tbINVTransaction t ON t.RegNumber = d.RegNumber AND t.TransactionNumber = d.TransactionNumber
  CROSS JOIN LATERAL (VALUES (d.GUIDDebitAccount, d.Amount), (d.GUIDCreditAccount, -d.Amount)) AS a (GUIDAccount, Amount)
  LEFT JOIN tbInvoiceDetail id ON id.GUIDInvoiceDetail = d.GUIDInvoiceDetail LEFT JOIN tbInvoice i ON i.GUIDInvoice = id.GUIDInvoice
  WHERE d.GUIDJournal IS NOT NULL;

-- The import and export documents, as the imports (DataExchange/Import) and the web store sync
-- read them. web: a store's orders and customers, each part's tables with the XPath of their
-- element in the converted XML (Envelope/Orders/Order...), and a column for each text field of
-- XmlSchema.Order, .OrderLine and .Customer, which the converted XML carries by the same name.
-- The imports offered by ComInterop: a table for each record kind that they count, and a column
-- for each "Table|Column" value that they read; K marks a column that finds the record, and a
-- column given as an ID is looked up (Values) and must be in the list.
INSERT INTO tbImpExpDocumentType (DocumentID, Description, AllowInsert, AllowUpdateIgnoringBlanks, AllowUpdateIncludingBlanks) VALUES
  ('web', 'Web store', 1, 1, 0), ('receipt', 'Inventory receipts', 1, 0, 0), ('transfer', 'Inventory transfers', 1, 0, 0),
  ('balanceadj', 'Inventory balance adjustments', 1, 0, 0), ('product', 'Products', 1, 1, 0), ('productalt', 'Alternate product IDs', 1, 1, 0),
  ('productclass', 'Product classes', 1, 1, 0), ('producttype', 'Product types', 1, 1, 0);
INSERT INTO tbImpExpSubdocument (DocumentID, SubdocumentID, Description) VALUES ('web', 'order', 'Orders'), ('web', 'customer', 'Customers');
INSERT INTO tbImpExpDocumentTable (DocumentID, SubdocumentID, "table", TableDescription, TableNumber, ParentTableNumber, XPath, AllowInsert, AllowUpdate) VALUES
  ('web', 'order', 'tbOrders', 'Order', 1, NULL, 'Orders/Order', 1, 1), ('web', 'order', 'tbOrderDetail', 'Order line', 2, 1, 'Orders/Order/OrderLines/OrderLine', 1, 1),
  ('web', 'customer', 'tbCustomer', 'Customer', 1, NULL, 'Customers/Customer', 1, 1),
  ('product', '', 'tbProduct', 'Product', 1, NULL, NULL, 1, 1), ('productalt', '', 'tbProductAlt', 'Alternate ID', 1, NULL, NULL, 1, 1),
  ('productclass', '', 'tbProductClass', 'Product class', 1, NULL, NULL, 1, 1), ('producttype', '', 'tbProductType', 'Product type', 1, NULL, NULL, 1, 1);
INSERT INTO tbImpExpDocumentTable (DocumentID, SubdocumentID, "table", TableDescription, TableNumber, AllowInsert, AllowUpdate)
  SELECT d, '', t, n, x, 1, 0 FROM unnest(ARRAY['receipt', 'transfer', 'balanceadj']) d,
    unnest(ARRAY['tbINVRegister', 'tbINVTransaction', 'tbINVTransactionDetail'], ARRAY['Session', 'Transaction', 'Line'], ARRAY[1, 2, 3]) AS c (t, n, x);
INSERT INTO tbImpExpDocumentColumn (DocumentID, SubdocumentID, "table", InternalName, ExternalName)
  SELECT 'web', 'order', 'tbOrders', c, c FROM unnest(ARRAY['TemplateID', 'WebOrderNumber', 'WebOrderID', 'OrderNumber', 'OrderDate', 'Type', 'Deleted',
    'ClassID', 'CustomerID', 'WebCustomerID', 'AlternateCustomerID', 'CompanyEMail', 'CustomerSelfServiceLogin', 'CustomerAccountNumber', 'SyncAsCustomerID',
    'OrderStatus', 'MarketingCode', 'PONumber', 'Reference', 'Reference2', 'BranchID', 'JobNumber', 'TermsCode', 'ContractID', 'EnteredBy', 'SalespersonID',
    'RequestedShipDate', 'ShipmentPromisedDate', 'DontShipAfterDate', 'DontShipBeforeDate', 'SenderIDQualifier', 'SenderID', 'ShipToLocation', 'StoreLocation',
    'LocationID', 'ShipToDescription', 'ShipToAttention', 'ShipToAddress1', 'ShipToAddress2', 'ShipToAddress3', 'ShipToAddress4', 'ShipToCity', 'ShipToState',
    'ShipToZip', 'ShipToCountry', 'SoldToLocationID', 'SoldToName', 'SoldToAddress1', 'SoldToAddress2', 'SoldToAddress3', 'SoldToAddress4', 'SoldToCity',
    'SoldToState', 'SoldToZip', 'SoldToCountry', 'ContactFirstName', 'ContactLastName', 'ContactName', 'ContactEMailAddress', 'ContactPhoneNumber', 'ContactFax',
    'Comment', 'ShippingInstructions', 'SpecialInstructions', 'DiscountAmount', 'InvoiceDiscountPercent', 'PendingShippingCharges', 'Currency', 'ExchangeRate',
    'TaxCode', 'Taxable', 'TaxCategoryID', 'ShipVia', 'Carrier', 'CarrierService', 'FOB', 'MethodOfPayment', 'CheckOrCreditCardNumber', 'CreditCardExpirationDate',
    'CreditCardExpirationMonth', 'CreditCardExpirationYear', 'CreditCardName', 'CreditCardAddress', 'CreditCardPostalCode', 'AmtPaid', 'SalesTax', 'TotalAmount',
    'BuyerName', 'TaxIncluded', 'OrderWorkFlowStatus', 'WarningMessage', 'SkipMessage']) c
  UNION ALL SELECT 'web', 'order', 'tbOrderDetail', c, c FROM unnest(ARRAY['LineID', 'ParentLineID', 'LineType', 'BuyerProductID', 'VendorProductID', 'Warehouse',
    'DisplayQtyOrdered', 'DisplayQtyScheduled', 'DisplayQtyBackordered', 'DisplayUnit', 'ExtendedDisplayPrice', 'DisplayPrice', 'ExtendedBasePrice', 'BasePrice',
    'PriceCode', 'PriceUnit', 'PriceUnitFactor', 'PriceUnitFactorType', 'LineDiscountPercent', 'StoreLocation', 'ShipToLocation', 'Weight', 'Length', 'TaxCode',
    'Taxable', 'Description', 'SpecialInstructions', 'Reference', 'ProductClassID']) c
  UNION ALL SELECT 'web', 'customer', 'tbCustomer', c, c FROM unnest(ARRAY['TemplateID', 'WebCustomerID', 'SyncAsCustomerID', 'CustId', 'CompanyName', 'Name',
    'Address', 'Address2', 'Address3', 'Address4', 'City', 'State', 'Zip', 'Country', 'Phone', 'PhoneDesc', 'Fax', 'FaxDesc', 'Mobile', 'MobileDesc', 'Pager',
    'PagerDesc', 'Email', 'EmailDesc', 'AltPhone', 'AltPhoneDesc', 'StateSalesTaxId', 'CreditLimit', 'CreditHold', 'Status', 'Salutation', 'FirstName',
    'MiddleName', 'LastName', 'Suffix', 'Comment', 'PopupNotes', 'SalespersonId', 'TaxCode', 'CustomerType', 'TermsCode', 'CCNumber', 'CCExpDate', 'CCExpMonth',
    'CCExpYear', 'CCName', 'CCAddress', 'CCPostalCode', 'PreferredPaymentMethod', 'AccountNumber', 'TaxIncluded', 'Currency', 'WebAddress', 'DateOpened',
    'LastCreditReview', 'OwnershipStyle', 'AnnualSales', 'CreditRating', 'CreditRatingSource', 'ClosingAgeHistory', 'PriceCode', 'TradeDiscountPct',
    'InvoiceText', 'Login', 'Password', 'DefaultReference', 'DefaultReference2', 'AlternateCustomerID', 'MarketingCode', 'TradingPartner', 'BranchId',
    'ReferredBy', 'ReferredByType', 'DefaultShipToLocationID', 'DefaultSoldToLocationID']) c
  -- Document|Table|Column: the inventory imports (ImportInventory)
  UNION ALL SELECT split_part(c, '|', 1), '', split_part(c, '|', 2), split_part(c, '|', 3), split_part(c, '|', 3) FROM unnest(ARRAY[
    'receipt|tbINVRegister|RegNumber', 'receipt|tbINVRegister|TransactionDate', 'receipt|tbINVTransaction|TransactionNumber', 'receipt|tbINVTransaction|PONumber',
    'receipt|tbINVTransaction|VendorID', 'receipt|tbINVTransaction|Warehouse', 'receipt|tbINVTransaction|TaxIncluded', 'receipt|tbINVTransaction|ExchangeRate',
    'receipt|tbINVTransactionDetail|POLineNumber', 'receipt|tbINVTransactionDetail|UnitCost', 'receipt|tbINVTransactionDetail|Quantity',
    'receipt|tbINVTransactionDetail|Amount', 'transfer|tbINVRegister|RegNumber', 'transfer|tbINVRegister|TransactionDate',
    'transfer|tbINVTransaction|TransactionNumber', 'transfer|tbINVTransaction|Warehouse', 'transfer|tbINVTransaction|ToWarehouse',
    'transfer|tbINVTransactionDetail|Quantity', 'transfer|tbINVTransactionDetail|ToLocation', 'balanceadj|tbINVRegister|RegNumber',
    'balanceadj|tbINVRegister|TransactionDate', 'balanceadj|tbINVTransaction|TransactionNumber', 'balanceadj|tbINVTransaction|Warehouse',
    'balanceadj|tbINVTransactionDetail|UnitCost', 'balanceadj|tbINVTransactionDetail|PhysicalCount', 'balanceadj|tbINVTransactionDetail|ValueDiscrepancy']) c
  UNION ALL SELECT d, '', t, c, c FROM unnest(ARRAY['receipt', 'transfer', 'balanceadj']) d, unnest(ARRAY['tbINVTransaction', 'tbINVTransaction',
    'tbINVTransaction', 'tbINVTransaction', 'tbINVTransactionDetail', 'tbINVTransactionDetail', 'tbINVTransactionDetail', 'tbINVTransactionDetail',
    'tbINVTransactionDetail', 'tbINVTransactionDetail', 'tbINVTransactionDetail', 'tbINVTransactionDetail'], ARRAY['DocumentDate', 'Description', 'Reference',
    'Document', 'ProductID', 'Description', 'Unit', 'LotNumber', 'ExpirationDate', 'Reference', 'Specification', 'Location']) AS x (t, c);
-- the product, alternate ID, class and type imports (ImportProduct, ImportTableRow)
INSERT INTO tbImpExpDocumentColumn (DocumentID, SubdocumentID, "table", InternalName, ExternalName, FieldType, "values", ValuesAreFromSql, ConstrainValuesToList) VALUES
  ('product', '', 'tbProduct', 'ProductID', 'ProductID', 'K', NULL, 0, 0), ('product', '', 'tbProduct', 'Description', 'Description', 'O', NULL, 0, 0),
  ('product', '', 'tbProduct', 'Unit', 'Unit', 'O', NULL, 0, 0), ('product', '', 'tbProduct', 'ProductType', 'ProductType', 'O', NULL, 0, 0),
  ('product', '', 'tbProduct', 'GUIDProductClass', 'ProductClass', 'O', 'SELECT GUIDProductClass AS [Key], ProductClassID AS [Value] FROM tbProductClass', 1, 1),
  ('productalt', '', 'tbProductAlt', 'GUIDProduct', 'Product', 'K', 'SELECT GUIDProduct AS [Key], ProductID AS [Value] FROM tbProduct', 1, 1),
  ('productalt', '', 'tbProductAlt', 'AltProductID', 'AltProductID', 'K', NULL, 0, 0), ('productalt', '', 'tbProductAlt', 'XrefType', 'XrefType', 'O', NULL, 0, 0),
  ('productalt', '', 'tbProductAlt', 'Primary', 'Primary', 'O', NULL, 0, 0),
  ('productclass', '', 'tbProductClass', 'ProductClassID', 'ProductClassID', 'K', NULL, 0, 0),
  ('productclass', '', 'tbProductClass', 'Description', 'Description', 'O', NULL, 0, 0), ('productclass', '', 'tbProductClass', 'Active', 'Active', 'O', NULL, 0, 0),
  ('productclass', '', 'tbProductClass', 'GUIDClass', 'Class', 'O', 'SELECT GUIDClass AS [Key], Name AS [Value] FROM tbClass', 1, 1),
  ('producttype', '', 'tbProductType', 'ProductType', 'ProductType', 'K', NULL, 0, 0), ('producttype', '', 'tbProductType', 'Description', 'Description', 'O', NULL, 0, 0),
  ('producttype', '', 'tbProductType', 'Active', 'Active', 'O', NULL, 0, 0);
INSERT INTO tbImpExpDocumentColumn (DocumentID, SubdocumentID, "table", InternalName, ExternalName, FieldType, "values", ValuesAreFromSql, ConstrainValuesToList)
  SELECT 'productclass', '', 'tbProductClass', 'GUID' || a || 'Account', a || 'Account', 'O', 'SELECT GUIDAccount AS [Key], Account AS [Value] FROM tbGLAccount', 1, 1
  FROM unnest(ARRAY['Sales', 'Returns', 'TradeDiscount', 'CGS', 'CGSAdj']) a;

-- A file type for the File store and each store of ConnectorState's factory: it takes order IDs
-- when its connector downloads an order by ID, number ranges when it downloads a number range.
-- A store whose connector downloads by date range and not by number range syncs by time stamp
-- (its Source/LastOrderTimestamp option); a new template imports orders, from order number 0.
-- Each store's new template gets the a: namespace of the converted XML in both parts.
INSERT INTO tbImpExpFileType (DocumentID, FileType, Description, SupportsOrderIds, SupportsOrderNumberRanges)
  SELECT 'web', f, f, (f IN ('Shopify', 'ShipStation'))::int, (f IN ('BigcommerceV2', 'Native'))::int FROM unnest(ARRAY['File', 'Amazon', 'AspDotNetStorefront',
    'BigCommerce', 'BigcommerceV2', 'ChannelAdvisor', 'CoreCommerce', 'Magento', 'MagentoV2', 'Volusion', 'Native', 'Znode', 'Shopify', '3dcart', 'Ebay',
    'Overstock', 'SparkPay', 'WooCommerce', 'ShipStation']) f;
INSERT INTO tbImportDocumentOptions (DocumentID, FileType, OptionGroup, "option", DefaultValue)
  SELECT 'web', f, 'Source', 'LastOrderTimestamp', NULL FROM unnest(ARRAY['Amazon', 'ChannelAdvisor', 'CoreCommerce', 'Znode', 'Shopify', '3dcart', 'Ebay',
    'Overstock', 'SparkPay', 'WooCommerce', 'ShipStation']) f
  UNION ALL VALUES ('web', NULL, 'Order', 'ImportOrders', 'True'), ('web', NULL, 'Source', 'LastOrder', '0');
INSERT INTO tbImportDefaultNamespace (DocumentID, FileType, SubdocumentID, Prefix, URI)
  SELECT f.DocumentID, f.FileType, s.SubdocumentID, 'a', 'http://www.acctivate.com/xmlschema/' FROM tbImpExpFileType f JOIN tbImpExpSubdocument s ON s.DocumentID = f.DocumentID;

-- The stores whose connectors download the customers that their orders name import them.
INSERT INTO tbImportDocumentOptions (DocumentID, FileType, OptionGroup, "option", DefaultValue)
  SELECT 'web', f, 'Customer', 'ImportCustomers', 'True' FROM unnest(ARRAY['Shopify', 'WooCommerce', 'SparkPay', 'BigcommerceV2', 'ShipStation', 'MagentoV2',
    'Volusion', 'CoreCommerce', 'Magento', 'BigCommerce', 'AspDotNetStorefront', '3dcart', 'Znode']) f;

-- The REST stores' defaults: Shopify, WooCommerce, SparkPay, BigcommerceV2, ShipStation, MagentoV2.
-- Their connectors hand on the store's XML (Shopify, BigCommerce) or its JSON as XML (an object as
-- root, an array's members as item); ShipStation's orders are a list's items or, by ID, the root.
-- The buyer is the store's customer: the sync downloads those the orders' WebCustomerID names
-- (ImportCustomers) and finds or makes each by the store's customer ID, which CustomerID names.
INSERT INTO tbImportDefaultTable (DocumentID, FileType, SubdocumentID, TableName, XPath)
  SELECT 'web', f, s, t, (ARRAY[o, l, c])[i] FROM (VALUES ('order', 'tbOrders', 1), ('order', 'tbOrderDetail', 2), ('customer', 'tbCustomer', 3)) AS p (s, t, i),
    unnest(ARRAY['Shopify', 'WooCommerce', 'SparkPay', 'BigcommerceV2', 'ShipStation', 'MagentoV2'],
      ARRAY['/orders/order', '/root/item', '/root/orders/item', '/orders/order', '//*[orderKey]', '/root/items/item'],
      ARRAY['line-items/line-item', 'line_items/item', 'items/item', 'products/product', 'items/item', 'items/item'],
      ARRAY['/customer', '/root/item', '/root/customers/item', '/customers/customer', '/root', '/root/items/item']) AS v (f, o, l, c);
-- Each field's select in Shopify, WooCommerce, SparkPay, BigcommerceV2, ShipStation and MagentoV2.
INSERT INTO tbImportDefaultSourceFields (DocumentID, FileType, SubdocumentID, Name, Match, "select", Active)
  SELECT 'web', t.FileType, t.SubdocumentID, n, CASE WHEN n LIKE 'tbOrderDetail.%' THEN o.XPath || '/' || t.XPath ELSE t.XPath END, x, 1
  FROM (VALUES
    ('tbOrders.WebOrderNumber', 'order-number', 'number', 'id', 'id', 'orderNumber', 'increment_id'),
    ('tbOrders.WebOrderID', 'id', 'id', 'id', 'id', 'orderId', 'entity_id'),
    ('tbOrders.OrderDate', 'created-at', 'date_created', 'ordered_at', 'date_created', 'createDate', 'created_at'),
    ('tbOrders.WebCustomerID', 'customer/id', 'customer_id', 'customer_id', 'customer_id', 'customerId', 'customer_id'),
    ('tbOrders.CustomerID', 'customer/id', 'customer_id', 'customer_id', 'customer_id', 'customerId', 'customer_id'),
    ('tbOrders.ShipToAttention', 'a:Split(normalize-space(concat(shipping-address/first-name, " ", shipping-address/last-name)), "")',
      'a:Split(normalize-space(concat(shipping/first_name, " ", shipping/last_name)), "")',
      'a:Split(normalize-space(concat(addresses/item[id = ../../order_shipping_address_id]/first_name, " ", addresses/item[id = ../../order_shipping_address_id]/last_name)), "")',
      'a:Split(normalize-space(concat(shipping_addresses/address/first_name, " ", shipping_addresses/address/last_name)), "")', 'shipTo/name',
      'a:Split(normalize-space(concat(extension_attributes/shipping_assignments/item/shipping/address/firstname, " ", extension_attributes/shipping_assignments/item/shipping/address/lastname)), "")'),
    ('tbOrders.ShipToAddress1', 'shipping-address/address1', 'shipping/address_1', 'addresses/item[id = ../../order_shipping_address_id]/address_line_1',
      'shipping_addresses/address/street_1', 'shipTo/street1', 'extension_attributes/shipping_assignments/item/shipping/address/street/item[1]'),
    ('tbOrders.ShipToAddress2', 'shipping-address/address2', 'shipping/address_2', 'addresses/item[id = ../../order_shipping_address_id]/address_line_2',
      'shipping_addresses/address/street_2', 'shipTo/street2', 'extension_attributes/shipping_assignments/item/shipping/address/street/item[2]'),
    ('tbOrders.ShipToCity', 'shipping-address/city', 'shipping/city', 'addresses/item[id = ../../order_shipping_address_id]/city',
      'shipping_addresses/address/city', 'shipTo/city', 'extension_attributes/shipping_assignments/item/shipping/address/city'),
    ('tbOrders.ShipToState', 'shipping-address/province-code', 'shipping/state', 'addresses/item[id = ../../order_shipping_address_id]/state',
      'shipping_addresses/address/state', 'shipTo/state', 'extension_attributes/shipping_assignments/item/shipping/address/region_code'),
    ('tbOrders.ShipToZip', 'shipping-address/zip', 'shipping/postcode', 'addresses/item[id = ../../order_shipping_address_id]/postal_code',
      'shipping_addresses/address/zip', 'shipTo/postalCode', 'extension_attributes/shipping_assignments/item/shipping/address/postcode'),
    ('tbOrders.ShipToCountry', 'shipping-address/country-code', 'shipping/country', 'addresses/item[id = ../../order_shipping_address_id]/country',
      'shipping_addresses/address/country_iso2', 'shipTo/country', 'extension_attributes/shipping_assignments/item/shipping/address/country_id'),
    -- BigCommerce ships a package to the order address that Reference2 keeps.
    ('tbOrders.Reference2', NULL, NULL, NULL, 'shipping_addresses/address/id', NULL, NULL),
    ('tbOrderDetail.VendorProductID', 'sku', 'sku', 'item_number', 'sku', 'sku', 'sku'),
    ('tbOrderDetail.DisplayQtyOrdered', 'quantity', 'quantity', 'quantity', 'quantity', 'quantity', 'qty_ordered'),
    ('tbOrderDetail.DisplayPrice', 'price', 'price', 'price', 'base_price', 'unitPrice', 'price'),
    ('tbOrderDetail.LineID', 'id', 'id', 'id', 'id', 'orderItemId', 'item_id'),
    ('tbCustomer.WebCustomerID', 'id', 'id', 'id', 'id', 'customerId', 'id'),
    ('tbCustomer.CustId', 'id', 'id', 'id', 'id', 'customerId', 'id'),
    ('tbCustomer.CompanyName', 'a:Split(normalize-space(concat(first-name, " ", last-name)), "")', 'a:Split(normalize-space(concat(first_name, " ", last_name)), "")',
      'a:Split(normalize-space(concat(first_name, " ", last_name)), "")', 'a:Split(normalize-space(concat(first_name, " ", last_name)), "")', 'name',
      'a:Split(normalize-space(concat(firstname, " ", lastname)), "")'),
    ('tbCustomer.FirstName', 'first-name', 'first_name', 'first_name', 'first_name', NULL, 'firstname'),
    ('tbCustomer.LastName', 'last-name', 'last_name', 'last_name', 'last_name', NULL, 'lastname'),
    ('tbCustomer.Email', 'email', 'email', 'email', 'email', 'email', 'email'),
    ('tbCustomer.Phone', 'default-address/phone', 'billing/phone', 'phone_number', 'phone', 'phone', 'addresses/item[1]/telephone'),
    ('tbCustomer.Address', 'default-address/address1', 'billing/address_1', 'addresses/item[1]/address_line_1', 'addresses/address[1]/street_1', 'street1', 'addresses/item[1]/street/item[1]'),
    ('tbCustomer.City', 'default-address/city', 'billing/city', 'addresses/item[1]/city', 'addresses/address[1]/city', 'city', 'addresses/item[1]/city'),
    ('tbCustomer.State', 'default-address/province-code', 'billing/state', 'addresses/item[1]/state', 'addresses/address[1]/state', 'state', 'addresses/item[1]/region/region_code'),
    ('tbCustomer.Zip', 'default-address/zip', 'billing/postcode', 'addresses/item[1]/postal_code', 'addresses/address[1]/zip', 'postalCode', 'addresses/item[1]/postcode'),
    ('tbCustomer.Country', 'default-address/country-code', 'billing/country', 'addresses/item[1]/country', 'addresses/address[1]/country_iso2', 'countryCode', 'addresses/item[1]/country_id')
  ) AS v (n, a, b, c, d, e, f),
    unnest(ARRAY['Shopify', 'WooCommerce', 'SparkPay', 'BigcommerceV2', 'ShipStation', 'MagentoV2'], ARRAY[a, b, c, d, e, f]) AS s (FileType, x),
    tbImportDefaultTable t, tbImportDefaultTable o
  WHERE x IS NOT NULL AND t.FileType = s.FileType AND t.TableName = split_part(n, '.', 1) AND o.FileType = s.FileType AND o.TableName = 'tbOrders';

-- The XML stores' defaults: Volusion, CoreCommerce, Overstock, Ebay, Amazon, Magento, BigCommerce (xml.php),
-- AspDotNetStorefront, 3dcart, Znode, ChannelAdvisor, Native, on the XML their connectors hand to the mapping (a line's
-- node relative to its order's). An order names the customer downloaded with it by the store's customer ID, else
-- (Overstock, Ebay, Amazon) its buyer, an existing customer; Amazon's item price is the line's. ChannelAdvisor's code
-- fixes only its order node and ID, Native's only its namespace. BigCommerce numbers its orders from 100, and its
-- connector asks for one number after another.
INSERT INTO tbImportDefaultOptions (DocumentID, FileType, OptionGroup, "option", DefaultValue) VALUES ('web', 'BigCommerce', 'Source', 'LastOrder', '99');
INSERT INTO tbImportDefaultNamespace (DocumentID, FileType, SubdocumentID, Prefix, URI) VALUES ('web', 'Overstock', 'order', 'o', 'http://www.overstock.com/shoppingApi'),
  ('web', 'Ebay', 'order', 'e', 'urn:ebay:apis:eBLBaseComponents'), ('web', 'Amazon', 'order', 'm', 'https://mws.amazonservices.com/Orders/2013-09-01'),
  ('web', 'ChannelAdvisor', 'order', 'soap', 'http://schemas.xmlsoap.org/soap/envelope/'),
  ('web', 'ChannelAdvisor', 'order', 'ns1', 'http://api.channeladvisor.com/webservices/'),
  ('web', 'ChannelAdvisor', 'order', 'q1', 'http://api.channeladvisor.com/datacontracts/orders'),
  ('web', 'Native', 'order', 'n', 'http://www.jaltalor.com/xmlschema/'), ('web', 'Native', 'customer', 'n', 'http://www.jaltalor.com/xmlschema/');
INSERT INTO tbImportDefaultTable (DocumentID, FileType, SubdocumentID, TableName, XPath) SELECT 'web', f, s, t, x FROM (VALUES
  ('Volusion', 'order', 'tbOrders', '/xmldata/Orders'), ('Volusion', 'order', 'tbOrderDetail', 'OrderDetails'),
  ('Volusion', 'customer', 'tbCustomer', '/xmldata/Customers'), ('CoreCommerce', 'order', 'tbOrders', '/Response/List/Order'),
  ('CoreCommerce', 'order', 'tbOrderDetail', 'Items/Item'), ('CoreCommerce', 'customer', 'tbCustomer', '/Response/List/Customer'),
  ('Overstock', 'order', 'tbOrders', '/o:Result/o:GetOrders2Response/o:Order'), ('Overstock', 'order', 'tbOrderDetail', 'o:InvoiceLines/o:InvoiceLine'),
  ('Ebay', 'order', 'tbOrders', '/e:GetOrdersResponse/e:OrderArray/e:Order'), ('Ebay', 'order', 'tbOrderDetail', 'e:TransactionArray/e:Transaction'),
  ('Amazon', 'order', 'tbOrders', '/m:Orders/m:Order'), ('Amazon', 'order', 'tbOrderDetail', 'm:OrderItems/m:OrderItem'),
  ('Magento', 'order', 'tbOrders', '/array/value'), ('Magento', 'order', 'tbOrderDetail', 'items/array/value'), ('Magento', 'customer', 'tbCustomer', '/array/value'),
  ('BigCommerce', 'order', 'tbOrders', '/response/data/order'), ('BigCommerce', 'order', 'tbOrderDetail', 'products/product'),
  ('BigCommerce', 'customer', 'tbCustomer', '/response/data/customer'),
  ('AspDotNetStorefront', 'order', 'tbOrders', '/AspDotNetStorefrontImportResult/Get/Order'), ('AspDotNetStorefront', 'order', 'tbOrderDetail', 'OrderItems/Item'),
  ('AspDotNetStorefront', 'customer', 'tbCustomer', '/AspDotNetStorefrontImportResult/Get/Customer'),
  ('3dcart', 'order', 'tbOrders', '//GetOrdersResponse/Order'), ('3dcart', 'order', 'tbOrderDetail', 'ShoppingCart/Item'),
  ('3dcart', 'customer', 'tbCustomer', '//GetCustomersResponse/Customer'),
  ('Znode', 'order', 'tbOrders', '/Orders/Order'), ('Znode', 'order', 'tbOrderDetail', 'OrderLine'), ('Znode', 'customer', 'tbCustomer', '/Customer'),
  ('ChannelAdvisor', 'order', 'tbOrders', '/soap:Envelope/soap:Body/ns1:GetOrderListResponse/ns1:GetOrderListResult/ns1:ResultData/ns1:OrderResponseItem')) AS v (f, s, t, x);
INSERT INTO tbImportDefaultSourceFields (DocumentID, FileType, SubdocumentID, Name, Match, "select", Active)
  SELECT 'web', v.f, t.SubdocumentID, v.n, CASE WHEN t.TableName = 'tbOrderDetail' THEN o.XPath || '/' || t.XPath ELSE t.XPath END, v.x, 1 FROM (VALUES
    ('Volusion', 'tbOrders.WebOrderNumber', 'OrderID'), ('Volusion', 'tbOrders.WebOrderID', 'OrderID'), ('Volusion', 'tbOrders.OrderDate', 'OrderDate'),
    ('Volusion', 'tbOrders.CustomerID', 'CustomerID'), ('Volusion', 'tbOrders.WebCustomerID', 'CustomerID'),
    ('Volusion', 'tbOrders.ShipToAttention', 'a:Split(concat(ShipFirstName, '' '', ShipLastName), ''|'')'), ('Volusion', 'tbOrders.ShipToAddress1', 'ShipAddress1'),
    ('Volusion', 'tbOrders.ShipToCity', 'ShipCity'), ('Volusion', 'tbOrders.ShipToState', 'ShipState'), ('Volusion', 'tbOrders.ShipToZip', 'ShipPostalCode'),
    ('Volusion', 'tbOrders.ShipToCountry', 'ShipCountry'), ('Volusion', 'tbOrderDetail.VendorProductID', 'ProductCode'),
    ('Volusion', 'tbOrderDetail.DisplayQtyOrdered', 'Quantity'), ('Volusion', 'tbOrderDetail.DisplayPrice', 'ProductPrice'), ('Volusion', 'tbOrderDetail.LineID', 'OrderDetailID'),
    ('Volusion', 'tbCustomer.WebCustomerID', 'CustomerID'), ('Volusion', 'tbCustomer.CustId', 'CustomerID'),
    ('Volusion', 'tbCustomer.CompanyName', 'a:Split(concat(FirstName, '' '', LastName), ''|'')'), ('Volusion', 'tbCustomer.FirstName', 'FirstName'),
    ('Volusion', 'tbCustomer.LastName', 'LastName'), ('Volusion', 'tbCustomer.Email', 'EmailAddress'), ('Volusion', 'tbCustomer.City', 'City'), ('Volusion', 'tbCustomer.State', 'State'),
    ('CoreCommerce', 'tbOrders.WebOrderNumber', 'OrderNumber'), ('CoreCommerce', 'tbOrders.WebOrderID', '@id'), ('CoreCommerce', 'tbOrders.OrderDate', 'DateCreated'),
    ('CoreCommerce', 'tbOrders.CustomerID', 'CustomerId'), ('CoreCommerce', 'tbOrders.WebCustomerID', 'CustomerId'),
    ('CoreCommerce', 'tbOrders.ShipToAttention', 'a:Split(concat(ShippingAddress/FirstName, '' '', ShippingAddress/LastName), ''|'')'),
    ('CoreCommerce', 'tbOrders.ShipToAddress1', 'ShippingAddress/Address1'), ('CoreCommerce', 'tbOrders.ShipToCity', 'ShippingAddress/City'),
    ('CoreCommerce', 'tbOrders.ShipToState', 'ShippingAddress/State'), ('CoreCommerce', 'tbOrders.ShipToZip', 'ShippingAddress/Zip'),
    ('CoreCommerce', 'tbOrders.ShipToCountry', 'ShippingAddress/Country'), ('CoreCommerce', 'tbOrderDetail.VendorProductID', 'Sku'),
    ('CoreCommerce', 'tbOrderDetail.DisplayQtyOrdered', 'Quantity'), ('CoreCommerce', 'tbOrderDetail.DisplayPrice', 'Price'),
    ('CoreCommerce', 'tbCustomer.WebCustomerID', '@id'), ('CoreCommerce', 'tbCustomer.CustId', '@id'),
    ('CoreCommerce', 'tbCustomer.CompanyName', 'a:Split(concat(FirstName, '' '', LastName), ''|'')'), ('CoreCommerce', 'tbCustomer.FirstName', 'FirstName'),
    ('CoreCommerce', 'tbCustomer.LastName', 'LastName'), ('CoreCommerce', 'tbCustomer.Email', 'Email'),
    ('Overstock', 'tbOrders.WebOrderNumber', 'o:Id'), ('Overstock', 'tbOrders.WebOrderID', 'o:Id'), ('Overstock', 'tbOrders.OrderDate', 'o:Date'),
    ('Overstock', 'tbOrders.CustomerID', 'o:ShipToAddress/o:Name'), ('Overstock', 'tbOrders.ShipToAttention', 'o:ShipToAddress/o:Name'),
    ('Overstock', 'tbOrders.ShipToAddress1', 'o:ShipToAddress/o:Address1'), ('Overstock', 'tbOrders.ShipToCity', 'o:ShipToAddress/o:City'),
    ('Overstock', 'tbOrders.ShipToState', 'o:ShipToAddress/o:State'), ('Overstock', 'tbOrders.ShipToZip', 'o:ShipToAddress/o:Zip'),
    ('Overstock', 'tbOrders.ShipToCountry', 'o:ShipToAddress/o:Country'), ('Overstock', 'tbOrderDetail.VendorProductID', 'o:VendorSku'),
    ('Overstock', 'tbOrderDetail.DisplayQtyOrdered', 'o:Quantity'), ('Overstock', 'tbOrderDetail.DisplayPrice', 'o:UnitCost'), ('Overstock', 'tbOrderDetail.LineID', 'o:InvoiceLineId'),
    ('Ebay', 'tbOrders.WebOrderNumber', 'e:OrderID'), ('Ebay', 'tbOrders.WebOrderID', 'e:OrderID'), ('Ebay', 'tbOrders.OrderDate', 'e:CreatedTime'),
    ('Ebay', 'tbOrders.CustomerID', 'e:BuyerUserID'), ('Ebay', 'tbOrders.ShipToAttention', 'e:ShippingAddress/e:Name'),
    ('Ebay', 'tbOrders.ShipToAddress1', 'e:ShippingAddress/e:Street1'), ('Ebay', 'tbOrders.ShipToCity', 'e:ShippingAddress/e:CityName'),
    ('Ebay', 'tbOrders.ShipToState', 'e:ShippingAddress/e:StateOrProvince'), ('Ebay', 'tbOrders.ShipToZip', 'e:ShippingAddress/e:PostalCode'),
    ('Ebay', 'tbOrders.ShipToCountry', 'e:ShippingAddress/e:Country'), ('Ebay', 'tbOrderDetail.VendorProductID', 'e:Item/e:SKU'),
    ('Ebay', 'tbOrderDetail.DisplayQtyOrdered', 'e:QuantityPurchased'), ('Ebay', 'tbOrderDetail.DisplayPrice', 'e:TransactionPrice'), ('Ebay', 'tbOrderDetail.LineID', 'e:OrderLineItemID'),
    ('Amazon', 'tbOrders.WebOrderNumber', 'm:AmazonOrderId'), ('Amazon', 'tbOrders.WebOrderID', 'm:AmazonOrderId'), ('Amazon', 'tbOrders.OrderDate', 'm:PurchaseDate'),
    ('Amazon', 'tbOrders.CustomerID', 'm:BuyerName'), ('Amazon', 'tbOrders.ShipToAttention', 'm:ShippingAddress/m:Name'),
    ('Amazon', 'tbOrders.ShipToAddress1', 'm:ShippingAddress/m:AddressLine1'), ('Amazon', 'tbOrders.ShipToCity', 'm:ShippingAddress/m:City'),
    ('Amazon', 'tbOrders.ShipToState', 'm:ShippingAddress/m:StateOrRegion'), ('Amazon', 'tbOrders.ShipToZip', 'm:ShippingAddress/m:PostalCode'),
    ('Amazon', 'tbOrders.ShipToCountry', 'm:ShippingAddress/m:CountryCode'), ('Amazon', 'tbOrderDetail.VendorProductID', 'm:SellerSKU'),
    ('Amazon', 'tbOrderDetail.DisplayQtyOrdered', 'm:QuantityOrdered'), ('Amazon', 'tbOrderDetail.DisplayPrice', 'a:Split(string(m:ItemPrice/m:Amount div m:QuantityOrdered), ''|'')'),
    ('Amazon', 'tbOrderDetail.LineID', 'm:OrderItemId'),
    ('Magento', 'tbOrders.WebOrderNumber', 'increment_id'), ('Magento', 'tbOrders.WebOrderID', 'order_id'), ('Magento', 'tbOrders.OrderDate', 'created_at'),
    ('Magento', 'tbOrders.CustomerID', 'customer_id'), ('Magento', 'tbOrders.WebCustomerID', 'customer_id'),
    ('Magento', 'tbOrders.ShipToAttention', 'a:Split(concat(shipping_address/firstname, '' '', shipping_address/lastname), ''|'')'),
    ('Magento', 'tbOrders.ShipToAddress1', 'shipping_address/street'), ('Magento', 'tbOrders.ShipToCity', 'shipping_address/city'),
    ('Magento', 'tbOrders.ShipToState', 'shipping_address/region'), ('Magento', 'tbOrders.ShipToZip', 'shipping_address/postcode'),
    ('Magento', 'tbOrders.ShipToCountry', 'shipping_address/country_id'), ('Magento', 'tbOrderDetail.VendorProductID', 'sku'),
    ('Magento', 'tbOrderDetail.DisplayQtyOrdered', 'qty_ordered'), ('Magento', 'tbOrderDetail.DisplayPrice', 'price'), ('Magento', 'tbOrderDetail.LineID', 'item_id'),
    ('Magento', 'tbCustomer.WebCustomerID', 'customer_id'), ('Magento', 'tbCustomer.CustId', 'customer_id'), ('Magento', 'tbCustomer.CompanyName', 'a:Split(concat(firstname, '' '', lastname), ''|'')'),
    ('Magento', 'tbCustomer.FirstName', 'firstname'), ('Magento', 'tbCustomer.LastName', 'lastname'), ('Magento', 'tbCustomer.Email', 'email'),
    ('BigCommerce', 'tbOrders.WebOrderNumber', 'id'), ('BigCommerce', 'tbOrders.WebOrderID', 'id'), ('BigCommerce', 'tbOrders.OrderDate', 'date_created'),
    ('BigCommerce', 'tbOrders.CustomerID', 'customer_id'), ('BigCommerce', 'tbOrders.WebCustomerID', 'customer_id'),
    ('BigCommerce', 'tbOrders.ShipToAttention', 'a:Split(concat(shipping_addresses/address/first_name, '' '', shipping_addresses/address/last_name), ''|'')'),
    ('BigCommerce', 'tbOrders.ShipToAddress1', 'shipping_addresses/address/street_1'), ('BigCommerce', 'tbOrders.ShipToCity', 'shipping_addresses/address/city'),
    ('BigCommerce', 'tbOrders.ShipToState', 'shipping_addresses/address/state'), ('BigCommerce', 'tbOrders.ShipToZip', 'shipping_addresses/address/zip'),
    ('BigCommerce', 'tbOrders.ShipToCountry', 'shipping_addresses/address/country_iso2'), ('BigCommerce', 'tbOrderDetail.VendorProductID', 'sku'),
    ('BigCommerce', 'tbOrderDetail.DisplayQtyOrdered', 'quantity'), ('BigCommerce', 'tbOrderDetail.DisplayPrice', 'base_price'), ('BigCommerce', 'tbOrderDetail.LineID', 'id'),
    ('BigCommerce', 'tbCustomer.WebCustomerID', 'id'), ('BigCommerce', 'tbCustomer.CustId', 'id'), ('BigCommerce', 'tbCustomer.CompanyName', 'a:Split(concat(first_name, '' '', last_name), ''|'')'),
    ('BigCommerce', 'tbCustomer.FirstName', 'first_name'), ('BigCommerce', 'tbCustomer.LastName', 'last_name'), ('BigCommerce', 'tbCustomer.Email', 'email'),
    ('AspDotNetStorefront', 'tbOrders.WebOrderNumber', 'OrderNumber'), ('AspDotNetStorefront', 'tbOrders.WebOrderID', 'OrderNumber'),
    ('AspDotNetStorefront', 'tbOrders.OrderDate', 'OrderDate'), ('AspDotNetStorefront', 'tbOrders.CustomerID', 'CustomerID'),
    ('AspDotNetStorefront', 'tbOrders.WebCustomerID', 'CustomerID'), ('AspDotNetStorefront', 'tbOrders.ShipToAttention', 'a:Split(concat(ShippingFirstName, '' '', ShippingLastName), ''|'')'),
    ('AspDotNetStorefront', 'tbOrders.ShipToAddress1', 'ShippingAddress1'), ('AspDotNetStorefront', 'tbOrders.ShipToCity', 'ShippingCity'),
    ('AspDotNetStorefront', 'tbOrders.ShipToState', 'ShippingState'), ('AspDotNetStorefront', 'tbOrders.ShipToZip', 'ShippingZip'),
    ('AspDotNetStorefront', 'tbOrders.ShipToCountry', 'ShippingCountry'), ('AspDotNetStorefront', 'tbOrderDetail.VendorProductID', 'OrderedProductSKU'),
    ('AspDotNetStorefront', 'tbOrderDetail.DisplayQtyOrdered', 'Quantity'), ('AspDotNetStorefront', 'tbOrderDetail.DisplayPrice', 'OrderedProductPrice'),
    ('AspDotNetStorefront', 'tbOrderDetail.LineID', 'ShoppingCartRecID'), ('AspDotNetStorefront', 'tbCustomer.WebCustomerID', 'CustomerID'),
    ('AspDotNetStorefront', 'tbCustomer.CustId', 'CustomerID'), ('AspDotNetStorefront', 'tbCustomer.CompanyName', 'a:Split(concat(FirstName, '' '', LastName), ''|'')'),
    ('AspDotNetStorefront', 'tbCustomer.FirstName', 'FirstName'), ('AspDotNetStorefront', 'tbCustomer.LastName', 'LastName'),
    ('AspDotNetStorefront', 'tbCustomer.Email', 'Email'), ('AspDotNetStorefront', 'tbCustomer.Phone', 'Phone'),
    ('3dcart', 'tbOrders.WebOrderNumber', 'InvoiceNumber'), ('3dcart', 'tbOrders.WebOrderID', 'OrderID'), ('3dcart', 'tbOrders.OrderDate', 'OrderDate'),
    ('3dcart', 'tbOrders.CustomerID', 'CustomerID'), ('3dcart', 'tbOrders.WebCustomerID', 'CustomerID'),
    ('3dcart', 'tbOrders.ShipToAttention', 'a:Split(concat(ShippingInformation/Shipment/FirstName, '' '', ShippingInformation/Shipment/LastName), ''|'')'),
    ('3dcart', 'tbOrders.ShipToAddress1', 'ShippingInformation/Shipment/Address'), ('3dcart', 'tbOrders.ShipToCity', 'ShippingInformation/Shipment/City'),
    ('3dcart', 'tbOrders.ShipToState', 'ShippingInformation/Shipment/StateCode'), ('3dcart', 'tbOrders.ShipToZip', 'ShippingInformation/Shipment/ZipCode'),
    ('3dcart', 'tbOrders.ShipToCountry', 'ShippingInformation/Shipment/CountryCode'), ('3dcart', 'tbOrderDetail.VendorProductID', 'ProductID'),
    ('3dcart', 'tbOrderDetail.DisplayQtyOrdered', 'Quantity'), ('3dcart', 'tbOrderDetail.DisplayPrice', 'UnitPrice'), ('3dcart', 'tbOrderDetail.LineID', 'ItemID'),
    ('3dcart', 'tbCustomer.WebCustomerID', 'CustomerID'), ('3dcart', 'tbCustomer.CustId', 'CustomerID'), ('3dcart', 'tbCustomer.CompanyName', 'a:Split(concat(FirstName, '' '', LastName), ''|'')'),
    ('3dcart', 'tbCustomer.FirstName', 'FirstName'), ('3dcart', 'tbCustomer.LastName', 'LastName'), ('3dcart', 'tbCustomer.Email', 'Email'),
    ('3dcart', 'tbCustomer.City', 'City'), ('3dcart', 'tbCustomer.State', 'StateCode'),
    ('Znode', 'tbOrders.WebOrderNumber', 'OrderId'), ('Znode', 'tbOrders.WebOrderID', 'OrderId'), ('Znode', 'tbOrders.OrderDate', 'OrderDate'),
    ('Znode', 'tbOrders.CustomerID', 'AccountId'), ('Znode', 'tbOrders.WebCustomerID', 'AccountId'),
    ('Znode', 'tbOrders.ShipToAttention', 'a:Split(concat(ShipFirstName, '' '', ShipLastName), ''|'')'),
    ('Znode', 'tbOrders.ShipToAddress1', 'ShipStreet'), ('Znode', 'tbOrders.ShipToAddress2', 'ShipStreet1'), ('Znode', 'tbOrders.ShipToCity', 'ShipCity'),
    ('Znode', 'tbOrders.ShipToState', 'ShipStateCode'), ('Znode', 'tbOrders.ShipToZip', 'ShipPostalCode'), ('Znode', 'tbOrderDetail.VendorProductID', 'SKU'),
    ('Znode', 'tbOrderDetail.DisplayQtyOrdered', 'Quantity'), ('Znode', 'tbOrderDetail.DisplayPrice', 'Price'), ('Znode', 'tbOrderDetail.LineID', 'OrderLineItemId'),
    ('Znode', 'tbCustomer.WebCustomerID', 'AccountId'), ('Znode', 'tbCustomer.CustId', 'AccountId'),
    ('Znode', 'tbCustomer.CompanyName', 'a:Split(concat(BillingFirstName, '' '', BillingLastName), ''|'')'), ('Znode', 'tbCustomer.FirstName', 'BillingFirstName'),
    ('Znode', 'tbCustomer.LastName', 'BillingLastName'), ('Znode', 'tbCustomer.Email', 'BillingEmailId'), ('Znode', 'tbCustomer.Phone', 'BillingPhoneNumber'),
    ('Znode', 'tbCustomer.Address', 'BillingStreet'), ('Znode', 'tbCustomer.Address2', 'BillingStreet1'), ('Znode', 'tbCustomer.City', 'BillingCity'),
    ('Znode', 'tbCustomer.State', 'BillingStateCode'), ('Znode', 'tbCustomer.Zip', 'BillingPostalCode'), ('Znode', 'tbCustomer.Country', 'BillingCountryCode'),
    ('ChannelAdvisor', 'tbOrders.WebOrderNumber', 'q1:OrderID')) AS v (f, n, x)
  JOIN tbImportDefaultTable t ON t.DocumentID = 'web' AND t.FileType = v.f AND t.TableName = split_part(v.n, '.', 1)
  LEFT JOIN tbImportDefaultTable o ON o.DocumentID = 'web' AND o.FileType = v.f AND o.TableName = 'tbOrders';

-- Each store's default source fields go to the columns that they name.
INSERT INTO tbImportDefaultMap (DocumentID, FileType, SubdocumentID, SourceField, Destination)
  SELECT DocumentID, FileType, SubdocumentID, Name, Name FROM tbImportDefaultSourceFields;

-- Import*: a template's rows as the verbose sync log lists them (Utilities.GenerateTemplateSummary);
-- Override is 1 for a row that the defaults of the template's document and store type do not
-- hold as it is (added or changed), else 0.
CREATE VIEW ImportTemplateOptions AS
  SELECT o.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = 0
      JOIN tbImportDocumentOptions d ON d.DocumentID = i.DocumentID AND (d.FileType = s.FileType OR COALESCE(d.FileType, '') = '')
      LEFT JOIN tbImportDefaultOptions f ON f.DocumentID = d.DocumentID AND f.FileType = s.FileType AND f.OptionGroup = d.OptionGroup AND f."option" = d."option"
      WHERE i.TemplateID = o.TemplateID AND d.OptionGroup = o.OptionGroup AND d."option" = o."option" AND COALESCE(f.DefaultValue, d.DefaultValue) IS NOT DISTINCT FROM o.Value)
    THEN 0 ELSE 1 END) AS Override
  FROM tbImportTemplateOptions o;

CREATE VIEW ImportNamespace AS
  SELECT n.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = n.Source
      JOIN tbImportDefaultNamespace d ON d.DocumentID = i.DocumentID AND d.FileType = s.FileType
      WHERE i.TemplateID = n.TemplateID AND d.SubdocumentID = n.SubdocumentID AND d.Prefix = n.Prefix AND d.URI IS NOT DISTINCT FROM n.URI) THEN 0 ELSE 1 END) AS Override
  FROM tbImportNamespace n;

CREATE VIEW ImportTable AS
  SELECT t.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = t.Source
      JOIN tbImportDefaultTable d ON d.DocumentID = i.DocumentID AND d.FileType = s.FileType
      WHERE i.TemplateID = t.TemplateID AND d.SubdocumentID = t.SubdocumentID AND d.TableName = t.TableName AND COALESCE(d.XPath, '') = COALESCE(t.XPath, ''))
    THEN 0 ELSE 1 END) AS Override
  FROM tbImportTable t;

CREATE VIEW ImportSourceFile AS SELECT * FROM tbImportSourceFile;

CREATE VIEW ImportSourceFields AS
  SELECT f.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = f.Source
      JOIN tbImportDefaultSourceFields d ON d.DocumentID = i.DocumentID AND d.FileType = s.FileType
      WHERE i.TemplateID = f.TemplateID AND d.SubdocumentID = f.SubdocumentID AND d.Name = f.Name AND d.Match IS NOT DISTINCT FROM f.Match
        AND d."select" IS NOT DISTINCT FROM f."select" AND d.Active IS NOT DISTINCT FROM f.Active) THEN 0 ELSE 1 END) AS Override
  FROM tbImportSourceFields f;

CREATE VIEW ImportMap AS
  SELECT m.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = m.Source
      JOIN tbImportDefaultMap d ON d.DocumentID = i.DocumentID AND d.FileType = s.FileType
      WHERE i.TemplateID = m.TemplateID AND d.SubdocumentID = m.SubdocumentID AND d.SourceField = m.SourceField AND d.Destination = m.Destination) THEN 0 ELSE 1 END) AS Override
  FROM tbImportMap m;

CREATE VIEW ImportConversion AS
  SELECT c.*, (CASE WHEN EXISTS (SELECT 1 FROM tbImport i JOIN tbImportSourceFile s ON s.TemplateID = i.TemplateID AND s.Source = 0
      JOIN tbImportDefaultConversion d ON d.DocumentID = i.DocumentID AND d.FileType = s.FileType
      WHERE i.TemplateID = c.TemplateID AND d.SubdocumentID = c.SubdocumentID AND d.Destination = c.Destination AND d.FromValue = c.FromValue
        AND d.ToValue IS NOT DISTINCT FROM c.ToValue) THEN 0 ELSE 1 END) AS Override
  FROM tbImportConversion c;
