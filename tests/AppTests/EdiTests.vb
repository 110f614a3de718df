Imports System.IO
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.EDI

' EDI: X12 documents read into their segments and written back through EDI/X12.vb, and mailbox
' files sent up and fetched back through FTP.vb against vsftpd (Debian's package) on this machine,
' which the fixture starts on its own folder and port (EDI_FTP_PORT, 2121 by default).
<TestFixture>
Public Class EdiTests

    ''' <summary>
    ''' A fixed-width ISA segment: "~" ends each segment, "&gt;" is its last element, and its
    ''' control number 000000007 matches the IEA that the test files close with.
    ''' </summary>
    Private Const Envelope As String = "ISA*00*          *00*          *ZZ*BUYER          *ZZ*SELLER         *240101*1200*U*00401*000000007*0*P*>~"
    ''' <summary>
    ''' A fresh temporary folder for each fixture run holds the partner mailboxes, the X12 files and
    ''' the FTP server's root.
    ''' </summary>
    Private Folder As String
    Private FtpServer As Process
    Private FtpUrl As String

    <OneTimeSetUp>
    Public Sub MakeFolders()
        Folder = Path.Combine(Path.GetTempPath(), "EdiTests" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
    End Sub

    <OneTimeTearDown>
    Public Sub StopFtpServer()
        ' The FTP server, the user and the application are each closed only if a test started
        ' them, since all three are started lazily.
        If FtpServer IsNot Nothing AndAlso Not FtpServer.HasExited Then FtpServer.Kill()
        If User IsNot Nothing Then User.Close()
        If App IsNot Nothing Then App.Close()
    End Sub

    ' The EDI jobs from the start: ComInterop, the application, a user, and EDIShared, which runs a
    ' partner's mailboxes (ProcessMailBox) through the processor of each transaction and format.
    Private App As Application
    Private User As User
    Private EDI As EDIShared
    ''' <summary>
    ''' Warehouse and Product are set once in Start, while Customer and Location are replaced by
    ''' every AddPartner call, so they always refer to the latest partner and must be used before
    ''' the next call.
    ''' </summary>
    Private Customer, Location, Warehouse, Product As Guid

    Private Sub Run(SQL As String, ParamArray Values() As Object)
        Using Cmd As New Data.SqlClient.SqlCommand(SQL)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            EDI.Session.Connections.ExecuteADODotNetCommand(Cmd)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the single value the query selects, through the same numbered parameters as Run.
    ''' </summary>
    Private Function Value(SQL As String, ParamArray Values() As Object) As Object
        Using Cmd As New Data.SqlClient.SqlCommand(SQL)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Return EDI.Session.Connections.ReturnValue(Cmd, Nothing)
        End Using
    End Function

    Private Sub Start()
        ' Only the first call builds the application and seed data; every later call returns at
        ' once, which lets each helper call Start freely.
        If EDI IsNot Nothing Then Return
        Dim Interop As New ComInterop
        App = Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", MakeInstallationFolder("EdiTests", "TEST")), ACCTivateApp.ACCTivateAppInterfaces.ENAllocApplicationLicense.ALLOCATION)
        AddUser(App, "TEST", "EDI", "pw")
        User = App.OpenUser("TEST", "EDI", "pw", Environment.MachineName, True)
        EDI = New EDIShared(User)
        Customer = Guid.NewGuid() : Warehouse = Guid.NewGuid() : Product = Guid.NewGuid()
        ' Warehouse and product IDs are a letter plus the start of their GUID; other parts of the
        ' tests rebuild the product ID as "P" plus eight characters, so both places must stay the
        ' same.
        Run("INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active) VALUES (@p0, @p1, 'EDI', 1)", Warehouse, "W" & Warehouse.ToString("N").Substring(0, 6))
        Run("INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Status, Discontinued, CostMethod, InventoryControlType, MaintainInventoryType, Unit) VALUES (@p0, @p1, 'EDI product', 1, 0, 'A', 'N', 1, 'EA')", Product, "P" & Product.ToString("N").Substring(0, 8))
        Run("INSERT INTO tbProductWarehouse (GUIDProductWarehouse, GUIDProduct, GUIDWarehouse) VALUES (NEWID(), @p0, @p1)", Product, Warehouse)
        ' The R and S workflow statuses are added only where missing, since the database outlives
        ' a fixture run; AddOrder looks up the R status.
        For Each Status In {"R", "S"}
            Run("INSERT INTO tbOrderWorkFlowStatus (GUIDOrderWorkFlowStatus, WorkFlowStatus) SELECT NEWID(), @p0 WHERE NOT EXISTS (SELECT * FROM tbOrderWorkFlowStatus WHERE WorkFlowStatus=@p0)", Status)
        Next
        ' A system row is inserted only when tbSystem is empty.
        Run("INSERT INTO tbSystem (GUID, Name) SELECT NEWID(), 'EDI Company' WHERE NOT EXISTS (SELECT * FROM tbSystem)")
    End Sub

    ' A partner with its mailbox folders, its format and the transactions it trades, and a customer
    ' that stands for it.
    Private Function AddPartner(ByRef ID As String, NCR As Boolean, Type As String, ParamArray Transactions() As String) As Guid
        ' ID is ByRef because four hex characters of the partner GUID are appended to it, so
        ' "B850" becomes, for example, "B850" plus four characters. The caller then uses that ID
        ' for folder names, the mailbox key and file contents.
        Start()
        Dim Partner = Guid.NewGuid()
        Customer = Guid.NewGuid()
        Location = Guid.NewGuid()
        ID &= Partner.ToString("N").Substring(0, 4).ToUpper()
        ' Each partner gets its own in and out folders, so a test can expect the only files in
        ' "out" to be its own.
        Directory.CreateDirectory(Path.Combine(Folder, ID, "in"))
        Directory.CreateDirectory(Path.Combine(Folder, ID, "out"))
        ' @p1 serves as both PartnerID and PartnerName. Incoming files match "*" with ext "txt",
        ' and outgoing files are named partner_transaction_stamp, a pattern the 855 test matches
        ' with "*_855_*". FTPEnabled 0 keeps the mailboxes as local folders.
        Run("INSERT INTO tbEDIPartner (GUIDPartner, PartnerIDQualifier, PartnerID, PartnerName, PartnerType, OurIDQualifier, OurID, MailBoxInPath, MailBoxInFileMask, MailBoxInFileExt, MailBoxOutPath, MailBoxOutFileMask, MailBoxOutFileExt, FTPEnabled, Usage)" &
            " VALUES (@p0, 'ZZ', @p1, @p1, @p4, 'ZZ', 'SELLER', @p2, '*', 'txt', @p3, '%PARTNERID%_%TRANSACTIONID%_%FILESTAMP%', 'txt', 0, 'T')", Partner, ID, Path.Combine(Folder, ID, "in"), Path.Combine(Folder, ID, "out"), Type)
        ' The option is stored as Boolean.ToString(), that is "True" or "False".
        Run("INSERT INTO tbEDIPartnerOption (GUIDPartnerOption, GUIDPartner, OptionLabel, OptionValue) VALUES (NEWID(), @p0, 'NCR', @p1)", Partner, NCR.ToString())
        For Each TransactionID In Transactions
            Dim Transaction = Guid.NewGuid()
            ' The partner's application code equals the partner ID, which is also the GS sender
            ' that WriteX12Orders writes.
            Run("INSERT INTO tbEDIPartnerTransaction (GUIDPartnerTransaction, GUIDPartner, TransactionID, UsageIndicator, Enabled, OurAppCode, PartnerAppCode) VALUES (@p0, @p1, @p2, 'T', 1, 'SELLER', @p3)", Transaction, Partner, TransactionID, ID)
            ' Each transaction's order warehouse is the seeded warehouse, as an upper-case braced
            ' GUID; the W850 test points it elsewhere.
            Run("INSERT INTO tbEDIPartnerTransactionOption (GUIDPartnerTransactionOption, GUIDPartnerTransaction, OptionLabel, OptionValue) VALUES (NEWID(), @p0, 'EDIOrderWarehouse', @p1)", Transaction, Warehouse.ToString("B").ToUpper())
        Next
        ' The customer takes the partner ID as its CustId and name, is tied to the partner through
        ' tbCustomerInfo, and gets a default ship-to S1, the code that the X12 N1 (92*S1) and the
        ' tab file's H line use.
        Run("INSERT INTO tbCustomer (GUIDCustomer, CustId, Name, Address, City, State, Zip) VALUES (@p0, @p1, @p1, '1 Main St', 'Springfield', 'IL', '62701')", Customer, ID)
        Run("INSERT INTO tbCustomerInfo (GUIDCustomer, GUIDPartner) VALUES (@p0, @p1)", Customer, Partner)
        Run("INSERT INTO tbCustomerShip (GUIDLocation, LocationID, GUIDCustomer, LocationName, Address1, City, State, Zip, Status, [Default]) VALUES (@p1, 'S1', @p0, 'Store 1', '1 Elm St', 'Springfield', 'IL', '62701', 1, 1)", Customer, Location)
        ' EDIShared keeps its own partner list, so it is refreshed after each change to partner
        ' rows.
        EDI.Partners_RefreshList("PartnerID")
        Return Partner
    End Function

    Private Function RunMailBox(PartnerID As String, TransactionID As String) As List(Of Summary)
        ' The mailbox list is keyed by partner ID followed by transaction ID, for example "B850…"
        ' & "850"; each summary is printed so a failing run shows what happened.
        Dim Summaries = EDI.ProcessMailBox(EDIShared.MailBoxList(User, TransactionID)(PartnerID & TransactionID))
        For Each S In Summaries
            Console.WriteLine(S.ToString(True) & S.NodeMessage)
        Next
        Return Summaries
    End Function

    ' An interchange from the partner with an 850 for each PO, each of two lines of the product for
    ' a store.
    Private Sub WriteX12Orders(ID As String, ParamArray POs() As String)
        ' A random nine-digit control number is shared by ISA13, GS06, GE02 and IEA02, so the
        ' whole envelope stays consistent.
        Dim ICN = New Random().Next(1, 999999999).ToString("000000000")
        Dim P = "P" & Product.ToString("N").Substring(0, 8)
        Dim Line = Function(N As Integer) "PO1*" & N & "*2*EA*3.5**BP*" & P & "****" & P & "~N1*ST*Store " & N & "*92*S" & N & "~N3*" & N & " Elm St~N4*Springfield*IL*62701*US~SCH*2*EA****20240110~"
        ' Each set counts 14 segments for SE: ST, BEG, five for each of the two lines (PO1, N1,
        ' N3, N4, SCH), CTT and SE. Sets are numbered 0001, 0002 and so on.
        Dim Sets = POs.Select(Function(PO, I) "ST*850*000" & I + 1 & "~BEG*00*SA*" & PO & "**20240101~" & Line(1) & Line(2) & "CTT*2~SE*14*000" & I + 1 & "~")
        ' The ISA sender is padded to its fixed 15 characters; GE reports as many sets as there
        ' are POs.
        File.WriteAllText(Path.Combine(Folder, ID, "in", "orders.txt"),
            "ISA*00*          *00*          *ZZ*" & ID.PadRight(15) & "*ZZ*SELLER         *240101*1200*U*00307*" & ICN & "*0*T*>~GS*PO*" & ID & "*SELLER*20240101*1200*" & ICN & "*X*003070~" &
            String.Concat(Sets) & "GE*" & POs.Length & "*" & ICN & "~IEA*1*" & ICN & "~")
    End Sub

    <Test>
    Public Sub X12OrderFileWithTwoOrdersOfTwoLinesIsImportedWithA997()
        Dim ID = "B850"
        AddPartner(ID, True, "C", "850", "997")
        WriteX12Orders(ID, "PO-A", "PO-B")

        Dim Summaries = RunMailBox(ID, "850")

        Assert.IsFalse(Summaries.Any(Function(S) S.Failed))
        For Each PO In {"PO-A", "PO-B"}
            ' Each PO becomes an order of the partner's customer with both of its lines.
            Assert.AreEqual(2, CInt(Value("SELECT COUNT(*) FROM tbOrderDetail d INNER JOIN tbOrders o ON o.GUIDOrder=d.GUIDOrder WHERE o.GUIDCustomer=@p0 AND o.PO=@p1", Customer, PO)))
        Next
        ' Single fails unless exactly one file went out, the 997 acknowledgement.
        Dim Ack = Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single()
        Dim Segments = ReadSegments(Ack).Select(Function(S) S(0) & "*" & S(1)).ToArray()
        Assert.Contains("ST*997", Segments)
        ' The 997 carries one AK2 for each of the two 850 sets.
        Assert.AreEqual(2, Segments.Count(Function(S) S = "AK2*850"))
    End Sub

    ''' <summary>
    ''' Each segment comes back as its element array, with the segment ID in element 0; as the next
    ''' test expects, the ISA itself is not among them.
    ''' </summary>
    Private Function ReadSegments(FileName As String) As List(Of String())
        Dim Reader As New X12("", "")
        Reader.OpenForReading(FileName)
        Dim Segments As New List(Of String())
        Dim Line() As String = Nothing
        While Reader.GetNextLine(Line)
            Segments.Add(Line)
        End While
        Return Segments
    End Function

    <Test>
    Public Sub X12OrderReadsIntoSegmentsAndWritesBack()
        Dim InFile = Path.Combine(Folder, "in850.x12")
        ' A line break between segments is read through, not taken as part of a segment.
        File.WriteAllText(InFile, Envelope & vbCrLf & "GS*PO*BUYER*SELLER*20240101*1200*7*X*004010~" & vbCrLf &
                          "ST*850*0001~BEG*00*SA*PO1**20240101~PO1*1*2*EA*3.5**VN*P1~SE*4*0001~GE*1*7~IEA*1*000000007~")
        Dim Segments = ReadSegments(InFile)
        Assert.AreEqual({"GS", "ST", "BEG", "PO1", "SE", "GE", "IEA"}, Segments.Select(Function(S) S(0)).ToArray())

        Dim OutFile = Path.Combine(Folder, "out850.x12")
        ' The writer starts at control number 8, which comes back in the IEA as the nine-digit
        ' "000000008".
        Dim Writer As New X12("SELLER", "BUYER") With {.SenderIIDQualifier = "ZZ", .SenderID = "SELLER", .ReceiverIIDQualifier = "ZZ", .ReceiverID = "BUYER", .InterchangeControlNumber = 8}
        Writer.OpenX12File(OutFile, False)
        Writer.StartGroup("PO")
        Writer.StartTransaction("850")
        For Each Segment In Segments.Where(Function(S) S(0) = "BEG" OrElse S(0) = "PO1")
            Writer.WriteLine(Segment)
        Next
        Writer.EndTransaction()
        Writer.EndGroup()
        Writer.CloseX12File()

        Dim Back = ReadSegments(OutFile)
        Assert.AreEqual({"GS", "ST", "BEG", "PO1", "SE", "GE", "IEA"}, Back.Select(Function(S) S(0)).ToArray())
        ' BEG and PO1 are written back element for element as they were read.
        Assert.AreEqual(Segments(2), Back(2))
        Assert.AreEqual(Segments(3), Back(3))
        ' The writer counts the SE itself: ST, BEG, PO1 and SE make 4.
        Assert.AreEqual("4", Back(4)(1))
        Assert.AreEqual("000000008", Back(6)(2))
    End Sub

    <Test>
    Public Sub X12FileEndingWithALineBreakReadsNoEmptySegment()
        Dim InFile = Path.Combine(Folder, "in850crlf.x12")
        ' The CRLF after the last "~" must not be read as one more, empty segment.
        File.WriteAllText(InFile, Envelope & "GS*PO*BUYER*SELLER*20240101*1200*7*X*004010~ST*850*0001~SE*2*0001~GE*1*7~IEA*1*000000007~" & vbCrLf)
        Assert.AreEqual({"GS", "ST", "SE", "GE", "IEA"}, ReadSegments(InFile).Select(Function(S) S(0)).ToArray())
    End Sub

    <Test>
    Public Sub X12WriterNumbersEachGroupAndKeepsAColonOfVersion00401()
        Dim OutFile = Path.Combine(Folder, "out2groups.x12")
        ' Both groups are numbered up from the interchange's 9, so they get 9 and 10 in GS06 and
        ' in GE02 alike.
        Dim Writer As New X12("SELLER", "BUYER") With {.SenderIIDQualifier = "ZZ", .SenderID = "SELLER", .ReceiverIIDQualifier = "ZZ", .ReceiverID = "BUYER", .InterchangeControlNumber = 9}
        Writer.OpenX12File(OutFile, False)
        For Each Code In {"PR", "SH"}
            Writer.StartGroup(Code)
            Writer.StartTransaction("855")
            Writer.WriteLine("N1", "ST", "Dock 2: rear")
            Writer.EndTransaction()
            Writer.EndGroup()
        Next
        Writer.CloseX12File()

        Dim Back = ReadSegments(OutFile)
        Assert.AreEqual({"9", "10"}, Back.Where(Function(S) S(0) = "GS").Select(Function(S) S(6)).ToArray())
        Assert.AreEqual({"9", "10"}, Back.Where(Function(S) S(0) = "GE").Select(Function(S) S(2)).ToArray())
        ' The colon inside the element comes back whole.
        Assert.AreEqual("Dock 2: rear", Back.First(Function(S) S(0) = "N1")(2))
    End Sub

    <Test>
    Public Sub FileWithoutInterchangeEnvelopeIsRefused()
        Dim InFile = Path.Combine(Folder, "broken850.x12")
        ' No ISA opens the file, so reading throws X12FormatException.
        File.WriteAllText(InFile, "GS*PO*BUYER*SELLER*20240101*1200*7*X*004010~ST*850*0001~SE*2*0001~")
        Assert.Throws(Of X12FormatException)(Sub() ReadSegments(InFile))
    End Sub

    <Test>
    Public Sub TabDelimitedOrderFileIsImported()
        Dim ID = "T850"
        AddPartner(ID, False, "C", "850")
        Dim ProductID = "P" & Product.ToString("N").Substring(0, 8)
        File.WriteAllLines(Path.Combine(Folder, ID, "in", "orders.txt"), {
            String.Join(vbTab, "H", "850", ID, "PO-T1", "20240101", "", "", "", "", "", "", "", "", "", "S1"),
            String.Join(vbTab, "I", "1", ProductID, ProductID, "", "Widget", "3", "EA", "4.5", "5")})

        RunMailBox(ID, "850")

        Assert.AreEqual(3D, CDec(Value("SELECT d.QtyOrdered FROM tbOrders o INNER JOIN tbOrderDetail d ON d.GUIDOrder=o.GUIDOrder WHERE o.GUIDCustomer=@p0 AND o.PO='PO-T1'", Customer)))
        ' A processed file is moved into a History folder under the inbox.
        Assert.IsTrue(File.Exists(Path.Combine(Folder, ID, "in", "History", "orders.txt")))
    End Sub

    ' A scheduled EDI order of the partner's customer, released to the warehouse, with one line of the
    ' product from the warehouse.
    Private Function AddOrder(PO As String) As Guid
        ' The order number is the PO; the order is scheduled (S), released under workflow R, of
        ' EDI origin, with one line of 2 EA at 3.5 (amount 7) that is not yet exported.
        Dim Order = Guid.NewGuid()
        Dim Status = Value("SELECT TOP 1 GUIDOrderWorkFlowStatus FROM tbOrderWorkFlowStatus WHERE WorkFlowStatus='R'")
        Run("INSERT INTO tbOrders (GUIDOrder, OrderNumber, OrderStatus, GUIDCustomer, PO, OrderDate, RequestedShipDate, GUIDOrderWorkFlowStatus, GUIDLocation, ShipToAddress1, ShipToCity, ShipToState, ShipToZip, Completed, ManualHold, OriginType)" &
            " VALUES (@p0, @p1, 'S', @p2, @p3, GETDATE(), GETDATE(), @p4, @p5, '1 Elm St', 'Springfield', 'IL', '62701', 0, 0, 'E')", Order, PO, Customer, PO, Status, Location)
        Run("INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDOrder, LineNumber, ComponentLevel, LineType, GUIDProduct, ProductID, Description, GUIDWarehouse, QtyOrdered, QtyScheduled, QtyShipped, Unit, DisplayUnitFactor, Price, Amount, Exported940, Completed)" &
            " VALUES (NEWID(), @p0, 1, 0, 'P', @p1, @p2, 'EDI product', @p3, 2, 2, 0, 'EA', 1, 3.5, 7, 0, 0)", Order, Product, "P" & Product.ToString("N").Substring(0, 8), Warehouse)
        Return Order
    End Function

    <Test>
    Public Sub WarehouseOrderIsExportedAs940()
        Dim ID = "W940"
        Dim Partner = AddPartner(ID, False, "W", "940")
        ' Linking the warehouse to the partner makes the warehouse's orders go to that partner as
        ' 940s.
        Run("UPDATE tbWarehouse SET GUIDPartner=@p0 WHERE GUIDWarehouse=@p1", Partner, Warehouse)
        Dim Order = AddOrder("PO-W1")

        RunMailBox(ID, "940")

        Dim Lines = File.ReadAllLines(Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single())
        Assert.AreEqual({"H", "940", ID}, Lines(0).Split(CChar(vbTab)).Take(3).ToArray())
        Assert.IsTrue(Lines.Any(Function(L) L.StartsWith("I" & vbTab) AndAlso L.Contains("P" & Product.ToString("N").Substring(0, 8))))
        ' Every line of the order must be marked exported afterwards.
        Assert.AreEqual(0, CInt(Value("SELECT COUNT(*) FROM tbOrderDetail WHERE GUIDOrder=@p0 AND Exported940=0", Order)))
    End Sub

    <Test>
    Public Sub WarehouseShippingAdvice945IsReadBack()
        Dim ID = "W945"
        Dim Partner = AddPartner(ID, False, "W", "945")
        Dim Order = AddOrder("PO-S" & ID)
        Dim Shipment = New String() {"S", "945", ID, "", "WHS1", "20240105", "PO-S" & ID, "", "PO-S" & ID}.Concat(Enumerable.Repeat("", 27))
        File.WriteAllLines(Path.Combine(Folder, ID, "in", "ship.txt"), {
            String.Join(vbTab, Shipment),
            String.Join(vbTab, "I", "", "P" & Product.ToString("N").Substring(0, 8), "", "2", "", "", "EA", "", "", "", "", "", "", "1.5")})

        RunMailBox(ID, "945")

        ' The shipped quantity is summed over the shipment items of the order's lines.
        Assert.AreEqual(2D, CDec(Value("SELECT SUM(i.QtyShipped) FROM tbShipmentItem i INNER JOIN tbOrderDetail d ON d.GUIDOrderDetail=i.GUIDOrderDetail WHERE d.GUIDOrder=@p0", Order)))
        Assert.IsTrue(File.Exists(Path.Combine(Folder, ID, "in", "History", "ship.txt")))
    End Sub

    ' Two shipments in one 945: the first ships 3 of a lot against an order of two lines of 2, the
    ' second ships another order two days later. The lot is split 2 and 1 over the lines, the pack
    ' weighs the row's 1.5 once, and each order takes its own shipment's date.
    <Test>
    Public Sub WarehouseShippingAdvice945SplitsALotRowOverTwoLinesAndDatesEachOrder()
        Dim ID = "W945L"
        Dim Partner = AddPartner(ID, False, "W", "945")
        Dim LotProduct = Guid.NewGuid(), LotProductID = "L" & LotProduct.ToString("N").Substring(0, 8), Lot = Guid.NewGuid()
        ' A lot-controlled product (InventoryControlType L) with lot LOT-1 and a posted receipt of
        ' 10 in the warehouse, so the lot has stock to ship.
        Run("INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Status, Discontinued, CostMethod, InventoryControlType, MaintainInventoryType, Unit) VALUES (@p0, @p1, 'EDI lot product', 1, 0, 'A', 'L', 1, 'EA');" &
            "INSERT INTO tbProductWarehouse (GUIDProductWarehouse, GUIDProduct, GUIDWarehouse) VALUES (NEWID(), @p0, @p2);" &
            "INSERT INTO tbINVLotSerial (GUIDINVLotSerial, GUIDProduct, Number) VALUES (@p3, @p0, 'LOT-1');" &
            "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, ProductID, GUIDWarehouse, GUIDINVLotSerial, Quantity, PostedToINV, TransactionDate) VALUES (NEWID(), 'R', @p0, @p1, @p2, @p3, 10, 1, '20240101')", LotProduct, LotProductID, Warehouse, Lot)
        Dim Order = AddOrder("PO-L" & ID), Other = AddOrder("PO-M" & ID)
        ' The order's first line is switched to the lot product and a second one of 2 is added, so
        ' the order needs 2 + 2 while the 945 ships 3 of the lot.
        Run("UPDATE tbOrderDetail SET GUIDProduct=@p1, ProductID=@p2 WHERE GUIDOrder=@p0", Order, LotProduct, LotProductID)
        Run("INSERT INTO tbOrderDetail (GUIDOrderDetail, GUIDOrder, LineNumber, ComponentLevel, LineType, GUIDProduct, ProductID, Description, GUIDWarehouse, QtyOrdered, QtyScheduled, QtyShipped, Unit, DisplayUnitFactor, Price, Amount, Exported940, Completed)" &
            " VALUES (NEWID(), @p0, 2, 0, 'P', @p1, @p2, 'EDI lot product', @p3, 2, 2, 0, 'EA', 1, 3.5, 7, 0, 0)", Order, LotProduct, LotProductID, Warehouse)
        ' Builds one S line for a PO and ship date, in the same 36-field shape as the
        ' single-shipment test.
        Dim Shipment = Function(PO As String, ShipDate As String) String.Join(vbTab, New String() {"S", "945", ID, "", "WHS1", ShipDate, PO, "", PO}.Concat(Enumerable.Repeat("", 27)))
        File.WriteAllLines(Path.Combine(Folder, ID, "in", "ship.txt"), {
            Shipment("PO-L" & ID, "20240105"),
            String.Join(vbTab, "I", "", LotProductID, "", "3", "", "", "EA", "", "", "", "LOT-1", "", "", "1.5"),
            Shipment("PO-M" & ID, "20240107"),
            String.Join(vbTab, "I", "", "P" & Product.ToString("N").Substring(0, 8), "", "2", "", "", "EA", "", "", "", "", "", "", "1")})

        RunMailBox(ID, "945")

        Dim Lots = EDI.Session.Connections.ReturnDataTable("SELECT l.Quantity FROM tbOrderDetailLot l INNER JOIN tbOrderDetail d ON d.GUIDOrderDetail=l.GUIDOrderDetail WHERE d.GUIDOrder='" & Order.ToString() & "' ORDER BY l.Quantity", "Lots")
        ' Sorted by quantity, the lot rows are 1 and 2: the 3 shipped is split over the two lines,
        ' not put on one.
        Assert.AreEqual({1D, 2D}, Lots.Rows.Cast(Of Data.DataRow).Select(Function(R) CDec(R(0))).ToArray())
        ' The row's weight of 1.5 lands on the pack once; counting it for each of the two lines
        ' would give 3.
        Assert.AreEqual(1.5D, CDec(Value("SELECT p.Weight FROM tbShipmentPack p INNER JOIN tbShipmentOrder o ON o.GUIDShipment=p.GUIDShipment WHERE o.GUIDOrder=@p0", Order)))
        Assert.AreEqual(New Date(2024, 1, 5), CDate(Value("SELECT LastShipmentDate FROM tbOrders WHERE GUIDOrder=@p0", Order)))
        Assert.AreEqual(New Date(2024, 1, 7), CDate(Value("SELECT LastShipmentDate FROM tbOrders WHERE GUIDOrder=@p0", Other)))
    End Sub

    ' A shipment "SH-" & ID of the whole order, in one pack, shipped and not yet exported.
    Private Function AddShipment(ID As String, Order As Guid) As Guid
        ' AddOrder's single line of 2 is marked fully shipped, matching the one pack of 2;
        ' Exported856 0 leaves the shipment for the 856 run to pick up.
        Run("UPDATE tbOrderDetail SET QtyShipped=2 WHERE GUIDOrder=@p0", Order)
        Dim Shipment = Guid.NewGuid()
        Run("INSERT INTO tbShipment (GUIDShipment, GUIDCustomer, ShipmentNumber, ShipmentStatus, ShipmentDate, Exported856, Routing) VALUES (@p0, @p1, @p2, 'S', GETDATE(), 0, 'GROUND')", Shipment, Customer, "SH-" & ID)
        Run("INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, QtyShipped, Voided) VALUES (NEWID(), @p0, 1, 2, 0)", Shipment)
        Run("INSERT INTO tbShipmentOrder (GUIDShipmentOrder, GUIDShipment, GUIDOrder) VALUES (NEWID(), @p0, @p1)", Shipment, Order)
        Return Shipment
    End Function

    <Test>
    Public Sub ShipNotice856AndInvoice810AreWrittenForAShippedAndInvoicedOrder()
        Dim ID = "C856"
        AddPartner(ID, True, "C", "856", "810")
        Dim Order = AddOrder("PO-" & ID)
        Dim Shipment = AddShipment(ID, Order)
        Dim Invoice = Guid.NewGuid()
        ' The invoice total of 7 is the order line's 2 × 3.5, and its lines are copied from the
        ' order's lines.
        Run("INSERT INTO tbInvoice (GUIDInvoice, InvoiceNumber, GUIDOrder, GUIDCustomer, GUIDLocation, InvoiceDate, Type, TotalAmount, Exported) VALUES (@p0, @p1, @p2, @p3, @p4, GETDATE(), 'O', 7, 0)", Invoice, "IN-" & ID, Order, Customer, Location)
        Run("INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail, GUIDInvoice, LineNumber, LineType, ProductID, GUIDProduct, Description, QtyShipped, Unit, Price, Amount, LineTaxAmount)" &
            " SELECT NEWID(), @p0, 1, 'P', ProductID, GUIDProduct, Description, 2, 'EA', 3.5, 7, 0 FROM tbOrderDetail WHERE GUIDOrder=@p1", Invoice, Order)

        RunMailBox(ID, "856")
        RunMailBox(ID, "810")

        Dim Written = Directory.GetFiles(Path.Combine(Folder, ID, "out")).Select(Function(F) ReadSegments(F)).ToList()
        ' One file for each transaction: the 856 and the 810.
        Assert.AreEqual(2, Written.Count)
        Assert.IsTrue(Written.Any(Function(F) F.Any(Function(S) S(0) = "BSN" AndAlso S(2) = "SH-" & ID)))
        Assert.IsTrue(Written.Any(Function(F) F.Any(Function(S) S(0) = "BIG" AndAlso S.Contains("IN-" & ID))))
        ' The 856 run marks the shipment exported.
        Assert.IsTrue(CBool(Value("SELECT Exported856 FROM tbShipment WHERE GUIDShipment=@p0", Shipment)))
    End Sub

    <Test>
    Public Sub TabDelimitedShipNotice856IsWrittenForAShippedOrder()
        Dim ID = "T856"
        AddPartner(ID, False, "C", "856")
        Dim Shipment = AddShipment(ID, AddOrder("PO-" & ID))
        ' the order's line packed in the shipment's pack: the order line counts its packs
        Run("INSERT INTO tbShipmentItem (GUIDShipmentItem, GUIDShipmentOrder, GUIDOrderDetail, GUIDShipmentPack, LineNumber, QtyShipped) SELECT NEWID(), so.GUIDShipmentOrder, d.GUIDOrderDetail, sp.GUIDShipmentPack, 1, 2" &
            " FROM tbShipmentOrder so INNER JOIN tbOrderDetail d ON d.GUIDOrder=so.GUIDOrder INNER JOIN tbShipmentPack sp ON sp.GUIDShipment=so.GUIDShipment WHERE so.GUIDShipment=@p0", Shipment)

        RunMailBox(ID, "856")

        Dim Lines = File.ReadAllLines(Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single()).Select(Function(L) L.Split(CChar(vbTab))).ToList()
        ' The tab 856 lists its records in shipment, order, item, pack order.
        Assert.AreEqual({"S", "O", "I", "P"}, Lines.Select(Function(L) L(0)).ToArray())
        Assert.AreEqual("SH-" & ID, Lines(0)(2))
        Assert.AreEqual("PO-" & ID, Lines(1)(2))
        ' Index 12 of the order record is its pack count, here the single pack that the item row
        ' ties to the order line.
        Assert.AreEqual("1", Lines(1)(12))
        Assert.AreEqual("P" & Product.ToString("N").Substring(0, 8), Lines(2)(1))
        Assert.IsTrue(CBool(Value("SELECT Exported856 FROM tbShipment WHERE GUIDShipment=@p0", Shipment)))
    End Sub

    <Test>
    Public Sub TabDelimitedShipNotice856CountsThePacksOfAShipmentWithoutItems()
        Dim ID = "N856"
        AddPartner(ID, False, "C", "856")
        AddShipment(ID, AddOrder("PO-" & ID))

        RunMailBox(ID, "856")

        Dim Lines = File.ReadAllLines(Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single()).Select(Function(L) L.Split(CChar(vbTab))).ToList()
        ' With no item rows the pack count still comes out as 1, taken from the shipment's packs.
        Assert.AreEqual("1", Lines.First(Function(L) L(0) = "O")(12))
    End Sub

    ' A partner that sends 861s for an issue type and status, and an open issue of that type and
    ' status for the partner's customer (RA-<ID>, part PN-1), exported already or not. ID gets the
    ' partner's suffix, as in AddPartner.
    Private Function AddIssue861(ByRef ID As String, Exported As Boolean) As Guid
        ' ID gains the partner suffix here as well, which the caller then sees through ByRef.
        AddPartner(ID, True, "C", "861")
        Dim IssueType = Guid.NewGuid(), Before = Guid.NewGuid(), Issue = Guid.NewGuid()
        ' Both options go, as upper-case braced GUIDs, on every transaction of the partner, here
        ' only the 861.
        For Each O In {"IssueType", "IssueStatusCodeBefore"}
            Run("INSERT INTO tbEDIPartnerTransactionOption (GUIDPartnerTransactionOption, GUIDPartnerTransaction, OptionLabel, OptionValue) SELECT NEWID(), t.GUIDPartnerTransaction, @p1, @p2 FROM tbEDIPartnerTransaction t INNER JOIN tbEDIPartner p ON p.GUIDPartner=t.GUIDPartner WHERE p.PartnerID=@p0",
                ID, O, If(O = "IssueType", IssueType, Before).ToString("B").ToUpper())
        Next
        EDI.Partners_RefreshList("PartnerID")
        ' The issue takes RA-ID both as its ID and as its BRA value, with part PN-1; Exported sets
        ' whether it counts as already sent.
        Run("INSERT INTO tbIssue (GUIDIssue, IssueID, GUIDIssueType, GUIDStatusCode, DateOpened, StatusChangedDate, _BRA01, _PN, _Exported861) VALUES (@p0, @p1, @p2, @p3, GETDATE(), GETDATE(), @p1, 'PN-1', @p4)", Issue, "RA-" & ID, IssueType, Before, Exported)
        ' The cross-reference of type C ties the issue to the partner's customer.
        Run("INSERT INTO tbIssueXref (GUIDIssue, GUIDLink, XrefType) VALUES (@p0, @p1, 'C')", Issue, Customer)
        Return Issue
    End Function

    <Test>
    Public Sub ReceivingAdvice861IsWrittenForAnOpenIssueOfThePartnersCustomer()
        Dim ID = "R861"
        Dim Issue = AddIssue861(ID, False)

        RunMailBox(ID, "861")

        Dim Segments = ReadSegments(Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single())
        Assert.IsTrue(Segments.Any(Function(S) S(0) = "BRA" AndAlso S(1) = "RA-" & ID))
        Assert.IsTrue(Segments.Any(Function(S) S(0) = "LIN" AndAlso S.Contains("PN-1")))
        Assert.IsTrue(CBool(Value("SELECT _Exported861 FROM tbIssue WHERE GUIDIssue=@p0", Issue)))
    End Sub

    <Test>
    Public Sub ReceivingAdvice861IsResubmittedByNumberAfterItsExport()
        Dim ID = "S861"
        AddIssue861(ID, True)

        ' A range from RA-ID to RA-ID covers just this issue, which was inserted already exported.
        Dim Box = EDIShared.MailBoxList(User, "861")(ID & "861")
        Box.ResubmitFrom = "RA-" & ID
        Box.ResubmitTo = "RA-" & ID
        EDI.ProcessMailBox(Box)

        Dim Segments = ReadSegments(Directory.GetFiles(Path.Combine(Folder, ID, "out")).Single())
        Assert.IsTrue(Segments.Any(Function(S) S(0) = "BRA" AndAlso S(1) = "RA-" & ID))
    End Sub

    <Test>
    Public Sub OrderAcknowledgement855IsWrittenForAnX12ImportedOrder()
        Dim ID = "A855"
        AddPartner(ID, True, "C", "850", "997", "855")
        ' The 850 is imported first so an order exists to acknowledge.
        WriteX12Orders(ID, "PO-" & ID)
        RunMailBox(ID, "850")

        RunMailBox(ID, "855")

        ' The 997 from the import also lies in "out", so only the file matching "*_855_*" is
        ' taken.
        Dim Segments = ReadSegments(Directory.GetFiles(Path.Combine(Folder, ID, "out"), "*_855_*").Single())
        Assert.IsTrue(Segments.Any(Function(S) S(0) = "BAK" AndAlso S.Contains("PO-" & ID)))
        ' The 855 run leaves two rows for the PO flagged Exported855.
        Assert.AreEqual(2, CInt(Value("SELECT COUNT(*) FROM tbEDIOrdersEx WHERE PONumber=@p0 AND Exported855=1", "PO-" & ID)))
    End Sub

    <Test>
    Public Sub ConfigEDIShowsAPartnerAndSavesAChange()
        Dim ID = "CFG"
        Dim Partner = AddPartner(ID, False, "C", "850")
        ' A form large enough to lay the control out; DoEvents lets the show and load messages run
        ' so the partner list is filled before it is searched.
        Using Window As New Windows.Forms.Form With {.Width = 1200, .Height = 900}, Config As New ConfigEDI With {.Dock = Windows.Forms.DockStyle.Fill}
            Config.User = User
            Window.Controls.Add(Config)
            Window.Show()
            Windows.Forms.Application.DoEvents()
            Dim Partners = DirectCast(Config.Controls.Find("lstPartners", True).Single(), Windows.Forms.ListBox)
            ' Selects the list entry whose partner has this test's ID; the DoEvents after it lets
            ' the selection fill the detail fields.
            Partners.SelectedIndex = Enumerable.Range(0, Partners.Items.Count).First(Function(i) CType(Partners.Items(i), EDIPartner).PartnerID = ID)
            Windows.Forms.Application.DoEvents()
            Dim Name = Config.Controls.Find("txtPartnerName", True).Single()
            Assert.AreEqual(ID, Name.Text)

            ' The edit and save actions are triggered through these properties, and the saved name
            ' is checked in the database only after the form is disposed.
            Config.EditButton = True
            Name.Text = "Renamed " & ID
            Config.SaveButton = True
            Windows.Forms.Application.DoEvents()
        End Using
        Assert.AreEqual("Renamed " & ID, Value("SELECT PartnerName FROM tbEDIPartner WHERE GUIDPartner=@p0", Partner))
    End Sub

    Private Sub StartFtpServer()
        ' The server is started once per fixture and reused by every FTP test.
        If FtpServer IsNot Nothing Then Return
        Dim Root = Path.Combine(Folder, "ftproot")
        Directory.CreateDirectory(Path.Combine(Root, "mailbox"))
        Directory.CreateDirectory(Path.Combine(Folder, "ftpempty"))
        ' Root and its parent keep mode 755, while mailbox is open to everyone so the anonymous
        ' user can write there.
        Process.Start("chmod", "755 " & Folder & " " & Root).WaitForExit()
        Process.Start("chmod", "777 " & Path.Combine(Root, "mailbox")).WaitForExit()
        ' The port comes from EDI_FTP_PORT when it is set, and 2121 otherwise.
        Dim Port = If(Environment.GetEnvironmentVariable("EDI_FTP_PORT"), "2121")
        Dim Config = Path.Combine(Folder, "vsftpd.conf")
        ' Anonymous logins with no password, allowed to upload and to delete or rename;
        ' background=NO keeps the server as the started process itself, so Kill at teardown stops
        ' it.
        File.WriteAllLines(Config, {"listen=YES", "listen_address=127.0.0.1", "listen_port=" & Port, "background=NO",
            "anonymous_enable=YES", "local_enable=NO", "write_enable=YES", "anon_upload_enable=YES", "anon_other_write_enable=YES",
            "anon_umask=022", "anon_world_readable_only=NO", "no_anon_password=YES", "anon_root=" & Root,
            "pasv_address=127.0.0.1", "secure_chroot_dir=" & Path.Combine(Folder, "ftpempty"), "seccomp_sandbox=NO"})
        FtpServer = Process.Start("/usr/sbin/vsftpd", Config)
        ' Connection attempts are made up to 50 times, 100 ms apart, until the port accepts, which
        ' gives the server about five seconds to start.
        For i = 1 To 50
            Try
                Using Probe As New Net.Sockets.TcpClient("127.0.0.1", CInt(Port))
                    Exit For
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' The URL ends in "/mailbox/", which FtpFolder swaps for its own folder's name.
        FtpUrl = "ftp://127.0.0.1:" & Port & "/mailbox/"
    End Sub

    <Test>
    Public Sub MailboxFileGoesUpAndComesBackByFtp()
        StartFtpServer()
        Dim OutBox = Path.Combine(Folder, "out")
        Dim InBox = Path.Combine(Folder, "in")
        Directory.CreateDirectory(OutBox)
        Directory.CreateDirectory(InBox)
        File.WriteAllText(Path.Combine(OutBox, "PARTNER_856_1.txt"), "ASN" & vbTab & "PO1")
        Dim Client As New FTP("anonymous", "edi")
        Dim Errors As New List(Of String)
        ' Any message the client raises is collected, and the test expects none.
        AddHandler Client.Message, Sub(Message As String) Errors.Add(Message)

        Dim Sent = Client.UploadFile("PARTNER_856_1.txt", OutBox, FtpUrl)
        ' With True the fetched files are taken off the server, which is why the second retrieval
        ' finds nothing.
        Dim Fetched = Client.RetrieveFiles(InBox, FtpUrl, "*.txt", True)

        Assert.IsEmpty(Errors)
        Assert.AreEqual(1, Sent.Count)
        Assert.AreEqual(1, Fetched.Count)
        Assert.AreEqual("ASN" & vbTab & "PO1", File.ReadAllText(Path.Combine(InBox, "PARTNER_856_1.txt")))
        Assert.IsEmpty(Client.RetrieveFiles(InBox, FtpUrl))
    End Sub

    ' A folder of the FTP server's own, with the given mode, and a local inbox for it; Url is its address.
    Private Function FtpFolder(Name As String, Mode As String, ByRef InBox As String, ByRef Url As String) As String
        StartFtpServer()
        Dim Dir = Path.Combine(Folder, "ftproot", Name)
        Directory.CreateDirectory(Dir)
        Process.Start("chmod", Mode & " " & Dir).WaitForExit()
        InBox = Path.Combine(Folder, Name & "-in")
        Directory.CreateDirectory(InBox)
        ' The folder is a sibling of mailbox under the FTP root, so only the last path part of the
        ' URL changes.
        Url = FtpUrl.Replace("/mailbox/", "/" & Name & "/")
        Return Dir
    End Function

    <Test>
    Public Sub FtpRetrieveTakesAFileWhoseNameEndsAnotherOnceWithItsOwnSize()
        Dim InBox As String = Nothing, Url As String = Nothing
        Dim Dir = FtpFolder("suffix", "777", InBox, Url)
        ' "1.txt" is the tail of "PO1.txt", and the two have different sizes (3 and 11 bytes);
        ' each file must be fetched once with its own content.
        File.WriteAllText(Path.Combine(Dir, "1.txt"), "one")
        File.WriteAllText(Path.Combine(Dir, "PO1.txt"), "second file")

        Dim Fetched = New FTP("anonymous", "edi").RetrieveFiles(InBox, Url, "", True)

        Assert.AreEqual(2, Fetched.Count)
        Assert.AreEqual("one", File.ReadAllText(Path.Combine(InBox, "1.txt")))
        Assert.IsEmpty(Directory.GetFiles(Dir))
    End Sub

    <Test>
    Public Sub FtpRetrieveGoesOnToTheNextFileWhenTheServerRefusesADelete()
        Dim InBox As String = Nothing, Url As String = Nothing
        ' sticky: the server's user may delete what it uploaded (b.txt), not a.txt
        Dim Dir = FtpFolder("sticky", "1777", InBox, Url)
        File.WriteAllText(Path.Combine(Dir, "a.txt"), "kept")
        File.WriteAllText(Path.Combine(Folder, "b.txt"), "fetched")
        Dim Client As New FTP("anonymous", "edi")
        ' The upload runs before the handler is attached, so only messages from the retrieval are
        ' counted.
        Client.UploadFile("b.txt", Folder, Url)
        Dim Errors As New List(Of String)
        AddHandler Client.Message, Sub(Message As String) Errors.Add(Message)

        Client.RetrieveFiles(InBox, Url, "", True)

        Assert.AreEqual("fetched", File.ReadAllText(Path.Combine(InBox, "b.txt")))
        Assert.AreEqual({Path.Combine(Dir, "a.txt")}, Directory.GetFiles(Dir))
        ' The refused delete of a.txt gives exactly one message, yet b.txt is still fetched and
        ' a.txt stays on the server.
        Assert.AreEqual(1, Errors.Count)
    End Sub

    <Test>
    Public Sub X12OrderOfAProductNotYetInTheOrderWarehouseIsImported()
        Dim ID = "W850"
        Dim Partner = AddPartner(ID, True, "C", "850", "997")
        ' A second warehouse where the product has no tbProductWarehouse row becomes the order
        ' warehouse of every transaction of the partner; the refresh makes EDIShared see the
        ' change.
        Dim Other = Guid.NewGuid()
        Run("INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active) VALUES (@p0, @p1, 'EDI 2', 1)", Other, "W" & Other.ToString("N").Substring(0, 6))
        Run("UPDATE tbEDIPartnerTransactionOption SET OptionValue=@p1 WHERE OptionLabel='EDIOrderWarehouse' AND GUIDPartnerTransaction IN (SELECT GUIDPartnerTransaction FROM tbEDIPartnerTransaction WHERE GUIDPartner=@p0)", Partner, Other.ToString("B").ToUpper())
        EDI.Partners_RefreshList("PartnerID")
        WriteX12Orders(ID, "PO-" & ID)

        RunMailBox(ID, "850")

        ' Both lines must come in under the new warehouse.
        Assert.AreEqual(2, CInt(Value("SELECT COUNT(*) FROM tbOrderDetail d INNER JOIN tbOrders o ON o.GUIDOrder=d.GUIDOrder WHERE o.PO=@p0 AND d.GUIDWarehouse=@p1", "PO-" & ID, Other)))
    End Sub

    <Test>
    Public Sub X12OrdersWithoutCttEachKeepTheirOwnLines()
        Dim ID = "E850"
        AddPartner(ID, True, "C", "850", "997")
        WriteX12Orders(ID, "PO-C" & ID, "PO-D" & ID)
        Dim Orders = Path.Combine(Folder, ID, "in", "orders.txt")
        ' Replace changes both sets: each loses its CTT, and its SE count drops from 14 to 13, so
        ' the sets stay correct without the CTT.
        File.WriteAllText(Orders, File.ReadAllText(Orders).Replace("CTT*2~SE*14", "SE*13"))

        RunMailBox(ID, "850")

        For Each PO In {"PO-C" & ID, "PO-D" & ID}
            Assert.AreEqual(2, CInt(Value("SELECT COUNT(*) FROM tbOrderDetail d INNER JOIN tbOrders o ON o.GUIDOrder=d.GUIDOrder WHERE o.GUIDCustomer=@p0 AND o.PO=@p1", Customer, PO)))
        Next
    End Sub

End Class
