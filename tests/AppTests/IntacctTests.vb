Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The Intacct sync through ComInterop.NewIntacct2, against the SQL Server stand-in and the Intacct gateway
' stand-in (stubs/IntacctGateway, whose company.xml holds company DEMO, its login and one of each object
' that the sync reads); app.config points the gateway settings at it.
<TestFixture>
Public Class IntacctTests

    ''' <summary>
    ''' The fixture's own logon and local password; the Intacct login is separate and is passed to
    ''' NewIntacct. CompanyID is the company the other fixtures use too, so any option changed here
    ''' must be put back in CloseSession.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "ITT"
    Private Const Password As String = "pw1"
    ''' <summary>
    ''' These are opened once in OpenSession and shared by every test, so rows and company options
    ''' one test leaves behind are seen by the tests after it.
    ''' </summary>
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' Settings load first. The chain then runs in a fixed order: the folder, the application
        ' over it, the user added, that user opened with the same logon and password, and finally
        ' its session.
        LoadSettings()
        Dim Folder = MakeInstallationFolder("IntacctTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        AddUser(App, CompanyID, Logon, Password)
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = User.OpenSession()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseSession()
        ' Copying the company info turns on just-in-time customer sync and Intacct's customer IDs; the other fixtures share the company.
        Session?.Company.SetOption("Intacct", "JITSync", "0")
        Session?.Company.SetOption("Intacct", "UseIntacctCustIDs", "0")
        ' CloseAll comes last because the option resets above need the session still open.
        CloseAll(Session, User, App)
    End Sub

    ''' <summary>
    ''' Every sync in this fixture logs in as admin to the stub's DEMO company with an empty fourth
    ''' argument. Only the Intacct password varies, so a test can pass a wrong one.
    ''' </summary>
    Private Function NewIntacct(IntacctPassword As String) As IIntacct
        Return Interop.NewIntacct2("admin", IntacctPassword, "DEMO", "", Session)
    End Function

    <Test>
    Public Sub InvoiceGoesToIntacctAndItsKeyIsWrittenBack()
        ' New GUIDs on each run keep these rows apart from rows that earlier runs left in the same
        ' database.
        Dim Invoice = Guid.NewGuid(), Account = Guid.NewGuid(), Cn = Session.Connections.ConnectionADODotNet
        Exec(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@p0, '4000', 'Sales', 1)", Account)
        Exec(Cn, "INSERT INTO tbInvoice (GUIDInvoice, InvoiceNumber, InvoiceDate, CustomerID, SalesTax, FromOther) VALUES (@p0, @p1, '2026-01-02', 'C1', 0, 0)", Invoice, "I" & Invoice.ToString("N").Substring(0, 8))
        Exec(Cn, "INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail, GUIDInvoice, LineType, ProductID, Amount, GUIDSalesAccount) VALUES (NEWID(), @p0, 'N', 'Widget', 12.5, @p1)", Invoice, Account)
        NewIntacct("admin-secret").SyncOneInvoiceEntry("I", Invoice.ToString, "", True)
        ' TxnID starts empty, so this holds only when the sync stored the integer key the gateway
        ' returned for the invoice.
        Assert.IsInstanceOf(Of Integer)(Scalar(Cn, "SELECT TxnID FROM tbInvoice WHERE GUIDInvoice=@p0", Invoice))
    End Sub

    ' A tax category whose taxes all have a zero rate leaves nothing to share the tax by.
    <Test>
    Public Sub InvoiceWithAZeroRatedTaxCategoryGoesToIntacct()
        Dim Invoice = Guid.NewGuid(), Account = Guid.NewGuid(), TaxCat = Guid.NewGuid(), Tax = Guid.NewGuid(), Cn = Session.Connections.ConnectionADODotNet
        Exec(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@p0, '2200', 'Sales tax', 1)", Account)
        ' One batch adds a tax at rate 0 with its accrual account, plus a category definition
        ' tying TaxCat to that tax, so every tax in the category is zero-rated.
        Exec(Cn, "INSERT INTO tbTaxID (GUIDTaxID, TaxID, TaxRate, Active, GUIDGLAccrualAccount) VALUES (@p0, 'EXEMPT', 0, 1, @p1); INSERT INTO tbTaxCatDefinition (GUIDTaxCategory, GUIDTaxID) VALUES (@p2, @p0)", Tax, Account, TaxCat)
        ' The invoice is linked to the zero-rated category through GUIDTaxCategory; its number
        ' takes the prefix Z.
        Exec(Cn, "INSERT INTO tbInvoice (GUIDInvoice, InvoiceNumber, InvoiceDate, CustomerID, SalesTax, FromOther, GUIDTaxCategory) VALUES (@p0, @p1, '2026-01-02', 'C1', 0, 0, @p2)", Invoice, "Z" & Invoice.ToString("N").Substring(0, 8), TaxCat)
        Exec(Cn, "INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail, GUIDInvoice, LineType, ProductID, Amount, GUIDSalesAccount) VALUES (NEWID(), @p0, 'N', 'Widget', 12.5, @p1)", Invoice, Account)
        NewIntacct("admin-secret").SyncOneInvoiceEntry("I", Invoice.ToString, "", True)
        Assert.IsInstanceOf(Of Integer)(Scalar(Cn, "SELECT TxnID FROM tbInvoice WHERE GUIDInvoice=@p0", Invoice))
    End Sub

    <Test>
    Public Sub BillGoesToIntacctAndItsKeyIsWrittenBack()
        Dim Bill = Guid.NewGuid(), Vendor = Guid.NewGuid(), Account = Guid.NewGuid(), Cn = Session.Connections.ConnectionADODotNet
        Exec(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@p0, '5000', 'Purchases', 1)", Account)
        Exec(Cn, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name) VALUES (@p0, 'V1', 'Vendor One')", Vendor)
        ' The bill hangs off the vendor inserted above. Its number is B plus eight hex digits of
        ' its GUID, so it does not repeat between runs.
        Exec(Cn, "INSERT INTO tbPOInvoice (GUIDPOInvoice, GUIDVendor, InvoiceNumber, InvoiceDate) VALUES (@p0, @p1, @p2, '2026-01-03')", Bill, Vendor, "B" & Bill.ToString("N").Substring(0, 8))
        Exec(Cn, "INSERT INTO tbPOInvoiceDetail (GUIDPOInvoice, LineType, Description, LineAmount, ProductID, GUIDGLExpenseAccount) VALUES (@p0, 'N', 'Paper', 40, 'Paper', @p1)", Bill, Account)
        NewIntacct("admin-secret").SyncOneBillEntry("I", Bill.ToString, "", True)
        ' As with the invoice, the gateway's key must come back into TxnID, here on tbPOInvoice.
        Assert.IsInstanceOf(Of Integer)(Scalar(Cn, "SELECT TxnID FROM tbPOInvoice WHERE GUIDPOInvoice=@p0", Bill))
    End Sub

    <Test>
    Public Sub TermsAndClassesComeBackIntoTheDatabase()
        Dim Sync = NewIntacct("admin-secret")
        Sync.SyncARTerms()
        ' SyncClasses_Full is reached through a cast to the concrete Intacct class, while
        ' SyncARTerms is called on the interface.
        CType(Sync, Intacct).SyncClasses_Full()
        Dim Cn = Session.Connections.ConnectionADODotNet
        ' The expected values are the terms and class held in the stub's company.xml.
        Assert.AreEqual(30, Scalar(Cn, "SELECT DueDays FROM tbTermsCode WHERE TermsCode='Net 30'"))
        Assert.AreEqual("Eastern region", Scalar(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Class' AND DimensionID='EAST'"))
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefused()
        ' With the wrong password the call throws IntacctException; only the start of its message,
        ' the gateway's refusal code, is checked.
        Dim Refused = Assert.Throws(Of IntacctException)(Sub() NewIntacct("wrong").GetClassList())
        StringAssert.StartsWith("Intacct login failed: XL03000006", Refused.Message)
    End Sub

    <Test>
    Public Sub ConfigIntacctSavesTheLoginThatTheSyncThenUses()
        ' The panel is put on a form that is shown, so its controls exist as they would on screen.
        ' Using disposes both when the block ends.
        Using Panel As New ConfigIntacct, Host As New Windows.Forms.Form
            Panel.User = User
            Host.Controls.Add(Panel)
            Host.Show()
            ' The panel is driven through its EditButton and SaveButton properties: edit first,
            ' then the text boxes are filled, then save.
            Panel.EditButton = True
            For Each Field In {"txtCompanyID=DEMO", "txtUserID=admin", "txtPassword=admin-secret", "txtEntityID="}
                ' Each entry is name=value. The part before = finds the control by name anywhere
                ' under the panel, and the part after becomes its text, so txtEntityID= leaves the
                ' entity ID empty.
                Panel.Controls.Find(Field.Split("="c)(0), True)(0).Text = Field.Split("="c)(1)
            Next
            Panel.SaveButton = True
        End Using
        ' The stored password option must not be the plain text that was typed in.
        Assert.AreNotEqual("admin-secret", Session.Company.GetOptionStr("Intacct", "Password"))
        ' NewIntacct with only the session uses the saved login, so listing the stub's class
        ' proves the save worked. Single fails if the stub returns other than one class.
        Assert.AreEqual("Eastern region", Interop.NewIntacct(Session).GetClassList().Single().description)
    End Sub

    <Test>
    Public Sub FullSyncPullsTheAccountsVendorsAndPayments()
        Dim Cn = Session.Connections.ConnectionADODotNet
        NewIntacct("admin-secret").DoSync()
        Assert.AreEqual("Inventory", Scalar(Cn, "SELECT Description FROM tbGLAccount WHERE Account='1200'"))
        Assert.AreEqual("First Vendor", Scalar(Cn, "SELECT Name FROM tbVendor WHERE VendorID='VEND1'"))
        ' Scalar returns the column's decimal, so the expected value is written 25D; payment 80 is
        ' the stub's.
        Assert.AreEqual(25D, Scalar(Cn, "SELECT TotalAmount FROM tbCustomerPayment WHERE TxnID=80"))
    End Sub

    <Test>
    Public Sub FirstCopyBringsTheItemsAndInvoices()
        Dim Cn = Session.Connections.ConnectionADODotNet
        ' Deleting the unit first makes the copy add it on every run instead of finding it left
        ' over from an earlier one.
        Exec(Cn, "DELETE FROM tbProductUnit WHERE Unit='Bag'") ' the copy adds the items' units
        NewIntacct("admin-secret").DoCopy()
        ' ItemKey 7 and TxnID 70 are the stub's item and invoice keys; the copied invoice line
        ' must carry the copied item's ProductID.
        Assert.AreEqual("Bolt", Scalar(Cn, "SELECT Description FROM tbProduct WHERE ItemKey=7"))
        Assert.AreEqual("BOLT", Scalar(Cn, "SELECT d.ProductID FROM tbInvoiceDetail d JOIN tbInvoice i ON i.GUIDInvoice=d.GUIDInvoice WHERE i.TxnID=70"))
    End Sub

    <Test>
    Public Sub PaymentOfACustomerNotHereIsStillPulled()
        Dim Cn = Session.Connections.ConnectionADODotNet
        ' The payment and the CustomerPayment sync time are both removed, so the full sync pulls
        ' payment 80 again from scratch.
        Exec(Cn, "DELETE FROM tbCustomerPayment WHERE TxnID=80")
        Exec(Cn, "DELETE FROM tbSyncTime WHERE TableName='CustomerPayment'")
        ' Renaming CUST1 leaves the payment's customer missing locally. The Finally puts the ID
        ' back even if the sync throws, because later tests share the customer table.
        Exec(Cn, "UPDATE tbCustomer SET CustID='CUST1-AWAY' WHERE CustID='CUST1'")
        Try
            CType(NewIntacct("admin-secret"), Intacct).SyncPayments_Full()
        Finally
            Exec(Cn, "UPDATE tbCustomer SET CustID='CUST1' WHERE CustID='CUST1-AWAY'")
        End Try
        ' GUIDCustomer IS NULL checks that the payment was stored without a customer link rather
        ' than skipped.
        Assert.AreEqual(25D, Scalar(Cn, "SELECT TotalAmount FROM tbCustomerPayment WHERE TxnID=80 AND GUIDCustomer IS NULL"))
    End Sub

    <Test>
    Public Sub InvoiceCopyTakesAProductWithNoSalesTaxCode()
        Dim Cn = Session.Connections.ConnectionADODotNet
        ' Product 7 is replaced by a bare row with no sales tax code, sold in Bag units, before
        ' the invoices are copied.
        Exec(Cn, "DELETE FROM tbProduct WHERE ItemKey=7")
        Exec(Cn, "INSERT INTO tbProduct (GUIDProduct, ItemKey, ProductID, Description, SalesUnit) VALUES (NEWID(), 7, 'BOLT', 'Bolt', 'Bag')")
        CType(NewIntacct("admin-secret"), Intacct).CopyAllIntacctInvoices()
        Assert.AreEqual("BOLT", Scalar(Cn, "SELECT d.ProductID FROM tbInvoiceDetail d JOIN tbInvoice i ON i.GUIDInvoice=d.GUIDInvoice WHERE i.TxnID=70"))
    End Sub

    <Test>
    Public Sub InventoryCostJournalGoesToIntacctAndItsKeyIsWrittenBack()
        ' Reg is a random six-digit register number, so transaction rows from earlier runs are not
        ' matched.
        Dim Detail = Guid.NewGuid(), Stock = Guid.NewGuid(), Loss = Guid.NewGuid(), Reg = New Random().Next(100000, 999999), Cn = Session.Connections.ConnectionADODotNet
        Exec(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@p0, '1400', 'Stock', 1), (@p1, '5100', 'Shrinkage', 1)", Stock, Loss)
        Exec(Cn, "INSERT INTO tbINVTransaction (RegNumber, TransactionNumber, DocumentType, GUIDGLInventoryAccount, GUIDGLOffsetAccount) VALUES (@p0, 1, 'A', @p1, @p2)", Reg, Stock, Loss)
        ' The detail line has an amount of -15.46 and is marked posted. SyncJournals must make a
        ' journal for it and link the two through GUIDJournal.
        Exec(Cn, "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionDate, Amount, Description, PostedToINV) VALUES (@p0, @p1, 1, '2026-02-01', -15.46, 'Broken', 1)", Detail, Reg)
        NewIntacct("admin-secret").SyncJournals()
        ' The join goes from the detail's GUIDJournal to tbJournal; a missing link gives no row
        ' and a null result.
        Assert.IsNotNull(Scalar(Cn, "SELECT j.TxnID FROM tbJournal j JOIN tbINVTransactionDetail d ON d.GUIDJournal=j.GUIDJournal WHERE d.GUIDINVTransactionDetail=@p0", Detail))
    End Sub

    <Test>
    Public Sub DepartmentsLocationsAndProjectsComeBackIntoTheDatabase()
        ' The three dimension syncs are reached through the concrete class. Each writes rows of
        ' its own DimensionType into tbDimension.
        Dim Sync = CType(NewIntacct("admin-secret"), Intacct), Cn = Session.Connections.ConnectionADODotNet
        Sync.SyncDepartments_Full()
        Sync.SyncLocations_Full()
        Sync.SyncProjects_Full()
        Assert.AreEqual("Sales", Scalar(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Department' AND DimensionID='SALES'"))
        Assert.AreEqual("Head office", Scalar(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Location' AND DimensionID='HQ'"))
        Assert.AreEqual("Rollout", Scalar(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Project' AND DimensionID='ROLLOUT'"))
    End Sub

    <Test>
    Public Sub CompanyInfoAndPreferencesAreCopied()
        Dim Sync = NewIntacct("admin-secret")
        ' The company name lands in tbSystem; the two options checked below are the ones
        ' CloseSession resets.
        Sync.CopyCompanyInfo()
        CType(Sync, Intacct).CopyCompanyPrefs()
        Assert.AreEqual("Demo Company", Scalar(Session.Connections.ConnectionADODotNet, "SELECT Name FROM tbSystem"))
        Assert.IsTrue(Session.Company.GetOptionBool("Intacct", "JITSync"))
        Assert.IsTrue(Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs"))
    End Sub

    <Test>
    Public Sub CustomerSaveSyncsJustInTimeAndTakesTheIntacctID()
        Dim Sync = NewIntacct("admin-secret")
        Sync.CopyCompanyInfo()
        CType(Sync, Intacct).CopyCompanyPrefs()
        ' NewCustomer returns the COM-facing object, which is cast here to reach Name, Update and
        ' CustId.
        Dim Customer = CType(Interop.NewCustomer(Session), Documents.Customer)
        Customer.Name = "Just In Time"
        Customer.Update()
        ' After the save, CustId must not begin with ChrW(1) and must match the row in tbCustomer,
        ' so the ID taken at save time is the one stored.
        StringAssert.DoesNotStartWith(ChrW(1), Customer.CustId)
        Assert.AreEqual(Customer.CustId, Scalar(Session.Connections.ConnectionADODotNet, "SELECT CustId FROM tbCustomer WHERE GUIDCustomer=@p0", New Guid(Customer.GUIDCustomer)))
    End Sub

    <Test>
    Public Sub CustomerSaveThatIntacctRefusesThrows()
        NewIntacct("admin-secret").CopyCompanyInfo()
        ' With Intacct's customer IDs turned off again, the local ID CUST1 is sent as it is, and
        ' the stub already holds that customer.
        Session.Company.SetOption("Intacct", "UseIntacctCustIDs", "0")
        Dim Customer = CType(Interop.NewCustomer(Session), Documents.Customer)
        Customer.CustId = "CUST1" ' Intacct already has it
        ' Update must throw IntacctException carrying the gateway's already-exists message instead
        ' of saving quietly.
        StringAssert.Contains("already exists", Assert.Throws(Of IntacctException)(Sub() Customer.Update()).Message)
    End Sub

    <Test>
    Public Sub LoadedCustomerEditIsSentToIntacct()
        Dim Sync = NewIntacct("admin-secret"), Cn = Session.Connections.ConnectionADODotNet
        Sync.CopyCompanyInfo()
        CType(Sync, Intacct).CopyCompanyPrefs()
        Dim Customer = CType(Interop.NewCustomer(Session), Documents.Customer)
        Customer.CompanyName = "Before"
        Customer.Update()
        ' Reloading by GUID makes the second Update an edit of a loaded customer rather than a
        ' first save.
        Customer = Documents.Customer.LoadByGUIDCustomer(Session, Customer.GUIDCustomer)
        Customer.CompanyName = "After"
        Customer.Update()
        ' Intacct's copy, now newer than the local row, comes back over it.
        Exec(Cn, "UPDATE tbCustomer SET UpdatedDate='2000-01-01' WHERE GUIDCustomer=@p0", New Guid(Customer.GUIDCustomer))
        CType(Sync, Intacct).SyncCustomers_Full()
        ' After the pull, CompanyName still reads After, which holds only if the edit reached
        ' Intacct.
        Assert.AreEqual("After", Scalar(Cn, "SELECT CompanyName FROM tbCustomer WHERE GUIDCustomer=@p0", New Guid(Customer.GUIDCustomer)))
    End Sub

End Class
