Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Documents
Imports Evvobex.Acctivate.Mobile.BusinessLogic

' The handheld's calls (Mobile.Order, Mobile.Inventory), as its device program makes them, against the
' SQL Server stand-in (stubs/SqlServer, which .ci/run starts). The setup writes a warehouse, a customer
' and two stocked products as the company's own screens would.
<TestFixture>
Public Class HandheldTests

    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "HHT"
    Private Const Password As String = "pw5"
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session
    Private CustID As String
    Private WarehouseID As String
    Private GUIDWarehouse As Guid = Guid.NewGuid()
    Private Products As New List(Of String)

    <OneTimeSetUp>
    Public Sub OpenSession()
        Interop = New ComInterop
        App = OpenApplication(Interop, MakeInstallationFolder("HandheldTests", CompanyID))
        AddUser(App, CompanyID, Logon, Password)
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = CType(User.OpenSession(), Session)
        ' The six hex characters from a fresh GUID make every ID below unique per run, so records
        ' left by earlier runs in the same database never collide: the customer is "HH" plus the
        ' suffix, the warehouse "H" plus it, and the products "HA" and "HB" plus it.
        Dim Suffix = Guid.NewGuid().ToString("N").Substring(0, 6)
        CustID = "HH" & Suffix
        WarehouseID = "H" & Suffix
        ' The warehouse row is written directly with inventory and picklists enabled, using the
        ' GUID held in GUIDWarehouse so that later inserts and order lines can point at it.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, MaintainInventory, AllowPicklists, Active) VALUES (@p0, @p1, 'Handheld tests', 1, 1, 1)", GUIDWarehouse, WarehouseID)
        For Each ID In {"HA" & Suffix, "HB" & Suffix}
            Dim GUIDProduct = Guid.NewGuid()
            ' One batch per product shares its parameters across three statements (@p0 product
            ' GUID, @p1 ProductID, @p2 warehouse GUID): the product, its warehouse row at location
            ' A1, and a transaction detail of 100 marked as posted so the product has stock to
            ' schedule and pick.
            Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, InventoryControlType, Unit, ListPrice, Status) VALUES (@p0, @p1, 'Handheld item', 1, 'S', 'EA', 2, 1);" &
                 "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Location, Deleted) VALUES (@p0, @p2, 'A1', 0);" &
                 "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, ProductID, GUIDWarehouse, Quantity, PostedToINV) VALUES (NEWID(), 'R', @p0, @p1, @p2, 100, 1)", GUIDProduct, ID, GUIDWarehouse)
            Products.Add(ID)
        Next
        ' The customer goes through the Interop object and Update rather than SQL, so it is saved
        ' the way the desktop saves it.
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = CustID
        Customer.Name = "Handheld Tests"
        Customer.Update()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' Session, User and App are passed together so that everything OpenSession opened is
        ' closed once after all tests.
        CloseAll(Session, User, App)
    End Sub

    ' A scheduled order of the first product, made at the desktop.
    Private Function NewOrder(ByVal Quantity As Decimal) As SalesOrder
        ' Each call makes one order with one line of Products(0) in the test warehouse; the
        ' picking tests rely on that single line when they read back one row or one QtyPicked
        ' value.
        Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
        Order.CustomerID = CustID
        Order.RequestedShipDate = Today
        Dim Line = Order.CreateSalesOrderDetail()
        Line.ProductID = Products(0)
        ' The warehouse GUID is given as a braced, upper-case string, for example "{0A1B...}",
        ' rather than as a Guid.
        Line.GUIDWarehouse = GUIDWarehouse.ToString("B").ToUpper()
        Line.QtyOrdered = Quantity
        ' Schedule runs before Recompute and Update, so the saved line already carries a scheduled
        ' quantity; later tests expect QtyScheduled to equal the quantity ordered.
        Order.Schedule()
        Order.Recompute()
        Order.Update()
        Return Order
    End Function

    <Test>
    Public Sub OrderIsEnteredWithOrWithoutACustomerReadBackAndListedToPick()
        ' The same entry path is run once with the test customer and once with Nothing, so an
        ' order without a customer is also submitted, read back and listed.
        For Each Customer In {CustID, Nothing}
            Dim Data = Mobile.Order.GetNewOrderForOrderEntry(Session, Customer)
            ' The line table is built here by the test itself; only GUIDOrderDetail, Product and
            ' Quantity are filled, and the other columns stay null.
            Dim Lines = Data.Tables.Add("OrderDetail")
            For Each Column In {"Product", "PriceUnit", "PriceCode", "DisplayUnit", "Location"}
                Lines.Columns.Add(Column, GetType(String))
            Next
            Lines.Columns.Add("GUIDOrderDetail", GetType(Guid))
            Lines.Columns.Add("Price", GetType(Decimal))
            Lines.Columns.Add("Quantity", GetType(Decimal))
            For i = 0 To 1
                Dim Line = Lines.NewRow()
                Line("GUIDOrderDetail") = Guid.NewGuid()
                Line("Product") = Products(i)
                ' Row i gets quantity i + 2, so the two lines are 2 and 3, which the read-back
                ' below compares in that order.
                Line("Quantity") = i + 2
                Lines.Rows.Add(Line)
            Next
            Dim Number = Mobile.Order.SubmitOrder(Session, Logon, WarehouseID, Nothing, Data, Nothing, Customer, False)
            ' The last two arguments are column lists for the detail and lot queries; they alias
            ' the columns to Product and Quantity, which the asserts below read.
            Dim Read = Mobile.Order.GetOrderForOrderEntry(Session, Number, WarehouseID, "GUIDOrderDetail, OrderDetail.ProductID AS Product, DisplayQtyOrdered AS Quantity, OrderDetail.Location", "odl.GUIDOrderDetail, Number AS LotNumber, Quantity")
            ' When Customer is Nothing, If gives "", and appending "" turns a DBNull column into
            ' "", so both passes compare plain strings.
            Assert.AreEqual(If(Customer, ""), Read.Tables("Orders").Rows(0)("CustomerID") & "")
            Assert.AreEqual({Products(0), Products(1)}, Read.Tables("OrderDetail").Rows.Cast(Of DataRow).Select(Function(R) R("Product")).ToArray())
            Assert.AreEqual({2D, 3D}, Read.Tables("OrderDetail").Rows.Cast(Of DataRow).Select(Function(R) CDec(R("Quantity"))).ToArray())
            ' The order's own GUID narrows the listing, so the result should hold only the order
            ' just submitted.
            Dim ToPick = Mobile.Order.GetOrdersToPick(Session, True, CType(Read.Tables("Orders").Rows(0)("GUIDOrder"), Guid), Nothing, Nothing, Today, "R", True, True, "", "", 0, 10)
            Assert.AreEqual({Number}, ToPick.Tables("Orders").Rows.Cast(Of DataRow).Select(Function(R) R("OrderNumber")).ToArray())
        Next
        ' "NO" plus the customer ID names a customer that was never inserted, which must raise a
        ' warning rather than return a dataset.
        StringAssert.Contains("Unknown customer ID", Assert.Throws(Of ACCTivateWarningException)(Sub() Mobile.Order.GetNewOrderForOrderEntry(Session, "NO" & CustID)).Message)
    End Sub

    <Test>
    Public Sub OrderIsListedToPickPickedAndSubmitted()
        Dim Order = NewOrder(4D)
        Dim GUIDOrder = Guid.Parse(Order.GUIDOrder)
        ' The workflow status is set to pick-in-progress first, and the listing below asks for "I"
        ' where the other tests ask for "R".
        Mobile.Order.SetOrderWorkFlowStatus(Session, Logon, GUIDOrder, Guid.Parse(Picklist.PickInProgressGUID), Nothing)
        Dim Picking = Mobile.Order.GetOrdersToPick(Session, False, GUIDOrder, Nothing, Nothing, Today, "I", True, True, "", "", 0, 10)
        Assert.AreEqual(1, Picking.Tables("Orders").Rows.Count)
        Dim Line = Picking.Tables("OrderDetail").Rows.Cast(Of DataRow).Single()
        ' QtyScheduled is 4 because NewOrder scheduled the whole quantity, and A1 comes from the
        ' tbProductWarehouse row written in the setup.
        Assert.AreEqual({Products(0), 4D, "A1"}, {Line("ProductID"), CDec(Line("QtyScheduled")), Line("Location")})
        Line("QtyPicked") = 4D
        Picking.Tables("Orders").Rows(0)("SpecialInstructions") = "Picked by handheld"
        Mobile.Order.SubmitOrderPickingDataset(Session, Picking)
        ' A single value is read by the order's GUID; this works because NewOrder makes exactly
        ' one line.
        Assert.AreEqual(4D, CDec(Session.Connections.ReturnValue("SELECT QtyPicked FROM tbOrderDetail WHERE GUIDOrder = '" & Order.GUIDOrder & "'", Nothing)))
    End Sub

    <Test>
    Public Sub OrderWithoutWorkflowStatusIsPickedAndSubmitted()
        Dim Order = NewOrder(2D)
        Dim GUIDOrder = Guid.Parse(Order.GUIDOrder)
        ' The workflow status is cleared directly in SQL so the listing must also handle an order
        ' that has no status at all.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbOrders SET GUIDOrderWorkFlowStatus = NULL WHERE GUIDOrder = @p0", GUIDOrder)
        Dim Picking = Mobile.Order.GetOrdersToPick(Session, False, GUIDOrder, Nothing, Nothing, Today, "R", True, True, "", "", 0, 10)
        Picking.Tables("OrderDetail").Rows(0)("QtyPicked") = 2D
        Picking.Tables("Orders").Rows(0)("SpecialInstructions") = "Picked by handheld"
        Mobile.Order.SubmitOrderPickingDataset(Session, Picking)
        Assert.AreEqual(2D, CDec(Session.Connections.ReturnValue("SELECT QtyPicked FROM tbOrderDetail WHERE GUIDOrder = '" & Order.GUIDOrder & "'", Nothing)))
    End Sub

    <Test>
    Public Sub OrdersToPickAreListedForTheGivenRouteOnly()
        Dim Order = NewOrder(1D)
        Dim GUIDOrder = Guid.Parse(Order.GUIDOrder), Route = Guid.NewGuid()
        ' A route GUID is stamped on the order directly; listing with that route finds the order,
        ' and listing with a new, unused route finds none.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbOrders SET GUIDRoute = @p0 WHERE GUIDOrder = @p1", Route, GUIDOrder)
        Assert.AreEqual(1, Mobile.Order.GetOrdersToPick(Session, True, GUIDOrder, Nothing, Route, Today, "R", True, True, "", "", 0, 10).Tables("Orders").Rows.Count)
        Assert.AreEqual(0, Mobile.Order.GetOrdersToPick(Session, True, GUIDOrder, Nothing, Guid.NewGuid(), Today, "R", True, True, "", "", 0, 10).Tables("Orders").Rows.Count)
    End Sub

    <Test>
    Public Sub RemovedOrderLeavesNoLotsOfItsLines()
        Dim Order = NewOrder(2D)
        Dim Line = CType(Session.Connections.ReturnValue("SELECT GUIDOrderDetail FROM tbOrderDetail WHERE GUIDOrder = '" & Order.GUIDOrder & "'", Nothing), Guid)
        ' A lot row of quantity 2 is attached to the order's only line, so the count below shows
        ' whether RemoveOrder deletes lots as well as the order.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOrderDetailLot (GUIDOrderDetailLot, GUIDOrderDetail, Quantity) VALUES (NEWID(), @p0, 2)", Line)
        Mobile.Order.RemoveOrder(Session, Guid.Parse(Order.GUIDOrder))
        Assert.AreEqual(0, CInt(Session.Connections.ReturnValue("SELECT COUNT(*) FROM tbOrderDetailLot WHERE GUIDOrderDetail = '" & Line.ToString() & "'", Nothing)))
    End Sub

    <Test>
    Public Sub PicklistIsReadByItsIDPickedAndSubmitted()
        Dim Order = NewOrder(3D)
        ' Made holds the picklists created; the order has one line, so Made(0) is the only one
        ' used.
        Dim Made = Picklist.CreateAndUpdatePicklists(Session, {Guid.Parse(Order.GUIDOrder)}, "", False)
        Dim PicklistID = CStr(Session.Connections.ReturnValue("SELECT PicklistID FROM tbPicklist WHERE GUIDPicklist = '" & Made(0).GUIDPicklist.ToString() & "'", Nothing))
        Dim Data = Mobile.Order.GetPicklistByID(Session, PicklistID)
        ' Reading the picklist by its ID is expected to move the order into pick-in-progress,
        ' checked here before anything is submitted.
        Assert.AreEqual(Guid.Parse(Picklist.PickInProgressGUID), Session.Connections.ReturnValue("SELECT GUIDOrderWorkFlowStatus FROM tbOrders WHERE GUIDOrder = '" & Order.GUIDOrder & "'", Nothing))
        Dim Line = Data.Tables("PicklistDetail").Rows.Cast(Of DataRow).Single()
        Assert.AreEqual({Order.OrderNumber, Products(0), 3D}, {Line("OrderNumber"), Line("ProductID"), CDec(Line("QtyToPick"))})
        Line("QtyPicked") = 3D
        Mobile.Order.SubmitPicklist(Session, Data)
        ' The picklist is loaded again through Interop so the picked quantity and status are read
        ' from what was saved, not from the dataset that was submitted.
        Dim Saved = CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist)
        Assert.AreEqual(3D, Saved.Details(0).QtyPicked)
        Assert.AreEqual(Picklist.Status.ReadyToPick, Saved.PicklistStatus)
    End Sub

    ' A count sheet as the desktop makes it: one section in the test warehouse with a line of each product.
    <Test>
    Public Sub CountSheetSectionIsReadCountedConfirmedSubmittedAndUnlocked()
        ' The sheet number is taken from the company's "Inventory" counter, so it is also used as
        ' the RegNumber that ties the register, transaction and detail rows together.
        Dim Sheet = CInt(App.OpenCompanyConnectionInformation(CompanyID).GetNextNumber("Inventory"))
        ' ROW_NUMBER ordered by ProductID gives CountLineNumber 1 to the "HA" product and 2 to the
        ' "HB" product, since both share the same suffix; the final query relies on this order.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVRegister (GUIDINVRegister, RegNumber, RegDate, TransactionDate, Source, OpenedBy, PostedToINV) VALUES (NEWID(), @p0, @p1, @p1, 'N', @p2, 0);" &
             "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDWarehouse, DocumentType) VALUES (NEWID(), @p0, 1, @p3, 'N');" &
             "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, CountLineNumber, GUIDProduct, ProductID, GUIDWarehouse, Unit)" &
             " SELECT NEWID(), @p0, 1, 'N', ROW_NUMBER() OVER (ORDER BY ProductID), GUIDProduct, ProductID, @p3, 'EA' FROM tbProduct WHERE ProductID IN (@p4, @p5)", Sheet, Today, Logon, GUIDWarehouse, Products(0), Products(1))
        ' LockDate and LockMessage are filled by the read below; the returned date is later passed
        ' to UnlockCountSection.
        Dim LockDate As Date, LockMessage As String = Nothing
        Dim Section = Mobile.Inventory.GetCountSheetSectionDataSet(Session, Sheet, 1, False, LockDate, LockMessage)
        Assert.AreEqual("", LockMessage)
        ' Only the first line gets a count (7), so the confirmation table should list just the
        ' second product as uncounted.
        Section.Tables("CountSheetSectionDetails").Rows(0)("PhysicalCount") = 7D
        Dim Uncounted = Mobile.Inventory.GetCountConfirmationTable(Session, Section)
        Assert.AreEqual({Products(1)}, Uncounted.Rows.Cast(Of DataRow).Select(Function(R) R("ProductID")).ToArray())
        ' An empty string from the submit is asserted as the result of a successful save.
        Assert.AreEqual("", Mobile.Inventory.SubmitCountSheetSectionChanges(Session, Section, True, Nothing))
        Assert.IsTrue(Mobile.Inventory.UnlockCountSection(Session, Sheet, 1, LockDate))
        ' Ordered by CountLineNumber, the stored counts are 7 for the counted line and 0 for the
        ' uncounted one after submitting with True.
        Assert.AreEqual({7D, 0D}, Session.Connections.ReturnDataTable("SELECT PhysicalCount FROM tbINVTransactionDetail WHERE RegNumber = " & Sheet & " ORDER BY CountLineNumber", "Counts").Rows.Cast(Of DataRow).Select(Function(R) CDec(R(0))).ToArray())
    End Sub

    ' A plain-text scan of a GS1 string (GTIN and lot) is re-read when the product's preferred
    ' supplier marks its labels so, found by the scan's GTIN (its UPC with leading zeros) or by the product.
    <Test>
    Public Sub PlainTextScanIsReReadForASupplierThatAsksForIt()
        ' Ticks mod 10^11 padded to 11 digits with a leading "0" makes a 12-digit UPC that changes
        ' from run to run.
        Dim Vendor = Guid.NewGuid(), GUIDProduct = Guid.NewGuid(), UPC = "0" & (Now.Ticks Mod 100000000000L).ToString("00000000000")
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name, Active) VALUES (@p0, @p1, 'Barcode supplier', 1);" &
             "INSERT INTO tbVendorInfo (GUIDVendor, BarcodeTypeID) VALUES (@p0, 'TEXTGS1');" &
             "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, UPC, Unit, Status) VALUES (@p2, @p3, 'Scanned item', @p4, 'EA', 1);" &
             "INSERT INTO tbProductSupplier (GUIDProduct, GUIDVendor, Preferred) VALUES (@p2, @p0, 1)", Vendor, "V" & CustID, GUIDProduct, "S" & CustID, UPC)
        ' In GS1 terms, "01" starts a 14-digit GTIN, here "00" plus the 12-digit UPC, and "10"
        ' starts the lot, so this scan should yield lot LOT7.
        Dim Scan As New BarcodeData("0100" & UPC & "10LOT7")
        Dim Read = Mobile.Inventory.RepairBarcode(Session, Scan, Nothing, "", "")
        ' A different object is returned when the scan is re-read; the last assert shows the same
        ' object comes back when no re-read happens.
        Assert.AreNotSame(Scan, Read)
        Assert.AreEqual("LOT7", Read.LotNumber)
        ' The same re-read also happens when the product GUID is given instead of relying on the
        ' GTIN lookup.
        Assert.AreNotSame(Scan, Mobile.Inventory.RepairBarcode(Session, Scan, GUIDProduct, "", ""))
        ' Clearing the supplier's barcode type makes the next call return the scan unchanged.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbVendorInfo SET BarcodeTypeID = '' WHERE GUIDVendor = @p0", Vendor)
        Assert.AreSame(Scan, Mobile.Inventory.RepairBarcode(Session, Scan, Nothing, "", ""))
    End Sub

    <Test>
    Public Sub ReceiptOfAnUnknownProductIsRefused()
        Dim Data As New DataSet
        Dim Lines = Data.Tables.Add("Details")
        For Each Column In {"ProductID", "LotNumber", "DisplayUnit", "Location"}
            Lines.Columns.Add(Column, GetType(String))
        Next
        Lines.Columns.Add("Quantity", GetType(Decimal))
        Lines.Columns.Add("GUIDPODetail", GetType(Guid))
        Lines.Columns.Add("DisplayUnitFactor", GetType(Decimal))
        ' The values follow the column order above, and the ProductID "NO" plus the customer ID
        ' names no product, so the receipt must be refused with a warning naming it.
        Lines.Rows.Add("NO" & CustID, DBNull.Value, "", DBNull.Value, 1D, DBNull.Value, DBNull.Value)
        StringAssert.Contains("Could not find product 'NO" & CustID & "'", Assert.Throws(Of ACCTivateWarningException)(Sub() Mobile.Inventory.SubmitInventoryReceipts(Session, "", GUIDWarehouse, 1D, Data)).Message)
    End Sub
End Class
