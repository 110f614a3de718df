Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces

' The REST store connectors, each synced from the start through ComInterop against its stand-in in
' stubs/StoreServer (which .ci/run starts; it writes each upload it takes to STORESERVER_UPLOADS and
' answers from the orders in STORESERVER_DATA). A web store template per connector is made as a user
' makes it and points at the stand-in through its URL; its mapping is its store type's defaults.
<TestFixture>
Public Class ConnectorTests

    Public Const CompanyID As String = "TEST"
    Public Const Logon As String = "CON"
    Public Const Password As String = "pw3"
    Public Interop As ComInterop
    Public App As Application
    Private ReadOnly Port As Integer = CInt(If(Environment.GetEnvironmentVariable("STORESERVER_PORT"), "8091"))
    Private ReadOnly Uploads As String = If(Environment.GetEnvironmentVariable("STORESERVER_UPLOADS"), IO.Path.Combine(IO.Path.GetTempPath(), "storeserver-uploads"))
    Private ReadOnly Data As String = If(Environment.GetEnvironmentVariable("STORESERVER_DATA"), IO.Path.Combine(IO.Path.GetTempPath(), "storeserver-data"))

    <OneTimeSetUp>
    Public Sub MakeCompany()
        Interop = New ComInterop
        App = Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", MakeInstallationFolder("ConnectorTests", CompanyID)), ENAllocApplicationLicense.ALLOCATION)
        AddUser(App, CompanyID, Logon, Password)
        Exec("DELETE FROM tbWarehouse WHERE WarehouseID = 'WEB'; INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, MaintainInventory, Active) VALUES (NEWID(), 'WEB', 'Web', 1, 1)")
        For Each Product In {"WIDGET-1", "GADGET-2"}
            Exec("DELETE FROM tbProduct WHERE ProductID = @p0; INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, Unit, Status) VALUES (NEWID(), @p0, @p0, 1, 'EA', 1); " &
                 "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse) SELECT p.GUIDProduct, w.GUIDWarehouse FROM tbProduct p, tbWarehouse w WHERE p.ProductID = @p0 AND w.WarehouseID = 'WEB'", Product)
        Next
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        If App IsNot Nothing Then App.Close()
    End Sub

    ' The orders of the template whose ID is @p0.
    Public Const TemplateOrders As String = "GUIDTemplate IN (SELECT GUIDTemplate FROM tbImport WHERE TemplateID = @p0)"
    ' A time stamp set back before the stand-in's orders, and the uploads the sync tests turn on.
    Public Const Since As String = "2026-01-01 00:00:00Z"
    Private Shared ReadOnly Exports As String() = {"Inventory|ExportInventory|True", "Shipment|ExportShipments|True", "Shipment|ExportItems|True", "Order|ExportStatusChanges|True"}

    Public Sub Exec(Sql As String, ParamArray Values() As Object)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Using Cmd As New SqlCommand(Sql, Cn)
                For i = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Count(Sql As String, ParamArray Values() As Object) As Integer
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Using Cmd As New SqlCommand(Sql, Cn)
                For i = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Return CInt(Cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>The template's orders that have a line and, as buyer, the store's customer that the sync made or found (with its e-mail).</summary>
    Public Function SyncedOrders(TemplateID As String) As Integer
        Return Count("SELECT COUNT(*) FROM tbOrders o JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer WHERE o." & TemplateOrders &
                     " AND c.Email LIKE '%@example.com' AND EXISTS (SELECT * FROM tbOrderDetail d WHERE d.GUIDOrder = o.GUIDOrder)", TemplateID)
    End Function

    ''' <summary>
    ''' Makes the template FileType (its ID) as a user makes it: a new web template of that store type
    ''' at the stand-in's Url (a path on the store server, or ":1/..." for the port + 1) with the store
    ''' account, its time stamp set to LastOrderTimestamp unless that is "", and the Options given as
    ''' "Group|Option|Value".
    ''' </summary>
    Public Sub MakeTemplate(FileType As String, Url As String, Username As String, StorePassword As String, LastOrderTimestamp As String, ParamArray Options() As String)
        Dim TemplateID = UCase(Left(FileType, 15))
        Exec("DELETE FROM tbOrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbOrders WHERE " & TemplateOrders & "); DELETE FROM tbOrders WHERE " & TemplateOrders, TemplateID)
        For Each Table In {"tbImport", "tbImportSourceFile", "tbImportSourceFields", "tbImportTemplateOptions", "tbImportMap", "tbImportTable", "tbImportNamespace"}
            Exec("DELETE FROM " & Table & " WHERE TemplateID = @p0", TemplateID)
        Next
        Dim PortOffset = If(Url.StartsWith(":"), CInt(Url.Substring(1, 1)), 0)
        Using AppUser = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True)
            Using Session = AppUser.OpenSession()
                Dim Template = Interop.NewShoppingCartTemplate(Session, TemplateID, "web")
                Template.SetSource(Session, FileType)
                Template.Url = "http://127.0.0.1:" & (Port + PortOffset) & "/" & If(PortOffset > 0, Url.Substring(3), Url)
                Template.Username = Username
                Template.Password = StorePassword
                If LastOrderTimestamp <> "" Then Template.LastOrderTimestamp = LastOrderTimestamp
                For Each OptionRow In Options
                    Dim Parts = OptionRow.Split("|"c)
                    Template.SetOption(Parts(0), Parts(1), Parts(2))
                Next
                Template.Update(Session)
            End Using
        End Using
    End Sub

    ''' <summary>Runs a sync of the template from the start (of the orders in Range of Field, if given) and returns its log notes.</summary>
    Public Function Sync(TemplateID As String, Optional Range As String = "", Optional Field As String = "") As List(Of String)
        Using AppUser = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True)
            Dim Job = DirectCast(If(Range = "", Interop.NewWebShoppingCartSync3(AppUser, TemplateID), Interop.NewWebShoppingCartSync(AppUser, {TemplateID}, {Range}, {Field}, False)), WebShoppingCartSync)
            Job.StartSync()
            Dim Until = Now.AddMinutes(2)
            Do While Job.Running AndAlso Now < Until
                Threading.Thread.Sleep(100)
            Loop
            Assert.IsFalse(Job.Running)
            Dim Notes As New List(Of String)
            For i = 0 To Job.LogRowCount - 1
                Dim Time As Date, Line As String = "", Note As String = "", Type As Integer, Ex As Exception = Nothing
                Job.GetLogRow(i, Time, Line, Note, Type, Ex)
                Notes.Add(Note & If(Ex Is Nothing, "", " " & Ex.ToString()))
            Next
            Return Notes
        End Using
    End Function

    ''' <summary>
    ''' Syncs the template: two orders come down with their lines and buyers; then, with the first
    ''' line of the first order shipped in a package with a new tracking number and that order
    ''' completed, a second sync uploads. Returns the uploads the stand-in recorded for the store.
    ''' </summary>
    Private Function SyncTwice(TemplateID As String, Store As String) As List(Of String)
        Dim Start = Date.UtcNow.AddSeconds(-1), Tracking = "1Z" & Now.Ticks
        Dim Notes = Sync(TemplateID)
        Assert.AreEqual(2, SyncedOrders(TemplateID), String.Join(vbLf, Notes))
        Assert.AreEqual("Complete", Notes.Last(), String.Join(vbLf, Notes))
        Exec("DECLARE @Shipment uniqueidentifier = NEWID(), @Order uniqueidentifier, @Detail uniqueidentifier, @Pack uniqueidentifier = NEWID() " &
             "SELECT TOP 1 @Order = o.GUIDOrder, @Detail = d.GUIDOrderDetail FROM tbOrders o INNER JOIN tbOrderDetail d ON d.GUIDOrder = o.GUIDOrder WHERE o." & TemplateOrders & " ORDER BY o.WebOrderNumber " &
             "INSERT INTO tbShipment (GUIDShipment, ShipmentNumber, ShipmentStatus, Carrier, ShipmentDate) VALUES (@Shipment, 'S1', 'S', 'UPS', GETDATE()) " &
             "INSERT INTO tbShipmentOrder (GUIDShipment, GUIDOrder) VALUES (@Shipment, @Order) " &
             "UPDATE tbOrders SET Completed = 1, UpdatedDate = GETDATE() WHERE GUIDOrder = @Order " &
             "INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, CarrierPackageID, Voided) VALUES (@Pack, @Shipment, 1, @p1, 0) " &
             "INSERT INTO tbShipmentItem (GUIDShipmentPack, GUIDOrderDetail, QtyShipped) VALUES (@Pack, @Detail, 1)", TemplateID, Tracking)
        Dim Second = Sync(TemplateID)
        Notes.AddRange(Second)
        Assert.AreEqual("Complete", Second.Last(), String.Join(vbLf, Notes))
        Dim Sent = IO.Directory.GetFiles(Uploads, Store & "-*.txt").Where(Function(F) IO.File.GetLastWriteTimeUtc(F) >= Start).Select(Function(F) IO.File.ReadAllText(F)).ToList()
        Notes.AddRange(Sent)
        Assert.IsTrue(Sent.Any(Function(S) S.Contains(Tracking)), String.Join(vbLf, Notes))
        Return Sent
    End Function

    <Test>
    Public Sub ShopifySyncDownloadsOrdersAndUploads()
        MakeTemplate("Shopify", "shopify/admin/", "", "secret", Since, Exports)
        Dim Sent = SyncTwice("SHOPIFY", "shopify")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("inventory_levels")))
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("fulfillments") AndAlso S.Contains("<id type=""integer"">466157049</id>")))
        ' Each order is saved with the amounts that the order screen's Recompute gives it.
        Using AppUser = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True), Session = AppUser.OpenSession(), Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            For Each Number In {"1001", "1002"}
                Dim Order = CType(Interop.NewSalesOrder3(Session, Scalar(Cn, "SELECT GUIDOrder FROM tbOrders WHERE WebOrderNumber = @p1 AND " & TemplateOrders, "SHOPIFY", Number).ToString()), Documents.SalesOrder)
                Dim Amounts = Function() {Order.SubTotal, Order.TotalAmount, Order.SchedSubTotal}.Concat(Order.SalesOrderDetails.Select(Function(D) CDec(D.Amount))).ToArray()
                Dim Saved = Amounts()
                Order.Recompute()
                Assert.AreEqual(Amounts(), Saved, Number)
                Assert.Greater(Order.SubTotal, 0D, Number)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A new template starts from the moment it was made: its first sync asks for the orders since
    ''' then and gets none of the store's older orders; an order placed later comes in on the next sync.
    ''' </summary>
    <Test>
    Public Sub NewTemplateSyncsTheOrdersPlacedSinceItWasMade()
        MakeTemplate("Shopify", "shopify/admin/", "", "secret", "")
        Dim Notes = Sync("SHOPIFY")
        Assert.IsTrue(Notes.Any(Function(N) N.StartsWith("* Downloading orders since ")), String.Join(vbLf, Notes))
        Assert.AreEqual(0, Count("SELECT COUNT(*) FROM tbOrders WHERE " & TemplateOrders, "SHOPIFY"), String.Join(vbLf, Notes))
        ' Order 1001 placed again now, as 1099.
        Dim Placed = IO.Path.Combine(Data, "shopify", "orders", "1099.xml")
        IO.File.WriteAllText(Placed, IO.File.ReadAllText(IO.Path.Combine(Data, "shopify", "orders", "1001.xml")).Replace("450789469", "450789499").Replace(">1001<", ">1099<").
                             Replace("2026-12-01T10:15:00-05:00", DateTimeOffset.Now.ToString("yyyy-MM-dd'T'HH:mm:sszzz")))
        Try
            Notes = Sync("SHOPIFY")
        Finally
            IO.File.Delete(Placed)
        End Try
        Assert.AreEqual(1, SyncedOrders("SHOPIFY"), String.Join(vbLf, Notes))
        Assert.AreEqual(1, Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderNumber = '1099' AND " & TemplateOrders, "SHOPIFY"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub WooCommerceSyncDownloadsOrdersAndUploads()
        MakeTemplate("WooCommerce", "woocommerce/", "api", "secret", Since, Exports)
        Dim Sent = SyncTwice("WOOCOMMERCE", "woocommerce")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("products/batch")))
        Assert.IsTrue(Sent.Any(Function(S) S.StartsWith("PUT") AndAlso S.Contains("completed")))
    End Sub

    <Test>
    Public Sub SparkPaySyncDownloadsOrdersAndUploads()
        MakeTemplate("SparkPay", ":2/", "", "secret", Since, Exports)
        Dim Sent = SyncTwice("SPARKPAY", "sparkpay")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("inventory/set")))
    End Sub

    <Test>
    Public Sub BigCommerceSyncDownloadsOrdersAndUploads()
        MakeTemplate("BigcommerceV2", "bigcommerce/", "api", "secret", "", Exports)
        Dim Sent = SyncTwice("BIGCOMMERCEV2", "bigcommerce")
        Assert.IsTrue(Sent.Any(Function(S) S.StartsWith("PUT /bigcommerce/api/v2/products/")))
    End Sub

    ''' <summary>
    ''' ShipStation uploads nothing through the web sync: its one upload, ready-to-ship orders, goes
    ''' through the shipping workstation sync, which the licence (ShipWorkstation) keeps off here.
    ''' </summary>
    <Test>
    Public Sub ShipStationSyncDownloadsOrders()
        MakeTemplate("ShipStation", ":1/", "api", "secret", Since)
        Dim Notes = Sync("SHIPSTATION")
        Assert.AreEqual(2, SyncedOrders("SHIPSTATION"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub MagentoV2SyncDownloadsOrdersAndUploads()
        MakeTemplate("MagentoV2", "magento2/", "", "secret", "", Exports)
        Dim Sent = SyncTwice("MAGENTOV2", "magento2")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("/stockItems/")))
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("/comments") AndAlso S.Contains("complete")))
    End Sub

    ''' <summary>
    ''' An order shipped in two shipments of a package each: the first upload creates a store shipment
    ''' for each; when both shipments change and the first package gets a new tracking number, the
    ''' next upload adds tracks to the two store shipments and creates none.
    ''' </summary>
    <Test>
    Public Sub MagentoV2ReuploadOfTwoPackagesCreatesNoShipment()
        MakeTemplate("MagentoV2", "magento2/", "", "secret", "", Exports)
        Dim Notes = Sync("MAGENTOV2")
        Assert.AreEqual(2, SyncedOrders("MAGENTOV2"), String.Join(vbLf, Notes))
        Dim First = Guid.NewGuid(), Second = Guid.NewGuid(), FirstPack = Guid.NewGuid()
        Exec("DECLARE @Order uniqueidentifier, @Detail uniqueidentifier " &
             "SELECT TOP 1 @Order = o.GUIDOrder, @Detail = d.GUIDOrderDetail FROM tbOrders o INNER JOIN tbOrderDetail d ON d.GUIDOrder = o.GUIDOrder WHERE o." & TemplateOrders & " ORDER BY o.WebOrderNumber " &
             "INSERT INTO tbShipment (GUIDShipment, ShipmentNumber, ShipmentStatus, Carrier, ShipmentDate) VALUES (@p1, 'M1', 'S', 'UPS', GETDATE()), (@p2, 'M2', 'S', 'UPS', GETDATE()) " &
             "INSERT INTO tbShipmentOrder (GUIDShipment, GUIDOrder) VALUES (@p1, @Order), (@p2, @Order) " &
             "INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, CarrierPackageID, Voided) VALUES (@p3, @p1, 1, '1ZM1', 0), (NEWID(), @p2, 1, '1ZM2', 0) " &
             "INSERT INTO tbShipmentItem (GUIDShipmentPack, GUIDOrderDetail, QtyShipped) SELECT GUIDShipmentPack, @Detail, 1 FROM tbShipmentPack WHERE GUIDShipment IN (@p1, @p2)",
             "MAGENTOV2", First, Second, FirstPack)
        ' The uploads not among Earlier that created a store shipment (POST .../order/{id}/ship).
        Dim Uploaded = Function() IO.Directory.GetFiles(Uploads, "magento2-*.txt")
        Dim Created = Function(Earlier As String()) Uploaded().Except(Earlier).Count(Function(F) IO.File.ReadAllText(F).Split(CChar(vbLf))(0).EndsWith("/ship"))
        Dim Before = Uploaded()
        Notes = Sync("MAGENTOV2")
        Assert.AreEqual(2, Created(Before), String.Join(vbLf, Notes))
        Exec("UPDATE tbShipmentPack SET CarrierPackageID = '1ZM1B' WHERE GUIDShipmentPack = @p0 UPDATE tbShipment SET UpdatedDate = @p1 WHERE GUIDShipment IN (@p2, @p3)", FirstPack, Now.AddMinutes(1), First, Second)
        Before = Uploaded()
        Notes = Sync("MAGENTOV2")
        Assert.AreEqual("Complete", Notes.Last(), String.Join(vbLf, Notes))
        Assert.AreEqual(0, Created(Before), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>BigCommerce by OAuth (X-Auth-Client and X-Auth-Token) sends stock through the v3 catalogue.</summary>
    <Test>
    Public Sub BigCommerceOAuthSyncUploadsStockThroughV3()
        MakeTemplate("BigcommerceV2", "bigcommerce/", "client", "secret", "", Exports.Concat({"Source|UseOAuth|True"}).ToArray())
        Dim Sent = SyncTwice("BIGCOMMERCEV2", "bigcommerce")
        Assert.IsTrue(Sent.Any(Function(S) S.StartsWith("PUT /bigcommerce/api/v3/catalog/products/")))
    End Sub

    ''' <summary>A wrong password: each store refuses it and the connector reports the refusal its own way.</summary>
    <TestCase("Shopify", "shopify/admin/", "", "Invalid API key or access token")>
    <TestCase("WooCommerce", "woocommerce/", "api", "authentication is incorrect")>
    <TestCase("SparkPay", ":2/", "", "The access token is missing or not valid")>
    <TestCase("BigcommerceV2", "bigcommerce/", "api", "Status returned from web server: 401")>
    <TestCase("ShipStation", ":1/", "api", "ShipStation returned an authentication error")>
    <TestCase("MagentoV2", "magento2/", "", "The consumer isn't authorized")>
    Public Sub WrongPasswordIsRefusedByTheStore(FileType As String, Url As String, Username As String, Message As String)
        MakeTemplate(FileType, Url, Username, "wrong", Since)
        Dim Notes = Sync(UCase(FileType))
        Assert.IsTrue(Notes.Any(Function(Note) Note.Contains(Message)), String.Join(vbLf, Notes))
        Assert.AreEqual(0, Count("SELECT COUNT(*) FROM tbOrders WHERE " & TemplateOrders, UCase(FileType)))
    End Sub

    ''' <summary>
    ''' ResetSource on a saved template whose mapping was edited gives back its store type's default
    ''' tables, source fields and map rows, and the template saves whole.
    ''' </summary>
    <Test>
    Public Sub ResetSourceGivesASavedTemplateItsStoreTypesDefaults()
        MakeTemplate("MagentoV2", "magento2/", "", "secret", "")
        Using AppUser = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True)
            Using Session = AppUser.OpenSession()
                Dim Template = DirectCast(Interop.NewShoppingCartTemplate2(Session, "MAGENTOV2"), ShoppingCartTemplate)
                Template.TableMapTable.Rows(0)("XPath") = "/changed"
                Template.ImportSourceFieldsTable.Rows(0).Delete()
                Template.ImportMapTable.Rows(0).Delete()
                Template.Update(Session)
                Template = DirectCast(Interop.NewShoppingCartTemplate2(Session, "MAGENTOV2"), ShoppingCartTemplate)
                Template.ResetSource(Session, True, True, True, True, True)
                Template.Update(Session)
            End Using
        End Using
        For Each Table In {"Table", "SourceFields", "Map"}
            Assert.AreEqual(Count("SELECT COUNT(*) FROM tbImportDefault" & Table & " WHERE FileType = 'MagentoV2'"), Count("SELECT COUNT(*) FROM Import" & Table & " WHERE TemplateID = 'MAGENTOV2' AND Override = 0"), Table)
            Assert.AreEqual(0, Count("SELECT COUNT(*) FROM Import" & Table & " WHERE TemplateID = 'MAGENTOV2' AND Override = 1"), Table)
        Next
    End Sub

    ' With a key set, a card number still stored as plain digits comes back as it is, beside one
    ' the native connector encrypted.
    <Test>
    Public Sub NativeConnectorReadsPlainAndEncryptedCardNumbers()
        Dim Key = New String("0"c, 62) & "2A"
        Dim Connector As New NativeConnector(New ConnectorState(Nothing, Nothing, IO.Path.GetTempPath()))
        Assert.AreEqual("4111111111111111", Connector.DecryptCCNumber(Key, "4111111111111111"))
        Assert.AreEqual("4111111111111111", Connector.DecryptCCNumber(Key, NativeConnector.EncryptCCNumber(Key, "4111111111111111")))
    End Sub

End Class
