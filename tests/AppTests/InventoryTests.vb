Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Documents

' Inventory jobs through ComInterop and the inventory documents, against the SQL Server stand-in
' (stubs/SqlServer, which .ci/run starts). The setup is the start chain of StartTests; each test
' stocks its own product in the test warehouse.
<TestFixture>
Public Class InventoryTests

    ''' <summary>
    ''' This is the same company as the other fixtures, but with its own logon, so its user does not
    ''' clash with theirs.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "TST"
    Private Const Password As String = "pw1"
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session
    ''' <summary>
    ''' Two warehouses are made for this fixture with fresh GUIDs. Documents take them as braced
    ''' strings from ToString("B"), while SQL parameters take the Guid itself.
    ''' </summary>
    Private Warehouse As Guid = Guid.NewGuid()
    Private ToWarehouse As Guid = Guid.NewGuid()

    <OneTimeSetUp>
    Public Sub OpenSession()
        Dim Folder = MakeInstallationFolder("InventoryTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        AddUser(App, CompanyID, Logon, Password)
        ' The warehouses go in through a plain connection before the session is opened, so the
        ' session starts with them. A later change to a warehouse needs
        ' Session.Company.RefreshInPlace, as the two-warehouse issue test does.
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' WarehouseID is IT plus the first six hex digits of the GUID, new for each run.
            Exec(Cn, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active, MaintainInventory) VALUES (@p0, @p1, 'Inventory Tests', 1, 1)", Warehouse, "IT" & Warehouse.ToString("N").Substring(0, 6))
            Exec(Cn, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active, MaintainInventory) VALUES (@p0, @p1, 'Inventory Tests 2', 1, 1)", ToWarehouse, "IT" & ToWarehouse.ToString("N").Substring(0, 6))
        End Using
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = CType(User.OpenSession(), Session)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        CloseAll(Session, User, App)
    End Sub

    ' A product stocked in the test warehouse, costed FIFO, with the control type given (S, L or #).
    Private Function NewProduct(Optional ByVal ControlType As String = "S") As Guid
        Dim GUIDProduct = Guid.NewGuid()
        ' ProductID is IT plus eight hex digits. The tbProductWarehouse row at location A1 ties
        ' the product to the test warehouse only, so a test that moves stock elsewhere must first
        ' add a row for the other warehouse.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Unit, CostMethod, InventoryControlType, MaintainInventoryType, Status) VALUES (@p0, @p1, 'Inventory test item', 'ea', 'F', @p2, 1, 1);" &
                "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Location) VALUES (@p0, @p3, 'A1')", GUIDProduct, "IT" & GUIDProduct.ToString("N").Substring(0, 8), ControlType, Warehouse)
        Return GUIDProduct
    End Function

    ' A product assembled (type A) in the test warehouse from Quantity of the component.
    Private Function NewAssembledProduct(ByVal Component As Guid, ByVal Quantity As Decimal) As Guid
        ' This adds a fixed-quantity component row (VariableQuantity 0) drawn from the test
        ' warehouse. With Quantity 2, assembling 2 units takes 4 of the component.
        Dim Assembled = NewProduct()
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbProduct SET AssemblyType = 'A' WHERE GUIDProduct = @p0; INSERT INTO tbProductComponent (GUIDProduct, ComponentGUIDProduct, GUIDComponentWarehouse, ComponentType, Quantity, VariableQuantity, Sequence) VALUES (@p0, @p1, @p2, 'P', @p3, 0, 1)", Assembled, Component, Warehouse, Quantity)
        Return Assembled
    End Function

    Private Function OnHand(ByVal GUIDProduct As Guid, Optional ByVal InWarehouse As Guid? = Nothing) As Decimal
        ' Stock on hand is the sum of Quantity over posted detail rows for the product and
        ' warehouse, the test warehouse by default. COALESCE makes a product with no posted rows
        ' read 0 instead of null. Unposted sessions never count, which is how the tests tell
        ' stored sessions from posted ones.
        Return CDec(Session.Connections.ReturnValue("SELECT COALESCE(SUM(Quantity), 0) FROM tbINVTransactionDetail WHERE PostedToINV = 1 AND GUIDProduct = '" & GUIDProduct.ToString & "' AND GUIDWarehouse = '" & If(InWarehouse, Warehouse).ToString & "'", Nothing))
    End Function

    ' A session as the host's entry screens store it: a register of the Source given, one
    ' transaction in the test warehouse, one line of the product with the column given set.
    Private Function StoredSession(ByVal Source As String, ByVal GUIDProduct As Guid, ByVal Column As String, ByVal Value As Decimal) As Integer
        ' The number is drawn from the company's Inventory series, like every other session in
        ' these tests.
        Dim RegNumber = CInt(App.OpenCompanyConnectionInformation(CompanyID).GetNextNumber("Inventory"))
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVRegister (GUIDINVRegister, RegNumber, RegDate, TransactionDate, Source, OpenedBy, TransactionPeriod, TransactionYear) VALUES (NEWID(), @p0, @p1, @p1, @p2, @p3, 1, 2000);" &
                "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDWarehouse, DocumentType) VALUES (NEWID(), @p0, 1, @p4, @p2);" &
                "INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, Unit, TransactionLine, " & Column & ") VALUES (@p0, 1, @p2, @p5, 'ea', 1, @p6)", RegNumber, Today, Source, Logon, Warehouse, GUIDProduct, Value)
        Return RegNumber
    End Function

    ' A purchase order of Quantity of the product at Price for the test warehouse, its totals not
    ' yet balanced; returns its GUID.
    Private Function NewPurchaseOrder(ByVal PONumber As String, ByVal GUIDProduct As Guid, ByVal Quantity As Decimal, ByVal Price As Decimal, Optional ByVal GUIDTaxCode As Object = Nothing) As Guid
        ' Each PO gets a new vendor whose VendorID is the PO number (@p1 serves both), so no two
        ' POs share a vendor.
        Dim GUIDPO = Guid.NewGuid(), Vendor = Guid.NewGuid()
        ' The header carries no totals, which PurchaseOrderTotalsAreCheckedAndCorrected relies on.
        ' LineAmount, DisplayAmount and AmountApproved all take Quantity × Price, so 2 at 25 gives
        ' 50, and a missing tax code is written as DBNull.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name, Active) VALUES (@p0, @p1, 'Test Supplier', 1);" &
                "INSERT INTO tbPO (GUIDPO, PONumber, GUIDVendor, GUIDWarehouse, ExchangeRate, TaxIncluded) VALUES (@p2, @p1, @p0, @p3, 1, 0);" &
                "INSERT INTO tbPODetail (GUIDPO, GUIDProduct, LineNumber, LineType, QuantityOrdered, DisplayUnitFactor, PriceRequested, DisplayPrice, DisplayAmount, LineAmount, AmountApproved, GUIDTaxCode, Complete) VALUES (@p2, @p4, 1, 'P', @p5, 1, @p6, @p6, @p7, @p7, @p7, @p8, 0)", Vendor, PONumber, GUIDPO, Warehouse, GUIDProduct, Quantity, Price, Quantity * Price, If(GUIDTaxCode, DBNull.Value))
        Return GUIDPO
    End Function

    ' A posted receipt of Quantity at UnitCost; returns its register number.
    Private Function Receive(ByVal GUIDProduct As Guid, ByVal Quantity As Decimal, ByVal UnitCost As Decimal, Optional ByVal LotNumber As String = "") As Integer
        Dim Receipt As New InventoryReceiptSession(Session)
        Dim Transaction = Receipt.CreateTransaction()
        ' Documents take GUIDs as braced strings, hence the B format here and below.
        Transaction.GUIDWarehouse = Warehouse.ToString("B")
        Dim Line = Transaction.CreateDetail()
        Line.GUIDProduct = GUIDProduct.ToString("B")
        ' The lot is set only when one is given, so products without lot control get no lot
        ' number.
        If LotNumber <> "" Then Line.LotNumber = LotNumber
        Line.Quantity = Quantity
        ' The line's amount is the total cost, Quantity × UnitCost: 10 at 2.5 gives 25.
        Line.Amount = Quantity * UnitCost
        ' Update saves the session before posting, which looks the session up by RegNumber.
        Receipt.Update()
        Inventory.PostInventoryTransaction(Session, Receipt.RegNumber, Nothing)
        Return Receipt.RegNumber
    End Function

    <Test>
    Public Sub ReceiptIsPostedAndThenVoided()
        Dim Product = NewProduct()
        Dim RegNumber = Receive(Product, 10D, 2.5D)
        Assert.AreEqual(10D, OnHand(Product))
        ' An empty string from CanVoidInventorySession means the void is allowed; otherwise it
        ' returns the reason.
        Assert.AreEqual("", Inventory.CanVoidInventorySession(Session, RegNumber))
        Dim POInvoices As List(Of Guid) = Nothing
        Inventory.VoidInventorySession(Session, RegNumber, POInvoices, Nothing)
        ' After the void the receipt no longer counts, so on hand goes from 10 back to 0.
        Assert.AreEqual(0D, OnHand(Product))
        ' A second check on the voided session returns the already-voided reason.
        StringAssert.Contains("already been voided", Inventory.CanVoidInventorySession(Session, RegNumber))
    End Sub

    <Test>
    Public Sub UnpostedSessionIsNotVoidedNorAPostedOnePostedAgain()
        Dim Product = NewProduct()
        Receive(Product, 5D, 1D)
        ' This issue of 1 is stored but unposted, so it cannot be voided yet.
        Dim RegNumber = StoredSession("I", Product, "Quantity", 1D)
        StringAssert.Contains("has not been posted", Inventory.CanVoidInventorySession(Session, RegNumber))
        ' Voiding it anyway throws the warning exception instead of voiding.
        Assert.Throws(Of ACCTivateWarningException)(Sub() Inventory.VoidInventorySession(Session, RegNumber, Nothing, Nothing))
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        ' Posting the same register a second time throws with an already-posted message.
        StringAssert.Contains("already been posted", Assert.Throws(Of ACCTivateException)(Sub() Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)).Message)
        ' 5 received less the 1 issued gives 4; the refused second post took nothing more.
        Assert.AreEqual(4D, OnHand(Product))
    End Sub

    <Test>
    Public Sub TransferMovesStockToTheOtherWarehouse()
        Dim Product = NewProduct()
        ' The product needs its own tbProductWarehouse row in the destination warehouse before
        ' stock can be moved there.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Location) VALUES (@p0, @p1, 'B1')", Product, ToWarehouse)
        Receive(Product, 10D, 3D)
        Dim Transfer As New InventoryTransferSession(Session)
        Dim Transaction = Transfer.CreateTransaction()
        Transaction.GUIDWarehouse = Warehouse.ToString("B")
        Transaction.GUIDToWarehouse = ToWarehouse.ToString("B")
        Dim Line = Transaction.CreateDetail()
        Line.GUIDProduct = Product.ToString("B")
        ' The transfer line gives only product and quantity; the from and to warehouses come from
        ' the transaction.
        Line.Quantity = 4D
        Transfer.Update()
        Inventory.PostInventoryTransaction(Session, Transfer.RegNumber, Nothing)
        ' 10 received less 4 moved leaves 6 in the test warehouse and 4 in the other.
        Assert.AreEqual(6D, OnHand(Product))
        Assert.AreEqual(4D, OnHand(Product, ToWarehouse))
    End Sub

    <Test>
    Public Sub BalanceAdjustmentSetsTheCountedQuantity()
        Dim Product = NewProduct()
        Receive(Product, 10D, 2D)
        Dim Adjustment As New InventoryBalanceAdjSession(Session)
        Dim Transaction = Adjustment.CreateTransaction()
        Transaction.GUIDWarehouse = Warehouse.ToString("B")
        Dim Line = Transaction.CreateDetail()
        Line.GUIDProduct = Product.ToString("B")
        ' The line states the count, 7, not the difference from on hand; ValueDiscrepancy 14
        ' equals 7 × the receipt cost of 2.
        Line.PhysicalCount = 7D
        Line.ValueDiscrepancy = 14D
        Adjustment.Update()
        Inventory.PostInventoryTransaction(Session, Adjustment.RegNumber, Nothing)
        ' Posting brings on hand from 10 down to the counted 7.
        Assert.AreEqual(7D, OnHand(Product))
    End Sub

    <Test>
    Public Sub CountPostsTheDifferenceFromTheFrozenQuantity()
        Dim Product = NewProduct()
        Receive(Product, 10D, 2D)
        Dim RegNumber = StoredSession("C", Product, "PhysicalCount", 8D)
        ' FreezeCount 10 is the quantity frozen for the count. Posting takes the count of 8 less
        ' the frozen 10, posts -2, and so brings on hand from 10 to 8.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbINVTransactionDetail SET FreezeCount = 10 WHERE RegNumber = @p0", RegNumber)
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        Assert.AreEqual(8D, OnHand(Product))
    End Sub

    <Test>
    Public Sub AdjustmentTakesStockOutAtItsLayerCost()
        Dim Product = NewProduct()
        Receive(Product, 10D, 2D)
        ' The adjustment of -3 comes out of the FIFO layer received at 2 each.
        Dim RegNumber = StoredSession("A", Product, "Quantity", -3D)
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        Assert.AreEqual(7D, OnHand(Product))
        ' Amount is costed from that layer, -3 × 2 = -6, summed over the register's rows.
        Assert.AreEqual(-6D, CDec(Session.Connections.ReturnValue("SELECT SUM(Amount) FROM tbINVTransactionDetail WHERE RegNumber = " & RegNumber, Nothing)))
    End Sub

    <Test>
    Public Sub IssueTakesItsQuantityOut()
        Dim Product = NewProduct()
        Receive(Product, 10D, 2D)
        ' The issue line stores a positive 4, and posting takes it out: 10 - 4 = 6.
        Dim RegNumber = StoredSession("I", Product, "Quantity", 4D)
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        Assert.AreEqual(6D, OnHand(Product))
    End Sub

    ' Each transaction of an issue takes the inventory account of its own warehouse.
    <Test>
    Public Sub IssueFromTwoWarehousesTakesEachWarehousesInventoryAccount()
        Dim Product = NewProduct(), Account = Guid.NewGuid(), ToAccount = Guid.NewGuid()
        ' Each warehouse gets its own inventory account. RefreshInPlace makes the open session see
        ' the new accounts before posting.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbWarehouse SET GUIDInventoryAccount = @p0 WHERE GUIDWarehouse = @p1; UPDATE tbWarehouse SET GUIDInventoryAccount = @p2 WHERE GUIDWarehouse = @p3", Account, Warehouse, ToAccount, ToWarehouse)
        Session.Company.RefreshInPlace()
        Receive(Product, 10D, 2D)
        Dim RegNumber = StoredSession("I", Product, "Quantity", 1D)
        ' A second transaction, number 2, is added to the same register in the other warehouse,
        ' with no detail lines.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, GUIDWarehouse, DocumentType) VALUES (NEWID(), @p0, 2, @p1, 'I')", RegNumber, ToWarehouse)
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        ' Posting stamps each transaction's GUIDGLInventoryAccount from its own warehouse, so
        ' transaction 2 gets ToAccount and transaction 1 gets Account.
        Assert.AreEqual(ToAccount, Common.ToGuid(Session.Connections.ReturnValue("SELECT GUIDGLInventoryAccount FROM tbINVTransaction WHERE TransactionNumber = 2 AND RegNumber = " & RegNumber, Nothing)))
        Assert.AreEqual(Account, Common.ToGuid(Session.Connections.ReturnValue("SELECT GUIDGLInventoryAccount FROM tbINVTransaction WHERE TransactionNumber = 1 AND RegNumber = " & RegNumber, Nothing)))
    End Sub

    <Test>
    Public Sub BackgroundPostPostsTheSession()
        Dim Product = NewProduct()
        Receive(Product, 10D, 2D)
        Dim RegNumber = StoredSession("I", Product, "Quantity", 1D)
        Dim Post = CType(Interop.NewBackgroundInventoryPost(User), BackgroundInventoryPost)
        ' The post runs in the background. The loop polls Completed every 100 ms and gives up
        ' after 30 seconds, so a post that never finishes fails on the assertions instead of
        ' hanging the run.
        Post.StartPostInventoryTransaction(RegNumber, False)
        Dim Until = Now.AddSeconds(30)
        Do Until Post.Completed OrElse Now > Until
            Threading.Thread.Sleep(100)
        Loop
        ' No logged errors and 10 - 1 = 9 on hand show the post ran through.
        Assert.AreEqual(0, Post.Log.Errors.Count)
        Assert.AreEqual(9D, OnHand(Product))
    End Sub

    ' A recordset as the host's entry screens hold it: disconnected, with one new record not yet saved.
    Private Function HostRecord(ByVal Source As String, ParamArray NamesAndValues() As Object) As ADODB.Recordset
        ' WHERE 1 = 0 fetches the table's columns and no rows. The recordset is disconnected, so
        ' Update below keeps the new record in memory only.
        Dim RS = Session.Connections.ReturnRS("SELECT * FROM " & Source & " WHERE 1 = 0", DisconnectedSet:=True)
        RS.AddNew()
        ' Arguments alternate name and value: stepping by 2 reads the name at i and its value at i
        ' + 1, so an odd count fails on the last name.
        For i = 0 To NamesAndValues.Length - 1 Step 2
            RS.Fields(CStr(NamesAndValues(i))).Value = NamesAndValues(i + 1)
        Next
        RS.Update()
        Return RS
    End Function

    <Test>
    Public Sub SessionFromTheHostsRecordsetsIsSavedAndPosted()
        Dim Product = NewProduct("L")
        Dim RegNumber = CInt(App.OpenCompanyConnectionInformation(CompanyID).GetNextNumber("Inventory"))
        ' The three recordsets carry the register, transaction and detail of a lot receipt of 5
        ' costing 10 under LOT-H. The detail source is named INVTransactionDetail, without the tb
        ' prefix.
        Dim Entered = Interop.NewInventorySession(Session,
            HostRecord("tbINVRegister", "GUIDINVRegister", Guid.NewGuid.ToString("B"), "RegNumber", RegNumber, "RegDate", Today, "TransactionDate", Today, "Source", "R", "OpenedBy", Logon, "TransactionPeriod", 1, "TransactionYear", 2000),
            HostRecord("tbINVTransaction", "GUIDINVTransaction", Guid.NewGuid.ToString("B"), "RegNumber", RegNumber, "TransactionNumber", 1, "GUIDWarehouse", Warehouse.ToString("B"), "DocumentType", "R"),
            HostRecord("INVTransactionDetail", "GUIDINVTransactionDetail", Guid.NewGuid.ToString("B"), "RegNumber", RegNumber, "TransactionNumber", 1, "TransactionType", "R", "GUIDProduct", Product.ToString("B"), "Unit", "ea", "TransactionLine", 1, "Quantity", 5D, "Amount", 10D, "LotNumber", "LOT-H"), Nothing)
        ' Update writes the recordsets' new records to the database, and only then is the register
        ' posted.
        CType(Entered, InventorySession).Update()
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        Assert.AreEqual(5D, OnHand(Product))
        ' The query also reads INVTransactionDetail and checks that the lot carried the full
        ' quantity of 5.
        Assert.AreEqual(5D, CDec(Session.Connections.ReturnValue("SELECT SUM(Quantity) FROM INVTransactionDetail WHERE LotNumber = 'LOT-H' AND RegNumber = " & RegNumber, Nothing)))
    End Sub

    <Test>
    Public Sub LotNumberIsSavedAndFoundAgain()
        Dim Product = NewProduct("L")
        Dim Lots = CType(Interop.NewInventoryLotSerials1(Session), InventoryLotSerials)
        ' This first lookup runs before the lot exists and still returns one to fill in;
        ' Lots.Update then saves it.
        Dim Lot = Lots.FindByNumber(Product.ToString("B"), "LOT-1", True, True)
        Lot.Reference = "Mill 7"
        Lot.ExpirationDate = #1/31/2030#
        Lots.Update()
        ' A new InventoryLotSerials reads from the database rather than from the first object.
        ' With its last argument False, it must find the saved lot with the same GUID and
        ' reference.
        Dim Found = New InventoryLotSerials(Session).FindByNumber(Product.ToString("B"), "LOT-1", True, False)
        Assert.AreEqual(Lot.GUIDINVLotSerial, Found.GUIDINVLotSerial)
        Assert.AreEqual("Mill 7", Found.Reference)
    End Sub

    ' A balance-adjustment file naming a lot: the lot's count is imported and posted (the template's
    ' Inventory/Post option), a lot the warehouse never had is refused.
    <Test>
    Public Sub LotBalanceAdjustmentIsImportedAndPostedAndAnUnknownLotRefused()
        ' TemplateID is unique per run and doubles as the template's name and description.
        Dim Product = NewProduct("L"), TemplateID = "BA" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Receive(Product, 10D, 2D, "LOT-B")
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbImport (GUIDTemplate, TemplateID, TemplateName, Description, DocumentID, [Add], [Update], UpdateWithBlanks, Active) VALUES (NEWID(), @p0, @p0, @p0, 'balanceadj', 1, 0, 0, 1);" &
                "INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], [Value]) VALUES (@p0, 'Inventory', 'Post', 'True')", TemplateID)
        ' Each entry is source field|table|column. The source field is the CSV header and the rest
        ' becomes the destination, so Count maps to tbINVTransactionDetail|PhysicalCount.
        For Each Field In {"Warehouse|tbINVTransaction|Warehouse", "Item|tbINVTransactionDetail|ProductID", "Lot|tbINVTransactionDetail|LotNumber", "Count|tbINVTransactionDetail|PhysicalCount", "Value|tbINVTransactionDetail|ValueDiscrepancy"}
            Dim m = Field.Split("|"c)
            Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbImportMap (TemplateID, SubdocumentID, Source, SourceField, Destination) VALUES (@p0, '', 0, @p1, @p2)", TemplateID, m(0), m(1) & "|" & m(2))
        Next
        ' Line is ,product ID, so each row reads warehouse ID, product ID, lot, count and value,
        ' in the header's order.
        Dim File = IO.Path.Combine(IO.Path.GetTempPath(), TemplateID & ".csv"), Line = ",IT" & Product.ToString("N").Substring(0, 8) & ","
        ' Row one counts LOT-B at 7 with value 14. Row two names NOLOT, which the warehouse never
        ' received.
        IO.File.WriteAllLines(File, {"Warehouse,Item,Lot,Count,Value", "IT" & Warehouse.ToString("N").Substring(0, 6) & Line & "LOT-B,7,14", "IT" & Warehouse.ToString("N").Substring(0, 6) & Line & "NOLOT,3,6"})
        ' Errors is indexed by data row: null for a row that went in, otherwise an ArrayList of
        ' Hashtables keyed Error.
        Dim Errors = ImportFile(Interop, Session, TemplateID, File, Function(Document) Interop.NewImportInventoryBalanceAdjustments(Document, True, Today))
        Assert.IsNull(Errors(0))
        Assert.AreEqual("Lot/Serial number not found.", DirectCast(DirectCast(Errors(1), ArrayList)(0), Hashtable)("Error"))
        ' Only the first row posted: LOT-B goes from 10 to 7, and the refused row changes nothing.
        Assert.AreEqual(7D, OnHand(Product))
    End Sub

    <Test>
    Public Sub LotTraceIsRunAndSaved()
        Dim Product = NewProduct("L")
        Dim RegNumber = Receive(Product, 5D, 1D, "LOT-T")
        Dim Trace As New InventoryLotSerialTrace With {.Session = Session, .GUIDProduct = Product}
        ' The trace is pointed at the lot through the GUID the lookup returns, parsed from its
        ' braced string.
        Trace.GUIDINVLotSerial = Guid.Parse(New InventoryLotSerials(Session).FindByNumber(Product.ToString("B"), "LOT-T", True, False).GUIDINVLotSerial)
        Trace.Run()
        Trace.Update()
        ' Reopening by the saved trace's GUID shows that Update wrote the detail rows, not just
        ' Run.
        Dim Saved As New InventoryLotSerialTrace(Session, Tables.tbINVLotSerialTraceDataRow.OpenByGUIDINVLotSerialTrace(Session.Connections, Trace.GUIDINVLotSerialTrace.ToString("B")))
        Assert.AreEqual(1, Saved.DetailTable.Rows.Count)
        Assert.AreEqual("R", Saved.DetailTable.Rows(0)("DocType"))
        ' The single row is the receipt, with DocType R and DocID made of the register number and
        ' transaction number 1, so register 1234 gives 1234-1.
        Assert.AreEqual(RegNumber & "-1", Saved.DetailTable.Rows(0)("DocID"))
    End Sub

    <Test>
    Public Sub ReceiptFromAPurchaseOrderReceivesItsLines()
        Dim Product = NewProduct()
        Dim PONumber = "PO" & Guid.NewGuid().ToString("N").Substring(0, 8)
        NewPurchaseOrder(PONumber, Product, 6D, 4D)
        Dim Receipt As New InventoryReceiptSession(Session)
        ' Setting PONumber on a new transaction fills its lines from the PO; no lines are added by
        ' hand.
        Receipt.CreateTransaction().PONumber = PONumber
        Receipt.Update()
        Inventory.PostInventoryTransaction(Session, Receipt.RegNumber, Nothing)
        Assert.AreEqual(6D, OnHand(Product))
        Dim Line = PO.GetPODetailsByPONumber(Session, PONumber).Tables("PODetail").Rows(0)
        ' Receiving all 6 leaves the PO line with 6 received and 0 outstanding.
        Assert.AreEqual(6D, CDec(Line("QuantityReceived")))
        Assert.AreEqual(0D, CDec(Line("QuantityOutstanding")))
    End Sub

    ' A serialized PO line of 3 outstanding is received as three lines of one unit each.
    <Test>
    Public Sub SerializedPurchaseOrderLineIsReceivedOneUnitALine()
        Dim Product = NewProduct("#")
        Dim PONumber = "PO" & Guid.NewGuid().ToString("N").Substring(0, 8)
        NewPurchaseOrder(PONumber, Product, 3D, 4D)
        Dim Transaction = New InventoryReceiptSession(Session).CreateTransaction()
        Transaction.PONumber = PONumber
        ' Nothing is saved here. The check is on the lines created when PONumber was set, one unit
        ' each for the serialized product.
        Assert.AreEqual({1D, 1D, 1D}, Transaction.Details.Select(Function(d) CDec(d.Quantity)).ToArray())
    End Sub

    <Test>
    Public Sub PurchaseOrderTotalsAreCheckedAndCorrected()
        Dim GUIDPO = NewPurchaseOrder("PO" & Guid.NewGuid().ToString("N").Substring(0, 8), NewProduct(), 2D, 25D)
        ' The header is opened client-side and static with batch-optimistic locking, so
        ' PO_CheckTotals can correct its fields in the recordset.
        Dim Header = Session.Connections.ReturnRS("SELECT * FROM tbPO WHERE GUIDPO = '" & GUIDPO.ToString & "'", ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockBatchOptimistic)
        Dim Lines = PO.PODetailRS(Session, 0, 0, Warehouse.ToString("B"), GUIDPO.ToString("B"))
        Dim Message As String = Nothing
        ' The first check finds the missing totals, names TotalAmount in Message and writes 2 × 25
        ' = 50 into the header. The second check on the same header then passes.
        Assert.IsFalse(Interop.NewPO().PO_CheckTotals(Session, Header, Lines, Message))
        StringAssert.Contains("TotalAmount", Message)
        Assert.AreEqual(50D, CDec(Header.Fields("TotalAmount").Value))
        Assert.IsTrue(Interop.NewPO().PO_CheckTotals(Session, Header, Lines, Message))
    End Sub

    <Test>
    Public Sub PurchaseOrderTaxIsRecomputedAtThePurchaseRate()
        Dim Category = Guid.NewGuid(), TaxID = Guid.NewGuid(), TaxCode = Guid.NewGuid()
        ' This makes a 20% tax in a category that the tax code uses for purchases.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbTaxID (GUIDTaxID, TaxID, TaxRate, Active) VALUES (@p0, 'VAT20', 20, 1); INSERT INTO tbTaxCatDefinition (GUIDTaxCategory, GUIDTaxID) VALUES (@p1, @p0);" &
                "INSERT INTO tbTaxCode (GUIDTaxCode, Name, Active, Taxable, PurchaseGUIDTaxCategory) VALUES (@p2, 'V20', 1, 1, @p1)", TaxID, Category, TaxCode)
        Dim GUIDPO = NewPurchaseOrder("PO" & Guid.NewGuid().ToString("N").Substring(0, 8), NewProduct(), 4D, 25D, TaxCode)
        ' The UK country edition is on only for the recalculation; the Finally clears it so other
        ' tests keep the default.
        Session.Company.SetOption("System", "CountryEdition", "UK")
        Try
            Interop.NewPO().RecalcPODetailTax(Session, GUIDPO.ToString("B"))
        Finally
            Session.Company.SetOption("System", "CountryEdition", "")
        End Try
        ' 4 at 25 is 100, and 20% of that is 20.
        Assert.AreEqual(20D, CDec(Session.Connections.ReturnValue("SELECT SalesTaxAmountApproved FROM tbPODetail WHERE GUIDPO = '" & GUIDPO.ToString & "'", Nothing)))
    End Sub

    <Test>
    Public Sub AvaTaxIsNotUsedWithoutItsLicence()
        ' Account, key and URL are all filled in, the URL on the reserved .invalid domain that
        ' never resolves, so only the licence decides.
        For Each OptionAndValue In {({"AccountNumber", "1100000000"}), ({"LicenseKey", "KEY"}), ({"URL", "https://avatax.invalid"})}
            Session.Company.SetOption("Avalara", OptionAndValue(0), OptionAndValue(1))
        Next
        Try
            ' Without the licence option the method name is empty, and the calculator falls back
            ' to the default one even though every Avalara option is set.
            Assert.IsFalse(App.IsAuthorized(LicenseOption.AvaTax))
            Assert.AreEqual("", Tax.Operations.TaxCalculatorMethod(Session, "AvaTax"))
            Assert.IsInstanceOf(Of Tax.DefaultTaxCalculator)(Tax.Operations.OpenTaxCalculator(Session, "AvaTax", False))
        Finally
            ' Clearing the options in the Finally keeps them from reaching other tests, which
            ' share the company.
            For Each OptionName In {"AccountNumber", "LicenseKey", "URL"}
                Session.Company.SetOption("Avalara", OptionName, "")
            Next
        End Try
    End Sub

    <Test>
    Public Sub ShipmentIsViewedWithItsOrdersAndPacks()
        Dim GUIDShipment = Guid.NewGuid(), ShipmentOrder = Guid.NewGuid(), Pack = Guid.NewGuid()
        ' This makes one shipment with one order, one pack of 3 and one item linking the two.
        ' GUIDOrder is a fresh GUID with no order row behind it.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbShipment (GUIDShipment, ShipmentNumber, ShipmentStatus, ShipmentDate) VALUES (@p0, 'SH-1', 'O', @p3);" &
                "INSERT INTO tbShipmentOrder (GUIDShipmentOrder, GUIDShipment, GUIDOrder) VALUES (@p1, @p0, NEWID());" &
                "INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, QtyShipped) VALUES (@p2, @p0, 1, 3);" &
                "INSERT INTO tbShipmentItem (GUIDShipmentOrder, GUIDShipmentPack, LineNumber, QtyShipped) VALUES (@p1, @p2, 1, 3)", GUIDShipment, ShipmentOrder, Pack, Today)
        Dim Shipment = Documents.Shipment.Load(Session, GUIDShipment)
        Assert.AreEqual("SH-1", Shipment.ShipmentNumber)
        Assert.AreEqual(1, Shipment.Data.ShipmentOrderTable.Rows.Count)
        Assert.AreEqual(1, Shipment.Data.ShipmentItemTable.Rows.Count)
        ' Loading an unknown GUID returns Nothing rather than throwing.
        Assert.IsNull(Documents.Shipment.Load(Session, Guid.NewGuid()))
    End Sub

    <Test>
    Public Sub NoteIsAddedAndListed()
        Dim Link = Guid.NewGuid()
        Note.AddNote(Session, Link, "N", Now, Logon, Today, "", "Counted twice")
        ' The notes come back in a table named tbNotes; the new link GUID means only this note
        ' matches.
        Dim Notes = Note.GetNotes(Session, Link, 0, 10, "Note, AddedBy").Tables("tbNotes")
        Assert.AreEqual(1, Notes.Rows.Count)
        Assert.AreEqual("Counted twice", Notes.Rows(0)("Note"))
    End Sub

    <Test>
    Public Sub OrderManagementBarIsSavedAndLoadedBack()
        Dim Bars = CType(Interop.NewOrderManagementBars(Session), OrderManagementBars)
        Dim Bar = Bars.NewBar()
        Bar.Description = "Bar " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Update saves the bar. A new OrderManagementBars then loads the bars from the database,
        ' and Single picks this one by its unique description.
        Bars.Update()
        Dim Loaded = New OrderManagementBars(Session).Single(Function(B) B.Description = Bar.Description)
        Assert.AreEqual(Bar.Count, Loaded.Count)
        ' Count and Definition must both survive the round trip.
        Assert.AreEqual(Bar.Definition, Loaded.Definition)
    End Sub

    <Test>
    Public Sub AssemblyTurnsComponentsIntoTheProductAtTheirCost()
        ' The component costs 3 each, and each assembled unit takes 2 of it.
        Dim Component = NewProduct(), Assembled = NewAssembledProduct(Component, 2D)
        Receive(Component, 10D, 3D)
        Dim Assembly As New InventoryAssemblySession(Session)
        With Assembly.CreateTransaction()
            .GUIDWarehouse = Warehouse.ToString("B")
            .GUIDProduct = Assembled.ToString("B")
            .AssemblyQuantity = 2D
        End With
        Assembly.Update()
        Dim RegNumber = Assembly.RegNumber
        Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
        ' Assembling 2 takes 2 × 2 = 4 components, leaving 10 - 4 = 6, with 2 assembled. The
        ' product's P row costs 4 × 3 = 12.
        Assert.AreEqual(6D, OnHand(Component))
        Assert.AreEqual(2D, OnHand(Assembled))
        Assert.AreEqual(12D, CDec(Session.Connections.ReturnValue("SELECT Amount FROM tbINVTransactionDetail WHERE TransactionType = 'P' AND RegNumber = " & RegNumber, Nothing)))
    End Sub

    <Test>
    Public Sub WorkOrderForABackorderBecomesAnAssemblySession()
        Dim Component = NewProduct(), Assembled = NewAssembledProduct(Component, 2D), GUIDOrder = Guid.NewGuid()
        ' An order of type O and status S, with 3 of the assembled product backordered in the test
        ' warehouse, is what the work-order list picks up.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOrders (GUIDOrder, OrderNumber, Type, OrderStatus) VALUES (@p0, @p1, 'O', 'S');" &
                "INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDOrder, LineNumber, LineType, GUIDProduct, GUIDWarehouse, QtyOrdered, QtyBackordered) VALUES (NEWID(), @p0, 1, 'P', @p2, @p3, 3, 3)", GUIDOrder, "WO" & GUIDOrder.ToString("N").Substring(0, 8), Assembled, Warehouse)
        Dim WorkOrders = CType(Interop.NewWorkOrderDataSet(Session), WorkOrderDataSet)
        ' Resync(True) loads the work-order rows. The row for the assembled product is then
        ' chosen, given Qty 3 and marked to build.
        WorkOrders.Resync(True)
        Dim Row = CType(WorkOrders.Table, DataTable).Select("GUIDProduct = '" & Assembled.ToString & "'").Single()
        Row("Qty") = 3D
        Row("BuildChecked") = True
        Dim Message As String = Nothing
        ' CreateAssemblySession returns the new register number and leaves Message empty when it
        ' succeeds.
        Dim RegNumber = WorkOrders.CreateAssemblySession(Message, Nothing)
        Assert.AreEqual("", Message)
        Dim Assembly As New InventoryAssemblySession(Session, RegNumber)
        ' The single detail line takes 3 × 2 = 6 of the component out, hence -6.
        Assert.AreEqual(-6D, CDec(Assembly.Transactions.Single().Details.Single().Quantity))
        ' The row's Qty is back to 0 once the session is made.
        Assert.AreEqual(0D, CDec(CType(WorkOrders.Table, DataTable).Select("GUIDProduct = '" & Assembled.ToString & "'").Single()("Qty")))
    End Sub

    ' An assembly whose component is also a component of another product loads that component once.
    <Test>
    Public Sub AssemblyLoadsAComponentSharedWithAnotherProductOnce()
        Dim Component = NewProduct(), Assembled = NewAssembledProduct(Component, 2D)
        ' A second assembled product uses the same component, at 5 per unit.
        NewAssembledProduct(Component, 5D)
        Dim Assembly As New InventoryAssemblySession(Session)
        With Assembly.CreateTransaction()
            .GUIDWarehouse = Warehouse.ToString("B")
            .GUIDProduct = Assembled.ToString("B")
            .AssemblyQuantity = 2D
        End With
        Assembly.Update()
        ' Reloaded, the session has one detail line of -4 (2 × 2) and no line from the other
        ' product's 5 per unit.
        Assert.AreEqual(-4D, CDec(New InventoryAssemblySession(Session, Assembly.RegNumber).Transactions.Single().Details.Single().Quantity))
    End Sub

End Class
