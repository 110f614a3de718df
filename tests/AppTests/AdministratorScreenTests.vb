Imports System.Windows.Forms
Imports Application = ACCTivateApp.ACCTivate.Application
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Documents

' The screens as the host shows them to the administrator: each control is made, handed the
' user or session the way the host does, shown in a window on the virtual display (.ci/run sets
' DISPLAY), and driven through its own public members against the SQL Server stand-in, with data
' made by the test.
<TestFixture>
Public Class AdministratorScreenTests

    Private Const CompanyID As String = "TEST"
    ' The administrator of a fresh company, with the permissions it ships with (the void screen asks for one).
    Private Const Logon As String = "ADM"
    Private Const Password As String = ""
    ''' <summary>
    ''' These four objects are opened once for the fixture and shared by every test. Rows written by
    ''' one test stay in the same database for the tests after it, so each test makes its IDs unique
    ''' from a new GUID.
    ''' </summary>
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' The objects are opened in dependency order: the application needs the interop object,
        ' the user comes from the application, and the session comes from the user.
        Interop = New ComInterop
        App = OpenApplication(Interop, MakeInstallationFolder("AdministratorScreenTests", CompanyID))
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = CType(User.OpenSession(), Session)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' The objects are passed in the reverse of the order they were opened, session first and
        ' application last.
        CloseAll(Session, User, App)
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        ' This runs after each test and disposes every open form, including the host windows that
        ' Show made. ToList copies the collection first, because disposing a form removes it from
        ' OpenForms during the loop.
        For Each Window In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            Window.Dispose()
        Next
    End Sub

    ' An order saved as the order screen saves it: a customer, and a line of each product given
    ' (stocked in a warehouse that allows picklists) with its quantity.
    Private Function NewOrder(ByVal ParamArray ProductsAndQuantities() As Object) As SalesOrder
        ' Suffix is the first 8 hex digits of a new GUID, for example "1a2b3c4d", giving IDs such
        ' as "W1a2b3c4d" and "C1a2b3c4d" that are unique on each call. The branch reuses the
        ' warehouse ID.
        Dim Suffix = Guid.NewGuid().ToString("N").Substring(0, 8), Warehouse = Guid.NewGuid(), Branch = Guid.NewGuid()
        ' The parameters @p0, @p1 and @p2 bind in order to Warehouse, "W" & Suffix and Branch.
        ' AllowPicklists is 1 because the picklist test builds picklists from an order made here.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, MaintainInventory, AllowPicklists, Active) VALUES (@p0, @p1, 'Screen tests', 1, 1, 1);" &
                "INSERT INTO tbBranch (GUIDBranch, BranchID, Name) VALUES (@p2, @p1, 'Screen tests')", Warehouse, "W" & Suffix, Branch)
        ' The company is refreshed after rows are written straight to the database, and before the
        ' customer and order objects that read company data are created.
        Session.Company.RefreshInPlace()
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = "C" & Suffix
        Customer.Update()
        Dim Order = CType(Interop.NewSalesOrder(Session), SalesOrder)
        Order.CustomerID = Customer.CustId
        ' The "B" format gives the braced form of the GUID, which is then upper-cased, as in
        ' "{1A2B...}".
        Order.GUIDBranch = Branch.ToString("B").ToUpper()
        ' Arguments come in pairs: even indexes hold product IDs and odd indexes hold quantities.
        ' NewOrder("OA1", 1D, "OB2", 2D) therefore makes two lines.
        For i = 0 To ProductsAndQuantities.Length - 1 Step 2
            Dim Product = Guid.NewGuid()
            ' Each product is linked to the order's warehouse and gets a posted receipt of 100.
            ' This gives the line quantity stock to schedule against. The list price is 2.5.
            Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, Unit, ListPrice, Status) VALUES (@p0, @p1, 'Screen item', 1, 'EA', 2.5, 1);" &
                    "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Deleted) VALUES (@p0, @p2, 0);" &
                    "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, ProductID, GUIDWarehouse, Quantity, PostedToINV) VALUES (NEWID(), 'R', @p0, @p1, @p2, 100, 1)", Product, ProductsAndQuantities(i), Warehouse)
            Dim Line = Order.CreateSalesOrderDetail()
            Line.ProductID = CStr(ProductsAndQuantities(i))
            Line.QtyOrdered = CDec(ProductsAndQuantities(i + 1))
        Next
        ' Reprice, Schedule and Recompute run in this order after all lines exist and before
        ' Update saves the order.
        Order.Reprice()
        Order.Schedule()
        Order.Recompute()
        Order.Update()
        Return Order
    End Function

    ' A warehouse with locations A1, A2 and B1 (Settings' location list) and a saved layout (what
    ' the host stores from the layout editor): a two-way aisle with A1 and A2 beside it; B1 is not
    ' placed yet.
    Private Function WarehouseWithLayout() As Guid
        Dim Warehouse = Guid.NewGuid()
        ' The three locations get sequences 1, 2 and 3. The warehouse ID is "L" followed by the
        ' first 8 hex digits of its GUID.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active) VALUES (@p0, @p1, 'Layout', 1);" &
                "INSERT INTO tbWHLocation (GUIDWHLocation, GUIDWarehouse, Description, Sequence, Active) VALUES (NEWID(), @p0, 'A1', 1, 1), (NEWID(), @p0, 'A2', 2, 1), (NEWID(), @p0, 'B1', 3, 1)", Warehouse, "L" & Warehouse.ToString("N").Substring(0, 8))
        Session.Company.RefreshInPlace()
        Dim Layout As New WarehouseLayout
        Layout.Company = Session.Company
        Layout.GUIDWarehouse = Warehouse
        ' The aisle runs from (0,0) to (100,0) and is marked two-way.
        Dim Aisle As New ArrowCanvasItem(Layout) With {.BeginPoint = New Drawing.PointF(0, 0), .EndPoint = New Drawing.PointF(100, 0), .TwoWay = True}
        Layout.Add(Aisle)
        ' Only the locations whose description starts with "A" are placed, at x = Sequence × 40
        ' and y = 5. That puts A1 at (40,5) and A2 at (80,5). B1 stays off the layout, so the
        ' editor still lists it as unplaced.
        For Each Record In Layout.WHLocationRecords.Where(Function(R) R.Description.StartsWith("A"))
            Layout.Add(New WHLocationCanvasItem(Layout, New Drawing.PointF(Record.Sequence * 40, 5), Layout.Font, Record))
        Next
        ' Path points are computed before the layout is written as XML. The heat test reads A1's
        ' NearestPointOnPath from a layout loaded from this stored XML.
        Layout.FindPathPoints()
        ' The XML goes straight into tbWarehouse.Layout, and the company is then refreshed so that
        ' later reads see it.
        Exec(Session.Connections.ConnectionADODotNet, "UPDATE tbWarehouse SET Layout = @p0 WHERE GUIDWarehouse = @p1", Layout.ToXml(), Warehouse)
        Session.Company.RefreshInPlace()
        Return Warehouse
    End Function

    ' A register number as the inventory screens take one.
    Private Function NextRegNumber() As Integer
        ' The number comes from the "Inventory" counter through a fresh connection information
        ' object, not through the session, and is narrowed to Integer.
        Return CInt(App.OpenCompanyConnectionInformation(CompanyID).GetNextNumber("Inventory"))
    End Function

    ' The host's window: the control fills it and is shown, so its Load runs.
    Private Function Show(Of T As Control)(ByVal Screen As T) As T
        ' The window has a fixed size of 1024 by 700, so that the docked control gets a real area
        ' to lay out and paint in.
        Dim Window As New Form With {.Width = 1024, .Height = 700}
        Screen.Dock = DockStyle.Fill
        Window.Controls.Add(Screen)
        Window.Show()
        ' DoEvents pumps the pending messages so that the control's Load and its layout have run
        ' before the test reads or sets anything.
        System.Windows.Forms.Application.DoEvents()
        Return Screen
    End Function

    ' Answers the message boxes that Action shows, as the user would, with Result.
    Private Sub Answering(ByVal Result As DialogResult, ByVal Action As Action)
        ' The timer ticks on the UI thread every 300 ms, including while Action's message box runs
        ' its own modal loop. Each tick sets DialogResult on every modal form, which closes it.
        ' The Using block stops and disposes the timer once Action returns.
        Using Timer As New Timer With {.Interval = 300}
            AddHandler Timer.Tick, Sub()
                                       For Each Box In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(F) F.Modal).ToList()
                                           Box.DialogResult = Result
                                       Next
                                   End Sub
            Timer.Start()
            Action()
        End Using
    End Sub

    ''' <summary>
    ''' The search covers all nested children. Single throws unless exactly one control has the
    ''' name, so a renamed or duplicated control fails the test here.
    ''' </summary>
    Private Function Child(Of T As Control)(ByVal Screen As Control, ByVal Name As String) As T
        Return CType(Screen.Controls.Find(Name, True).Single(), T)
    End Function

    <Test>
    Public Sub XpathScratchpadSelectsFromTheSampleXml()
        ' Nothing is clicked after the three boxes are filled, so the pad must update its grid as
        ' the text changes. The expected rows are the two ID attributes, with the grid's blank
        ' new-row entry left out.
        Dim Pad = Show(New XpathScratchpad)
        Child(Of TextBox)(Pad, "ValuesXmlText").Text = "<Orders><Order ID=""1""/><Order ID=""2""/></Orders>"
        Child(Of TextBox)(Pad, "ValuesMatchText").Text = "Order"
        Child(Of TextBox)(Pad, "ValuesSelectText").Text = "@ID"
        Dim Result = Child(Of DataGridView)(Pad, "ValuesResultGridView")
        Assert.AreEqual({"1", "2"}, Result.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(0).Value)).ToArray())
    End Sub

    <Test>
    Public Sub ConfigAvalaraShowsAndSavesTheAccount()
        ' The option is set before the screen is shown so that its load reads it. It is reset at
        ' the end because the company is shared with later tests.
        Session.Company.SetOption("Avalara", "AccountNumber", "1100")
        Dim Config As New ConfigAvalara
        Config.User = User
        Show(Config)
        Dim Account = Child(Of TextBox)(Config, "AccountNumberText")
        Assert.AreEqual("1100", Account.Text)
        ' EditButton and SaveButton act when set to True, as pressing the toolbar buttons would.
        Config.EditButton = True
        ' The padded text must come back trimmed, so "2200" is stored rather than " 2200 ".
        Account.Text = " 2200 "
        Config.SaveButton = True
        ' The value is read back through a new connection information object, which shows it
        ' reached the database rather than only the session.
        Assert.AreEqual("2200", App.OpenCompanyConnectionInformation(CompanyID).GetOption("Avalara", "AccountNumber"))
        Session.Company.SetOption("Avalara", "AccountNumber", "")
    End Sub

    <Test>
    Public Sub ConfigAvalaraKeepsTheSyncTaxAsLineOptionWhenSavedAgain()
        ' The screen is saved with no edits, and a value of "1" must survive. The option is put
        ' back to "0" afterwards.
        Session.Company.SetOption("Avalara", "SyncTaxAsLine", "1")
        Dim Config As New ConfigAvalara
        Config.User = User
        Show(Config)
        Config.EditButton = True
        Config.SaveButton = True
        Assert.AreEqual("1", App.OpenCompanyConnectionInformation(CompanyID).GetOption("Avalara", "SyncTaxAsLine"))
        Session.Company.SetOption("Avalara", "SyncTaxAsLine", "0")
    End Sub

    <Test>
    Public Sub ConfigAddressPanelShowsAndSavesTheCountryMethods()
        ' The option holds one "code," entry per line, each ending in CRLF, so this value yields
        ' two grid rows: US and CA.
        Session.Company.SetOption("CustomerInfo", "AddressValidation", "US," & vbCrLf & "CA," & vbCrLf)
        Dim Panel As New ConfigAddressPanel
        Panel.User = User
        Show(Panel)
        ' GetConfigInfo fills the grid. After the second row is deleted, SaveConfigInfo must write
        ' only the remaining row, in the same "US," & CRLF form.
        Panel.GetConfigInfo()
        Dim Table = CType(Child(Of DevExpress.XtraGrid.GridControl)(Panel, "CountryGrid").DataSource, DataTable)
        Assert.AreEqual(2, Table.Rows.Count)
        Table.Rows(1).Delete()
        Panel.SaveConfigInfo()
        Assert.AreEqual("US," & vbCrLf, App.OpenCompanyConnectionInformation(CompanyID).GetOption("CustomerInfo", "AddressValidation"))
    End Sub

    <Test>
    Public Sub ButtonBarShowsAButtonPerWorkflowStatus()
        Dim Status = "ST" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Status 'A' is inserted only if it is not already there, so repeated runs and the next
        ' test can share it. Each order status gets a unique description of "ST" plus 6 hex
        ' digits.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbWorkFlowStatus (WorkFlowStatus, SortOrder) SELECT 'A', 1 WHERE NOT EXISTS (SELECT * FROM tbWorkFlowStatus WHERE WorkFlowStatus = 'A');" &
                "INSERT INTO tbOrderWorkFlowStatus (GUIDOrderWorkFlowStatus, Description, WorkFlowStatus) VALUES (NEWID(), @p0, 'A')", Status)
        Dim Bars = CType(Interop.NewOrderManagementBars(Session), OrderManagementBars)
        Dim Bar = Show(New ButtonBarControl)
        ' The bar is loaded by the fixed GUID constant for the workflow-status system bar. Its
        ' entries then include the status just inserted.
        Bar.DataSource = Bars.LoadSystemBar(New Guid(OrderManagementBars.GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES))
        ' There must be one button for each data-source entry, and one of the captions must be the
        ' new status.
        Assert.AreEqual(Bar.DataSource.Count, Bar.ButtonCount)
        Assert.That(Enumerable.Range(0, Bar.ButtonCount).Select(Function(I) CType(Bar.Buttons(I), ButtonBarItemControl).Caption), Has.Member(Status))
    End Sub

    <Test>
    Public Sub ButtonBarFollowsAButtonMovedInItsBar()
        Dim Status = "ST" & Guid.NewGuid().ToString("N").Substring(0, 6)
        ' Two statuses are added, Status and Status & "B", so the bar has at least two entries to
        ' reorder.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbWorkFlowStatus (WorkFlowStatus, SortOrder) SELECT 'A', 1 WHERE NOT EXISTS (SELECT * FROM tbWorkFlowStatus WHERE WorkFlowStatus = 'A');" &
                "INSERT INTO tbOrderWorkFlowStatus (GUIDOrderWorkFlowStatus, Description, WorkFlowStatus) VALUES (NEWID(), @p0, 'A'), (NEWID(), @p1, 'A')", Status, Status & "B")
        Dim Bars = CType(Interop.NewOrderManagementBars(Session), OrderManagementBars)
        Dim Bar = Show(New ButtonBarControl)
        Bar.DataSource = Bars.LoadSystemBar(New Guid(OrderManagementBars.GUIDDOCUMENTMGMTBAR_WORKFLOW_STATUSES))
        ' The last entry is moved to index 0 within the data source itself. Button 0's caption
        ' must follow without DataSource being assigned again.
        Bar.DataSource.ButtonSetIndexOf(Bar.DataSource(Bar.DataSource.Count - 1), 0)
        Assert.AreEqual(Bar.DataSource(0).Description, CType(Bar.Buttons(0), ButtonBarItemControl).Caption)
    End Sub

    <Test>
    Public Sub InvVoidShowsAPostedSessionAndVoidsIt()
        Dim RegNumber As Integer = NextRegNumber()
        ' The register, transaction and detail share RegNumber and transaction number 1, and all
        ' are marked posted. @p1 is today's date and @p2 is the logon that opened the register.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbINVRegister (GUIDINVRegister, RegNumber, RegDate, TransactionDate, Source, OpenedBy, PostedToINV) VALUES (NEWID(), @p0, @p1, @p1, 'A', @p2, 1);" &
                "INSERT INTO tbINVTransaction (GUIDINVTransaction, RegNumber, TransactionNumber, DocumentType, PostedToINV) VALUES (NEWID(), @p0, 1, 'A', 1);" &
                "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, ProductID, Quantity, Unit, TransactionDate, PostedToINV) VALUES (NEWID(), @p0, 1, 'A', 'VOID1', 3, 'ea', @p1, 1)", RegNumber, Today, Logon)
        Dim Void As New InvVoid
        Void.User = User
        ' The screen reports errors through this event rather than throwing them, so they are
        ' written out to show why a test fails.
        AddHandler Void.Exception, Sub(Ex) Console.WriteLine(Ex.ToString())
        Show(Void)
        Child(Of TextBox)(Void, "txtSession").Text = CStr(RegNumber)
        ' Validating the form raises the session box's validation, which loads the register's
        ' lines into the grid.
        Void.FindForm().ValidateChildren()
        Dim Lines = CType(Child(Of DevExpress.XtraGrid.GridControl)(Void, "TransactionGrid").DataSource, DataTable)
        Assert.AreEqual("VOID1", Lines.Rows(0)("ProductID"))
        ' The Void button asks for confirmation, which is answered Yes. The register must then
        ' have a VoidedDate that is a Date, not a database null.
        Answering(DialogResult.Yes, Sub() CType(Child(Of ToolStrip)(Void, "ToolStrip1").Items("btnVoid"), ToolStripButton).PerformClick())
        Assert.IsInstanceOf(Of Date)(Session.Connections.ReturnValue("SELECT VoidedDate FROM tbINVRegister WHERE RegNumber = " & RegNumber, "VoidedDate"))
    End Sub

    <Test>
    Public Sub TrackAndTraceTracesALotAndSavesTheTrace()
        Dim Product = Guid.NewGuid(), Lot = Guid.NewGuid(), ProductID = "TT" & Product.ToString("N").Substring(0, 8)
        ' The product has one lot, "LOT-7", with a posted receipt of 5 that the trace should find.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Unit) VALUES (@p0, @p2, 'Traced item', 'ea');" &
                "INSERT INTO tbINVLotSerial (GUIDINVLotSerial, GUIDProduct, Number) VALUES (@p1, @p0, 'LOT-7');" &
                "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, GUIDProduct, GUIDINVLotSerial, Quantity, TransactionDate, PostedToINV) VALUES (NEWID(), @p4, 1, 'R', @p0, @p1, 5, @p3, 1)", Product, Lot, ProductID, Today, NextRegNumber())
        Dim Trace As New TrackAndTrace
        Trace.User = User
        Show(Trace)
        ' An empty ID starts a new trace, and unlocking it lets the search fields be filled in.
        Trace.LoadTrace("")
        Trace.Locked = False
        Child(Of TextBox)(Trace, "ProductID").Text = ProductID
        Child(Of TextBox)(Trace, "LotNumber").Text = "LOT-7"
        Child(Of ComboBox)(Trace, "TrackTraceCombo").Text = "Track and Trace"
        ' Refresh runs the trace. The single receipt must give one row with a quantity of 5.
        Child(Of ToolStrip)(Trace, "ToolStrip").Items("btnRefresh").PerformClick()
        Dim Lines = CType(Child(Of DataGridView)(Trace, "TraceGridView").DataSource, DataTable)
        Assert.AreEqual(1, Lines.Rows.Count)
        Assert.AreEqual(5D, CDec(Lines.Rows(0)("Qty")))
        ' SaveTrace returns True on success. One detail row must then be joined to a trace header
        ' for this lot.
        Assert.IsTrue(Trace.SaveTrace())
        Assert.AreEqual(1, Session.Connections.ReturnDataTable("SELECT d.GUIDRecord FROM tbINVLotSerialTraceDetail d INNER JOIN tbINVLotSerialTrace t ON t.GUIDINVLotSerialTrace = d.GUIDINVLotSerialTrace WHERE t.GUIDINVLotSerial = '" & Lot.ToString() & "'", "d").Rows.Count)
    End Sub

    <Test>
    Public Sub OrderDetailGridMovesALineUp()
        Dim First = "OA" & Guid.NewGuid().ToString("N").Substring(0, 8), Second = "OB" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The saved order is opened again by its GUID, so the grid works on an order as loaded
        ' from the database.
        Dim Order = CType(Interop.NewSalesOrder3(Session, NewOrder(First, 1D, Second, 2D).GUIDOrder), SalesOrder)
        Dim Grid As New OrderDetailGridComInterop
        Grid.User = User
        Show(Grid)
        Grid.SalesOrder = Order
        ' The second product's line is selected. It is the last line, so IsLastDetail holds before
        ' the move.
        Grid.SalesOrderDetail = Order.SalesOrderDetails.Cast(Of SalesOrderDetail)().Single(Function(D) D.ProductID = Second)
        Assert.IsTrue(Grid.IsLastDetail)
        Grid.MoveUp()
        Assert.IsTrue(Grid.IsFirstDetail)
        ' The order is saved and loaded again. Sorted by LineNumber, it must list Second before
        ' First, which shows that MoveUp renumbered the lines.
        Order.Update()
        Dim Loaded = CType(Interop.NewSalesOrder3(Session, Order.GUIDOrder), SalesOrder)
        Assert.AreEqual({Second, First}, Loaded.SalesOrderDetails.Cast(Of SalesOrderDetail)().OrderBy(Function(D) D.LineNumber).Select(Function(D) D.ProductID).ToArray())
    End Sub

    <Test>
    Public Sub OrderDetailGridKeepsACompletedLineHiddenOnRefresh()
        Dim First = "OC" & Guid.NewGuid().ToString("N").Substring(0, 8), Second = "OD" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Order = CType(Interop.NewSalesOrder3(Session, NewOrder(First, 1D, Second, 2D).GUIDOrder), SalesOrder)
        ' The first line is marked completed only in memory, on the same object the grid is given.
        Order.SalesOrderDetails.Cast(Of SalesOrderDetail)().Single(Function(D) D.ProductID = First).Completed = True
        Dim Grid As New OrderDetailGridComInterop
        Grid.User = User
        Show(Grid)
        Grid.SalesOrder = Order
        ' The filter is set and then RefreshData is called. With the completed line hidden, the
        ' open line is the only one listed.
        Grid.HideCompletedDetails = True
        Grid.RefreshData()
        Grid.SalesOrderDetail = Order.SalesOrderDetails.Cast(Of SalesOrderDetail)().Single(Function(D) D.ProductID = Second)
        ' the open line is the only one listed
        Assert.IsTrue(Grid.IsFirstDetail)
        Assert.IsTrue(Grid.IsLastDetail)
    End Sub

    ' A banded grid's layout as the detail grids save and load it, on a view of two bands: after
    ' the view is changed, loading the saved layout puts each column back in its band at its width.
    <Test>
    Public Sub BandedGridLayoutLoadsIntoItsBandsWithItsWidths()
        Dim View As New OurAdvBandedGridView
        Dim First As New DevExpress.XtraGrid.Views.BandedGrid.GridBand, Second As New DevExpress.XtraGrid.Views.BandedGrid.GridBand
        View.Bands.AddRange({First, Second})
        ' The saved state is A at width 60 in the first band and B at width 90 in the second band.
        Dim A As New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn With {.FieldName = "A", .Visible = True, .Width = 60}
        Dim B As New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn With {.FieldName = "B", .Visible = True, .Width = 90}
        View.Columns.AddRange({A, B})
        First.Columns.Add(A)
        Second.Columns.Add(B)
        Dim Saved = OurAdvBandedGridView.ToXML(View)
        ' Before loading, B is moved into the first band and both widths are set to 10. Loading
        ' must undo both changes.
        B.OwnerBand = First
        A.Width = 10
        B.Width = 10
        OurAdvBandedGridView.FromXml(View, Saved)
        Assert.AreSame(First, A.OwnerBand)
        Assert.AreSame(Second, B.OwnerBand)
        Assert.AreEqual({60, 90}, {A.Width, B.Width})
    End Sub

    <Test>
    Public Sub PicklistShowsItsLineAndSavesThePickedQuantity()
        Dim ProductID = "PK" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Order = NewOrder(ProductID, 4D)
        ' One picklist is built from the order, and Made(0) is that picklist.
        Dim Made = Picklist.CreateAndUpdatePicklists(Session, {Guid.Parse(Order.GUIDOrder)}, "", False)
        Dim Picklists As New PicklistsComInterop
        Show(Picklists)
        ' ShowForPicklist returns True once it has loaded the picklist, and the picklist has the
        ' order's single line.
        Assert.IsTrue(Picklists.ShowForPicklist(Session, Made(0).GUIDPicklist.ToString()))
        Assert.AreEqual(1, Picklists.GetPicklistCount())
        Dim Line = CType(Picklists.PicklistDetail, PicklistDetail)
        Assert.AreEqual(ProductID, Child(Of Label)(Picklists, "ProductIDLabel").Text)
        ' The picked quantity is set on the detail object. UpdateDatabase must save it, which the
        ' test checks by reading the picklist back as a new object.
        Line.QtyPicked = 3D
        Picklists.UpdateDatabase()
        Assert.AreEqual(3D, CType(Interop.NewPicklist(Session, Made(0).GUIDPicklist.ToString()), Picklist).Details(0).QtyPicked)
    End Sub

    <Test>
    Public Sub WarehouseLayoutPanelShowsTheWarehouseLocations()
        Dim Editor As New WarehouseLayoutControl
        Editor.Company = Session.Company
        Show(Editor)
        ' The warehouse is set after the control is shown, so its layout loads into the live
        ' panel.
        Editor.GUIDWarehouse = WarehouseWithLayout()
        Dim Panel = Child(Of WarehouseLayoutPanel)(Editor, "WorkPanel")
        Assert.AreEqual({"A1", "A2"}, Panel.WHLayout.Locations.Select(Function(L) L.Caption).ToArray())
        ' The list holds Packing and Receiving, which the test does not insert, followed by B1,
        ' the only location not yet placed.
        Assert.AreEqual({"Packing", "Receiving", "B1"}, Child(Of ListView)(Editor, "LocationList").Items.Cast(Of ListViewItem)().Select(Function(I) I.Text).ToArray())
        ' Refresh repaints the panel with the loaded layout, so drawing it is exercised too.
        Panel.Refresh()
    End Sub

    <Test>
    Public Sub WarehouseLayoutPanelShowsTheHeatOfPicking()
        Dim Warehouse = WarehouseWithLayout()
        ' A completed picklist ('C') with one detail at A1 gives the heat map one pick to show.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbPicklist (GUIDPicklist, PicklistID, GUIDWarehouse, PicklistStatus, CreatedDate) VALUES (@p0, 'HEAT', @p1, 'C', @p2);" &
                "INSERT INTO tbPicklistDetail (GUIDPicklistDetail, GUIDPicklist, GUIDWHLocation) SELECT NEWID(), @p0, GUIDWHLocation FROM tbWHLocation WHERE GUIDWarehouse = @p1 AND Description = 'A1'", Guid.NewGuid(), Warehouse, Now)
        ' A bare panel is loaded straight from the warehouse and zoomed to fit before heat is
        ' turned on.
        Dim Panel = Show(New WarehouseLayoutPanel)
        Panel.WHLayout.FromWarehouse(Session.Company, Warehouse)
        Panel.ZoomAll()
        Panel.ShowHeat = True
        Dim Started = Now
        ' The heat image is not there at once. This loop pumps messages every 50 ms and gives up
        ' after 5 seconds.
        While Panel.BackgroundImage Is Nothing AndAlso (Now - Started).TotalSeconds < 5
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Dim Heat = CType(Panel.BackgroundImage, Drawing.Bitmap)
        ' A1's nearest path point is turned into panel coordinates and divided by 4 to index the
        ' heat bitmap. For example, a point at (200,40) reads pixel (50,10). That pixel must
        ' differ from the bottom-left corner pixel.
        Dim A1 = Panel.WHLayout.Transform.TransformPoint(Panel.WHLayout.Locations.First(Function(L) L.Caption = "A1").NearestPointOnPath.Point)
        Assert.AreNotEqual(Heat.GetPixel(0, Heat.Height - 1), Heat.GetPixel(CInt(A1.X) \ 4, CInt(A1.Y) \ 4))
    End Sub

    <Test>
    Public Sub ScaleEditorSetsTheLayoutScale()
        Dim Editor As New WarehouseLayoutControl
        Editor.Company = Session.Company
        Show(Editor)
        Editor.GUIDWarehouse = WarehouseWithLayout()
        ' Each tick looks for the scale window, sets its unit to "m" and presses OK, which ends
        ' ShowEditScaleWindow.
        Using Timer As New Timer With {.Interval = 300}
            AddHandler Timer.Tick, Sub()
                                       For Each Window In System.Windows.Forms.Application.OpenForms.OfType(Of ScaleEditWindow)().ToList()
                                           Window.Unit = "m"
                                           Child(Of Button)(Window, "OKButton").PerformClick()
                                       Next
                                   End Sub
            Timer.Start()
            Editor.ShowEditScaleWindow()
        End Using
        Assert.AreEqual("m", Child(Of WarehouseLayoutPanel)(Editor, "WorkPanel").WHLayout.ScaleUnit)
    End Sub

    <Test>
    Public Sub ScaleEditorStaysOpenOnAClearedDistance()
        Dim Editor As New WarehouseLayoutControl
        Editor.Company = Session.Company
        Show(Editor)
        Editor.GUIDWarehouse = WarehouseWithLayout()
        ' The scale is read before the dialog opens, so it can be compared afterwards.
        Dim Scale = Child(Of WarehouseLayoutPanel)(Editor, "WorkPanel").WHLayout.ScaleValue
        ' OK with the distance cleared, then Cancel if the window is still open
        Using Timer As New Timer With {.Interval = 300}
            AddHandler Timer.Tick, Sub()
                                       For Each Window In System.Windows.Forms.Application.OpenForms.OfType(Of ScaleEditWindow)().ToList()
                                           ' Tag marks the first visit. The first tick clears the
                                           ' distance and presses OK. If the window is still open
                                           ' on a later tick, Cancel is pressed, so the scale must
                                           ' be unchanged.
                                           If Window.Tag Is Nothing Then
                                               Window.Tag = "OK"
                                               Child(Of TextBox)(Window, "DistanceText").Text = ""
                                               Child(Of Button)(Window, "OKButton").PerformClick()
                                           Else
                                               Child(Of Button)(Window, "CancelButtonObj").PerformClick()
                                           End If
                                       Next
                                   End Sub
            Timer.Start()
            Editor.ShowEditScaleWindow()
        End Using
        Assert.AreEqual(Scale, Child(Of WarehouseLayoutPanel)(Editor, "WorkPanel").WHLayout.ScaleValue)
    End Sub

    <Test>
    Public Sub WarehouseLayoutEditorSavesTheEditedLayout()
        Dim Warehouse = WarehouseWithLayout()
        Dim Editor As New WarehouseLayoutControl
        Editor.Company = Session.Company
        Show(Editor)
        Editor.GUIDWarehouse = Warehouse
        ' edited as the drawing tools do: an aisle drawn on from the first one's end, B1 placed by it
        Dim Layout = Child(Of WarehouseLayoutPanel)(Editor, "WorkPanel").WHLayout
        ' The new aisle runs from the first aisle's end at (100,0) to (100,100). B1 is placed
        ' beside it at (105,50).
        Layout.Add(New ArrowCanvasItem(Layout) With {.BeginPoint = New Drawing.PointF(100, 0), .EndPoint = New Drawing.PointF(100, 100)})
        Layout.Add(New WHLocationCanvasItem(Layout, New Drawing.PointF(105, 50), Layout.Font, Layout.WHLocationRecords.Single(Function(R) R.Description = "B1")))
        ' Saving must clear Dirty.
        Editor.Save()
        Assert.IsFalse(Editor.Dirty)
        ' opened again on the warehouse as read afresh from the database
        Session.Company.RefreshInPlace()
        Dim Again As New WarehouseLayoutControl
        Again.Company = Session.Company
        Show(Again)
        Again.GUIDWarehouse = Warehouse
        Dim Saved = Child(Of WarehouseLayoutPanel)(Again, "WorkPanel").WHLayout
        Assert.AreEqual(2, Saved.Arrows.Count)
        Assert.AreEqual({"A1", "A2", "B1"}, Saved.Locations.Select(Function(L) L.Caption).ToArray())
    End Sub

End Class
