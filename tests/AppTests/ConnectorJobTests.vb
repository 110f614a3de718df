Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The store jobs beside the plain sync, each once, on a connector whose stand-in in stubs/StoreServer
' serves it: orders by ID and by number range (the sync entry that takes ranges), and the carrier
' and service codes (the template's code import on the connector that ConnectorState opens). The
' company, templates and syncs are those of ConnectorTests.
<TestFixture>
Public Class ConnectorJobTests

    Private ReadOnly Store As New ConnectorTests

    <OneTimeSetUp>
    Public Sub MakeCompany()
        Store.MakeCompany()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        Store.CloseApplication()
    End Sub

    Private Sub MakeShipStationTemplate()
        Store.MakeTemplate("ShipStation", ":1/", "api", "secret", "")
    End Sub

    <Test>
    Public Sub ShipStationDownloadsAnOrderByID()
        MakeShipStationTemplate()
        Dim Notes = Store.Sync("SHIPSTATION", "94113593", "OrderID")
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderID = '94113593' AND " & ConnectorTests.TemplateOrders, "SHIPSTATION"), String.Join(vbLf, Notes))
        Assert.AreEqual(1, Store.SyncedOrders("SHIPSTATION"), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub BigCommerceDownloadsOrdersByNumberRange()
        Store.MakeTemplate("BigcommerceV2", "bigcommerce/", "api", "secret", "")
        Dim Notes = Store.Sync("BIGCOMMERCEV2", "101-200", "OrderNumber")
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderNumber = '101' AND " & ConnectorTests.TemplateOrders, "BIGCOMMERCEV2"), String.Join(vbLf, Notes))
        Assert.AreEqual(1, Store.SyncedOrders("BIGCOMMERCEV2"), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>Several ranges bring in each range's orders: an open range, or a closed one, followed by another.</summary>
    <TestCase("100-,50")>
    <TestCase("100-101,300")>
    Public Sub BigCommerceDownloadsOrdersByNumberRanges(Ranges As String)
        Store.MakeTemplate("BigcommerceV2", "bigcommerce/", "api", "secret", "")
        Dim Notes = Store.Sync("BIGCOMMERCEV2", Ranges, "OrderNumber")
        Assert.AreEqual(2, Store.SyncedOrders("BIGCOMMERCEV2"), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>A store that sends one order at a time keeps the last order of a range when another range follows.</summary>
    <Test>
    Public Sub VolusionDownloadsOrdersByNumberRanges()
        Store.MakeTemplate("Volusion", "volusion/", "api", "secret", "")
        Dim Notes = Store.Sync("VOLUSION", "5001-5002,4000", "OrderNumber")
        Assert.AreEqual(2, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderNumber IN ('5001', '5002') AND " & ConnectorTests.TemplateOrders, "VOLUSION"), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>A closed range followed by another range goes to the store as groups that bring in the closed range's orders.</summary>
    <Test>
    Public Sub MagentoV2DownloadsOrdersByNumberRanges()
        Store.MakeTemplate("MagentoV2", "magento2/", "", "secret", "")
        Dim Notes = Store.Sync("MAGENTOV2", "000000001-000000002,000000009", "OrderNumber")
        Assert.AreEqual(2, Store.SyncedOrders("MAGENTOV2"), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>The store's two carriers and three services are recorded once, and the template then holds its codes as imported.</summary>
    <Test>
    Public Sub ShipStationCarrierAndServiceCodesComeDown()
        MakeShipStationTemplate()
        Using AppUser = Store.App.OpenUser(ConnectorTests.CompanyID, ConnectorTests.Logon, ConnectorTests.Password, Environment.MachineName, True)
            Using Session = AppUser.OpenSession()
                Dim Template = Store.Interop.NewShoppingCartTemplate2(Session, "SHIPSTATION")
                Dim Connector = Store.Interop.NewConnectorState(Session, Template).OpenConnector()
                Assert.IsTrue(Template.CodesNeedToBeDownloaded(Connector))
                Template.AddCodeConversions(Connector)
                Connector.Close()
                ' Only an import without errors marks the codes as imported.
                Dim Errors = DirectCast(Connector.State.Log, DataExchange.Log).Errors.Cast(Of Data.DataRowView)().Select(Function(R) String.Join(" | ", R.Row.ItemArray))
                Assert.IsFalse(Template.CodesNeedToBeDownloaded(Connector), String.Join(vbLf, Errors))
            End Using
        End Using
        Assert.AreEqual(2, Store.Count("SELECT COUNT(*) FROM tbImportCode WHERE TemplateID = 'SHIPSTATION' AND Code = 'Carrier'"))
        Assert.AreEqual(3, Store.Count("SELECT COUNT(*) FROM tbImportCode WHERE TemplateID = 'SHIPSTATION' AND Code = 'CarrierService' AND WebBaseID IN ('ups', 'fedex')"))
    End Sub

    ''' <summary>
    ''' The buyers named by the orders (WooCommerce's customer_id) come down after them, one request
    ''' each, and are written as customers through the template's customer part.
    ''' </summary>
    <Test>
    Public Sub WooCommerceDownloadsTheCustomersOfItsOrders()
        Store.MakeTemplate("WooCommerce", "woocommerce/", "api", "secret", ConnectorTests.Since)
        Store.Exec("DELETE FROM tbCustomer WHERE CustId IN ('26', '27')")
        Dim Notes = Store.Sync("WOOCOMMERCE")
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbCustomer WHERE CustId = '27' AND CompanyName = 'Bo Diaz' AND City = 'Omaha'"), String.Join(vbLf, Notes))
        Assert.AreEqual(2, Store.Count("SELECT COUNT(*) FROM tbCustomer WHERE CustId IN ('26', '27')"), String.Join(vbLf, Notes))
    End Sub

    ''' <summary>
    ''' eBay without a token: the first sync opens a session and logs the sign-in URL with its ID, and
    ''' downloads nothing; once the user has signed in (here a call to the stand-in's sign-in page),
    ''' the next sync trades the session for a token, keeps it in the template and downloads.
    ''' </summary>
    <Test>
    Public Sub EbayIsAuthorizedThroughTheUsersSignIn()
        Dim XmlStore As New ConnectorXmlTests
        XmlStore.MakeCompany()
        Try
            Dim Notes = XmlStore.Sync("Ebay", "ebay/", "secret", "Source|LastOrderTimestamp|2026-11-01 00:00:00Z")
            Assert.AreEqual(0, XmlStore.OrderCount("ebay"))
            Dim SignIn = Notes.FirstOrDefault(Function(N) N.Contains("SessID="))
            Assert.IsNotNull(SignIn, String.Join(vbLf, Notes))
            Using Client As New Net.WebClient
                Client.DownloadString("http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STORESERVER_PORT"), "8091") & "/ebay/signin?SessID=" & SignIn.Substring(SignIn.IndexOf("SessID=") + 7))
            End Using
            Notes = XmlStore.RunSync("EBAY")
            Assert.AreEqual(2, XmlStore.OrderCount("ebay"), String.Join(vbLf, Notes))
            Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbImportTemplateOptions WHERE TemplateID = 'EBAY' AND [Option] = 'Token' AND [Value] = 'secret'"))
        Finally
            XmlStore.CloseApplication()
        End Try
    End Sub

    ''' <summary>Synced again before the user signs in, eBay opens a new session and logs its sign-in URL again.</summary>
    <Test>
    Public Sub EbaySyncedBeforeTheSignInAsksForItAgain()
        Dim XmlStore As New ConnectorXmlTests
        XmlStore.MakeCompany()
        Try
            XmlStore.Sync("Ebay", "ebay/", "secret", "Source|LastOrderTimestamp|2026-11-01 00:00:00Z")
            Dim Notes = XmlStore.RunSync("EBAY")
            Assert.IsTrue(Notes.Any(Function(N) N.Contains("SessID=")), String.Join(vbLf, Notes))
        Finally
            XmlStore.CloseApplication()
        End Try
    End Sub

End Class
