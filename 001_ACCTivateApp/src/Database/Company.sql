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

-- fnCustomerHoldStatus(GUIDCustomer, Extra, GUIDOrderToIgnore): what holds a customer's orders:
-- 3 credit hold, 2 an invoice past its due date unpaid, 1 over its credit limit with the unpaid
-- invoices, the open orders (but GUIDOrderToIgnore) and Extra, 0 nothing; -1 for no such customer.
CREATE FUNCTION fnCustomerHoldStatus(GUIDCustomer uuid, Extra numeric, GUIDOrderToIgnore uuid) RETURNS integer LANGUAGE sql STABLE AS $$
  SELECT COALESCE((SELECT CASE WHEN COALESCE(c.CreditHold, 0) <> 0 THEN 3
    WHEN EXISTS (SELECT * FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer AND i.DueDate < now()
      AND COALESCE(i.TotalAmount, 0) - COALESCE(i.AmtPaid, 0) > 0) THEN 2
    WHEN COALESCE(c.CreditLimit, 0) > 0 AND COALESCE(Extra, 0)
      + (SELECT COALESCE(SUM(COALESCE(i.TotalAmount, 0) - COALESCE(i.AmtPaid, 0)), 0) FROM tbInvoice i WHERE i.GUIDCustomer = c.GUIDCustomer)
      + (SELECT COALESCE(SUM(o.TotalAmount), 0) FROM tbOrders o WHERE o.GUIDCustomer = c.GUIDCustomer AND COALESCE(o.Type, 'O') IN ('O', 'S')
        AND COALESCE(o.OrderStatus, '') NOT IN ('C', 'X') AND o.GUIDOrder IS DISTINCT FROM GUIDOrderToIgnore) > c.CreditLimit THEN 1
    ELSE 0 END FROM tbCustomer c WHERE c.GUIDCustomer = fnCustomerHoldStatus.GUIDCustomer), -1)
$$;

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

-- Orders: each order with its customer's ID and name.
CREATE VIEW Orders AS
  SELECT o.*, c.CustId AS CustomerID, fnCustomerFullName(o.GUIDCustomer) AS CustomerName
  FROM tbOrders o LEFT JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer;

-- Product: each product with its primary UPC (tbProductAlt, XrefType 'UPC').
CREATE VIEW Product AS
  SELECT p.*, (SELECT pa.AltProductID FROM tbProductAlt pa WHERE pa.GUIDProduct = p.GUIDProduct AND pa.XrefType = 'UPC'
    ORDER BY pa.Primary DESC LIMIT 1) AS UPC
  FROM tbProduct p;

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
