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

-- LotSerialInventory: each lot/serial number's stock at each location of a warehouse (posted
-- inventory transactions), all of it Available to pick.
CREATE VIEW LotSerialInventory AS
  SELECT ls.GUIDINVLotSerial, ls.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, COALESCE(wl.Description, ls.Location) AS Location,
    ls.Number AS LotNumber, ls.ExpirationDate, ls.Reference, ls.Specification, SUM(d.Quantity) AS OnHand, SUM(d.Quantity) AS Available
  FROM tbINVLotSerial ls INNER JOIN tbINVTransactionDetail d ON d.GUIDINVLotSerial = ls.GUIDINVLotSerial AND d.PostedToINV = 1
  LEFT JOIN tbWHLocation wl ON wl.GUIDWHLocation = d.GUIDWHLocation
  GROUP BY ls.GUIDINVLotSerial, ls.GUIDProduct, d.GUIDWarehouse, d.GUIDWHLocation, wl.Description, ls.Location, ls.Number, ls.ExpirationDate, ls.Reference, ls.Specification
  HAVING SUM(d.Quantity) > 0;

-- The administrator the host example logs on as (host/App.config), with an empty password.
INSERT INTO tbAccess (ID, Name, Password, Active) VALUES ('ADM', 'Administrator', '', 1);
