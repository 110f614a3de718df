Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces

' The REST store connectors, each synced from the start through ComInterop against its stand-in in
' stubs/StoreServer (which .ci/run starts; it writes each upload it takes to STORESERVER_UPLOADS).
' A web store template per connector points at the stand-in through its URL and maps the store's
' own order XML to the order columns of the company's web document.
<TestFixture>
Public Class ConnectorTests

    Public Const CompanyID As String = "TEST"
    Public Const Logon As String = "CON"
    Public Const Password As String = "pw3"
    Public Interop As ComInterop
    Public App As Application
    Private ReadOnly Port As Integer = CInt(If(Environment.GetEnvironmentVariable("STORESERVER_PORT"), "8091"))
    Private ReadOnly Uploads As String = If(Environment.GetEnvironmentVariable("STORESERVER_UPLOADS"), IO.Path.Combine(IO.Path.GetTempPath(), "storeserver-uploads"))

    <OneTimeSetUp>
    Public Sub MakeCompany()
        Interop = New ComInterop
        App = Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", MakeInstallationFolder("ConnectorTests", CompanyID)), ENAllocApplicationLicense.ALLOCATION)
        AddUser(App, CompanyID, Logon, Password)
        Exec("DELETE FROM tbOrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbOrders WHERE " & WebShopOrders & "); DELETE FROM tbOrders WHERE " & WebShopOrders)
        Exec("DELETE FROM tbCustomer WHERE CustId = 'WEBSHOP'; INSERT INTO tbCustomer (GUIDCustomer, CustId, CompanyName) VALUES (NEWID(), 'WEBSHOP', 'Web shoppers')")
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

    ' The columns each store's order fields are mapped to, in the order of the Selects given to MakeTemplate.
    Private Shared ReadOnly Columns As String() = {"tbOrders.WebOrderNumber", "tbOrders.WebOrderID", "tbOrders.OrderDate", "tbOrders.CustomerID",
                                                  "tbOrderDetail.VendorProductID", "tbOrderDetail.DisplayQtyOrdered", "tbOrderDetail.DisplayPrice", "tbOrderDetail.LineID", "tbOrders.Reference2"}

    Public Const WebShopOrders As String = "GUIDCustomer IN (SELECT GUIDCustomer FROM tbCustomer WHERE CustId = 'WEBSHOP')"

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

    Public Function Count(Sql As String) As Integer
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Using Cmd As New SqlCommand(Sql, Cn)
                Return CInt(Cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Makes the template FileType (its ID) at the stand-in's Url (a path on the store server, or
    ''' ":1/..." for the port + 1) with the store account. Orders are the nodes at OrderPath and
    ''' lines at LinePath below them; Selects are the XPaths of the order number, ID and date and the
    ''' line's SKU, quantity, price and ID, and optionally the order's Reference2. Orders are asked
    ''' for since a timestamp or since order number 0, as the store type syncs.
    ''' </summary>
    Public Sub MakeTemplate(FileType As String, Url As String, Username As String, StorePassword As String,
                             OrderPath As String, LinePath As String, ParamArray Selects() As String)
        Dim TemplateID = UCase(Left(FileType, 15))
        For Each Table In {"tbImport", "tbImportSourceFile", "tbImportSourceFields", "tbImportTemplateOptions", "tbImportMap", "tbImportTable", "tbImportNamespace"}
            Exec("DELETE FROM " & Table & " WHERE TemplateID = @p0", TemplateID)
        Next
        Exec("DELETE FROM tbOrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbOrders WHERE " & WebShopOrders & "); DELETE FROM tbOrders WHERE " & WebShopOrders)
        Dim PortOffset = If(Url.StartsWith(":"), CInt(Url.Substring(1, 1)), 0)
        Exec("INSERT INTO tbImport (GUIDTemplate, TemplateID, TemplateName, Description, DocumentID, [Add], [Update], UpdateWithBlanks, Active) VALUES (NEWID(), @p0, @p0, @p0, 'web', 1, 1, 0, 1)", TemplateID)
        Exec("INSERT INTO tbImportSourceFile (TemplateID, Source, FileType, FilePath, Username) VALUES (@p0, 0, @p1, @p2, @p3)", TemplateID, FileType,
             "http://127.0.0.1:" & (Port + PortOffset) & "/" & If(PortOffset > 0, Url.Substring(3), Url), Username)
        For Each OptionRow In {"Order|ImportOrders|True", "Shipment|ExportItems|True", "Inventory|ExportInventory|True", "Shipment|ExportShipments|True", "Order|ExportStatusChanges|True",
                               "Source|LastOrderTimestamp|2026-01-01 00:00:00Z", "Source|LastOrder|0"}
            Dim Parts = OptionRow.Split("|"c)
            Exec("INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], [Value]) VALUES (@p0, @p1, @p2, @p3)", TemplateID, Parts(0), Parts(1), Parts(2))
        Next
        Exec("INSERT INTO tbImportNamespace (TemplateID, SubdocumentID, Source, Prefix, URI) VALUES (@p0, 'order', 0, 'a', 'http://www.acctivate.com/xmlschema/')", TemplateID)
        Exec("INSERT INTO tbImportTable (TemplateID, SubdocumentID, Source, TableName, XPath) VALUES (@p0, 'order', 0, 'tbOrders', @p1), (@p0, 'order', 0, 'tbOrderDetail', @p2)", TemplateID, OrderPath, LinePath)
        For i = 0 To Columns.Length - 1
            ' Every order goes to the customer WEBSHOP (a:Split makes a node of the text).
            Dim Select_ = If(i = 3, "a:Split('WEBSHOP', ',')", If(i > 3, If(i > Selects.Length, "", Selects(i - 1)), Selects(i)))
            If Select_ = "" Then Continue For
            Exec("INSERT INTO tbImportSourceFields (TemplateID, SubdocumentID, Source, Name, Match, [Select], Active) VALUES (@p0, 'order', 0, @p1, @p2, @p3, 1)",
                 TemplateID, Columns(i), If(Columns(i).StartsWith("tbOrders."), OrderPath, OrderPath & "/" & LinePath), Select_)
            Exec("INSERT INTO tbImportMap (TemplateID, SubdocumentID, Source, SourceField, Destination) VALUES (@p0, 'order', 0, @p1, @p1)", TemplateID, Columns(i))
        Next
        Using AppUser = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True)
            Using Session = AppUser.OpenSession()
                ' The password is kept as the template keeps it (encrypted).
                Dim Template = DirectCast(Interop.NewShoppingCartTemplate2(Session, TemplateID), ShoppingCartTemplate)
                Template.Password = StorePassword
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
    ''' Syncs the template: two orders come down; then, with the first line of the first order
    ''' shipped in a package with a new tracking number and that order completed, a second sync
    ''' uploads. Returns the uploads the stand-in recorded for the store.
    ''' </summary>
    Private Function SyncTwice(TemplateID As String, Store As String) As List(Of String)
        Dim Start = Date.UtcNow.AddSeconds(-1), Tracking = "1Z" & Now.Ticks
        Dim Notes = Sync(TemplateID)
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbOrders WHERE " & WebShopOrders), String.Join(vbLf, Notes))
        Assert.AreEqual("Complete", Notes.Last(), String.Join(vbLf, Notes))
        Exec("DECLARE @Shipment uniqueidentifier = NEWID(), @Order uniqueidentifier, @Detail uniqueidentifier, @Pack uniqueidentifier = NEWID() " &
             "SELECT TOP 1 @Order = o.GUIDOrder, @Detail = d.GUIDOrderDetail FROM tbOrders o INNER JOIN tbOrderDetail d ON d.GUIDOrder = o.GUIDOrder WHERE o." & WebShopOrders & " ORDER BY o.WebOrderNumber " &
             "INSERT INTO tbShipment (GUIDShipment, ShipmentNumber, ShipmentStatus, Carrier, ShipmentDate) VALUES (@Shipment, 'S1', 'S', 'UPS', GETDATE()) " &
             "INSERT INTO tbShipmentOrder (GUIDShipment, GUIDOrder) VALUES (@Shipment, @Order) " &
             "UPDATE tbOrders SET Completed = 1, UpdatedDate = GETDATE() WHERE GUIDOrder = @Order " &
             "INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, CarrierPackageID, Voided) VALUES (@Pack, @Shipment, 1, @p0, 0) " &
             "INSERT INTO tbShipmentItem (GUIDShipmentPack, GUIDOrderDetail, QtyShipped) VALUES (@Pack, @Detail, 1)", Tracking)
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
        MakeTemplate("Shopify", "shopify/admin/", "", "secret", "/orders/order", "line-items/line-item",
                     "order-number", "id", "created-at", "sku", "quantity", "price", "id")
        Dim Sent = SyncTwice("SHOPIFY", "shopify")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("inventory_levels")))
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("fulfillments") AndAlso S.Contains("<id type=""integer"">466157049</id>")))
    End Sub

    <Test>
    Public Sub WooCommerceSyncDownloadsOrdersAndUploads()
        MakeTemplate("WooCommerce", "woocommerce/", "api", "secret", "/root/item", "line_items/item",
                     "number", "id", "date_created", "sku", "quantity", "price", "id")
        Dim Sent = SyncTwice("WOOCOMMERCE", "woocommerce")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("products/batch")))
        Assert.IsTrue(Sent.Any(Function(S) S.StartsWith("PUT") AndAlso S.Contains("completed")))
    End Sub

    <Test>
    Public Sub SparkPaySyncDownloadsOrdersAndUploads()
        MakeTemplate("SparkPay", ":2/", "", "secret", "/root/orders/item", "items/item",
                     "id", "id", "ordered_at", "item_number", "quantity", "price", "id")
        Dim Sent = SyncTwice("SPARKPAY", "sparkpay")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("inventory/set")))
    End Sub

    <Test>
    Public Sub BigCommerceSyncDownloadsOrdersAndUploads()
        MakeTemplate("BigcommerceV2", "bigcommerce/", "api", "secret", "/orders/order", "products/product",
                     "id", "id", "date_created", "sku", "quantity", "base_price", "id", "shipping_addresses/address/id")
        Dim Sent = SyncTwice("BIGCOMMERCEV2", "bigcommerce")
        Assert.IsTrue(Sent.Any(Function(S) S.StartsWith("PUT /bigcommerce/api/v2/products/")))
    End Sub

    ''' <summary>
    ''' ShipStation uploads nothing through the web sync: its one upload, ready-to-ship orders, goes
    ''' through the shipping workstation sync, which the licence (ShipWorkstation) keeps off here.
    ''' </summary>
    <Test>
    Public Sub ShipStationSyncDownloadsOrders()
        MakeTemplate("ShipStation", ":1/", "api", "secret", "/root/orders/item", "items/item",
                     "orderNumber", "orderId", "createDate", "sku", "quantity", "unitPrice", "orderItemId")
        Dim Notes = Sync("SHIPSTATION")
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbOrders WHERE " & WebShopOrders), String.Join(vbLf, Notes))
    End Sub

    <Test>
    Public Sub MagentoV2SyncDownloadsOrdersAndUploads()
        MakeTemplate("MagentoV2", "magento2/", "", "secret", "/root/items/item", "items/item",
                     "increment_id", "entity_id", "created_at", "sku", "qty_ordered", "price", "item_id")
        Dim Sent = SyncTwice("MAGENTOV2", "magento2")
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("/stockItems/")))
        Assert.IsTrue(Sent.Any(Function(S) S.Contains("/comments") AndAlso S.Contains("complete")))
    End Sub

    ''' <summary>BigCommerce by OAuth (X-Auth-Client and X-Auth-Token) sends stock through the v3 catalogue.</summary>
    <Test>
    Public Sub BigCommerceOAuthSyncUploadsStockThroughV3()
        MakeTemplate("BigcommerceV2", "bigcommerce/", "client", "secret", "/orders/order", "products/product",
                     "id", "id", "date_created", "sku", "quantity", "base_price", "id", "shipping_addresses/address/id")
        Exec("INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], [Value]) VALUES ('BIGCOMMERCEV2', 'Source', 'UseOAuth', 'True')")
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
        MakeTemplate(FileType, Url, Username, "wrong", True, "/*", "*", "*", "*", "*", "*", "*", "*", "*") ' nothing is to come down
        Dim Notes = Sync(UCase(FileType))
        Assert.IsTrue(Notes.Any(Function(Note) Note.Contains(Message)), String.Join(vbLf, Notes))
        Assert.AreEqual(0, Count("SELECT COUNT(*) FROM tbOrders WHERE " & WebShopOrders))
    End Sub

End Class
