Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivateAppInterfaces

' Sales-order and customer jobs through ComInterop, against the SQL Server stand-in
' (stubs/SqlServer, which .ci/run starts). The setup writes a product with a list price in a
' warehouse, and a customer, as the company's own screens would.
<TestFixture>
Public Class OrderTests

    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "ORD"
    Private Const Password As String = "pw3"
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session
    Private CustID As String
    Private ProductID As String
    Private GUIDBranch As Guid
    Private GUIDPacked As Guid
    Private GUIDWarehouse As Guid

    <OneTimeSetUp>
    Public Sub OpenSession()
        Dim Folder = MakeInstallationFolder("OrderTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        AddUser(App, CompanyID, Logon, Password)
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = CType(User.OpenSession(), Session)
        ' Suffix is the first 8 of the 32 hex digits of a new GUID in "N" format, so IDs written
        ' on each run differ from those of earlier runs in the same database.
        Dim Suffix = Guid.NewGuid().ToString("N").Substring(0, 8)
        CustID = "OT" & Suffix
        ProductID = "OTP" & Suffix
        GUIDWarehouse = Guid.NewGuid()
        Dim GUIDProduct = Guid.NewGuid()
        GUIDBranch = Guid.NewGuid()
        GUIDPacked = Guid.NewGuid()
        ' These rows go straight into the company database over its own ADO.NET connection, and
        ' Exec binds its trailing arguments to @p0, @p1, ... in order. The customer below is
        ' written through the document instead.
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Exec(Cn, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, MaintainInventory, AllowPicklists, Active) VALUES (@p0, @p1, 'Order tests', 1, 1, 1)", GUIDWarehouse, "W" & Suffix)
            Exec(Cn, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, Unit, ListPrice, Status) VALUES (@p0, @p1, 'Widget', 1, 'EA', 2.5, 1)", GUIDProduct, ProductID)
            Exec(Cn, "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Deleted) VALUES (@p0, @p1, 0)", GUIDProduct, GUIDWarehouse)
            ' This posts a quantity of 100 of the main product in the test warehouse, which is
            ' more than any order of that product in these tests asks for. Because of it,
            ' NewOrder(4D) is scheduled in full, and its picklist asks for all 4.
            Exec(Cn, "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, ProductID, GUIDWarehouse, Quantity, PostedToINV) VALUES (NEWID(), 'R', @p0, @p1, @p2, 100, 1)", GUIDProduct, ProductID, GUIDWarehouse)
            ' The NOT EXISTS guard inserts the 'AvaTax' category only when none is present, so the
            ' statement does not add a second row with that TaxCatID.
            ' InvoiceTaxStaysLocalWithoutTheAvaTaxLicence selects this category by its ID.
            Exec(Cn, "INSERT INTO tbTaxCategory (GUIDTaxCategory, TaxCatID, Description, ExemptForFreight) SELECT NEWID(), 'AvaTax', 'AvaTax', 0 WHERE NOT EXISTS (SELECT * FROM tbTaxCategory WHERE TaxCatID = 'AvaTax')")
            ' GUIDPacked is the status that OrderIsRepricedSavedLoadedBackPickedAndDeleted sets as
            ' DefaultPackListPrintedWorkflowStatus. It then expects to find it on the order after
            ' MarkPackaging.
            Exec(Cn, "INSERT INTO tbOrderWorkFlowStatus (GUIDOrderWorkFlowStatus, WorkFlowStatus, Description) VALUES (@p0, 'P', 'Packed')", GUIDPacked)
            ' Every order these tests make is given this branch, as GUIDBranch in braced "B"
            ' format in upper case.
            Exec(Cn, "INSERT INTO tbBranch (GUIDBranch, BranchID, Name) VALUES (@p0, @p1, 'Order tests')", GUIDBranch, "B" & Suffix)
        End Using
        ' The customer is saved through the Customer document rather than by SQL. Every order here
        ' uses CustID except OrderReadsItsCustomersType, which uses its own customer.
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = CustID
        Customer.Name = "Order Tests"
        Customer.Update()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' The objects opened in OpenSession are passed to CloseAll in the order session, user,
        ' application.
        CloseAll(Session, User, App)
    End Sub

    ' A saved order of one line; Lots gives the quantities of the lot product's LOT-1, LOT-2, ... selected on it.
    Private Function NewOrder(ByVal Quantity As Decimal, Optional ByVal Product As String = Nothing, Optional ByVal Lots As Decimal() = Nothing) As SalesOrder
        ' The calls run in a fixed order: lines and lots are filled in, Reprice prices them,
        ' Schedule schedules them, Recompute totals them and Update saves the result. Take
        ' NewOrder(4D) of the main product: Reprice gives 4 × 2.5 = 10, which the first test reads
        ' back as SubTotal.
        Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
        Order.CustomerID = CustID
        Order.GUIDBranch = GUIDBranch.ToString("B").ToUpper()
        Dim Line = Order.CreateSalesOrderDetail()
        Line.ProductID = If(Product, ProductID)
        Line.QtyOrdered = Quantity
        ' The bound If(Lots?.Length, 0) - 1 is -1 when Lots is Nothing, so no lot is created. For
        ' {1D, 1D} the loop creates LOT-1 and LOT-2 with 1 each.
        For i = 0 To If(Lots?.Length, 0) - 1
            Dim Lot = Line.CreateSalesOrderDetailLot()
            ' The name for index i is LOT-(i + 1), the same name AddLotProduct gives to the lot of
            ' that index.
            Lot.LotNumber = "LOT-" & (i + 1)
            Lot.Quantity = Lots(i)
        Next
        Order.Reprice()
        Order.Schedule()
        Order.Recompute()
        Order.Update()
        Return Order
    End Function

    ' A lot product Prefix & 8 characters in the warehouse, with its lots LOT-1, LOT-2, ... of the given quantities received.
    Private Function AddLotProduct(Prefix As String, ParamArray LotQuantities() As Decimal) As String
        ' The ID is Prefix plus the first 8 hex digits of the product's own GUID. For example,
        ' "OTL" gives an 11-character ID.
        Dim GUIDProduct = Guid.NewGuid(), LotProductID = Prefix & GUIDProduct.ToString("N").Substring(0, 8)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' Both INSERTs run as one batch with shared parameters. The product is like the main
            ' product except for InventoryControlType 'L', and it is placed in the test warehouse
            ' via @p2.
            Exec(Cn, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, InventoryControlType, Unit, ListPrice, Status) VALUES (@p0, @p1, 'Lot widget', 1, 'L', 'EA', 2.5, 1);" &
                 "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Deleted) VALUES (@p0, @p2, 0)", GUIDProduct, LotProductID, GUIDWarehouse)
            For i = 0 To LotQuantities.Length - 1
                ' Each lot gets a fresh GUID declared inside the batch. The lot row and its posted
                ' transaction detail share that GUID, and @p3 and @p4 carry the lot's name and
                ' quantity.
                Exec(Cn, "DECLARE @Lot UNIQUEIDENTIFIER = NEWID();" &
                     "INSERT INTO tbINVLotSerial (GUIDINVLotSerial, GUIDProduct, Number) VALUES (@Lot, @p0, @p3);" &
                     "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, ProductID, GUIDWarehouse, GUIDINVLotSerial, Quantity, PostedToINV) VALUES (NEWID(), 'R', @p0, @p1, @p2, @Lot, @p4, 1)", GUIDProduct, LotProductID, GUIDWarehouse, "LOT-" & (i + 1), LotQuantities(i))
            Next
        End Using
        Return LotProductID
    End Function

    <Test>
    Public Sub OrderIsRepricedSavedLoadedBackPickedAndDeleted()
        Dim Order = NewOrder(4D)
        ' NewSalesOrder3 reads the order back by its GUID, so the checks below run on what was
        ' saved, not on the instance that saved it.
        Dim Loaded = CType(Interop.NewSalesOrder3(Session, Order.GUIDOrder), SalesOrder)
        Assert.AreEqual(Order.OrderNumber, Loaded.OrderNumber)
        Assert.AreEqual(1, Loaded.SalesOrderDetails.Count)
        Assert.AreEqual(10D, Loaded.SubTotal)

        ' One order GUID goes in, and exactly one picklist is expected back.
        Dim Made = Picklist.CreateAndUpdatePicklists(Session, {Guid.Parse(Order.GUIDOrder)}, "", False)
        Assert.AreEqual(1, Made.Count)
        Dim Pick = CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist)
        Assert.AreEqual(4D, Pick.Details(0).QtyToPick)
        ' The picklist IDs are passed as a list of quoted strings, here the single ID wrapped in
        ' single quotes.
        Picklist.MarkBeingPicked(Session, Pick, Nothing, "'" & Pick.PicklistID & "'", True)
        Assert.AreEqual(Picklist.Status.BeingPicked, Pick.PicklistStatus)
        ' The packed status is set as the option only around MarkPackaging and cleared just after,
        ' so later tests run without it. The following query then checks that the order took
        ' GUIDPacked.
        Session.Company.SetOption("OrderProcessing", "DefaultPackListPrintedWorkflowStatus", GUIDPacked.ToString("B"))
        Picklist.MarkPackaging(Session, "'" & Pick.PicklistID & "'")
        Session.Company.SetOption("OrderProcessing", "DefaultPackListPrintedWorkflowStatus", "")
        Assert.AreEqual(GUIDPacked, CType(Session.Connections.ReturnValue("SELECT GUIDOrderWorkFlowStatus FROM tbOrders WHERE GUIDOrder = '" & Order.GUIDOrder & "'", Nothing), Guid))
        ' Cancel takes effect only once Update saves it. A fresh load of the picklist must then
        ' show Cancelled.
        Pick.Cancel()
        Pick.Update()
        Assert.AreEqual(Picklist.Status.Cancelled, CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist).PicklistStatus)

        ' Loaded was read back from the database, and deleting it through Update leaves nothing
        ' for LoadOrder to find.
        Loaded.Delete()
        Loaded.Update()
        Assert.IsNull(SalesOrder.LoadOrder(Session, Order.GUIDOrder))
    End Sub

    ' A deleted line is no longer found by its GUID.
    <Test>
    Public Sub DeletedOrderLineIsNoLongerFoundByItsGUID()
        Dim Order = NewOrder(2D)
        ' The GUID is captured before Delete so that it can still be looked up afterwards.
        Dim Line = Order.SalesOrderDetails(0), GUIDOrderDetail = Guid.Parse(Line.GUIDOrderDetail)
        Line.Delete()
        Assert.IsNull(Order.SalesOrderDetails.FindByGUIDOrderDetail(GUIDOrderDetail))
    End Sub

    ' With class tracking on, an order takes a class by its name and reads it back when loaded; an unknown name is refused.
    ' The Orders view gives each order its class's full name, and the Sales Orders bar filtered on one class counts its order.
    <Test>
    Public Sub OrderTakesAClassByNameWithClassTracking()
        Dim Suffix = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Names = {"East" & Suffix, "West" & Suffix}, Orders As New List(Of SalesOrder)
        ' Class tracking is switched on only for the loop and the ClassID checks. The Finally
        ' block switches it off even when an assert fails, and the later view and bar checks run
        ' with it off.
        Session.Company.SetOption("OrderProcessing", "UseClassTracking", "1")
        Try
            For Each Name In Names
                ' Each class gets FullName "Regions:" plus its name, which is what the Orders view
                ' is expected to return as Class.
                Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbClass (GUIDClass, Name, FullName, IsActive) VALUES (NEWID(), @p0, @p1, 1)", Name, "Regions:" & Name)
                Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
                Order.CustomerID = CustID
                Order.GUIDBranch = GUIDBranch.ToString("B").ToUpper()
                Order.ClassID = Name
                Order.Update()
                Orders.Add(Order)
            Next
            Dim Loaded = CType(Interop.NewSalesOrder3(Session, Orders(0).GUIDOrder), SalesOrder)
            Assert.AreEqual(Names(0), Loaded.ClassID)
            ' The ClassID setter itself raises the warning for a name with no row in tbClass, with
            ' no Update needed.
            Assert.Throws(Of ACCTivateWarningException)(Sub() Loaded.ClassID = "No such class")
        Finally
            Session.Company.SetOption("OrderProcessing", "UseClassTracking", "")
        End Try
        For i = 0 To 1
            Assert.AreEqual("Regions:" & Names(i), Scalar(Session.Connections.ConnectionADODotNet, "SELECT Class FROM Orders WHERE GUIDOrder = @p0", Guid.Parse(Orders(i).GUIDOrder)))
        Next
        Dim Bars = CType(Interop.NewOrderManagementBars(Session), OrderManagementBars)
        ' The filter uses the full name of the first class, so only the first order matches it.
        ' The West order stays out of the count.
        Bars.QuickFilters.Add(New AdhocFilter With {.AsString = "[Class] = 'Regions:" & Names(0) & "'"})
        Dim Bar = Bars.LoadSystemBar(New Guid(OrderManagementBars.GUIDDOCUMENTMGMTBAR_SALES_ORDERS))
        Dim Sums = Session.Connections.ReturnDataTable(Bar.GetSummaryQuery(Bars.SummaryColumnExpressions), "Summary", False).Rows(0)
        ' The summary row holds each button's columns in turn, with the count first. If "Open"
        ' were button 2 and there were 3 summary columns, its count would sit at index 6.
        Assert.AreEqual(1, CInt(Sums(Bar.IndexOf(Bar.Single(Function(B) B.Description = "Open")) * Bars.SummaryColumnList.Length)))
    End Sub

    ' An order reads the type of its customer.
    <Test>
    Public Sub OrderReadsItsCustomersType()
        Dim ID = "OY" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' RefreshInPlace is called after the insert and before the customer takes the new type, so
        ' the company's data is read again first.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomerTypeInfo (GUIDCustomerType, CustomerType) VALUES (NEWID(), @p0)", "Retail " & ID)
        Session.Company.RefreshInPlace()
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.CustomerType = "Retail " & ID
        Customer.Update()
        Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
        Order.CustomerID = ID
        ' The type is read as soon as CustomerID is set, without saving the order.
        Assert.AreEqual("Retail " & ID, Order.CustomerType)
    End Sub

    ' A lot item with 2 on hand, all held by an order that has 3 more backordered: a new order gets none.
    <Test>
    Public Sub LotItemHeldByABackorderIsNotScheduledOnANewOrder()
        ' The lot product has one lot of 2. An order of 5 schedules those 2 and backorders 3, so a
        ' second order of 3 is scheduled 0.
        Dim LotProductID = AddLotProduct("OTL", 2D)
        Assert.AreEqual(2D, NewOrder(5D, LotProductID).SalesOrderDetails(0).QtyScheduled)
        Assert.AreEqual(0D, NewOrder(3D, LotProductID).SalesOrderDetails(0).QtyScheduled)
    End Sub

    ' A line of 3 with 2 of a lot selected: the lot is counted once, so the picklist picks 2 and allocates all 3.
    <Test>
    Public Sub SelectedLotIsCountedOnceOnThePicklist()
        ' The lot product has LOT-1 of 5, and the line of 3 has 2 of LOT-1 selected. The picklist
        ' must ask for 3 and show 2 picked, rather than 2 + 2 or any other count that takes the
        ' selected lot twice.
        Dim Order = NewOrder(3D, AddLotProduct("OTK", 5D), {2D})
        Dim Made = Picklist.CreateAndUpdatePicklists(Session, {Guid.Parse(Order.GUIDOrder)}, "", False)
        Dim Detail = CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist).Details(0)
        Assert.AreEqual(3D, Detail.QtyToPick)
        Assert.AreEqual(2D, Detail.QtyPicked)
    End Sub

    ' An issue's line of 2 with two lots, deleted from its order: the line goes back to the issue and both lots are deleted.
    <Test>
    Public Sub IssueLineWithTwoLotsIsUnlinkedWithoutItsLots()
        Dim GUIDIssue = Guid.NewGuid()
        ' There are two lots of 1 each, both selected on a line of 2, which gives two
        ' tbOrderDetailLot rows, as the count below checks.
        Dim Order = NewOrder(2D, AddLotProduct("OTU", 1D, 1D), {1D, 1D})
        Dim Line = Order.SalesOrderDetails(0)
        ' The line is tied to the issue directly in the database. The copy loaded next is the one
        ' that sees it as an issue line.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbOrderDetail SET GUIDIssue = @p0 WHERE GUIDOrderDetail = @p1", GUIDIssue, Guid.Parse(Line.GUIDOrderDetail))
        Assert.AreEqual(2, CInt(Scalar(Session.Connections.ConnectionADODotNet, "SELECT COUNT(*) FROM tbOrderDetailLot WHERE GUIDOrderDetail = @p0", Guid.Parse(Line.GUIDOrderDetail))))
        Dim Loaded = CType(Interop.NewSalesOrder3(Session, Order.GUIDOrder), SalesOrder)
        Loaded.SalesOrderDetails(0).Delete()
        Loaded.Update()
        Assert.AreEqual(0, CInt(Scalar(Session.Connections.ConnectionADODotNet, "SELECT COUNT(*) FROM tbOrderDetailLot WHERE GUIDOrderDetail = @p0", Guid.Parse(Line.GUIDOrderDetail))))
        ' The line row survives with its GUIDIssue but with no GUIDOrder.
        Assert.AreEqual(1, CInt(Scalar(Session.Connections.ConnectionADODotNet, "SELECT COUNT(*) FROM tbOrderDetail WHERE GUIDIssue = @p0 AND GUIDOrder IS NULL", GUIDIssue)))
    End Sub

    <Test>
    Public Sub OrderManagementBarsCountAScheduledUnprintedOrder()
        Dim Order = NewOrder(2D)
        Dim Bars = CType(Interop.NewOrderManagementBars(Session), OrderManagementBars)
        ' Filtering on this order's number keeps orders from other tests out of the counts.
        Bars.QuickFilters.Add(New AdhocFilter With {.AsString = "[OrderNumber] = '" & Order.OrderNumber & "'"})
        Dim Bar = Bars.LoadSystemBar(New Guid(OrderManagementBars.GUIDDOCUMENTMGMTBAR_SALES_ORDERS))
        ' The summary columns of each button in turn, the count first.
        Dim Sums = Session.Connections.ReturnDataTable(Bar.GetSummaryQuery(Bars.SummaryColumnExpressions), "Summary", False).Rows(0)
        ' Count finds a button's count column the same way: button index × number of summary
        ' columns.
        Dim Count = Function(Button As String) CInt(Sums(Bar.IndexOf(Bar.Single(Function(B) B.Description = Button)) * Bars.SummaryColumnList.Length))
        ' An order of 2 against 100 on hand is scheduled in full. It is therefore counted under
        ' Scheduled and Ready to Acknowledge, but not under Backordered or Quotes.
        Assert.AreEqual(1, Count("Scheduled"))
        Assert.AreEqual(1, Count("Ready to Acknowledge"))
        Assert.AreEqual(0, Count("Backordered"))
        Assert.AreEqual(0, Count("Quotes"))
    End Sub

    <Test>
    Public Sub CustomerCreditStatusFollowsLimitAndHold()
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = "OC" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Against a limit of 20, an amount of 5 gives status 0 and 25 gives 1. Once the credit
        ' hold is set, even an amount of 0 gives 3.
        Customer.CreditLimit = 20D
        Customer.Update()
        Assert.AreEqual(0, CInt(Customer.GetCustomerCreditStatus(Session, Customer.GUIDCustomer, 5D, "")))
        Assert.AreEqual(1, CInt(Customer.GetCustomerCreditStatus(Session, Customer.GUIDCustomer, 25D, "")))
        ' The hold is set on a separately loaded copy. GetCustomerCreditStatus takes only the
        ' GUID, so it reads the saved state.
        Dim Held = Customer.LoadByCustomerID(Session, Customer.CustId)
        Held.CreditHold = True
        Held.Update()
        Assert.AreEqual(3, CInt(Customer.GetCustomerCreditStatus(Session, Customer.GUIDCustomer, 0D, "")))
        ' A random GUID matches no customer.
        Assert.AreEqual(CreditStatus.UnknownCustomer, Customer.GetCustomerCreditStatus(Session, Guid.NewGuid().ToString(), 0D, ""))
    End Sub

    <Test>
    Public Sub OrderIsOpenedFromAServiceIssue()
        Dim GUIDIssue = Guid.NewGuid()
        Dim Customer = Documents.Customer.LoadByCustomerID(Session, CustID)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' The issue is linked to the test customer by a 'CL' primary reference. It gets two
            ' lines with no order: Labor with an employee and Parts without one.
            Exec(Cn, "INSERT INTO tbIssue (GUIDIssue, IssueID, DateOpened) VALUES (@p0, @p1, GETDATE())", GUIDIssue, "I" & GUIDIssue.ToString("N").Substring(0, 8))
            Exec(Cn, "INSERT INTO tbIssueXref (GUIDIssue, GUIDLink, XrefType, PrimaryReference) VALUES (@p0, @p1, 'CL', 1)", GUIDIssue, Guid.Parse(Customer.GUIDCustomer))
            Exec(Cn, "INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDIssue, LineNumber, LineType, Description, QtyOrdered, GUIDEmployee) VALUES (NEWID(), @p0, 1, 'N', 'Labor', 2, NEWID()), (NEWID(), @p0, 2, 'N', 'Parts', 1, NULL)", GUIDIssue)
        End Using
        ' The time order takes only Labor and the materials order takes only Parts, and both take
        ' CustID from the issue's customer.
        Dim Time = CType(Interop.NewSalesOrderTimeFromIssue(Session, GUIDIssue.ToString()), SalesOrder)
        Assert.AreEqual(CustID, Time.CustomerID)
        Assert.AreEqual("Labor", Time.SalesOrderDetails.Single().Description)
        Dim Materials = CType(Interop.NewSalesOrderMaterialsFromIssue(Session, GUIDIssue.ToString()), SalesOrder)
        Assert.AreEqual("Parts", Materials.SalesOrderDetails.Single().Description)
        ' The new product line is saved as a third issue row without an order, alongside the two
        ' inserted above.
        Materials.CreateSalesOrderDetail().ProductID = ProductID
        Materials.Update()
        Assert.AreEqual(3, CInt(Session.Connections.ReturnValue("SELECT COUNT(*) FROM tbOrderDetail WHERE GUIDOrder IS NULL AND GUIDIssue = '" & GUIDIssue.ToString() & "'", Nothing)))
    End Sub

    <Test>
    Public Sub BulkOrderChangesRunInTheBackground()
        ' These are two saved orders of 1 and 2 of the main product.
        Dim First = NewOrder(1D), Second = NewOrder(2D)
        Dim Changes = CType(Interop.NewBackgroundOrderChanges(User), BackgroundOrderChanges)
        ' Each setting is "section|name", split on the pipe. Both are on while the task runs, and
        ' the Finally block turns them off.
        For Each Setting In {"Inventory|MultipleBinLocations", "OrderProcessing|AdvancedPicking"}
            Session.Company.SetOption(Setting.Split("|"c)(0), Setting.Split("|"c)(1), "True")
        Next
        Try
            ' One change, Reference = "Bulk", is queued for both orders.
            Dim Task = Changes.QueueOrderChanges({First.GUIDOrder, Second.GUIDOrder}, New String(,) {{"Reference", "Bulk"}}, True, True)
            Dim Started = Now
            ' The test polls every 100 ms for up to 60 seconds and then stops the worker. The
            ' asserts below check the outcome whether or not the task finished in time.
            While Not Task.Completed AndAlso (Now - Started).TotalSeconds < 60
                Threading.Thread.Sleep(100)
            End While
            Changes.RequestStop()
        Finally
            Session.Company.SetOption("OrderProcessing", "AdvancedPicking", "")
            Session.Company.SetOption("Inventory", "MultipleBinLocations", "")
        End Try
        Assert.AreEqual(0, Changes.LogRowCount)
        ' The message is expected to report both orders and one picklist.
        Assert.AreEqual("2 orders changed.  1 picklist created.", CType(Changes.GetResult(), BackgroundResultDocumentNotification).Message)
        Assert.AreEqual("Bulk", CType(Interop.NewSalesOrder3(Session, Second.GUIDOrder), SalesOrder).Reference)
    End Sub

    <Test>
    Public Sub InvoiceTaxStaysLocalWithoutTheAvaTaxLicence()
        ' Each setting is "name|value" under Avalara. Only AccountNumber is cleared in the Finally
        ' block.
        For Each Setting In {"AccountNumber|1100", "LicenseKey|KEY", "URL|https://avatax.invalid"}
            Session.Company.SetOption("Avalara", Setting.Split("|"c)(0), Setting.Split("|"c)(1))
        Next
        Try
            Dim Order = NewOrder(3D)
            Order.TaxCategoryID = "AvaTax"
            ' The trial licence lacks AvaTax, so the invoice is not committed at the service and
            ' a second submit of the same number is no duplicate there.
            Assert.IsFalse(App.IsAuthorized(LicenseOption.AvaTax))
            Dim InvoiceNumber = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
            ' The same invoice number is submitted twice, and the second call must not fail.
            Order.SubmitInvoice(InvoiceNumber, Today)
            Order.SubmitInvoice(InvoiceNumber, Today)
            ' The scheduled subtotal is 3 × 2.5 = 7.5, so the list price stands after both
            ' submits.
            Assert.AreEqual(7.5D, Order.SchedSubTotal)
        Finally
            Session.Company.SetOption("Avalara", "AccountNumber", "")
        End Try
    End Sub

    <Test>
    Public Sub AssembliesAreBuiltForOrders()
        Dim GUIDAssembly = Guid.NewGuid()
        Dim AssemblyID = "OTA" & GUIDAssembly.ToString("N").Substring(0, 8)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' The assembly product has AssemblyType 'A' and a list price of 9.
            Exec(Cn, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, AssemblyType, Unit, ListPrice, Status) VALUES (@p0, @p1, 'Assembled', 1, 'A', 'EA', 9, 1)", GUIDAssembly, AssemblyID)
            ' The assembly is put in every warehouse where the main product is stocked, by copying
            ' that product's tbProductWarehouse rows.
            Exec(Cn, "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Deleted) SELECT @p0, GUIDWarehouse, 0 FROM tbProductWarehouse WHERE GUIDProduct = (SELECT GUIDProduct FROM tbProduct WHERE ProductID = @p1)", GUIDAssembly, ProductID)
        End Using
        Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
        Order.CustomerID = CustID
        Order.GUIDBranch = GUIDBranch.ToString("B").ToUpper()
        ' This line is never repriced. The assembly check below counts quantities only.
        Order.CreateSalesOrderDetail().ProductID = AssemblyID
        Order.SalesOrderDetails(0).QtyOrdered = 2D
        Order.Schedule()
        Order.Recompute()
        Order.Update()
        Dim Message As String = ""
        ' Message comes back empty on success, and the first returned register number is positive.
        Dim RegNumbers = CType(Interop.NewCommon(), Common).SalesOrder_CreateAssemblies(User, {Order.GUIDOrder}, True, Message)
        Assert.AreEqual("", Message)
        Assert.Greater(RegNumbers(0), 0)
        ' The query sums AssemblyQuantity over the details of that register's transactions, joined
        ' on both RegNumber and TransactionNumber. It must equal the 2 ordered.
        Assert.AreEqual(2D, CDec(Session.Connections.ReturnValue("SELECT SUM(d.AssemblyQuantity) FROM tbINVTransaction t INNER JOIN tbINVTransactionDetail d ON d.RegNumber = t.RegNumber AND d.TransactionNumber = t.TransactionNumber WHERE t.RegNumber = " & RegNumbers(0), Nothing)))
    End Sub

    <Test>
    Public Sub OrderIsEditedThroughTheHostsRecordsets()
        Dim Order = NewOrder(1D)
        Dim Where = " WHERE GUIDOrder = '" & Order.GUIDOrder & "'"
        ' NewSalesOrder2 builds the order from three recordsets: header, details and lots. WHERE 1
        ' = 0 gives the lot recordset its columns and no rows.
        Dim Edited = CType(Interop.NewSalesOrder2(Session, Session.Connections.ReturnRS("SELECT * FROM tbOrders" & Where),
            Session.Connections.ReturnRS("SELECT * FROM tbOrderDetail" & Where), Session.Connections.ReturnRS("SELECT * FROM tbOrderDetailLot WHERE 1 = 0")), SalesOrder)
        ' The quantity goes from 1 to 6, which after Recompute and Update is read back as 6 × 2.5
        ' = 15.
        Edited.SalesOrderDetails(0).QtyOrdered = 6D
        Edited.Recompute()
        Edited.Update()
        Assert.AreEqual(15D, CType(Interop.NewSalesOrder3(Session, Order.GUIDOrder), SalesOrder).SubTotal)
    End Sub

    ' A pick-list lot whose row was already deleted, when deleted, is no longer found by its GUID.
    <Test>
    Public Sub PicklistLotDeletedAfterItsRowIsNoLongerFoundByItsGUID()
        Dim Made = Picklist.CreateAndUpdatePicklists(Session, {Guid.Parse(NewOrder(2D).GUIDOrder)}, "", False)
        Dim Pick = CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist)
        ' The GUID is kept before either delete.
        Dim Lot = Pick.Details(0).CreateLot(), GUIDPicklistDetailLot = Lot.GUIDPicklistDetailLot
        ' Guid.Parse then ToString puts the GUID in the bare hyphenated form used in the Select
        ' filter. The lot's row is removed from LotTable first, so Lot.Delete then runs on a row
        ' that is already deleted.
        Pick.LotTable.Select("GUIDPicklistDetailLot = '" & Guid.Parse(GUIDPicklistDetailLot).ToString() & "'").Single().Delete()
        Lot.Delete()
        Assert.IsNull(Pick.Details(0).Lots.GetByGUIDPicklistDetailLot(GUIDPicklistDetailLot))
    End Sub

End Class
