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

-- ProductAltUnit: each product's units with their factors to its stocking unit, the stocking
-- unit itself with factor 1.
CREATE VIEW ProductAltUnit AS
  SELECT p.GUIDProduct, p.Unit AS StockingUnits, p.Unit, 1::numeric AS Factor FROM tbProduct p
  UNION ALL SELECT p.GUIDProduct, pu.BaseUnit, pu.Unit, pu.Factor
  FROM tbProduct p INNER JOIN tbProductUnit pu ON pu.BaseUnit = p.Unit AND pu.Unit <> p.Unit;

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
    (SELECT SUM(i.TotalAmount - COALESCE(i.AmtPaid, 0)) FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer) AS BalDue
  FROM tbCustomer c LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency;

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
    cur.CurrencyCode, cur.CurrencyCode AS CurrencyName, d.DimensionID AS Class
  FROM tbInvoice i LEFT JOIN tbCustomer c ON c.GUIDCustomer = i.GUIDCustomer LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency
    LEFT JOIN tbDimension d ON d.GUIDDimension = i.GUIDClass;

CREATE VIEW InvoiceDetail AS SELECT * FROM tbInvoiceDetail;

CREATE VIEW Orders AS
  SELECT o.*, c.CustId AS CustomerID, cur.CurrencyCode,
    (CASE o.OrderStatus WHEN 'Q' THEN 'Quote' WHEN '?' THEN 'Rejected' WHEN 'B' THEN 'Booked' WHEN 'S' THEN 'Scheduled' WHEN 'K' THEN 'Backordered' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END)::citext AS OrderStatusDescription
  FROM tbOrders o LEFT JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency;

CREATE VIEW PO AS
  SELECT p.*, v.VendorID, v.Name AS SupplierName, v.Address1 AS SupplierAddress1, v.Address2 AS SupplierAddress2, v.City AS SupplierCity, v.State AS SupplierState,
    v.Zip AS SupplierZip, v.Country AS SupplierCountry, o.OrderNumber AS SalesOrderNumber, cur.CurrencyCode,
    (CASE p.POStatus WHEN 'E' THEN 'Entered' WHEN 'Q' THEN 'Quote' WHEN 'A' THEN 'Pending Approval' WHEN 'I' THEN 'Issued' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END)::citext AS POStatusDescription
  FROM tbPO p LEFT JOIN tbVendor v ON v.GUIDVendor = p.GUIDVendor LEFT JOIN tbOrders o ON o.GUIDOrder = p.GUIDOrder LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = v.GUIDCurrency;

CREATE VIEW POInvoice AS
  SELECT i.*, v.VendorID, v.Name AS SupplierName, p.PONumber, cur.CurrencyCode
  FROM tbPOInvoice i LEFT JOIN tbVendor v ON v.GUIDVendor = i.GUIDVendor LEFT JOIN tbPO p ON p.GUIDPO = i.GUIDPO LEFT JOIN tbCurrency cur ON cur.GUIDCurrency = v.GUIDCurrency;

CREATE VIEW Product AS
  SELECT p.*, pc.ProductClassID, v.VendorID AS PreferredVendorID,
    (SELECT min(a.AltProductID) FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'ALT') AS AlternateProductID,
    (SELECT min(a.AltProductID) FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'UPC') AS UPC,
    (CASE p.MaintainInventoryType WHEN 0 THEN 'Non-inventoried' WHEN 1 THEN 'Inventoried' WHEN 2 THEN 'Drop Ship only' WHEN 3 THEN 'Special Order only'
      WHEN 100 THEN 'Labor' WHEN 101 THEN 'Other charge' WHEN 102 THEN 'Shipping' END)::citext AS ItemType
  FROM tbProduct p LEFT JOIN tbProductClass pc ON pc.GUIDProductClass = p.GUIDProductClass LEFT JOIN tbVendor v ON v.GUIDVendor = p.GUIDPreferredVendor;

-- PicklistOrder: each order on a pick list with the list's status, and NothingPicked (1 while no
-- line of the order on that list has a quantity picked).
CREATE VIEW PicklistOrder AS
  SELECT plo.*, pl.PicklistID, pl.PicklistStatus, CASE WHEN EXISTS (SELECT * FROM tbPicklistDetail pld WHERE pld.GUIDPicklist = plo.GUIDPicklist
    AND pld.GUIDOrder = plo.GUIDOrder AND COALESCE(pld.QtyPicked, 0) <> 0) THEN 0 ELSE 1 END AS NothingPicked
  FROM tbPicklistOrder plo INNER JOIN tbPicklist pl ON pl.GUIDPicklist = plo.GUIDPicklist;

-- ProductWarehouseSummary: each product's warehouse row with its stock: QtyOnHand from the posted
-- inventory transactions, QtyReserved and QtyBackordered from the lines of open orders, and
-- Available, what is on hand and not reserved.
CREATE VIEW ProductWarehouseSummary AS
  SELECT pw.*, s.QtyOnHand, r.QtyReserved, r.QtyBackordered, s.QtyOnHand - r.QtyReserved AS Available
  FROM tbProductWarehouse pw
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(d.Quantity), 0) AS QtyOnHand FROM tbINVTransactionDetail d
    WHERE d.GUIDProduct = pw.GUIDProduct AND d.GUIDWarehouse = pw.GUIDWarehouse AND d.PostedToINV = 1) s
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(od.QtyScheduled), 0) AS QtyReserved, COALESCE(SUM(od.QtyBackordered), 0) AS QtyBackordered
    FROM tbOrderDetail od INNER JOIN tbOrders o ON o.GUIDOrder = od.GUIDOrder WHERE od.GUIDProduct = pw.GUIDProduct
    AND od.GUIDWarehouse = pw.GUIDWarehouse AND od.LineType IN ('P', 'S') AND COALESCE(o.Type, 'O') IN ('S', 'O')
    AND COALESCE(o.OrderStatus, 'S') NOT IN ('C', 'X')) r;

-- OrderManagementSummary: each order with HoldStatus, '' when nothing holds it: a manual hold,
-- else (until its credit is approved or its hold released) its customer's hold status.
CREATE VIEW OrderManagementSummary AS
  SELECT o.*, (CASE WHEN COALESCE(o.ManualHold, 0) <> 0 THEN 'Manual Hold'
    WHEN o.CreditApprovalDate IS NOT NULL OR o.HoldReleasedDate IS NOT NULL THEN ''
    ELSE CASE fnCustomerHoldStatus(o.GUIDCustomer, 0, NULL) WHEN 3 THEN 'Credit Hold' WHEN 2 THEN 'Overdue' WHEN 1 THEN 'Over Limit' ELSE '' END END)::citext AS HoldStatus
  FROM tbOrders o;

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

-- The administrator the host example logs on as (host/App.config), with an empty password.
INSERT INTO tbAccess (ID, Name, Password, Active) VALUES ('ADM', 'Administrator', '', 1);
