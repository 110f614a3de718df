Imports System.Data
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces

' The list and detail browser's queries (DataPresentation.Queries, which the ValnoTix view models
' run) on records the test makes, against the SQL Server stand-in; card processing through
' ComInterop.NewProcessCreditCard against the payment gateway stand-in (stubs/PaymentGateway, port
' PAYMENT_GATEWAY_PORT), and its settings panel ConfigCCProcessing.
<TestFixture>
Public Class ValnoTixTests

    ''' <summary>
    ''' Company that the fixture's installation and the extra users' installations all open. The
    ''' other users see the rows ADM's session inserts, so the records in this shared data carry
    ''' GUID-derived IDs to keep each test's rows apart.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    ' The administrator of a fresh company, with the permissions it ships with.
    Private Const Logon As String = "ADM"
    Private Const Password As String = ""
    ''' <summary>
    ''' Kept for the card tests, which build their credit card processors through it against the
    ''' same Session.
    ''' </summary>
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    ''' <summary>
    ''' Every Exec below writes through this session's ADO.NET connection, and the card and settings
    ''' tests read this session's company options.
    ''' </summary>
    Private Session As Session

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' Each step needs the one before it: the application opens on an installation folder, the
        ' user logs on to that application, and the session is opened from that user.
        Interop = New ComInterop
        App = OpenApplication(Interop, MakeInstallationFolder("ValnoTixTests", CompanyID))
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = User.OpenSession()
        ' Authorize.Net in test mode, pointed at the stand-in
        With Session.Company
            ' The settings test later expects this option to read "1" after it picks the first
            ' processor in its combo box.
            .SetOption("OrderProcessing", "CCProcessor", "1")
            ' Stored encrypted. ConfigCCProcessingSavesAuthorizeNet reads TransactionKey back
            ' through DecryptPassword with this same passphrase.
            .SetOption("AuthorizeDotNet", "LoginID", Common.EncryptPassword("merchant", "DISK_PASSPHRASE_PLACEHOLDER"))
            .SetOption("AuthorizeDotNet", "TransactionKey", Common.EncryptPassword("key-1", "DISK_PASSPHRASE_PLACEHOLDER"))
            .SetOption("AuthorizeDotNet", "TestURL", "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PAYMENT_GATEWAY_PORT"), "14350") & "/")
        End With
    End Sub

    <OneTimeTearDown>
    Public Sub CloseSession()
        ' Closes what OpenSession opened, in the reverse order of opening.
        CloseAll(Session, User, App)
    End Sub

    ''' <summary>A vendor with a purchase order, and a product it supplies.</summary>
    Private Function MakeVendor(ByRef GUIDPO As Guid, ByRef GUIDProduct As Guid) As Guid
        ' The ID is "V" plus the first 8 hex digits of the dashless GUID, for example "V1a2b3c4d"
        ' for a GUID starting 1a2b3c4d. The search tests rebuild "Paper Mill " & ID from the
        ' returned GUID in the same way.
        Dim GUIDVendor = Guid.NewGuid(), ID = "V" & GUIDVendor.ToString("N").Substring(0, 8)
        GUIDPO = Guid.NewGuid() : GUIDProduct = Guid.NewGuid()
        ' The balance 125.5 is read back by the vendor detail test and by the balance-permission
        ' test.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name, Active, Balance) VALUES (@p0, @p1, @p2, 1, 125.5)", GUIDVendor, ID, "Paper Mill " & ID)
        ' The product ID reuses the vendor's suffix ("P" & ID), so it is as unique as the vendor
        ' ID.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Unit, Status, Discontinued, ProductPriceCategory) VALUES (@p0, @p1, 'Copy paper', 'EA', 1, 0, '')", GUIDProduct, "P" & ID)
        ' Ties the product to the vendor. CP-1 is asserted in the vendor detail's Products table,
        ' and this row is the one entry in the product detail's Vendors table.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProductSupplier (GUIDProduct, GUIDVendor, VendorProductID, Unit, VendorPrice) VALUES (@p0, @p1, 'CP-1', 'EA', 3.25)", GUIDProduct, GUIDVendor)
        ' Status 'I' is expected to read "Issued" in the PO detail. TotalAmount 65 is 20 × 3.25
        ' from the line below. The PO number "PO" & ID is rebuilt as @p8 in
        ' EveryBrowserQueryReturnsItsRows to link its receipt.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPO (GUIDPO, PONumber, GUIDVendor, POStatus, DateEntered, TotalAmount) VALUES (@p0, @p1, @p2, 'I', '2026-03-01', 65)", GUIDPO, "PO" & ID, GUIDVendor)
        ' NEWID() makes the line's key on the server, since no test refers to the line directly.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPODetail (GUIDPODetail, GUIDPO, GUIDProduct, Description, QuantityOrdered, DisplayUnit, DisplayUnitFactor, PriceRequested, DisplayPrice, DisplayAmount) VALUES (NEWID(), @p0, @p1, 'Copy paper', 20, 'EA', 1, 3.25, 3.25, 65)", GUIDPO, GUIDProduct)
        Return GUIDVendor
    End Function

    <Test>
    Public Sub VendorListFindsTheVendorBySearch()
        Dim GUIDPO, GUIDProduct As Guid
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct)
        Dim Q As New Queries(User)
        ' The search text is this vendor's full name, so only this test's vendor should match; the
        ' call asks for the first page of 50.
        Dim Found = Q.GetVendorListAsync(0, 50, True, "Paper Mill V" & GUIDVendor.ToString("N").Substring(0, 8), Nothing, Threading.CancellationToken.None).Result
        Assert.AreEqual(GUIDVendor, Found.First().ItemKey)
        ' The count query, given the same search, must agree with the number of rows the list
        ' returned.
        Assert.AreEqual(Found.Count, Q.GetVendorCountAsync("Paper Mill V" & GUIDVendor.ToString("N").Substring(0, 8), Nothing, Threading.CancellationToken.None).Result)
    End Sub

    <Test>
    Public Sub DetailsHoldTheRecordAndItsLines()
        Dim GUIDPO, GUIDProduct As Guid
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct)
        Dim Q As New Queries(User)
        ' Random.Next excludes its upper bound, so RegNumber is at least 100000. A random register
        ' number makes collisions with registers left by earlier runs in the shared database
        ' unlikely.
        Dim GUIDBill = Guid.NewGuid(), GUIDReceipt = Guid.NewGuid(), RegNumber = New Random().Next(100000, Integer.MaxValue)
        ' Exchange rate 2 means the expected foreign figures are the home figures halved: balance
        ' 65 / 2 = 32.5.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPOInvoice (GUIDPOInvoice, GUIDVendor, GUIDPO, InvoiceNumber, Amount, Balance, ExchangeRate) VALUES (@p0, @p1, @p2, 'B1', 65, 65, 2)", GUIDBill, GUIDVendor, GUIDPO)
        ' The line price 3.25 / 2 gives the expected ForeignPrice of 1.625.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPOInvoiceDetail (GUIDPOInvoice, Quantity, Price, LineAmount) VALUES (@p0, 20, 3.25, 65)", GUIDBill)
        ' A posted register (PostedToINV 1); the draft test below leaves PostedToINV out.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVRegister (RegNumber, Source, PostedToINV) VALUES (@p0, 'R', 1)", RegNumber)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDVendor) VALUES (@p0, @p1, 1, @p2)", GUIDReceipt, RegNumber, GUIDVendor)
        ' The receipt's unit cost is 3.1, not the PO price 3.25. The vendor detail's LastPrice of
        ' 3.1 and LastPurchaseQty of 20 are expected to come from this receipt.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, Quantity, UnitCost, Unit, TransactionDate) VALUES (@p0, 1, 'R', @p1, 20, 3.1, 'EA', '2026-03-05')", RegNumber, GUIDProduct)

        Dim Vendor = Q.GetVendorDetailAsync(GUIDVendor).Result
        Assert.AreEqual(125.5D, Vendor.Tables("Vendor").Rows(0)("Balance"))
        Assert.AreEqual("CP-1", Vendor.Tables("Products").Rows(0)("VendorProductID"))
        Assert.AreEqual(20D, Vendor.Tables("Products").Rows(0)("LastPurchaseQty"))
        Assert.AreEqual(3.1D, Vendor.Tables("Products").Rows(0)("LastPrice"))

        Dim Bill = Q.GetPOInvoiceDetailAsync(GUIDBill).Result
        Assert.AreEqual(32.5D, Bill.Tables("POInvoice").Rows(0)("ForeignBalance"))
        Assert.AreEqual(1.625D, Bill.Tables("POInvoiceDetail").Rows(0)("ForeignPrice"))

        Dim Receipt = Q.GetTransactionDetailAsync(GUIDReceipt).Result
        Assert.AreEqual("Receipt", Receipt.Tables("Transaction").Rows(0)("TransactionRegDesc"))
        ' Single also requires the receipt to yield exactly one detail row.
        Assert.AreEqual(20D, Receipt.Tables("Detail").Rows.Cast(Of DataRow)().Single()("Quantity"))

        Dim PO = Q.GetPODetailAsync(GUIDPO).Result
        Assert.AreEqual("Issued", PO.Tables("PO").Rows(0)("POStatusDescription"))
        Assert.AreEqual(65D, PO.Tables("PODetail").Rows(0)("DisplayAmount"))

        ' The price is inserted only now, after the vendor and PO reads. The price list's Single
        ' then requires this to be the product's only price.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProductPrice (GUIDProduct, PriceCode, PriceType, Price, PriceUnit) VALUES (@p0, 'A', 'P', 4.75, 'EA')", GUIDProduct)
        Dim Product = Q.GetProductDetailAsync(GUIDProduct).Result
        Assert.AreEqual("Copy paper", Product.Tables("Product").Rows(0)("Description"))
        Assert.AreEqual(1, Product.Tables("Vendors").Rows.Count)
        Assert.AreEqual(4.75D, Q.GetProductPriceListAsync(GUIDProduct).Result.Single().PriceInfo.Price)

        Dim GUIDCustomer = Guid.NewGuid(), GUIDInvoice = Guid.NewGuid(), GUIDOrder = Guid.NewGuid()
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName, Status) VALUES (@p0, @p1, 'Print Shop', 1)", GUIDCustomer, "C" & GUIDCustomer.ToString("N").Substring(0, 8))
        ' Invoice total 95 with 20 already paid gives the BalDue of 75 asserted below.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbInvoice (GUIDInvoice, GUIDCustomer, InvoiceNumber, InvoiceDate, Type, TotalAmount, AmtPaid, FromOther) VALUES (@p0, @p1, 'I1', '2026-03-02', 'O', 95, 20, 0)", GUIDInvoice, GUIDCustomer)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail, GUIDInvoice, LineNumber, GUIDProduct, ProductID, QtyShipped, DisplayUnitFactor, DisplayUnit, DisplayPrice, Amount) VALUES (NEWID(), @p0, 1, @p1, 'Paper', 20, 1, 'EA', 4.75, 95)", GUIDInvoice, GUIDProduct)
        ' Exchange rate 2 again: the order's ForeignTotalAmount is expected to be 95 / 2 = 47.5.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOrders (GUIDOrder, OrderNumber, Type, GUIDCustomer, SubTotal, TotalAmount, ExchangeRate) VALUES (@p0, 'O1', 'O', @p1, 95, 95, 2)", GUIDOrder, GUIDCustomer)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDOrder, LineNumber, ProductID, Price, Amount) VALUES (NEWID(), @p0, 1, 'Paper', 4.75, 95)", GUIDOrder)

        Dim Customer = Q.GetCustomerDetailAsync(GUIDCustomer).Result
        Assert.AreEqual(75D, Customer.Tables("Customer").Rows(0)("BalDue"))
        ' One invoice is expected, because the customer was created in this test with just that
        ' invoice.
        Assert.AreEqual(1, Customer.Tables("Customer").Rows(0)("TotalInvoiceCount"))
        Assert.AreEqual(20D, Customer.Tables("Products").Rows(0)("DisplayQtyShipped"))

        Dim Order = Q.GetOrderDetailAsync(GUIDOrder).Result
        Assert.AreEqual(47.5D, Order.Tables("Order").Rows(0)("ForeignTotalAmount"))
        Assert.AreEqual(95D, Order.Tables("OrderDetail").Rows(0)("Amount"))
    End Sub

    <Test>
    Public Sub VendorTimelineShowsItsPurchaseOrder()
        Dim GUIDPO, GUIDProduct As Guid
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct)
        Dim Q As New Queries(User)
        ' With Nothing for the types and the filter, the timeline is expected to hold just one
        ' row. The only record this test makes for the vendor is MakeVendor's PO, so that row's
        ' GUID is the PO's.
        Dim Timeline = Q.GetVendorTimelineAsync(GUIDVendor, Nothing, Nothing, 0, 50).Result
        Assert.AreEqual(GUIDPO, Timeline.Cast(Of DataRowView)().Single()("GUID"))
        ' The count query must agree with that single row.
        Assert.AreEqual(1, CInt(Q.GetVendorTimelineCountAsync(GUIDVendor, Nothing, Nothing).Result))
    End Sub

    <Test>
    Public Sub ActivityListDetailAndTimeline()
        ' ID is "A" plus 8 hex digits of the issue GUID. It is used as the IssueID, as the
        ' customer ID's suffix and as the list search text.
        Dim GUIDIssue = Guid.NewGuid(), GUIDCustomer = Guid.NewGuid(), GUIDType = Guid.NewGuid(), ID = "A" & GUIDIssue.ToString("N").Substring(0, 8)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName, Status) VALUES (@p0, @p1, 'Print Shop', 1)", GUIDCustomer, "C" & ID)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbIssueType (GUIDIssueType, IssueType, Description, Active) VALUES (@p0, 'SVC', 'Service call', 1)", GUIDType)
        ' The issue is not completed and its due date is long past, so the list item's LowerRight
        ' is expected to read "Overdue".
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbIssue (GUIDIssue, IssueID, GUIDIssueType, Description, Completed, DateOpened, DateDue) VALUES (@p0, @p1, @p2, 'Jammed press', 0, '2026-03-01', '2026-03-02')", GUIDIssue, ID, GUIDType)
        ' XrefType 'C' links the issue to the customer. RelatedItems is expected to describe that
        ' link by the customer's company name.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbIssueXref (GUIDIssue, GUIDLink, XrefType, PrimaryReference, TreePosition, ContactName) VALUES (@p0, @p1, 'C', 1, 1, 'Pat Printer')", GUIDIssue, GUIDCustomer)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbIssueLog (GUIDIssue, [DateTime], ChangedBy, DataChanged, ChangedTo) VALUES (@p0, '2026-03-03', 'VNT', 'Status', 'Open')", GUIDIssue)
        ' The note is dated a day after the log entry. The timeline expects the note ("N") ahead
        ' of the log row ("L").
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbNotes (GUIDLink, NoteType, DocType, DateAdded, Note, Completed) VALUES (@p0, 'S', 'N', '2026-03-04', 'Called back', 0)", GUIDIssue)
        Dim Q As New Queries(User)

        ' Single also checks that only this test's activity matches the search.
        Dim Found = Q.GetActivityListAsync(0, 50, True, ID, Nothing, Threading.CancellationToken.None).Result.Single()
        Assert.AreEqual(GUIDIssue, Found.ItemKey)
        Assert.AreEqual("Overdue", Found.LowerRight)
        Dim Activity = Q.GetActivityDetailAsync(GUIDIssue).Result
        ' The activity type shown is the issue type's description, not its code SVC.
        Assert.AreEqual("Service call", Activity.Tables("Activity").Rows(0)("ActivityType"))
        Assert.AreEqual("Print Shop", Activity.Tables("RelatedItems").Rows(0)("RelatedItemDescription"))

        Dim Timeline = Q.GetActivityTimelineAsync(GUIDIssue, Nothing, Nothing, 0, 50).Result
        Assert.AreEqual({"N", "L"}, Timeline.Cast(Of DataRowView)().Select(Function(r) CStr(r("RecordType"))).ToArray())
        Assert.AreEqual(2, CInt(Q.GetActivityTimelineCountAsync(GUIDIssue, Nothing, Nothing).Result))
    End Sub

    <Test>
    Public Sub CustomerAndInvoiceTimelinesShowThePayment()
        Dim GUIDCustomer = Guid.NewGuid(), GUIDInvoice = Guid.NewGuid(), GUIDPayment = Guid.NewGuid(), GUIDMethod = Guid.NewGuid()
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName, Status) VALUES (@p0, @p1, 'Print Shop', 1)", GUIDCustomer, "C" & GUIDCustomer.ToString("N").Substring(0, 8))
        ' Invoice total 95 with 40 paid.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbInvoice (GUIDInvoice, GUIDCustomer, InvoiceNumber, InvoiceDate, Type, TotalAmount, AmtPaid) VALUES (@p0, @p1, 'I1', '2026-03-02', 'O', 95, 40)", GUIDInvoice, GUIDCustomer)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPaymentMethod (GUIDPaymentMethod, Name) VALUES (@p0, 'Check')", GUIDMethod)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomerPayment (GUIDCustomerPayment, GUIDCustomer, GUIDPaymentMethod, TotalAmount, TxnDate, RefNumber) VALUES (@p0, @p1, @p2, 50, '2026-03-09', '1001')", GUIDPayment, GUIDCustomer, GUIDMethod)
        ' Applies 40 of the 50 payment to the invoice, leaving 10 of the payment unapplied.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomerPaymentInvoice (GUIDCustomerPayment, GUIDInvoice, PaymentAmount) VALUES (@p0, @p1, 40)", GUIDPayment, GUIDInvoice)
        Dim Q As New Queries(User)

        Dim Rows = Q.GetCustomerTimelineAsync(GUIDCustomer, Nothing, Nothing, 0, 50).Result.Cast(Of DataRowView)().ToList()
        ' The payment row, dated later than the invoice, is expected first.
        Assert.AreEqual({GUIDPayment, GUIDInvoice}, Rows.Select(Function(r) r("GUID")).ToArray())
        Assert.AreEqual("Check", Rows(0)("PayMethod"))
        ' The payment's balance is 50 − 40 applied = 10.
        Assert.AreEqual(10D, Rows(0)("Balance"))
        ' The invoice's balance is 95 − 40 paid = 55.
        Assert.AreEqual(55D, Rows(1)("Balance"))
        Assert.AreEqual(2, CInt(Q.GetCustomerTimelineCountAsync(GUIDCustomer, Nothing, Nothing).Result))
        ' The invoice's own timeline shows the payment applied to it through
        ' tbCustomerPaymentInvoice, with the method's name.
        Assert.AreEqual("Check", Q.GetInvoiceTimelineAsync(GUIDInvoice, Nothing, Nothing, 0, 50).Result.Cast(Of DataRowView)().Single()("PayMethod"))
    End Sub

    ''' <summary>Every call of the browser's view models, with the arguments they pass (each list's first page and count,
    ''' every timeline type selected), returns rows for ADM with the permissions the company ships with (the filter
    ''' columns: an empty table's columns). For a user who may see none of its types the PO timeline is empty.</summary>
    <Test>
    Public Sub EveryBrowserQueryReturnsItsRows()
        Dim GUIDPO, GUIDProduct As Guid
        ' VendorID rebuilds MakeVendor's vendor ID. ID is "B" plus 8 hex digits of the PO GUID; it
        ' serves as the warehouse ID, customer ID, order, invoice and issue numbers, report ID and
        ' filter description.
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct), VendorID = "V" & GUIDVendor.ToString("N").Substring(0, 8), ID = "B" & GUIDPO.ToString("N").Substring(0, 8)
        Dim GUIDWarehouse = Guid.NewGuid(), GUIDReceipt = Guid.NewGuid(), RegNumber = New Random().Next(100000, Integer.MaxValue)
        Dim GUIDCustomer = Guid.NewGuid(), GUIDOrder = Guid.NewGuid(), GUIDInvoice = Guid.NewGuid(), GUIDBill = Guid.NewGuid(), GUIDIssue = Guid.NewGuid()
        Dim Cn = Session.Connections.ConnectionADODotNet
        ' Parameters: @p0 warehouse, @p1 ID, @p2 product, @p3 new lot GUID, @p4 register, @p5
        ' receipt, @p6 Today, @p7 vendor, @p8 MakeVendor's PO number, @p9 bill, @p10 vendor ID,
        ' @p11 PO. This makes the product lot-controlled, with a preferred supplier, stock
        ' location A1 and lot LOT-1. It also adds a posted receipt today of 20 at 3.1 carrying the
        ' PO number, and a bill against the vendor and the PO.
        Exec(Cn, "UPDATE tbProduct SET InventoryControlType = 'L' WHERE GUIDProduct = @p2; UPDATE tbProductSupplier SET Preferred = 1, LeadTime = 5 WHERE GUIDProduct = @p2;" &
             "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active, MaintainInventory) VALUES (@p0, @p1, 'Browser', 1, 1); INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Location) VALUES (@p2, @p0, 'A1');" &
             "INSERT INTO tbINVLotSerial (GUIDINVLotSerial, GUIDProduct, Number) VALUES (@p3, @p2, 'LOT-1'); INSERT INTO tbINVRegister (RegNumber, RegDate, Source, PostedToINV) VALUES (@p4, @p6, 'R', 1);" &
             "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDWarehouse, GUIDVendor, PONumber) VALUES (@p5, @p4, 1, @p0, @p7, @p8);" &
             "INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, GUIDWarehouse, GUIDINVLotSerial, Location, Quantity, UnitCost, Amount, Unit, PONumber, TransactionDate, PostedToINV) VALUES (@p4, 1, 'R', @p2, @p0, @p3, 'A1', 20, 3.1, 62, 'EA', @p8, @p6, 1);" &
             "INSERT INTO tbPOInvoice (GUIDPOInvoice, GUIDVendor, VendorID, GUIDPO, InvoiceNumber, InvoiceDate, Amount, Balance, FromQB) VALUES (@p9, @p7, @p10, @p11, 'B1', @p6, 65, 65, 0)",
             GUIDWarehouse, ID, GUIDProduct, Guid.NewGuid(), RegNumber, GUIDReceipt, Today, GUIDVendor, "PO" & VendorID, GUIDBill, VendorID, GUIDPO)
        ' Parameters: @p0 customer, @p1 ID, @p2 order, @p3 product, @p4 invoice, @p5 Today, @p6
        ' warehouse, @p7 issue. This adds an order line in the test warehouse, an invoice from
        ' that order, an issue linked to the customer, notes on the issue and on the invoice, and
        ' a price. It also adds a ProdInfo report definition for the report calls and a default
        ' Product filter for the Filters and DefaultFilterExpression calls.
        Exec(Cn, "INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName, Status) VALUES (@p0, @p1, 'Print Shop', 1); INSERT INTO tbOrders (GUIDOrder, OrderNumber, OrderDate, Type, GUIDCustomer, TotalAmount) VALUES (@p2, @p1, @p5, 'O', @p0, 95);" &
             "INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDOrder, LineNumber, GUIDProduct, GUIDWarehouse, QtyOrdered, Amount) VALUES (NEWID(), @p2, 1, @p3, @p6, 20, 95);" &
             "INSERT INTO tbInvoice (GUIDInvoice, GUIDCustomer, GUIDOrder, InvoiceNumber, InvoiceDate, Type, TotalAmount, AmtPaid) VALUES (@p4, @p0, @p2, @p1, @p5, 'O', 95, 0);" &
             "INSERT INTO tbIssue (GUIDIssue, IssueID, Description, Completed, DateOpened) VALUES (@p7, @p1, 'Jammed press', 0, @p5); INSERT INTO tbIssueXref (GUIDIssue, GUIDLink, XrefType, PrimaryReference, TreePosition) VALUES (@p7, @p0, 'C', 1, 1);" &
             "INSERT INTO tbNotes (GUIDLink, NoteType, DocType, DateAdded, Note, Completed) VALUES (@p7, 'S', 'N', @p5, 'Called back', 0), (@p4, 'N', 'N', @p5, 'Sent', 0); INSERT INTO tbProductPrice (GUIDProduct, PriceCode, PriceType, Price, PriceUnit) VALUES (@p3, 'A', 'P', 4.75, 'EA');" &
             "INSERT INTO tbReportDefinition (ReportID, Description, DocumentType) VALUES (@p1, 'Product sheet', 'ProdInfo'); INSERT INTO tbPresentationFilter (FilterType, Description, Definition, [Default]) VALUES ('Product', @p1, '[Discontinued] = False', 1)",
             GUIDCustomer, ID, GUIDOrder, GUIDProduct, GUIDInvoice, Today, GUIDWarehouse, GUIDIssue)
        Dim Q As New Queries(User), None = Threading.CancellationToken.None
        ' All keeps the first item of each tuple that a GetXTimelineTypes call returns, so every
        ' timeline runs with each of its types selected.
        Dim All = Function(Types As List(Of Tuple(Of String, String))) Types.Select(Function(t) t.Item1).ToList()
        ' Entries return their results unawaited, and Size waits on any task. Filter-column
        ' entries return a column collection, so an empty filter table still counts its columns.
        ' ProductAnalysis returns the list of its non-empty tables, so it fails only when every
        ' table is empty.
        Dim Calls As New Dictionary(Of String, Func(Of Object)) From {
            {"ActivityList", Function() Q.GetActivityListAsync(0, 50, True, "", Nothing, None)}, {"ActivityCount", Function() Q.GetActivityCountAsync("", Nothing, None)},
            {"CustomerList", Function() Q.GetCustomerListAsync(0, 50, True, "", Nothing, None)}, {"CustomerCount", Function() Q.GetCustomerCountAsync("", Nothing, None)},
            {"InvoiceList", Function() Q.GetInvoiceListAsync(0, 50, True, "", Nothing, None)}, {"InvoiceCount", Function() Q.GetInvoiceCountAsync("", Nothing, None)},
            {"OrderList", Function() Q.GetOrderListAsync(0, 50, True, "", Nothing, None)}, {"OrderCount", Function() Q.GetOrderCountAsync("", Nothing, None)},
            {"POList", Function() Q.GetPOListAsync(0, 50, True, "", Nothing, None)}, {"POCount", Function() Q.GetPOCountAsync("", Nothing, None)},
            {"POInvoiceList", Function() Q.GetPOInvoiceListAsync(0, 50, True, "", Nothing, None)}, {"POInvoiceCount", Function() Q.GetPOInvoiceCountAsync("", Nothing, None)},
            {"ProductList", Function() Q.GetProductListAsync(0, 50, True, "", Nothing, None)}, {"ProductCount", Function() Q.GetProductCountAsync("", Nothing, None)},
            {"TransactionList", Function() Q.GetTransactionListAsync(0, 50, True, "", Nothing, None)}, {"TransactionCount", Function() Q.GetTransactionCountAsync("", Nothing, None)},
            {"VendorList", Function() Q.GetVendorListAsync(0, 50, True, "", Nothing, None)}, {"VendorCount", Function() Q.GetVendorCountAsync("", Nothing, None)},
            {"ActivityFilterColumns", Function() Q.GetActivityFilterColumnsAsync(None).Result.Columns}, {"CustomerFilterColumns", Function() Q.GetCustomerFilterColumnsAsync(None).Result.Columns},
            {"InvoiceFilterColumns", Function() Q.GetInvoiceFilterColumnsAsync(None).Result.Columns}, {"OrderFilterColumns", Function() Q.GetOrderFilterColumnsAsync(None).Result.Columns},
            {"POFilterColumns", Function() Q.GetPOFilterColumnsAsync(None).Result.Columns}, {"POInvoiceFilterColumns", Function() Q.GetPOInvoiceFilterColumnsAsync(None).Result.Columns},
            {"ProductFilterColumns", Function() Q.GetProductFilterColumnsAsync(None).Result.Columns}, {"TransactionFilterColumns", Function() Q.GetTransactionFilterColumnsAsync(None).Result.Columns},
            {"VendorFilterColumns", Function() Q.GetVendorFilterColumnsAsync(None).Result.Columns},
            {"ActivityDetail", Function() Q.GetActivityDetailAsync(GUIDIssue)}, {"CustomerDetail", Function() Q.GetCustomerDetailAsync(GUIDCustomer)},
            {"InvoiceDetail", Function() Q.GetInvoiceDetailAsync(GUIDInvoice)}, {"OrderDetail", Function() Q.GetOrderDetailAsync(GUIDOrder)}, {"PODetail", Function() Q.GetPODetailAsync(GUIDPO)},
            {"POInvoiceDetail", Function() Q.GetPOInvoiceDetailAsync(GUIDBill)}, {"ProductDetail", Function() Q.GetProductDetailAsync(GUIDProduct)},
            {"TransactionDetail", Function() Q.GetTransactionDetailAsync(GUIDReceipt)}, {"VendorDetail", Function() Q.GetVendorDetailAsync(GUIDVendor)},
            {"ProductPriceList", Function() Q.GetProductPriceListAsync(GUIDProduct)}, {"ProductVariations", Function() Q.GetProductVariationsAsync(GUIDProduct, GUIDWarehouse, False)},
            {"ProductVariationsByLoc", Function() Q.GetProductVariationsByLocAsync(GUIDProduct, GUIDWarehouse, False)},
            {"ProductAnalysis", Function() Q.GetProductAnalysisAsync(GUIDProduct, Nothing, 12, True).Result.Tables.Cast(Of DataTable).Where(Function(t) t.Rows.Count > 0).ToList()},
            {"ActivityTimeline", Function() Q.GetActivityTimelineAsync(GUIDIssue, All(Q.GetActivityTimelineTypes()), "", 0, 50)}, {"ActivityTimelineCount", Function() Q.GetActivityTimelineCountAsync(GUIDIssue, All(Q.GetActivityTimelineTypes()), "")},
            {"CustomerTimeline", Function() Q.GetCustomerTimelineAsync(GUIDCustomer, All(Q.GetCustomerTimelineTypes()), "", 0, 50)}, {"CustomerTimelineCount", Function() Q.GetCustomerTimelineCountAsync(GUIDCustomer, All(Q.GetCustomerTimelineTypes()), "")},
            {"InvoiceTimeline", Function() Q.GetInvoiceTimelineAsync(GUIDInvoice, All(Q.GetInvoiceTimelineTypes()), "", 0, 50)}, {"InvoiceTimelineCount", Function() Q.GetInvoiceTimelineCountAsync(GUIDInvoice, All(Q.GetInvoiceTimelineTypes()), "")},
            {"OrderTimeline", Function() Q.GetOrderTimelineAsync(GUIDOrder, All(Q.GetOrderTimelineTypes()), "", 0, 50)}, {"OrderTimelineCount", Function() Q.GetOrderTimelineCountAsync(GUIDOrder, All(Q.GetOrderTimelineTypes()), "")},
            {"POTimeline", Function() Q.GetPOTimelineAsync(GUIDPO, All(Q.GetPOTimelineTypes()), "", 0, 50)}, {"POTimelineCount", Function() Q.GetPOTimelineCountAsync(GUIDPO, All(Q.GetPOTimelineTypes()), "")},
            {"ProductTimeline", Function() Q.GetProductTimelineAsync(GUIDProduct, All(Q.GetProductTimelineTypes()), "", 0, 50)}, {"ProductTimelineCount", Function() Q.GetProductTimelineCountAsync(GUIDProduct, All(Q.GetProductTimelineTypes()), "")},
            {"VendorTimeline", Function() Q.GetVendorTimelineAsync(GUIDVendor, All(Q.GetVendorTimelineTypes()), "", 0, 50)}, {"VendorTimelineCount", Function() Q.GetVendorTimelineCountAsync(GUIDVendor, All(Q.GetVendorTimelineTypes()), "")},
            {"Filters", Function() Q.GetFilters(DataPresentationTypes.Product, User.GUIDAccess.ToString, Nothing)}, {"DefaultFilterExpression", Function() Q.GetDefaultFilterExpression(DataPresentationTypes.Product)},
            {"ReportList", Function() Q.GetReportListAsync("ProdInfo", "")}, {"ReportLists", Function() Q.GetReportListAsync({"ProdInfo", "PO"}, "")}, {"ReportInfo", Function() Q.GetReportInfoAsync("ProdInfo")}}
        ' Failures are gathered rather than asserted one at a time, so a single run reports every
        ' query that failed.
        Dim Failed As New List(Of String)
        For Each C In Calls
            Try
                ' For the count entries, Size is the count itself, so a count of 0 is reported as
                ' "no rows".
                If Size(C.Value.Invoke()) = 0 Then Failed.Add(C.Key & ": no rows")
            Catch Ex As Exception
                ' GetBaseException unwraps the AggregateException that Result throws for a failed
                ' task, so the recorded message is the query's own error.
                Failed.Add(C.Key & ": " & Ex.GetBaseException().Message)
            End Try
        Next
        Assert.IsEmpty(Failed, String.Join(vbLf, Failed))
        ' Beyond being non-empty, the PO timeline with every type selected must hold exactly 2
        ' rows. This PO is referenced by the receipt, through its PO number, and by the bill,
        ' through GUIDPO.
        Assert.AreEqual(2, Q.GetPOTimelineCountAsync(GUIDPO, All(Q.GetPOTimelineTypes()), "").Result)
        ' A user given no permission logs on at a desktop of its own (an installation's one user seat is the fixture's).
        AddUser(App, CompanyID, "NOP", "pw")
        Dim OtherApp = OpenApplication(New ComInterop, MakeInstallationFolder("ValnoTixNoPermission", CompanyID))
        ' Using closes the user before OtherApp is closed.
        Using Other = OpenUser(OtherApp, CompanyID, "NOP", "pw")
            Dim NoPOTypes As New Queries(Other)
            ' For this user the PO timeline types list holds a single entry whose first item is
            ' Nothing, and that one-item list is what the two calls below pass.
            Assert.AreEqual({CStr(Nothing)}, NoPOTypes.GetPOTimelineTypes().Select(Function(t) t.Item1).ToArray())
            ' With no type the user may see, both the rows and the count come back zero, even
            ' though ADM saw 2 rows for this PO.
            Assert.AreEqual(0, NoPOTypes.GetPOTimelineAsync(GUIDPO, {CStr(Nothing)}.ToList(), "", 0, 50).Result.Count)
            Assert.AreEqual(0, NoPOTypes.GetPOTimelineCountAsync(GUIDPO, {CStr(Nothing)}.ToList(), "").Result)
        End Using
        OtherApp.Close()
    End Sub

    <Test>
    Public Sub BalancesHiddenFromAUserWithoutPermissionStayShownToOthers()
        Dim GUIDPO, GUIDProduct As Guid, None = Threading.CancellationToken.None
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct), Search = "Paper Mill V" & GUIDVendor.ToString("N").Substring(0, 8)
        Dim GUIDCustomer = Guid.NewGuid(), Shop = "Balance Shop " & GUIDCustomer.ToString("N").Substring(0, 8)
        ' A customer with one unpaid invoice of 95. @p1 serves as both the customer ID and the
        ' invoice number, and the shop name is the search text below.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName, Status) VALUES (@p0, @p1, @p2, 1);" &
             "INSERT INTO tbInvoice (GUIDInvoice, GUIDCustomer, InvoiceNumber, InvoiceDate, Type, TotalAmount, AmtPaid) VALUES (NEWID(), @p0, @p1, @p3, 'O', 95, 0)", GUIDCustomer, "S" & GUIDCustomer.ToString("N").Substring(0, 8), Shop, Today)
        AddUser(App, CompanyID, "NVB", "pw")
        Dim OtherApp = OpenApplication(New ComInterop, MakeInstallationFolder("ValnoTixNoBalance", CompanyID))
        Using Other = OpenUser(OtherApp, CompanyID, "NVB", "pw")
            ' LowerLeft of a vendor list item carries the vendor's balance, and for this user it
            ' is expected to be DBNull.
            Assert.IsTrue(IsDBNull(New Queries(Other).GetVendorListAsync(0, 50, True, Search, Nothing, None).Result.First().LowerLeft))
            ' UpperRight of a customer list item carries the customer's balance, and it is
            ' likewise expected to be DBNull for this user.
            Assert.IsTrue(IsDBNull(New Queries(Other).GetCustomerListAsync(0, 50, True, Shop, Nothing, None).Result.First().UpperRight))
        End Using
        OtherApp.Close()
        ' ADM still sees MakeVendor's balance of 125.5 for the vendor.
        Assert.AreEqual(125.5D, CDec(New Queries(User).GetVendorListAsync(0, 50, True, Search, Nothing, None).Result.First().LowerLeft))
        ' ADM also sees the customer's 95, the unpaid invoice's total less 0 paid.
        Assert.AreEqual(95D, CDec(New Queries(User).GetCustomerListAsync(0, 50, True, Shop, Nothing, None).Result.First().UpperRight))
    End Sub

    <Test>
    Public Sub ProductAnalysisCountsTodaysReceiptOnTodaysRow()
        Dim GUIDProduct = Guid.NewGuid()
        ' A posted receipt detail dated Today, of 20 units worth 62, with no register or
        ' transaction header.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Unit, Status) VALUES (@p0, @p1, 'Analysed', 'EA', 1);" &
             "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, Quantity, Amount, TransactionDate, PostedToINV) VALUES (NEWID(), 'R', @p0, 20, 62, @p2, 1)", GUIDProduct, "A" & GUIDProduct.ToString("N").Substring(0, 8), Today)
        Dim Days = New Queries(User).GetProductAnalysisAsync(GUIDProduct, Nothing, 1, True).Result.Tables("DailyValues")
        ' The last row of DailyValues is expected to be today's.
        Dim Last = Days.Rows(Days.Rows.Count - 1)
        ' Today carries no time of day, so the Date value must equal it exactly; Quantity and
        ' Value must match the receipt's 20 and 62.
        Assert.AreEqual({Today, 20D, 62D}, {Last("Date"), Last("Quantity"), Last("Value")})
    End Sub

    ''' <summary>Whether the detail view model, loaded again once it is watched, announces Name (as its load does
    ''' when it has taken in the result) within 10 seconds.</summary>
    Private Shared Function Announces(Model As ValnoTix.DetailViewModel, Name As String) As Boolean
        ' Set from the PropertyChanged handler; the test only waits for that signal, whatever
        ' thread raises it.
        Dim Done As New Threading.ManualResetEventSlim
        ' The handler is attached before the reload, so the announcement cannot be missed; other
        ' property names are ignored.
        AddHandler Model.PropertyChanged, Sub(s, e) If e.PropertyName = Name Then Done.Set()
        ' Assigning ID its own value starts the reload, which happens only after the handler is in
        ' place.
        Model.ID = Model.ID
        ' Returns False if Name is not announced within 10,000 ms.
        Return Done.Wait(10000)
    End Function

    <Test>
    Public Sub DetailScreensLoadADraftWithNoPostedFlagAndAPOWithNoStatus()
        Dim GUIDPO, GUIDProduct As Guid
        Dim GUIDVendor = MakeVendor(GUIDPO, GUIDProduct), ID = "V" & GUIDVendor.ToString("N").Substring(0, 8)
        Dim GUIDDraft = Guid.NewGuid(), RegNumber = New Random().Next(100000, Integer.MaxValue)
        ' The PO's status is set to NULL. The register is left without PostedToINV, and its
        ' transaction header has no detail lines.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbPO SET POStatus = NULL WHERE GUIDPO = @p0; INSERT INTO tbINVRegister (RegNumber, Source) VALUES (@p1, 'R');" &
             "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDVendor) VALUES (@p2, @p1, 1, @p3)", GUIDPO, RegNumber, GUIDDraft, GUIDVendor)
        Dim Draft As New ValnoTix.TransactionDetailViewModel(User, GUIDDraft)
        Assert.IsTrue(Announces(Draft, "IsDraft"))
        Assert.IsTrue(Draft.IsDraft)
        ' A transaction whose register was never posted is expected to read "Draft".
        Assert.AreEqual("Draft", Draft.Transaction("StatusDescription"))
        Dim PO As New ValnoTix.PODetailViewModel(User, GUIDPO)
        Assert.IsTrue(Announces(PO, "PO"))
        ' The caption is expected to be "Purchase Order ", the PO number, " - " and the vendor ID,
        ' even with a NULL status.
        Assert.AreEqual("Purchase Order PO" & ID & " - " & ID, PO.Caption)
    End Sub

    ''' <summary>How many rows a query's result holds (a task's, once it has run).</summary>
    Private Shared Function Size(Result As Object) As Integer
        ' Result.Result is late-bound. Reading it waits for the task and rethrows a failure
        ' wrapped in AggregateException, which the caller unwraps.
        If TypeOf Result Is Threading.Tasks.Task Then Result = Result.Result
        ' Only the first table of a DataSet is counted.
        If TypeOf Result Is DataSet Then Return Result.Tables(0).Rows.Count
        If TypeOf Result Is DataTable Then Return Result.Rows.Count
        ' Lists and DataColumnCollection are ICollection, so the filter-column and ProductAnalysis
        ' entries are counted here.
        If TypeOf Result Is DataView OrElse TypeOf Result Is ICollection Then Return Result.Count
        ' Strings count by length. Anything else, such as a count result, goes through CInt, so a
        ' Nothing result reads as 0.
        Return If(TypeOf Result Is String, Len(Result), CInt(Result))
    End Function

    ''' <summary>An order of a new customer, and a card that expires in ExpirationYear.</summary>
    Private Function NewCard(CC As IProcessCreditCard, ExpirationYear As Integer, ByRef GUIDOrder As Guid) As ICreditCard
        ' The order total of 95 matches the amount the card tests authorize.
        GUIDOrder = Guid.NewGuid()
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOrders (GUIDOrder, OrderNumber, Type, SoldToName, TotalAmount) VALUES (@p0, @p1, 'O', 'Print Shop', 95)", GUIDOrder, "O" & GUIDOrder.ToString("N").Substring(0, 8))
        Dim Card = CC.NewCCInfo()
        ' With the month fixed at 12, the year alone decides expiry: this year + 2 is valid, and
        ' last year is expired.
        Card.Number = "4111111111111111" : Card.ExpirationMonth = 12 : Card.ExpirationYear = ExpirationYear : Card.CVV = "123"
        Card.NameOnCard = "Pat Printer" : Card.Address = "1 Main St" : Card.PostalCode = "30301"
        Return Card
    End Function

    <Test>
    Public Sub CardIsAuthorizedCapturedAndVoided()
        Dim CC = Interop.NewProcessCreditCard(Session, CType(-1, ENCCProcessor), True)
        Assert.AreEqual(ENCCProcessor.ANet, CC.Processor)
        Dim GUIDOrder As Guid
        CC.Authorize(NewCard(CC, Date.Today.Year + 2, GUIDOrder), GUIDOrder.ToString, "A1", 95D, 0D)
        Dim Authorized = CC.GetAuthorizeResponse()
        Assert.IsTrue(Authorized.Success, Authorized.StatusMessage)
        ' The capture refers to the authorization by its CCTransID, and the same ID is expected
        ' back.
        CC.Capture("C1", "I1", Authorized.CCTransID, 95D)
        Dim Captured = CC.GetCaptureResponse()
        Assert.IsTrue(Captured.Success, Captured.StatusMessage)
        Assert.AreEqual(Authorized.CCTransID, Captured.CCTransID)
        CC.Void(Captured.CCTransID, "V1")
        Assert.IsTrue(CC.GetVoidResponse().Success)
        ' A second void of the same transaction is expected to fail.
        CC.Void(Captured.CCTransID, "V2")
        Assert.IsFalse(CC.GetVoidResponse().Success)
    End Sub

    <Test>
    Public Sub ExpiredCardIsDeclined()
        Dim CC = Interop.NewProcessCreditCard(Session, CType(-1, ENCCProcessor), True)
        Dim GUIDOrder As Guid
        ' Last year's December has already passed, so this card is expired.
        CC.Authorize(NewCard(CC, Date.Today.Year - 1, GUIDOrder), GUIDOrder.ToString, "A2", 95D, 0D)
        Dim Declined = CC.GetAuthorizeResponse()
        Assert.IsFalse(Declined.Success)
        Assert.AreEqual("10401", Declined.StatusCode)
        StringAssert.StartsWith("The transaction was declined.", Declined.StatusMessage)
    End Sub

    <Test>
    Public Sub ConfigCCProcessingSavesAuthorizeNet()
        ' Using disposes the panel and the host form, and the assertions after it read only the
        ' saved company options.
        Using Panel As New ValnoTix.ConfigCCProcessing, Host As New Windows.Forms.Form With {.Width = 900, .Height = 600}
            Panel.User = User
            Host.Controls.Add(Panel)
            ' Showing the host creates the controls' handles; a child's Visible reads False while
            ' its form is hidden.
            Host.Show()
            Panel.EditButton = True
            ' Find searches nested controls. Index 0 throws if no control has that name, which
            ' fails the test.
            Dim Find = Function(Name As String) Panel.Controls.Find(Name, True)(0)
            ' The first processor entry is expected to be saved as CCProcessor "1".
            CType(Find("cmbCCProcessor"), Windows.Forms.ComboBox).SelectedIndex = 0
            CType(Find("btnConfigCC"), Windows.Forms.Button).PerformClick()
            Find("txtANetLoginID").Text = "merchant"
            Find("txtANetTransactionKey").Text = "key-1"
            ' Lets pending window messages run before pnlANet's visibility is checked.
            Windows.Forms.Application.DoEvents()
            Assert.IsTrue(Find("pnlANet").Visible)
            ' Setting SaveButton is expected to write the processor choice and the encrypted
            ' credentials to the company options.
            Panel.SaveButton = True
        End Using
        Assert.AreEqual("1", Session.Company.GetOptionStr("OrderProcessing", "CCProcessor"))
        ' The key is stored encrypted, so it is decrypted with the passphrase OpenSession used
        ' before being compared.
        Assert.AreEqual("key-1", Common.DecryptPassword(Session.Company.GetOptionStr("AuthorizeDotNet", "TransactionKey"), "DISK_PASSPHRASE_PLACEHOLDER"))
    End Sub

End Class
