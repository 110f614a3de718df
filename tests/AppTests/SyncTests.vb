Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces

' The web-store sync with a File template (the store is an XML file made here), the inventory
' receipt, product class and alternate-ID imports from a file, a code conversion and a new template, through
' ComInterop against the SQL Server stand-in (stubs/SqlServer, which .ci/run starts), on the
' document definitions that the company database holds.
<TestFixture>
Public Class SyncTests

    ''' <summary>
    ''' TemplateID names the web template that MakeCompany builds. NS is the URI registered for
    ''' prefix 'a' on both template parts, and NewTemplateTakesItsStoreType checks for it as well.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "SYN"
    Private Const Password As String = "pw2"
    Private Const TemplateID As String = "FILETEST"
    Private Const NS As String = "http://www.acctivate.com/xmlschema/"
    Private Interop As ComInterop
    Private App As Application
    ''' <summary>
    ''' Folder is set once. StoreFile is rewritten by every Sync call, and LogDirectory holds the
    ''' last sync's log folder for VerboseSyncWritesTheTemplateSummary.
    ''' </summary>
    Private Folder As String
    Private StoreFile As String
    Private LogDirectory As String

    <OneTimeSetUp>
    Public Sub MakeCompany()
        ' The folder is new on every run, but the company database is not, so the setup below
        ' first deletes what earlier runs left behind.
        Folder = MakeInstallationFolder("SyncTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        StoreFile = IO.Path.Combine(Folder, "store.xml")
        ' The key of the FILETEST tbImport row, new on each run.
        Dim GUIDTemplate = Guid.NewGuid()
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' Clears the three file-import templates and their maps, which are recreated below.
            Exec(Cn, "DELETE FROM tbImport WHERE TemplateID IN ('RECEIPTS', 'CLASSES', 'ALTIDS'); DELETE FROM tbImportMap WHERE TemplateID IN ('RECEIPTS', 'CLASSES', 'ALTIDS')")
            ' Removes FILETEST from all eight template tables, so the inserts below never add a
            ' second copy.
            For Each Table In {"tbImport", "tbImportSourceFile", "tbImportSourceFields", "tbImportTemplateOptions", "tbImportMap", "tbImportNamespace", "tbImportTable", "tbImportCodeConversion"}
                Exec(Cn, "DELETE FROM " & Table & " WHERE TemplateID = @p0", TemplateID)
            Next
            ' Detail rows are deleted first, because they are found through their orders'
            ' GUIDOrder; once the orders are gone, this subquery would find none.
            Exec(Cn, "DELETE FROM tbOrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbOrders WHERE WebOrderNumber IN ('1001', '1002', '1003'))")
            Exec(Cn, "DELETE FROM tbOrders WHERE WebOrderNumber IN ('1001', '1002', '1003')")
            ' The customers are removed, so the count of 2 after the first sync comes from the
            ' import itself.
            Exec(Cn, "DELETE FROM tbCustomer WHERE CustId IN ('ALPHA', 'BETA')")
            ' AddUser opens its own connection, separate from Cn.
            AddUser(App, CompanyID, Logon, Password)
            ' Alternate IDs from the ALTIDS test are deleted before their products. WIDGET and
            ' GADGET are then recreated as inventory products, with WIDGET on every store order
            ' line.
            Exec(Cn, "DELETE FROM tbProductAlt WHERE AltProductID IN ('W-ALT', 'G-ALT'); DELETE FROM tbProduct WHERE ProductID IN ('WIDGET', 'GADGET')")
            Exec(Cn, "INSERT INTO tbProduct (GUIDProduct, ProductID, Description, MaintainInventoryType, Unit, Status) VALUES (NEWID(), 'WIDGET', 'Widget', 1, 'EA', 1), (NEWID(), 'GADGET', 'Gadget', 1, 'EA', 1)")
            ' SkipOrdersWithWarnings is set to True before any sync runs.
            ' MalformedOrderIsLoggedAndSkipped expects its order to be absent afterwards.
            Exec(Cn, "DELETE FROM tbSystemOption WHERE OptionGroup = 'ShoppingCart' AND [Option] = 'SkipOrdersWithWarnings'; INSERT INTO tbSystemOption (OptionGroup, [Option], Value) VALUES ('ShoppingCart', 'SkipOrdersWithWarnings', 'True')")
            ' Warehouse MAIN is the one named in receipts.csv.
            Exec(Cn, "DELETE FROM tbWarehouse WHERE WarehouseID = 'MAIN'; INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, MaintainInventory, Active) VALUES (NEWID(), 'MAIN', 'Main', 1, 1)")

            ' The File template: the store file, its XPaths and the map from its fields to the columns.
            Exec(Cn, "INSERT INTO tbImport (GUIDTemplate, TemplateID, TemplateName, Description, DocumentID, [Add], [Update], UpdateWithBlanks, Active) VALUES (@p0, @p1, @p1, @p1, 'web', 1, 1, 0, 1)", GUIDTemplate, TemplateID)
            ' The file imports: each file's fields and the columns they go to.
            For Each Entry In {"RECEIPTS|receipt|Warehouse|tbINVTransaction|Warehouse", "RECEIPTS|receipt|Item|tbINVTransactionDetail|ProductID",
                               "RECEIPTS|receipt|Qty|tbINVTransactionDetail|Quantity", "RECEIPTS|receipt|Cost|tbINVTransactionDetail|UnitCost",
                               "CLASSES|productclass|Class|tbProductClass|ProductClassID", "CLASSES|productclass|Name|tbProductClass|Description",
                               "CLASSES|productclass|Sales|tbProductClass|GUIDSalesAccount", "ALTIDS|productalt|Product|tbProductAlt|GUIDProduct",
                               "ALTIDS|productalt|Alternate|tbProductAlt|AltProductID", "ALTIDS|productalt|Type|tbProductAlt|XrefType"}
                ' Each entry is template|document|field|table|column. NOT EXISTS adds the tbImport
                ' row only for a template's first entry, with Add 1 and Update 0. Its map
                ' Destination joins table and column with "|". For example,
                ' "RECEIPTS|receipt|Qty|tbINVTransactionDetail|Quantity" maps field Qty to
                ' tbINVTransactionDetail|Quantity.
                Dim m = Entry.Split("|"c)
                Exec(Cn, "INSERT INTO tbImport (GUIDTemplate, TemplateID, TemplateName, Description, DocumentID, [Add], [Update], UpdateWithBlanks, Active) SELECT NEWID(), @p0, @p0, @p0, @p1, 1, 0, 0, 1 WHERE NOT EXISTS (SELECT * FROM tbImport WHERE TemplateID = @p0)", m(0), m(1))
                Exec(Cn, "INSERT INTO tbImportMap (TemplateID, SubdocumentID, Source, SourceField, Destination) VALUES (@p0, '', 0, @p1, @p2)", m(0), m(2), m(3) & "|" & m(4))
            Next
            ' The FILETEST template reads StoreFile, with FileType 'File'.
            Exec(Cn, "INSERT INTO tbImportSourceFile (TemplateID, Source, FileType, FilePath) VALUES (@p0, 0, 'File', @p1)", TemplateID, StoreFile)
            ' Each entry is group|option|value: import orders and customers, with LastOrder
            ' starting at 0.
            For Each OptionRow In {"Order|ImportOrders|True", "Customer|ImportCustomers|True", "Source|LastOrder|0"}
                Dim Parts = OptionRow.Split("|"c)
                Exec(Cn, "INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], [Value]) VALUES (@p0, @p1, @p2, @p3)", TemplateID, Parts(0), Parts(1), Parts(2))
            Next
            For Each Part In {"order", "customer"}
                ' Both parts, order and customer, get prefix 'a' bound to NS.
                Exec(Cn, "INSERT INTO tbImportNamespace (TemplateID, SubdocumentID, Source, Prefix, URI) VALUES (@p0, @p1, 0, 'a', @p2)", TemplateID, Part, NS)
            Next
            ' Part|Table|Table XPath|Column|Field|Match|Select
            For Each Entry In {"order|tbOrders|/store/order|WebOrderNumber|Number|/store/order|@number", "order|tbOrders||OrderDate|Date|/store/order|@date",
                             "order|tbOrders||CustomerID|Customer|/store/order|@customer", "order|tbOrders||WebCustomerID|WebCustomer|/store/order|@customer",
                             "order|tbOrderDetail|line|VendorProductID|Product|/store/order/line|@product",
                             "order|tbOrderDetail||DisplayQtyOrdered|Quantity|/store/order/line|@quantity", "order|tbOrderDetail||DisplayPrice|Price|/store/order/line|@price",
                             "customer|tbCustomer|/store/customer|CustId|ID|/store/customer|@id", "customer|tbCustomer||CompanyName|Name|/store/customer|@name",
                             "customer|tbCustomer||WebCustomerID|WebID|/store/customer|@id"}
                ' m(2) is non-empty only on the first entry for each table: /store/order, the
                ' relative "line" and /store/customer. So tbImportTable gets one row per table,
                ' while every entry adds a source field and a map to "table.column". For example,
                ' the OrderDate entry adds field Date, matched at /store/order and selecting
                ' @date, mapped to tbOrders.OrderDate.
                Dim m = Entry.Split("|"c)
                If m(2) <> "" Then Exec(Cn, "INSERT INTO tbImportTable (TemplateID, SubdocumentID, Source, TableName, XPath) VALUES (@p0, @p1, 0, @p2, @p3)", TemplateID, m(0), m(1), m(2))
                Exec(Cn, "INSERT INTO tbImportSourceFields (TemplateID, SubdocumentID, Source, Name, Match, [Select], Active) VALUES (@p0, @p1, 0, @p2, @p3, @p4, 1)", TemplateID, m(0), m(4), m(5), m(6))
                Exec(Cn, "INSERT INTO tbImportMap (TemplateID, SubdocumentID, Source, SourceField, Destination) VALUES (@p0, @p1, 0, @p2, @p3)", TemplateID, m(0), m(4), m(1) & "." & m(3))
            Next
        End Using
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        If App IsNot Nothing Then App.Close()
    End Sub

    ''' <summary>
    ''' Each call opens its own connection, so the count sees only what the import committed. CInt
    ''' turns the COUNT(*) scalar into an Integer.
    ''' </summary>
    Private Function Count(Sql As String) As Integer
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Return CInt(Scalar(Cn, Sql))
        End Using
    End Function

    Private Function Sync(ParamArray Orders() As String) As List(Of String)
        ' Overwrites the store file on every call: the two fixed customers, ALPHA and BETA,
        ' followed by the given order elements.
        IO.File.WriteAllText(StoreFile, "<store><customer id='ALPHA' name='Alpha Inc'/><customer id='BETA' name='Beta LLC'/>" & String.Join("", Orders) & "</store>")
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            ' The cast to WebShoppingCartSync reaches StartSync, Running, LogDirectory and the log
            ' rows.
            Dim Job = DirectCast(Interop.NewWebShoppingCartSync3(AppUser, TemplateID), WebShoppingCartSync)
            Job.StartSync()
            LogDirectory = Job.LogDirectory
            ' The sync runs on its own thread, as the host's progress window polls it.
            Dim Until = Now.AddMinutes(2)
            ' Polls every 100 ms for at most two minutes. The assertion after the loop fails if
            ' the job is still running.
            Do While Job.Running AndAlso Now < Until
                Threading.Thread.Sleep(100)
            Loop
            Assert.IsFalse(Job.Running)
            Dim Notes As New List(Of String)
            For i = 0 To Job.LogRowCount - 1
                Dim Time As Date, Line As String = "", Note As String = "", Type As Integer, Ex As Exception = Nothing
                ' GetLogRow fills its arguments by reference. Only the note is kept, in log order,
                ' so the last note is the final entry.
                Job.GetLogRow(i, Time, Line, Note, Type, Ex)
                Notes.Add(Note)
            Next
            Return Notes
        End Using
    End Function

    Private Shared Function StoreOrder(Number As String, Customer As String) As String
        ' The day of the order date is "0" followed by the number's last digit, so "1002" gives
        ' day 02. Each order has one line of two WIDGETs at 5.00.
        Return "<order number='" & Number & "' date='2026-03-0" & Right(Number, 1) & "' customer='" & Customer & "'><line product='WIDGET' quantity='2' price='5.00'/></order>"
    End Function

    ''' <summary>
    ''' The Order attributes matter, because tests 2 to 4 depend on the rows that test 1 imports.
    ''' </summary>
    <Test, Order(1)>
    Public Sub FileSyncImportsOrdersAndTheirCustomers()
        Sync(StoreOrder("1001", "ALPHA"), StoreOrder("1002", "BETA"))
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbCustomer WHERE CustId IN ('ALPHA', 'BETA')"))
        ' Both orders must join to their customers, and one line each gives two detail rows.
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbOrders o INNER JOIN tbCustomer c ON c.GUIDCustomer = o.GUIDCustomer WHERE o.WebOrderNumber IN ('1001', '1002')"))
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbOrderDetail d INNER JOIN tbOrders o ON o.GUIDOrder = d.GUIDOrder WHERE o.WebOrderNumber IN ('1001', '1002')"))
    End Sub

    <Test, Order(2)>
    Public Sub SecondSyncImportsNothingNew()
        ' The same store content again. The counts must stay at 2, so neither orders nor customers
        ' are added twice.
        Sync(StoreOrder("1001", "ALPHA"), StoreOrder("1002", "BETA"))
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderNumber IN ('1001', '1002')"))
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbCustomer WHERE CustId IN ('ALPHA', 'BETA')"))
    End Sub

    <Test, Order(3)>
    Public Sub MalformedOrderIsLoggedAndSkipped()
        ' NOBODY is neither among the store's customers nor in tbCustomer.
        Dim Notes = Sync(StoreOrder("1003", "NOBODY"))
        Assert.AreEqual(0, Count("SELECT COUNT(*) FROM tbOrders WHERE WebOrderNumber = '1003'"))
        ' Some log note must name the order or the customer. The joined notes are the failure
        ' message, for diagnosis.
        Assert.IsTrue(Notes.Any(Function(Note) Note.Contains("1003") OrElse Note.Contains("NOBODY")), String.Join(vbLf, Notes))
    End Sub

    <Test, Order(4)>
    Public Sub VerboseSyncWritesTheTemplateSummary()
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' VerboseLogging is added only for this test. The Finally below removes it even when
            ' an assertion fails, so later syncs run without it.
            Exec(Cn, "INSERT INTO tbImportTemplateOptions (TemplateID, OptionGroup, [Option], [Value]) VALUES (@p0, 'Development', 'VerboseLogging', 'True')", TemplateID)
        End Using
        Try
            Dim Notes = Sync(StoreOrder("1001", "ALPHA"))
            ' Order 1001 already exists from test 1, and the sync must still end with the note
            ' "Complete".
            Assert.AreEqual("Complete", Notes.Last(), String.Join(vbLf, Notes))
            ' The summary is read from Mapping.txt in a folder named after the template, under the
            ' logged LogDirectory.
            Dim Summary = IO.File.ReadAllText(LogDirectory & "\" & TemplateID & "\Mapping.txt")
            StringAssert.Contains("VerboseLogging", Summary)
            StringAssert.Contains("tbOrders.WebOrderNumber", Summary)
        Finally
            Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
                Exec(Cn, "DELETE FROM tbImportTemplateOptions WHERE TemplateID = @p0 AND OptionGroup = 'Development'", TemplateID)
            End Using
        End Try
    End Sub

    <Test>
    Public Sub InventoryReceiptFileImportsIntoASession()
        ' A table-wide count taken before the import. The single data row must raise it by exactly
        ' one.
        Dim Before = Count("SELECT COUNT(*) FROM tbINVTransactionDetail")
        Dim File = IO.Path.Combine(Folder, "receipts.csv")
        ' The header names the fields of the RECEIPTS map, followed by one data row.
        IO.File.WriteAllLines(File, {"Warehouse,Item,Qty,Cost", "MAIN,WIDGET,5,2"})
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                Dim Errors = ImportFile(Interop, Session, "RECEIPTS", File, Function(Document) Interop.NewImportInventoryReceipts(Document, True, Date.Today))
                ' The errors list has one entry per data row, and Nothing means the row had no
                ' error.
                Assert.IsNull(Errors(0))
            End Using
        End Using
        Assert.AreEqual(Before + 1, Count("SELECT COUNT(*) FROM tbINVTransactionDetail"))
    End Sub

    ''' <summary>Classes come in with their sales account; a row whose account is unknown is reported and left out.</summary>
    <Test>
    Public Sub ProductClassFileImportsAndReportsABadRow()
        Dim File = IO.Path.Combine(Folder, "classes.csv")
        ' Three classes: two with account 4900, which the setup below creates, and a third with
        ' 4999, which the test expects to be unknown.
        IO.File.WriteAllLines(File, {"Class,Name,Sales", "SYNC1,Class one,4900", "SYNC2,Class two,4900", "SYNC3,Class three,4999"})
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' Old SYNC classes are removed and account 4900 is recreated, so exactly one account
            ' matches.
            Exec(Cn, "DELETE FROM tbProductClass WHERE ProductClassID LIKE 'SYNC%'; DELETE FROM tbGLAccount WHERE Account = '4900'; INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (NEWID(), '4900', 'Sales', 1)")
        End Using
        Dim Errors As ArrayList
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                Errors = ImportFile(Interop, Session, "CLASSES", File, Function(Document) Interop.NewImportProductClass(Document, True))
            End Using
        End Using
        Assert.IsNull(Errors(0))
        Assert.IsNull(Errors(1))
        ' A row's errors are an ArrayList of Hashtables. The third row's first entry must carry
        ' this text under "Error".
        Assert.AreEqual("SalesAccount is not a valid choice", DirectCast(DirectCast(Errors(2), ArrayList)(0), Hashtable)("Error"))
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbProductClass c INNER JOIN tbGLAccount a ON a.GUIDAccount = c.GUIDSalesAccount WHERE c.ProductClassID LIKE 'SYNC%' AND a.Account = '4900'"))
        ' Only two SYNC classes exist, so the row with the unknown account was left out.
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbProductClass WHERE ProductClassID LIKE 'SYNC%'"))
    End Sub

    ''' <summary>Fields imported one after another into a record: each refused value is reported, and a good value after them is written.</summary>
    <Test>
    Public Sub FieldsAfterARefusedValueAreReportedAndWritten()
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                ' Each ImportField call applies the CLASSES template's mapping to the record built
                ' below.
                Dim Mapping = DirectCast(Interop.NewImportMapping(Session), DataExchange.Import.ImportMapping)
                Mapping.TemplateID = "CLASSES"
                Dim Records As New DataExchange.Import.ImportRecords
                ' The recordset selects no rows (WHERE 1 = 0), and AddNew gives an empty new row
                ' whose fields can be set.
                Records("tbProductClass") = New DataExchange.Import.ImportRecord With {.rs = Session.Connections.ReturnRS("SELECT * FROM tbProductClass WHERE 1 = 0")}
                Records("tbProductClass").rs.AddNew()
                ' "maybe" and "perhaps" are refused for Active, so each call returns something
                ' other than Nothing.
                Assert.IsNotNull(DataExchange.Import.ImportDocument.ImportField(Mapping, Records, "maybe", "tbProductClass|Active", True))
                Assert.IsNotNull(DataExchange.Import.ImportDocument.ImportField(Mapping, Records, "perhaps", "tbProductClass|Active", True))
                ' A Description after the two refusals returns Nothing and lands in the recordset.
                Assert.IsNull(DataExchange.Import.ImportDocument.ImportField(Mapping, Records, "Class four", "tbProductClass|Description", True))
                Assert.AreEqual("Class four", Records("tbProductClass").rs.Fields("Description").Value)
                ' CancelUpdate drops the new row, so nothing is saved.
                Records("tbProductClass").rs.CancelUpdate()
            End Using
        End Using
    End Sub

    ' The product column is keyed by GUID: its lookup (a TRY ... CATCH batch) compares the product ID
    ' with the key, fails, and matches it with the product ID in the CATCH block.
    <Test>
    Public Sub AlternateIDsImportFromACsvFileAndTheUnknownProductIsReported()
        Dim File = IO.Path.Combine(Folder, "altids.csv")
        ' The second row quotes GADGET, which ImportFile's parser strips when a text qualifier is
        ' detected. NOSUCH matches no product.
        IO.File.WriteAllLines(File, {"Product,Alternate,Type", "WIDGET,W-ALT,UPC", """GADGET"",G-ALT,ALT", "NOSUCH,N-ALT,ALT"})
        Dim Errors As ArrayList
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                Errors = ImportFile(Interop, Session, "ALTIDS", File, Function(Document) Interop.NewImportProductAlt(Document, True))
                ' An inventory line finds the product by its UPC.
                Dim Line = New Documents.InventoryReceiptSession(Session).CreateTransaction().CreateDetail()
                Line.ProductID = "W-ALT"
                Assert.AreEqual("WIDGET", Line.ProductID)
            End Using
        End Using
        Assert.IsNull(Errors(0)) : Assert.IsNull(Errors(1))
        Dim Unknown = DirectCast(DirectCast(Errors(2), ArrayList)(0), Hashtable)
        ' The unknown product's error names the field and the value it could not match.
        Assert.AreEqual({"Product", "NOSUCH"}, {Unknown("Field"), Unknown("Value")})
        ' Both alternate IDs are saved against the right products; each pair is checked as
        ' ProductID/AltProductID.
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbProductAlt a INNER JOIN tbProduct p ON p.GUIDProduct = a.GUIDProduct WHERE p.ProductID + '/' + a.AltProductID IN ('WIDGET/W-ALT', 'GADGET/G-ALT')"))
    End Sub

    ''' <summary>A new template given a store type takes the type's defaults: the options and the a: namespace of both parts.</summary>
    <Test>
    Public Sub NewTemplateTakesItsStoreType()
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            ' NEWSHOP rows from an earlier run are removed, so the template is created anew.
            For Each Table In {"tbImport", "tbImportSourceFile", "tbImportTemplateOptions", "tbImportNamespace"}
                Exec(Cn, "DELETE FROM " & Table & " WHERE TemplateID = 'NEWSHOP'")
            Next
        End Using
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                Dim Template = Interop.NewShoppingCartTemplate(Session, "NEWSHOP", "web")
                ' The template is created for document "web", given source "shopify" and saved.
                ' Reloading it through NewShoppingCartTemplate2 then reads the saved values back.
                Template.SetSource(Session, "shopify")
                Template.Update(Session)
                Template = Interop.NewShoppingCartTemplate2(Session, "NEWSHOP")
                Assert.AreEqual("Shopify", Template.FileType)
                Assert.IsTrue(Template.SyncByTimestamp)
                Assert.AreEqual("True", Template.GetOption("Order", "ImportOrders"))
                Assert.AreNotEqual("", Template.LastOrderTimestamp)
            End Using
        End Using
        ' Two namespace rows, one for each part, both with prefix 'a' and NS.
        Assert.AreEqual(2, Count("SELECT COUNT(*) FROM tbImportNamespace WHERE TemplateID = 'NEWSHOP' AND Prefix = 'a' AND URI = '" & NS & "'"))
    End Sub

    <Test>
    Public Sub CodeConversionIsSavedAndApplied()
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                ' Loads FILETEST. The row added below reaches the database through
                ' Template.Update.
                Dim Template = DirectCast(Interop.NewShoppingCartTemplate2(Session, TemplateID), ShoppingCartTemplate)
                Dim Row = Template.CodeConversionTable.NewRow()
                Row("GUIDImportCodeConversion") = Guid.NewGuid()
                Row("TemplateID") = TemplateID
                Row("Code") = "carrier"
                Row("AcctivateBaseID") = ""
                Row("AcctivateID") = "UPS"
                Row("WebBaseID") = ""
                Row("WebID") = "ups_ground"
                Template.CodeConversionTable.Rows.Add(Row)
                Template.Update(Session)
            End Using
            ' The CodeConverter works on AppUser after the session is closed, and maps web ID
            ' ups_ground for code "carrier" to UPS.
            Assert.AreEqual("UPS", New CodeConverter(AppUser).ToAcctivate(TemplateID, "carrier", "ups_ground", "", ""))
        End Using
    End Sub

    ''' <summary>A template reloaded after a code lookup finds the code conversions saved since.</summary>
    <Test>
    Public Sub ReloadedTemplateFindsCodeConversionsSavedSince()
        Using AppUser = OpenUser(App, CompanyID, Logon, Password)
            Using Session = AppUser.OpenSession()
                Dim Template = DirectCast(Interop.NewShoppingCartTemplate2(Session, TemplateID), ShoppingCartTemplate)
                ' The first lookup must miss. The row is then inserted on a separate connection,
                ' outside the template.
                Assert.IsNull(Template.FindCodeConversion("carrier", "", "fedex_home"))
                Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
                    Exec(Cn, "INSERT INTO tbImportCodeConversion (TemplateID, Code, AcctivateBaseID, AcctivateID, WebBaseID, WebID) VALUES (@p0, 'carrier', '', 'FEDEX', '', 'fedex_home')", TemplateID)
                End Using
                ' Reload must pick up that row, so the second lookup finds FEDEX.
                Template.Reload(Session)
                Assert.AreEqual("FEDEX", Template.FindCodeConversion("carrier", "", "fedex_home")("AcctivateID"))
            End Using
        End Using
    End Sub

End Class
