Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces

' The web-store sync from the start for the store connectors that speak XML, XML-RPC and SOAP, each
' against its store in the store stand-in (stubs/StoreServer, which .ci/run starts, on
' STORESERVER_PORT, answering from STORESERVER_DATA, writing uploads to STORESERVER_UPLOADS). The
' template's URL points the connector at the stand-in; its mapping is its store type's defaults.
<TestFixture>
Public Class ConnectorXmlTests

    Private Const StorePassword As String = "secret"
    ' The company, the template a user makes and the sync run are ConnectorTests'.
    Private ReadOnly Connectors As New ConnectorTests
    Private ReadOnly Port As String = If(Environment.GetEnvironmentVariable("STORESERVER_PORT"), "8091")
    Private ReadOnly Uploads As String = If(Environment.GetEnvironmentVariable("STORESERVER_UPLOADS"), IO.Path.Combine(IO.Path.GetTempPath(), "storeserver-uploads"))
    Private ReadOnly Data As String = If(Environment.GetEnvironmentVariable("STORESERVER_DATA"), IO.Path.Combine(IO.Path.GetTempPath(), "storeserver-data"))
    Private Started As Date

    <OneTimeSetUp>
    Public Sub MakeCompany()
        ' The 3dcart web service of app.config, on this run's port of the store stand-in.
        Dim Settings = LoadSettings()
        Settings("ThreeDCartServiceURL") = (New UriBuilder(CStr(Settings("ThreeDCartServiceURL"))) With {.Port = CInt(Port)}).ToString()
        Connectors.MakeCompany()
        Using Cn = Connectors.App.OpenCompanyConnectionInformation(ConnectorTests.CompanyID).OpenDBConnectionADODotNet()
            ' The customers that the syncs of the stores with a customer download make, and the buyers of
            ' the other stores' orders, by the IDs that the templates map.
            Exec(Cn, "DELETE FROM tbCustomer WHERE CustId IN ('91', '92', '93', '55', '56', '11', '12', '7', '8')")
            For Each Buyer In {"ann_lee", "bo_diaz", "Ann Lee", "Bo Diaz"}
                Exec(Cn, "DELETE FROM tbCustomer WHERE CustId = @p0; INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName) VALUES (NEWID(), @p0, @p0)", Buyer)
            Next
            ' The stores' products, on the web and kept without stock.
            For Each SKU In {"WIDGET-1", "GADGET-2", "GADGET-2-BLUE"}
                Exec(Cn, "DELETE FROM tbProduct WHERE ProductID = @p0; INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, Unit, Status, AvailOnWeb) VALUES (NEWID(), @p0, @p0, 0, 'EA', 1, 1)", SKU)
            Next
        End Using
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        Connectors.CloseApplication()
    End Sub

    ''' <summary>
    ''' Makes a new template of a store type as a user does (its store type's defaults, the URL,
    ''' account and the options given as "Group|Option|Value"), runs a sync from the start and
    ''' returns its log. The template ID is the store type's (its first 15 letters, all a template ID holds).
    ''' </summary>
    Public Function Sync(FileType As String, UrlPath As String, Secret As String, ParamArray Options() As String) As List(Of String)
        Started = Date.Now
        Connectors.MakeTemplate(FileType, UrlPath, "api", Secret, "", {"Inventory|ExportInventory|True", "Shipment|ExportShipments|True", "Order|ExportStatusChanges|True"}.Concat(Options).ToArray())
        Return RunSync(UCase(Left(FileType, 15)))
    End Function

    ''' <summary>Runs a sync of a template from the start, as the host's sync window does, and returns its log.</summary>
    Public Function RunSync(TemplateID As String) As List(Of String)
        Return Connectors.Sync(TemplateID)
    End Function

    ''' <summary>
    ''' Ships and completes the store's first order (one package, tracking number 1Z999, or one
    ''' package per tracking number given) and syncs again, so the shipment and the status change go
    ''' up; returns the log of that sync.
    ''' </summary>
    Private Function ShipFirstOrder(Store As String, ParamArray Tracking() As String) As List(Of String)
        Using Cn = Connectors.App.OpenCompanyConnectionInformation(ConnectorTests.CompanyID).OpenDBConnectionADODotNet()
            Dim GUIDShipment = Guid.NewGuid()
            Exec(Cn, "INSERT INTO tbShipment (GUIDShipment, ShipmentNumber, ShipmentStatus, ShipmentDate, Carrier) VALUES (@p0, 1, 'S', GETDATE(), 'UPS')", GUIDShipment)
            Exec(Cn, "INSERT INTO tbShipmentOrder (GUIDShipmentOrder, GUIDShipment, GUIDOrder) SELECT TOP 1 NEWID(), @p0, o.GUIDOrder FROM tbOrders o INNER JOIN tbImport i ON i.GUIDTemplate = o.GUIDTemplate WHERE i.TemplateID = @p1 ORDER BY o.WebOrderNumber", GUIDShipment, UCase(Left(Store, 15)))
            For Each Number In If(Tracking.Length = 0, {"1Z999"}, Tracking)
                Exec(Cn, "INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, PackageID, CarrierPackageID, Voided) VALUES (NEWID(), @p0, 1, '1', @p1, 0)", GUIDShipment, Number)
            Next
            Exec(Cn, "UPDATE tbOrders SET Completed = 1, UpdatedDate = GETDATE() WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbShipmentOrder WHERE GUIDShipment = @p0)", GUIDShipment)
        End Using
        Dim Notes = RunSync(UCase(Left(Store, 15)))
        CollectionAssert.Contains(Notes, "Complete", String.Join(vbLf, Notes))
        Return Notes
    End Function

    ''' <summary>The sync ran to its end without errors and brought the store's two orders in.</summary>
    Private Sub AssertSynced(Notes As List(Of String), Store As String)
        CollectionAssert.Contains(Notes, "Complete", String.Join(vbLf, Notes))
        Assert.AreEqual(2, OrderCount(Store), String.Join(vbLf, Notes))
    End Sub

    Public Function OrderCount(Store As String) As Integer
        Return Connectors.Count("SELECT COUNT(*) FROM tbOrders WHERE " & ConnectorTests.TemplateOrders, UCase(Left(Store, 15)))
    End Function

    ''' <summary>The uploads that the stand-in recorded for a store since the test's template was made, as text.</summary>
    Private Function Uploaded(Store As String) As String
        Return String.Join(vbLf, IO.Directory.GetFiles(Uploads, Store & "-*.txt").Where(Function(F) IO.File.GetLastWriteTime(F) >= Started).Select(Function(F) IO.File.ReadAllText(F)))
    End Function

    ' An order placed after the template was made, by a new customer, comes in on the next sync
    ' with its line and its customer, whom the sync downloads.
    <Test>
    Public Sub VolusionSyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Folder = IO.Path.Combine(Data, "volusion")
        IO.File.Delete(IO.Path.Combine(Folder, "Orders", "5003.xml"))
        Dim Notes = Sync("Volusion", "volusion/", StorePassword, "Source|LastOrder|5000")
        AssertSynced(Notes, "volusion")
        StringAssert.Contains("<StockStatus>", Uploaded("volusion"), String.Join(vbLf, Notes))
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Orders", "5003.xml"), IO.File.ReadAllText(IO.Path.Combine(Folder, "Orders", "5002.xml")).Replace("5002", "5003").Replace(">92<", ">93<"))
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Customers", "93.xml"), IO.File.ReadAllText(IO.Path.Combine(Folder, "Customers", "92.xml")).Replace("92", "93").Replace("Bo<", "Cy<"))
        Notes = ShipFirstOrder("volusion")
        StringAssert.Contains("1Z999", Uploaded("volusion"), String.Join(vbLf, Notes))
        Using Cn = Connectors.App.OpenCompanyConnectionInformation(ConnectorTests.CompanyID).OpenDBConnectionADODotNet()
            Assert.AreEqual(1, CInt(Scalar(Cn, "SELECT COUNT(*) FROM tbOrders o INNER JOIN tbOrderDetail d ON d.GUIDOrder = o.GUIDOrder INNER JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer WHERE o.WebOrderNumber = '5003' AND d.ProductID = 'GADGET-2' AND c.CustId = '93' AND c.CompanyName = 'Cy Diaz'")), String.Join(vbLf, Notes))
        End Using
    End Sub

    Private Const Since As String = "Source|LastOrderTimestamp|2026-11-01 00:00:00Z"
    ' Stores whose shipments name the order lines send the ordered quantities of the lines not packed.
    Private Const ByOrderedLines As String = "Shipment|DefaultItemSource|2"

    <Test>
    Public Sub CoreCommerceSyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Notes = Sync("CoreCommerce", "corecommerce/", StorePassword, Since)
        AssertSynced(Notes, "corecommerce")
        StringAssert.Contains("<InventoryLevel>", Uploaded("corecommerce"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("corecommerce")
        StringAssert.Contains("1Z999", Uploaded("corecommerce"), String.Join(vbLf, Notes))
    End Sub

    ' A new template starts at the moment it is made: the store's older orders stay behind.
    <Test>
    Public Sub OverstockNewTemplateLeavesTheOlderOrders()
        Dim Notes = Sync("Overstock", "overstock/", StorePassword)
        CollectionAssert.Contains(Notes, "Complete", String.Join(vbLf, Notes))
        Assert.AreEqual(0, OrderCount("overstock"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub OverstockSyncDownloadsOrdersAndUploadsAcknowledgmentsStockAndShipments()
        Dim Notes = Sync("Overstock", "overstock/", StorePassword, Since, ByOrderedLines)
        AssertSynced(Notes, "overstock")
        StringAssert.Contains("<ProcessingOrders><InvoiceLineId>", Uploaded("overstock"), String.Join(vbLf, Notes))
        StringAssert.Contains("<OptionSku>8841002-1</OptionSku>", Uploaded("overstock"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("overstock")
        StringAssert.Contains("1Z999", Uploaded("overstock"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub EbaySyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Notes = Sync("Ebay", "ebay/", StorePassword, Since, "Source|Token|" & StorePassword, ByOrderedLines)
        AssertSynced(Notes, "ebay")
        StringAssert.Contains("ReviseInventoryStatus", Uploaded("ebay"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("ebay")
        StringAssert.Contains("1Z999", Uploaded("ebay"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub AmazonSyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Notes = Sync("Amazon", "amazon/", StorePassword, Since, ByOrderedLines)
        AssertSynced(Notes, "amazon")
        StringAssert.Contains("SubmitFeed", Uploaded("amazon"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("amazon")
        StringAssert.Contains("1Z999", Uploaded("amazon"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub ThreeDCartSyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Notes = Sync("3dcart", "3dcart/", StorePassword, Since)
        AssertSynced(Notes, "3dcart")
        StringAssert.Contains("<updateProductInventory", Uploaded("3dcart"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("3dcart")
        StringAssert.Contains("<tracking>1Z999</tracking>", Uploaded("3dcart"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub MagentoSyncDownloadsOrdersAndUploadsStockShipmentsAndStatus()
        Dim Notes = Sync("Magento", "magento/", StorePassword)
        AssertSynced(Notes, "magento")
        StringAssert.Contains("inventory", Uploaded("magento"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("magento")
        StringAssert.Contains("1Z999", Uploaded("magento"), String.Join(vbLf, Notes))
        StringAssert.Contains("sales_order.addComment", Uploaded("magento"), String.Join(vbLf, Notes))
    End Sub

    ' Each package of an order shipped in two becomes a shipment of its own, with its tracking number.
    <Test>
    Public Sub MagentoUploadsTheTrackingOfEachPackage()
        Dim Notes = Sync("Magento", "magento/", StorePassword)
        AssertSynced(Notes, "magento")
        Notes = ShipFirstOrder("magento", "1Z997", "1Z998")
        StringAssert.Contains("1Z997", Uploaded("magento"), String.Join(vbLf, Notes))
        StringAssert.Contains("1Z998", Uploaded("magento"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub BigCommerceXmlSyncDownloadsOrders()
        Dim Notes = Sync("BigCommerce", "bigcommerce/xml.php", StorePassword)
        AssertSynced(Notes, "bigcommerce")
    End Sub

    <Test>
    Public Sub AspDotNetStorefrontSyncDownloadsOrdersAndUploadsStockAndShipments()
        Dim Notes = Sync("AspDotNetStorefront", "aspdotnetstorefront/", StorePassword)
        AssertSynced(Notes, "aspdotnetstorefront")
        StringAssert.Contains("<Inventory>", Uploaded("aspdotnetstorefront"), String.Join(vbLf, Notes))
        Notes = ShipFirstOrder("aspdotnetstorefront")
        StringAssert.Contains("1Z999", Uploaded("aspdotnetstorefront"), String.Join(vbLf, Notes))
    End Sub

    ' ImportOrdersFromXML asks the store's import web service (DoIt) for its new orders: an order
    ' flagged new comes back as XML, the others do not; a wrong password gets the store's error.
    <Test>
    Public Sub AspDotNetStorefrontGetXmlReturnsTheNewOrders()
        Dim Folder = IO.Path.Combine(Data, "aspdotnetstorefront", "Orders"), Url = "http://127.0.0.1:" & Port & "/aspdotnetstorefront/"
        IO.File.WriteAllText(IO.Path.Combine(Folder, "4003.xml"), IO.File.ReadAllText(IO.Path.Combine(Folder, "4002.xml")).Replace(">4002<", ">4003<").Replace("</Order>", "<IsNew>1</IsNew></Order>"))
        Try
            Dim Xml = ImportOrdersFromXML.GetXml("AspDotNetStorefront", Url, "api", StorePassword)
            StringAssert.Contains("<OrderNumber>4003</OrderNumber>", Xml)
            StringAssert.DoesNotContain("<OrderNumber>4001</OrderNumber>", Xml)
            StringAssert.StartsWith("<Error Message=""Invalid username or password.""", ImportOrdersFromXML.GetXml("AspDotNetStorefront", Url, "api", "wrong"))
        Finally
            IO.File.Delete(IO.Path.Combine(Folder, "4003.xml"))
        End Try
    End Sub

    ' A wrong account, where the store's refusal takes a path of its own: Overstock's authorization
    ' gate (a new key that waits for the merchant), Magento's XML-RPC fault, the MWS client's
    ' refused signature and the error that 3dcart answers in its result.
    <Test>
    Public Sub OverstockWithAnUnknownKeyIsNotAuthorized()
        Dim Notes = Sync("Overstock", "overstock/", "wrong", Since)
        Assert.AreEqual(0, OrderCount("overstock"))
        Assert.IsTrue(Notes.Any(Function(N) N.StartsWith("Not yet authorized by web store.")), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub MagentoRefusesAWrongPasswordWithAFault()
        Dim Notes = Sync("Magento", "magento/", "wrong")
        Assert.AreEqual(0, OrderCount("magento"))
        Assert.IsTrue(Notes.Any(Function(N) N.StartsWith("XML-RPC webservice returned error")), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub AmazonRefusesAWrongSecretKey()
        Dim Notes = Sync("Amazon", "amazon/", "wrong", Since)
        Assert.AreEqual(0, OrderCount("amazon"))
        Assert.IsTrue(Notes.Any(Function(N) N.StartsWith("The request signature we calculated does not match")), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub ThreeDCartRefusesAWrongUserKey()
        Dim Notes = Sync("3dcart", "3dcart/", "wrong", Since)
        Assert.AreEqual(0, OrderCount("3dcart"))
        Assert.IsTrue(Notes.Any(Function(N) N.StartsWith("3dcart returned error 1: Invalid user key.")), String.Join(vbLf, Notes))
    End Sub

End Class
