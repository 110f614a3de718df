Imports System.Data.SqlClient
Imports System.Threading

Namespace ACCTivateApp.ACCTivate.DataPresentation
Partial Public Class Queries

#Region "Details"
    ''' <summary>
    ''' A vendor's products (tbProductSupplier) with the last receipt from that vendor and the last
    ''' purchase order line to it; {0} is the condition on ps.
    ''' </summary>
    Private Const SupplierSQL As String = "SELECT ps.*,p.ProductID,p.Description,v.VendorID,v.Name AS VendorName" _
        & ",(SELECT TOP 1 d.Quantity FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber WHERE d.TransactionType='R' AND d.GUIDProduct=ps.GUIDProduct AND t.GUIDVendor=ps.GUIDVendor ORDER BY d.TransactionDate DESC) AS LastReceiptQty" _
        & ",(SELECT TOP 1 d.UnitCost FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber WHERE d.TransactionType='R' AND d.GUIDProduct=ps.GUIDProduct AND t.GUIDVendor=ps.GUIDVendor ORDER BY d.TransactionDate DESC) AS LastPrice" _
        & ",(SELECT TOP 1 d.Unit FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber WHERE d.TransactionType='R' AND d.GUIDProduct=ps.GUIDProduct AND t.GUIDVendor=ps.GUIDVendor ORDER BY d.TransactionDate DESC) AS LastReceiptUnit" _
        & ",(SELECT MAX(d.TransactionDate) FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber WHERE d.TransactionType='R' AND d.GUIDProduct=ps.GUIDProduct AND t.GUIDVendor=ps.GUIDVendor) AS LastReceiptDate" _
        & ",(SELECT TOP 1 pd.QuantityOrdered FROM tbPODetail AS pd INNER JOIN tbPO AS o ON o.GUIDPO=pd.GUIDPO WHERE pd.GUIDProduct=ps.GUIDProduct AND o.GUIDVendor=ps.GUIDVendor ORDER BY o.DateEntered DESC) AS LastPurchaseQty" _
        & ",(SELECT TOP 1 pd.PriceRequested FROM tbPODetail AS pd INNER JOIN tbPO AS o ON o.GUIDPO=pd.GUIDPO WHERE pd.GUIDProduct=ps.GUIDProduct AND o.GUIDVendor=ps.GUIDVendor ORDER BY o.DateEntered DESC) AS LastPurchasePrice" _
        & ",(SELECT TOP 1 pd.DisplayUnit FROM tbPODetail AS pd INNER JOIN tbPO AS o ON o.GUIDPO=pd.GUIDPO WHERE pd.GUIDProduct=ps.GUIDProduct AND o.GUIDVendor=ps.GUIDVendor ORDER BY o.DateEntered DESC) AS LastPurchaseUnit" _
        & ",(SELECT MAX(o.DateEntered) FROM tbPODetail AS pd INNER JOIN tbPO AS o ON o.GUIDPO=pd.GUIDPO WHERE pd.GUIDProduct=ps.GUIDProduct AND o.GUIDVendor=ps.GUIDVendor) AS LastPurchaseDate" _
        & " FROM tbProductSupplier AS ps INNER JOIN tbProduct AS p ON p.GUIDProduct=ps.GUIDProduct INNER JOIN tbVendor AS v ON v.GUIDVendor=ps.GUIDVendor WHERE {0}"

    ''' <summary>
    ''' Reads a detail on one connection: each table of Tables (its name, then its query, whose one
    ''' parameter KeyName is Key) in turn; then, when CustomTableID is given, the record's custom
    ''' fields ("CustomFields", keyed by the column KeyName names) and, when CustomDetailTableID is
    ''' given, the custom field definitions of its lines ("CustomDetailDefinitions").
    ''' </summary>
    Private Async Function LoadDetailAsync(KeyName As String, Key As Guid, CustomTableID As String, CustomDetailTableID As String, ParamArray Tables() As String) As Task(Of DataSet)
        Dim result As New DataSet
        Using cn As SqlConnection = m_User.OpenDBConnectionADODotNet()
            ' Tables must hold name/query pairs, so the loop steps by two: Tables(i) is the table
            ' name and Tables(i + 1) is its SQL. For example, "Vendor", sql1, "Products", sql2
            ' gives i = 0 and i = 2. An odd count makes the last Tables(i + 1) fall outside the
            ' array.
            For i As Integer = 0 To Tables.Length - 1 Step 2
                Using cmd As New SqlCommand(Tables(i + 1), cn)
                    ' Every query receives the same single parameter, so each SQL text may refer
                    ' to KeyName, but only to that name.
                    cmd.Parameters.AddWithValue(KeyName, Key)
                    ' Each reader is disposed before the next command runs, so only one reader is
                    ' open on the shared connection at a time. ConfigureAwait(False) lets the rest
                    ' of the method continue without returning to the caller's synchronization
                    ' context.
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                        ' Tables.Add(name) creates an empty table with that name and returns it,
                        ' and Load takes both its columns and its rows from the reader. Passing
                        ' the same name twice makes Add throw instead of merging.
                        result.Tables.Add(Tables(i)).Load(dr)
                    End Using
                End Using
            Next
            ' Custom field definitions for the lines are read only inside this branch. A
            ' CustomDetailTableID given without a CustomTableID is therefore ignored.
            If CustomTableID IsNot Nothing Then
                ' Substring(1) drops the parameter prefix to give the column name, for example
                ' "@GUIDOrder" becomes "GUIDOrder". KeyName must therefore carry a one-character
                ' prefix.
                result.Tables.Add(Await GetCustomFields(cn, CustomTableID, KeyName.Substring(1), Key).ConfigureAwait(False))
                If CustomDetailTableID IsNot Nothing Then
                    Dim Definitions As DataTable = Await GetCustomFieldDefinitions(cn, CustomDetailTableID).ConfigureAwait(False)
                    ' The definitions table is renamed so callers can find it by a fixed name,
                    ' whatever name GetCustomFieldDefinitions gave it.
                    Definitions.TableName = "CustomDetailDefinitions"
                    result.Tables.Add(Definitions)
                End If
            End If
        End Using
        ' With no table pairs and no CustomTableID, the result is an empty DataSet rather than
        ' Nothing.
        Return result
    End Function

    ''' <summary>
    ''' A customer with its balance and sales totals, ship-to locations (preferred first), the
    ''' products it was invoiced for (newest first), its jobs (Status 1 while an order of the job is
    ''' open) and custom fields.
    ''' </summary>
    Public Function GetCustomerDetailAsync(ByVal GUIDCustomer As Guid) As Task(Of DataSet)
        ' BalDue has no COALESCE, so a customer without invoices gets NULL there, while the other
        ' totals fall back to 0. A 100 invoice with AmtPaid NULL adds 100 to BalDue. Credits (Type
        ' 'C') are left out of the invoice totals and reported as a negated sum of absolute
        ' values: credits of -30 and 20 give -50. Ship-to rows put the customer's own LocationId
        ' first. DisplayQtyShipped divides by the unit factor, treating 0 or NULL as 1, so 24
        ' shipped with factor 12 shows 2. A job's Status is 1 when any of its orders has Completed
        ' other than 1, NULL included. Orders with an empty or NULL JobNumber are not counted as
        ' jobs.
        Return LoadDetailAsync("@GUIDCustomer", GUIDCustomer, "Customer", Nothing,
            "Customer", "SELECT c.*,cur.CurrencyCode" _
                & ",(SELECT SUM(i.TotalAmount-COALESCE(i.AmtPaid,0)) FROM tbInvoice AS i WHERE i.GUIDCustomer=c.GUIDCustomer) AS BalDue" _
                & ",(SELECT CAST(COUNT(*) AS int) FROM tbInvoice AS i WHERE i.GUIDCustomer=c.GUIDCustomer AND i.Type<>'C') AS TotalInvoiceCount" _
                & ",(SELECT COALESCE(SUM(i.TotalAmount),0) FROM tbInvoice AS i WHERE i.GUIDCustomer=c.GUIDCustomer AND i.Type<>'C') AS TotalInvoiceAmount" _
                & ",(SELECT CAST(COUNT(*) AS int) FROM tbInvoice AS i WHERE i.GUIDCustomer=c.GUIDCustomer AND i.Type='C') AS TotalCreditCount" _
                & ",(SELECT -COALESCE(SUM(ABS(i.TotalAmount)),0) FROM tbInvoice AS i WHERE i.GUIDCustomer=c.GUIDCustomer AND i.Type='C') AS TotalCreditAmount" _
                & ",(SELECT CAST(COUNT(*) AS int) FROM tbCharge AS ch WHERE ch.GUIDCustomer=c.GUIDCustomer) AS TotalChargeCount" _
                & ",(SELECT COALESCE(SUM(ch.Amount),0) FROM tbCharge AS ch WHERE ch.GUIDCustomer=c.GUIDCustomer) AS TotalChargeAmount" _
                & " FROM tbCustomer AS c LEFT JOIN tbCurrency AS cur ON cur.GUIDCurrency=c.GUIDCurrency WHERE c.GUIDCustomer=@GUIDCustomer",
            "CustomerShip", "SELECT s.*,s.GUIDLocation AS PKLocation FROM tbCustomerShip AS s INNER JOIN tbCustomer AS c ON c.GUIDCustomer=s.GUIDCustomer" _
                & " WHERE s.GUIDCustomer=@GUIDCustomer ORDER BY CASE WHEN s.LocationID=c.LocationId THEN 0 ELSE 1 END,s.LocationID",
            "Products", "SELECT d.ProductID,d.Description,i.PO,CAST(NULL AS varchar(40)) AS LotNumber,i.SalespersonID,i.ContractID,i.LocationID,i.MarketingCode" _
                & ",i.InvoiceNumber,i.InvoiceDate,i.OrderNumber,pc.ProductClassID AS ProductClass,d.QtyShipped/COALESCE(NULLIF(d.DisplayUnitFactor,0),1) AS DisplayQtyShipped,d.DisplayUnit,d.DisplayPrice AS Price,d.PriceUnit" _
                & " FROM tbInvoiceDetail AS d INNER JOIN tbInvoice AS i ON i.GUIDInvoice=d.GUIDInvoice LEFT JOIN tbProductClass AS pc ON pc.GUIDProductClass=d.GUIDProductClass" _
                & " WHERE i.GUIDCustomer=@GUIDCustomer AND i.Type<>'C' AND d.GUIDProduct IS NOT NULL ORDER BY i.InvoiceDate DESC,d.LineNumber",
            "Jobs", "SELECT JobNumber AS JobID,CAST(MAX(CASE WHEN Completed=1 THEN 0 ELSE 1 END) AS int) AS Status,MIN(OrderDate) AS StartDate" _
                & " FROM tbOrders WHERE GUIDCustomer=@GUIDCustomer AND COALESCE(JobNumber,'')<>'' GROUP BY JobNumber ORDER BY JobNumber")
    End Function

    ''' <summary>
    ''' A sales order or quote with its customer, tax category and currency, home and foreign
    ''' (divided by the exchange rate) amounts, its lines, pick lists and custom fields.
    ''' </summary>
    Public Function GetOrderDetailAsync(ByVal GUIDOrder As Guid) As Task(Of DataSet)
        ' Both custom IDs are given, so the result also holds the order's custom fields and the
        ' custom field definitions for "OrderDetail". Each Foreign column divides the home amount
        ' by the order's ExchangeRate. A rate of 0 or NULL makes NULLIF yield NULL, and COALESCE
        ' then returns the home amount unchanged. For example, SubTotal 150 at rate 1.5 gives 100,
        ' and at rate 0 gives 150. The currency code is taken from the customer, not from the
        ' order. Lines are ordered by line and then by sub-line.
        Return LoadDetailAsync("@GUIDOrder", GUIDOrder, "Order", "OrderDetail",
            "Order", "SELECT o.*,c.CustId AS CustomerID,tc.TaxCatID,cur.CurrencyCode" _
                & ",COALESCE(o.SubTotal/NULLIF(o.ExchangeRate,0),o.SubTotal) AS ForeignSubTotal,COALESCE(o.DiscountAmount/NULLIF(o.ExchangeRate,0),o.DiscountAmount) AS ForeignDiscountAmount" _
                & ",COALESCE(o.SalesTax/NULLIF(o.ExchangeRate,0),o.SalesTax) AS ForeignSalesTax,COALESCE(o.TotalAmount/NULLIF(o.ExchangeRate,0),o.TotalAmount) AS ForeignTotalAmount" _
                & " FROM tbOrders AS o LEFT JOIN tbCustomer AS c ON c.GUIDCustomer=o.GUIDCustomer LEFT JOIN tbTaxCategory AS tc ON tc.GUIDTaxCategory=o.GUIDTaxCategory" _
                & " LEFT JOIN tbCurrency AS cur ON cur.GUIDCurrency=c.GUIDCurrency WHERE o.GUIDOrder=@GUIDOrder",
            "OrderDetail", "SELECT d.*,w.WarehouseID" _
                & ",COALESCE(d.Price/NULLIF(o.ExchangeRate,0),d.Price) AS ForeignPrice,COALESCE(d.Amount/NULLIF(o.ExchangeRate,0),d.Amount) AS ForeignAmount" _
                & " FROM tbOrderDetail AS d INNER JOIN tbOrders AS o ON o.GUIDOrder=d.GUIDOrder LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=d.GUIDWarehouse" _
                & " WHERE d.GUIDOrder=@GUIDOrder ORDER BY d.LineNumber,d.SubLineNumber",
            "Picklists", "SELECT p.*,w.WarehouseID FROM tbPicklistOrder AS po INNER JOIN tbPicklist AS p ON p.GUIDPicklist=po.GUIDPicklist" _
                & " LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=p.GUIDWarehouse WHERE po.GUIDOrder=@GUIDOrder ORDER BY p.PicklistID")
    End Function

    ''' <summary>
    ''' A purchase order with its vendor, warehouse and currency, its lines with display price and
    ''' amount (home and foreign) and custom fields.
    ''' </summary>
    Public Function GetPODetailAsync(ByVal GUIDPO As Guid) As Task(Of DataSet)
        ' POStatus codes are turned into text in the query, and any code not listed yields an
        ' empty string. The currency code comes from the vendor. Foreign display price and amount
        ' on the lines use the PO header's ExchangeRate, with the same fall back to the home value
        ' when the rate is 0 or NULL. Custom fields use "PO", and the line definitions use
        ' "PODetail".
        Return LoadDetailAsync("@GUIDPO", GUIDPO, "PO", "PODetail",
            "PO", "SELECT p.*,v.VendorID,v.Name AS VendorName,w.WarehouseID AS Warehouse,cur.CurrencyCode" _
                & ",CASE p.POStatus WHEN 'E' THEN 'Entered' WHEN 'Q' THEN 'Quote' WHEN 'A' THEN 'Pending Approval' WHEN 'I' THEN 'Issued' WHEN 'C' THEN 'Completed' WHEN 'X' THEN 'Cancelled' ELSE '' END AS POStatusDescription" _
                & ",COALESCE(p.TotalAmount/NULLIF(p.ExchangeRate,0),p.TotalAmount) AS ForeignTotalAmount" _
                & " FROM tbPO AS p LEFT JOIN tbVendor AS v ON v.GUIDVendor=p.GUIDVendor LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=p.GUIDWarehouse" _
                & " LEFT JOIN tbCurrency AS cur ON cur.GUIDCurrency=v.GUIDCurrency WHERE p.GUIDPO=@GUIDPO",
            "PODetail", "SELECT d.*,pr.ProductID" _
                & ",COALESCE(d.DisplayPrice/NULLIF(p.ExchangeRate,0),d.DisplayPrice) AS ForeignDisplayPrice" _
                & ",COALESCE(d.DisplayAmount/NULLIF(p.ExchangeRate,0),d.DisplayAmount) AS ForeignDisplayAmount" _
                & " FROM tbPODetail AS d INNER JOIN tbPO AS p ON p.GUIDPO=d.GUIDPO LEFT JOIN tbProduct AS pr ON pr.GUIDProduct=d.GUIDProduct WHERE d.GUIDPO=@GUIDPO")
    End Function

    ''' <summary>
    ''' A vendor's bill with its vendor, purchase order and currency, home and foreign amounts, and
    ''' its lines.
    ''' </summary>
    Public Function GetPOInvoiceDetailAsync(ByVal GUIDPOInvoice As Guid) As Task(Of DataSet)
        ' With both custom IDs Nothing, only the two tables are returned. Terms are read from
        ' tbTermsCode, while GetVendorDetailAsync reads terms from tbAPTermsCode. Amount,
        ' discount, balance, line price and line amount each get a Foreign column divided by the
        ' bill's ExchangeRate, which falls back to the home value when the rate is 0 or NULL.
        Return LoadDetailAsync("@GUIDPOInvoice", GUIDPOInvoice, Nothing, Nothing,
            "POInvoice", "SELECT i.*,v.VendorID,v.Name AS VendorName,p.PONumber,cur.CurrencyCode,t.Description AS Terms" _
                & ",COALESCE(i.Amount/NULLIF(i.ExchangeRate,0),i.Amount) AS ForeignAmount,COALESCE(i.DiscountAmount/NULLIF(i.ExchangeRate,0),i.DiscountAmount) AS ForeignDiscountAmount" _
                & ",COALESCE(i.Balance/NULLIF(i.ExchangeRate,0),i.Balance) AS ForeignBalance" _
                & " FROM tbPOInvoice AS i LEFT JOIN tbVendor AS v ON v.GUIDVendor=i.GUIDVendor LEFT JOIN tbPO AS p ON p.GUIDPO=i.GUIDPO" _
                & " LEFT JOIN tbCurrency AS cur ON cur.GUIDCurrency=v.GUIDCurrency LEFT JOIN tbTermsCode AS t ON t.GUIDTerms=i.GUIDTerms WHERE i.GUIDPOInvoice=@GUIDPOInvoice",
            "POInvoiceDetail", "SELECT d.*,COALESCE(d.Price/NULLIF(i.ExchangeRate,0),d.Price) AS ForeignPrice,COALESCE(d.LineAmount/NULLIF(i.ExchangeRate,0),d.LineAmount) AS ForeignLineAmount" _
                & " FROM tbPOInvoiceDetail AS d INNER JOIN tbPOInvoice AS i ON i.GUIDPOInvoice=d.GUIDPOInvoice WHERE d.GUIDPOInvoice=@GUIDPOInvoice")
    End Function

    ''' <summary>
    ''' A product with its tax codes and unit factors; its warehouses with costs and bin locations;
    ''' substitutes, vendors, components, the assemblies it is used in, alternate IDs, its ten best
    ''' customers by amount, how often each price code was invoiced, and custom fields.
    ''' </summary>
    Public Function GetProductDetailAsync(ByVal GUIDProduct As Guid) As Task(Of DataSet)
        ' Each unit factor is looked up in tbProductUnit from the product's base Unit to its
        ' sales, purchase or package unit, and it is NULL when no such row exists. Locations
        ' prefers the bin description over the free-text Location and drops warehouses where both
        ' are NULL. The Vendors entry places both its condition and its ORDER BY in SupplierSQL's
        ' {0}, because that text ends with WHERE. There, each "last receipt" column is the newest
        ' 'R' transaction line from that vendor, and each "last purchase" column comes from the
        ' most recently entered PO to it. WhereUsed matches the product as a component and lists
        ' the parent assemblies. TopCustomers filters on no invoice Type, so lines of credits are
        ' summed too. PriceCodeUsage merges NULL and empty price codes into one '' group.
        Return LoadDetailAsync("@GUIDProduct", GUIDProduct, "Product", Nothing,
            "Product", "SELECT p.*,st.Name AS SalesTaxCode,pt.Name AS PurchaseTaxCode,pc.ProductClassID" _
                & ",(SELECT Factor FROM tbProductUnit WHERE BaseUnit=p.Unit AND Unit=p.SalesUnit) AS SalesUnitFactor" _
                & ",(SELECT Factor FROM tbProductUnit WHERE BaseUnit=p.Unit AND Unit=p.PurchaseUnit) AS PurchaseUnitFactor" _
                & ",(SELECT Factor FROM tbProductUnit WHERE BaseUnit=p.Unit AND Unit=p.PackageUnit) AS PackageUnitFactor" _
                & " FROM tbProduct AS p LEFT JOIN tbTaxCode AS st ON st.GUIDTaxCode=p.SalesGUIDTaxCode LEFT JOIN tbTaxCode AS pt ON pt.GUIDTaxCode=p.PurchaseGUIDTaxCode" _
                & " LEFT JOIN tbProductClass AS pc ON pc.GUIDProductClass=p.GUIDProductClass WHERE p.GUIDProduct=@GUIDProduct",
            "ProductWarehouse", "SELECT pw.*,w.WarehouseID,w.Description AS WarehouseDescription,pw.UnitCost AS AvgCost,pw.StdCost AS MgmtCost,p.Unit" _
                & " FROM tbProductWarehouse AS pw INNER JOIN tbWarehouse AS w ON w.GUIDWarehouse=pw.GUIDWarehouse INNER JOIN tbProduct AS p ON p.GUIDProduct=pw.GUIDProduct" _
                & " WHERE pw.GUIDProduct=@GUIDProduct ORDER BY w.WarehouseID",
            "Locations", "SELECT pw.GUIDWarehouse,COALESCE(l.Description,pw.Location) AS Location FROM tbProductWarehouse AS pw LEFT JOIN tbWHLocation AS l ON l.GUIDWHLocation=pw.GUIDWHLocation" _
                & " WHERE pw.GUIDProduct=@GUIDProduct AND COALESCE(l.Description,pw.Location) IS NOT NULL",
            "Substitutions", "SELECT s.*,p.ProductID,p.Description FROM tbProductSubstitute AS s INNER JOIN tbProduct AS p ON p.GUIDProduct=s.GUIDSubstituteProduct" _
                & " WHERE s.GUIDProduct=@GUIDProduct ORDER BY s.Sequence",
            "Vendors", String.Format(SupplierSQL, "ps.GUIDProduct=@GUIDProduct ORDER BY v.VendorID"),
            "Components", "SELECT c.*,p.ProductID,p.Description,p.Unit,p.Color,p.Size FROM tbProductComponent AS c INNER JOIN tbProduct AS p ON p.GUIDProduct=c.ComponentGUIDProduct" _
                & " WHERE c.GUIDProduct=@GUIDProduct ORDER BY c.Sequence",
            "WhereUsed", "SELECT c.*,p.ProductID,p.Description,u.Unit FROM tbProductComponent AS c INNER JOIN tbProduct AS p ON p.GUIDProduct=c.GUIDProduct" _
                & " INNER JOIN tbProduct AS u ON u.GUIDProduct=c.ComponentGUIDProduct WHERE c.ComponentGUIDProduct=@GUIDProduct ORDER BY p.ProductID",
            "AlternateIDs", "SELECT a.*,a.AltProductID AS Description,CAST(NULL AS varchar(20)) AS TemplateID FROM tbProductAlt AS a" _
                & " WHERE a.GUIDProduct=@GUIDProduct ORDER BY a.XrefType,a.AltProductID",
            "TopCustomers", "SELECT TOP 10 i.GUIDCustomer,i.CustomerID,SUM(d.QtyShipped) AS Quantity,SUM(d.Amount) AS Amount" _
                & " FROM tbInvoiceDetail AS d INNER JOIN tbInvoice AS i ON i.GUIDInvoice=d.GUIDInvoice WHERE d.GUIDProduct=@GUIDProduct" _
                & " GROUP BY i.GUIDCustomer,i.CustomerID ORDER BY SUM(d.Amount) DESC",
            "PriceCodeUsage", "SELECT COALESCE(PriceCode,'') AS PriceCode,CAST(COUNT(*) AS int) AS Count FROM tbInvoiceDetail" _
                & " WHERE GUIDProduct=@GUIDProduct GROUP BY COALESCE(PriceCode,'') ORDER BY COUNT(*) DESC")
    End Function

    ''' <summary>
    ''' Every price rule of the product and of its price category, for all warehouses and customers
    ''' (Product.EstablishPriceList with IncludeAll).
    ''' </summary>
    Public Function GetProductPriceListAsync(ByVal GUIDProduct As Guid) As Task(Of List(Of PriceInfo))
        ' The price list and the scalar query are synchronous, so Task.Run moves the whole body
        ' onto a thread-pool thread. The awaiting caller is not blocked.
        Return Task.Run(Function()
                            ' A Session rather than a plain connection is opened because
                            ' EstablishPriceList takes a Session.
                            Dim Session As Session = m_User.OpenSession(15)
                            Try
                                Dim Category As String = ""
                                Using cmd As New SqlCommand("SELECT ProductPriceCategory FROM tbProduct WHERE GUIDProduct=@GUIDProduct", Session.Connections.ConnectionADODotNet)
                                    cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                                    ' ExecuteScalar gives Nothing when no product row matches and
                                    ' DBNull when the column is NULL. Concatenating with "" turns
                                    ' both into an empty string, so Category is never Nothing.
                                    Category = cmd.ExecuteScalar() & ""
                                End Using
                                ' The category read above is passed so that its price rules are
                                ' listed along with the product's own. The company's
                                ' calculated-price decimal places are passed alongside it. CType
                                ' throws if the returned object is not a List(Of PriceInfo).
                                Return CType(Product.EstablishPriceList(Session, GUIDProduct.ToString, Nothing, Nothing, "", True, Category, Nothing, Nothing,
                                                                        m_User.Company.GetCalculatedPriceDecimalPlaces, Nothing, Nothing), List(Of PriceInfo))
                            Finally
                                ' Closing in Finally releases the session even when the category
                                ' query or EstablishPriceList throws.
                                Session.Close()
                            End Try
                        End Function)
    End Function

    ''' <summary>
    ''' An inventory transaction with its register (source, posting and voiding), warehouses and
    ''' description, and its lines with the assembly variance (quantity beyond the planned
    ''' quantity, and its cost).
    ''' </summary>
    Public Function GetTransactionDetailAsync(ByVal GUIDINVTransaction As Guid) As Task(Of DataSet)
        ' The text "TransactionType" inside TransactionRegDesc is replaced with "r.Source", so the
        ' same expression reads the register's source column here. Lines are joined to the header
        ' on RegNumber and TransactionNumber, not on the GUID. Variance is Quantity minus
        ' AssemblyQuantity, costed at the line's UnitCost. For example, 12 used against 10 planned
        ' at 3.5 each gives a variance of 2 costing 7.
        Return LoadDetailAsync("@GUIDINVTransaction", GUIDINVTransaction, Nothing, Nothing,
            "Transaction", "SELECT t.GUIDINVTransaction,t.RegNumber,t.TransactionNumber,t.DocumentType,t.DocumentDate,t.AssemblyType,t.VendorInvoiceID" _
                & ",t.GUIDVendor,t.VendorName,t.PONumber,t.ExchangeRate,t.Reference,t.Document,t.Description,t.Note,t.InvoiceAmount,t.SalesTax,t.GUIDWarehouse,t.GUIDToWarehouse" _
                & ",r.Source,r.RegDate,r.TransactionDate,r.OpenedBy,r.PostedToINV,r.PostedToINVBy,r.DatePostedToINV,r.VoidedDate,r.VoidedBy,r.ParentRegNumber" _
                & "," & TransactionRegDesc.Replace("TransactionType", "r.Source") & " AS TransactionRegDesc" _
                & ",w.WarehouseID,w.Description AS WarehouseDesc,tw.WarehouseID AS ToWarehouseID,tw.Description AS ToWarehouseDesc" _
                & " FROM tbINVTransaction AS t INNER JOIN tbINVRegister AS r ON r.RegNumber=t.RegNumber LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=t.GUIDWarehouse" _
                & " LEFT JOIN tbWarehouse AS tw ON tw.GUIDWarehouse=t.GUIDToWarehouse WHERE t.GUIDINVTransaction=@GUIDINVTransaction",
            "Detail", "SELECT d.*,d.Quantity-d.AssemblyQuantity AS VarianceQuantity,(d.Quantity-d.AssemblyQuantity)*d.UnitCost AS VarianceCost" _
                & " FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber" _
                & " WHERE t.GUIDINVTransaction=@GUIDINVTransaction ORDER BY d.TransactionLine")
    End Function

    ''' <summary>
    ''' A vendor with its type, terms and currency, and the products it supplies.
    ''' </summary>
    Public Function GetVendorDetailAsync(ByVal GUIDVendor As Guid) As Task(Of DataSet)
        ' Products reuses SupplierSQL with the condition on the vendor, so each product row
        ' carries the same last-receipt and last-purchase columns as the Vendors table of
        ' GetProductDetailAsync. Those rows are ordered by ProductID. No custom fields are read
        ' for vendors.
        Return LoadDetailAsync("@GUIDVendor", GUIDVendor, Nothing, Nothing,
            "Vendor", "SELECT v.*,vt.Name AS VendorType,t.Description AS Terms,cur.CurrencyCode" _
                & " FROM tbVendor AS v LEFT JOIN tbVendorType AS vt ON vt.GUIDVendorType=v.GUIDVendorType LEFT JOIN tbAPTermsCode AS t ON t.GUIDTerms=v.GUIDTerms" _
                & " LEFT JOIN tbCurrency AS cur ON cur.GUIDCurrency=v.GUIDCurrency WHERE v.GUIDVendor=@GUIDVendor",
            "Products", String.Format(SupplierSQL, "ps.GUIDVendor=@GUIDVendor ORDER BY p.ProductID"))
    End Function
#End Region

End Class
End Namespace
