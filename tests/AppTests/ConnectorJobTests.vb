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
        Store.MakeTemplate("ShipStation", ":1/", "api", "secret", True, "/root/orders/item", "items/item",
                           "orderNumber", "orderId", "createDate", "sku", "quantity", "unitPrice", "orderItemId")
    End Sub

    <Test>
    Public Sub ShipStationDownloadsAnOrderByID()
        Store.MakeTemplate("ShipStation", ":1/", "api", "secret", True, "/root", "items/item",
                           "orderNumber", "orderId", "createDate", "sku", "quantity", "unitPrice", "orderItemId")
        Dim Notes = Store.Sync("SHIPSTATION", "94113593", "OrderID")
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE " & ConnectorTests.WebShopOrders & " AND WebOrderID = '94113593'"), String.Join(vbLf, Notes))
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE " & ConnectorTests.WebShopOrders), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub BigCommerceDownloadsOrdersByNumberRange()
        Store.MakeTemplate("BigcommerceV2", "bigcommerce/", "api", "secret", False, "/orders/order", "products/product",
                           "id", "id", "date_created", "sku", "quantity", "base_price", "id", "shipping_addresses/address/id")
        Dim Notes = Store.Sync("BIGCOMMERCEV2", "101-200", "OrderNumber")
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE " & ConnectorTests.WebShopOrders & " AND WebOrderNumber = '101'"), String.Join(vbLf, Notes))
        Assert.AreEqual(1, Store.Count("SELECT COUNT(*) FROM tbOrders WHERE " & ConnectorTests.WebShopOrders), String.Join(vbLf, Notes))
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

End Class
