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

-- ProductAvailabilityByTemplate: what each web store template offers: the products available on
-- the web, their quantity the sum of their inventory transactions (in stocking units, which are
-- also the sales units here) and the date of their last one.
CREATE VIEW ProductAvailabilityByTemplate AS
  SELECT i.TemplateID, p.GUIDProduct, p.ProductID, p.Description, COALESCE(t.Available, 0) AS Available, COALESCE(t.Available, 0) AS AvailableInSalesUnits,
    p.UpdatedDate AS LastModifiedDate, t.LastTransactionDate
  FROM tbImport i CROSS JOIN tbProduct p
  LEFT JOIN (SELECT GUIDProduct, SUM(Quantity) AS Available, MAX(TransactionDate) AS LastTransactionDate FROM tbINVTransactionDetail GROUP BY GUIDProduct) t ON t.GUIDProduct = p.GUIDProduct
  WHERE i.DocumentID = 'web' AND COALESCE(p.AvailOnWeb, 0) <> 0;

-- PicklistOrder: each order of a pick list with the list's status, NothingPicked 1 while none of
-- the order's lines on the list has a quantity picked.
CREATE VIEW PicklistOrder AS
  SELECT plo.*, pl.PicklistStatus, (CASE WHEN EXISTS (SELECT * FROM tbPicklistDetail pld WHERE pld.GUIDPicklist = plo.GUIDPicklist AND pld.GUIDOrder = plo.GUIDOrder AND COALESCE(pld.QtyPicked, 0) <> 0) THEN 0 ELSE 1 END)::smallint AS NothingPicked
  FROM tbPicklistOrder plo INNER JOIN tbPicklist pl ON pl.GUIDPicklist = plo.GUIDPicklist;

-- Orders and Product: the orders (with the ID of their ship-to location) and the products as the
-- queries over them read them.
CREATE VIEW Orders AS SELECT o.*, cs.LocationID FROM tbOrders o LEFT JOIN tbCustomerShip cs ON cs.GUIDLocation = o.GUIDLocation;
CREATE VIEW Product AS SELECT * FROM tbProduct;

-- The administrator the host example logs on as (host/App.config), with an empty password.
INSERT INTO tbAccess (ID, Name, Password, Active) VALUES ('ADM', 'Administrator', '', 1);
