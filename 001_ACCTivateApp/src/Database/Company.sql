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

-- ProductAltID: each product's alternate ID and UPC (tbProductAlt, XrefType ALT and UPC), the
-- primary one first.
CREATE VIEW ProductAltID AS
  SELECT p.GUIDProduct,
    (SELECT a.AltProductID FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'ALT' ORDER BY a."primary" DESC LIMIT 1) AS AlternateProductID,
    (SELECT a.AltProductID FROM tbProductAlt a WHERE a.GUIDProduct = p.GUIDProduct AND a.XrefType = 'UPC' ORDER BY a."primary" DESC LIMIT 1) AS UPC
  FROM tbProduct p;

-- PicklistOrder: each order on a pick list with the list's ID and status, the order's status, and
-- NothingPicked (1 when none of the order's lines on that list has a quantity picked).
CREATE VIEW PicklistOrder AS
  SELECT po.*, pl.PicklistID, pl.PicklistStatus, o.OrderStatus,
    CASE WHEN EXISTS (SELECT 1 FROM tbPicklistDetail d WHERE d.GUIDPicklist = po.GUIDPicklist AND d.GUIDOrder = po.GUIDOrder AND d.QtyPicked <> 0) THEN 0 ELSE 1 END AS NothingPicked
  FROM tbPicklistOrder po INNER JOIN tbPicklist pl ON pl.GUIDPicklist = po.GUIDPicklist LEFT JOIN tbOrders o ON o.GUIDOrder = po.GUIDOrder;

-- ProductWarehouseSummary: each product's quantities in each warehouse: on hand (inventory
-- transaction details), scheduled and backordered on open order lines, and the rest available.
CREATE VIEW ProductWarehouseSummary AS
  SELECT pw.GUIDProductWarehouse, pw.GUIDProduct, pw.GUIDWarehouse, q.QtyOnHand, r.QtyReserved, r.QtyBackordered,
    q.QtyOnHand - r.QtyReserved AS Available
  FROM tbProductWarehouse pw
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(d.Quantity), 0) AS QtyOnHand FROM tbINVTransactionDetail d
    WHERE d.GUIDProduct = pw.GUIDProduct AND d.GUIDWarehouse = pw.GUIDWarehouse) q
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(od.QtyScheduled), 0) AS QtyReserved, COALESCE(SUM(od.QtyBackordered), 0) AS QtyBackordered
    FROM tbOrderDetail od WHERE od.GUIDProduct = pw.GUIDProduct AND od.GUIDWarehouse = pw.GUIDWarehouse AND COALESCE(od.Completed, 0) = 0) r
  WHERE pw.Deleted = 0;

-- CustomerFullName: each customer's ID with its parents' IDs before it ("Parent:Child").
CREATE VIEW CustomerFullName AS
  WITH RECURSIVE Chain (GUIDCustomer, GUIDParent, FullName) AS (
    SELECT c.GUIDCustomer, c.GUIDParent, c.CustId::text FROM tbCustomer c
    UNION ALL SELECT ch.GUIDCustomer, p.GUIDParent, p.CustId || ':' || ch.FullName FROM Chain ch INNER JOIN tbCustomer p ON p.GUIDCustomer = ch.GUIDParent)
  SELECT GUIDCustomer, FullName::citext AS FullName FROM Chain WHERE GUIDParent IS NULL;

-- The administrator the host example logs on as (host/App.config), with an empty password.
INSERT INTO tbAccess (ID, Name, Password, Active) VALUES ('ADM', 'Administrator', '', 1);
