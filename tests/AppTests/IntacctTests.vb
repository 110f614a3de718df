Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The Intacct sync through ComInterop.NewIntacct2, against the SQL Server stand-in and the Intacct gateway
' stand-in (stubs/IntacctGateway, whose company.xml holds company DEMO, its login and one of each object
' that the sync reads); app.config points the gateway settings at it.
<TestFixture>
Public Class IntacctTests

    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "ITT"
    Private Const Password As String = "pw1"
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' Mono's settings provider reads the runner's own .config, so the program gets the settings of app.config here,
        ' read from the file itself (the run's configuration may already be loaded without them).
        Dim Settings = CType(GetType(Intacct).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.SettingsBase)
        For Each Setting As System.Configuration.SettingElement In CType(System.Configuration.ConfigurationManager.OpenExeConfiguration(GetType(IntacctTests).Assembly.Location).GetSection("applicationSettings/My.MySettings"), System.Configuration.ClientSettingsSection).Settings
            Settings(Setting.Name) = Setting.Value.ValueXml.InnerText
        Next
        Dim Folder = MakeInstallationFolder("IntacctTests", CompanyID)
        Interop = New ComInterop
        App = Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", Folder), ENAllocApplicationLicense.ALLOCATION)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Run(Cn, "DELETE FROM tbAccess WHERE ID=@ID; INSERT INTO tbAccess (ID, Name, Password, Active) VALUES (@ID, @ID, @Password, 1)", "@ID", Logon, "@Password", Password)
            Run(Cn, "INSERT INTO tbNumbers (NumberType, Prefix, NextNumber, LowNumber, HighNumber, NoWrap) SELECT 'Journal', 'IJ', 1, 1, 99999, 0 WHERE NOT EXISTS (SELECT * FROM tbNumbers WHERE NumberType='Journal')")
        End Using
        User = App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True)
        Session = User.OpenSession()
    End Sub

    <OneTimeTearDown>
    Public Sub CloseSession()
        ' Copying the company info turns on just-in-time customer sync and Intacct's customer IDs; the other fixtures share the company.
        Session?.Company.SetOption("Intacct", "JITSync", "0")
        Session?.Company.SetOption("Intacct", "UseIntacctCustIDs", "0")
        If Session IsNot Nothing Then Session.Dispose()
        If User IsNot Nothing Then User.Dispose()
        If App IsNot Nothing Then App.Close()
    End Sub

    Private Shared Function Run(Cn As SqlConnection, Sql As String, ParamArray NamesAndValues() As Object) As Object
        Using Cmd As New SqlCommand(Sql, Cn)
            For I = 0 To NamesAndValues.Length - 1 Step 2
                Cmd.Parameters.AddWithValue(CStr(NamesAndValues(I)), NamesAndValues(I + 1))
            Next
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Private Function NewIntacct(IntacctPassword As String) As IIntacct
        Return Interop.NewIntacct2("admin", IntacctPassword, "DEMO", "", Session)
    End Function

    <Test>
    Public Sub InvoiceGoesToIntacctAndItsKeyIsWrittenBack()
        Dim Invoice = Guid.NewGuid(), Account = Guid.NewGuid(), Cn = Session.Connections.ConnectionADODotNet
        Run(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@A, '4000', 'Sales', 1)", "@A", Account)
        Run(Cn, "INSERT INTO tbInvoice (GUIDInvoice, InvoiceNumber, InvoiceDate, CustomerID, SalesTax, FromOther) VALUES (@I, @N, '2026-01-02', 'C1', 0, 0)", "@I", Invoice, "@N", "I" & Invoice.ToString("N").Substring(0, 8))
        Run(Cn, "INSERT INTO tbInvoiceDetail (GUIDInvoiceDetail, GUIDInvoice, LineType, ProductID, Amount, GUIDSalesAccount) VALUES (NEWID(), @I, 'N', 'Widget', 12.5, @A)", "@I", Invoice, "@A", Account)
        NewIntacct("admin-secret").SyncOneInvoiceEntry("I", Invoice.ToString, "", True)
        Assert.IsInstanceOf(Of Integer)(Run(Cn, "SELECT TxnID FROM tbInvoice WHERE GUIDInvoice=@I", "@I", Invoice))
    End Sub

    <Test>
    Public Sub BillGoesToIntacctAndItsKeyIsWrittenBack()
        Dim Bill = Guid.NewGuid(), Vendor = Guid.NewGuid(), Account = Guid.NewGuid(), Cn = Session.Connections.ConnectionADODotNet
        Run(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@A, '5000', 'Purchases', 1)", "@A", Account)
        Run(Cn, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name) VALUES (@V, 'V1', 'Vendor One')", "@V", Vendor)
        Run(Cn, "INSERT INTO tbPOInvoice (GUIDPOInvoice, GUIDVendor, InvoiceNumber, InvoiceDate) VALUES (@B, @V, @N, '2026-01-03')", "@B", Bill, "@V", Vendor, "@N", "B" & Bill.ToString("N").Substring(0, 8))
        Run(Cn, "INSERT INTO tbPOInvoiceDetail (GUIDPOInvoice, LineType, Description, LineAmount, ProductID, GUIDGLExpenseAccount) VALUES (@B, 'N', 'Paper', 40, 'Paper', @A)", "@B", Bill, "@A", Account)
        NewIntacct("admin-secret").SyncOneBillEntry("I", Bill.ToString, "", True)
        Assert.IsInstanceOf(Of Integer)(Run(Cn, "SELECT TxnID FROM tbPOInvoice WHERE GUIDPOInvoice=@B", "@B", Bill))
    End Sub

    <Test>
    Public Sub TermsAndClassesComeBackIntoTheDatabase()
        Dim Sync = NewIntacct("admin-secret")
        Sync.SyncARTerms()
        CType(Sync, Intacct).SyncClasses_Full()
        Dim Cn = Session.Connections.ConnectionADODotNet
        Assert.AreEqual(30, Run(Cn, "SELECT DueDays FROM tbTermsCode WHERE TermsCode='Net 30'"))
        Assert.AreEqual("Eastern region", Run(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Class' AND DimensionID='EAST'"))
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefused()
        Dim Refused = Assert.Throws(Of IntacctException)(Sub() NewIntacct("wrong").GetClassList())
        StringAssert.StartsWith("Intacct login failed: XL03000006", Refused.Message)
    End Sub

    <Test>
    Public Sub ConfigIntacctSavesTheLoginThatTheSyncThenUses()
        Using Panel As New ConfigIntacct, Host As New Windows.Forms.Form
            Panel.User = User
            Host.Controls.Add(Panel)
            Host.Show()
            Panel.EditButton = True
            For Each Field In {"txtCompanyID=DEMO", "txtUserID=admin", "txtPassword=admin-secret", "txtEntityID="}
                Panel.Controls.Find(Field.Split("="c)(0), True)(0).Text = Field.Split("="c)(1)
            Next
            Panel.SaveButton = True
        End Using
        Assert.AreNotEqual("admin-secret", Session.Company.GetOptionStr("Intacct", "Password"))
        Assert.AreEqual("Eastern region", Interop.NewIntacct(Session).GetClassList().Single().description)
    End Sub

    <Test>
    Public Sub FullSyncPullsTheAccountsVendorsAndPayments()
        Dim Cn = Session.Connections.ConnectionADODotNet
        NewIntacct("admin-secret").DoSync()
        Assert.AreEqual("Inventory", Run(Cn, "SELECT Description FROM tbGLAccount WHERE Account='1200'"))
        Assert.AreEqual("First Vendor", Run(Cn, "SELECT Name FROM tbVendor WHERE VendorID='VEND1'"))
        Assert.AreEqual(25D, Run(Cn, "SELECT TotalAmount FROM tbCustomerPayment WHERE TxnID=80"))
    End Sub

    <Test>
    Public Sub FirstCopyBringsTheItemsAndInvoices()
        Dim Cn = Session.Connections.ConnectionADODotNet
        Run(Cn, "DELETE FROM tbProductUnit WHERE Unit='Bag'") ' the copy adds the items' units
        NewIntacct("admin-secret").DoCopy()
        Assert.AreEqual("Bolt", Run(Cn, "SELECT Description FROM tbProduct WHERE ItemKey=7"))
        Assert.AreEqual("BOLT", Run(Cn, "SELECT d.ProductID FROM tbInvoiceDetail d JOIN tbInvoice i ON i.GUIDInvoice=d.GUIDInvoice WHERE i.TxnID=70"))
    End Sub

    <Test>
    Public Sub InventoryCostJournalGoesToIntacctAndItsKeyIsWrittenBack()
        Dim Detail = Guid.NewGuid(), Stock = Guid.NewGuid(), Loss = Guid.NewGuid(), Reg = New Random().Next(100000, 999999), Cn = Session.Connections.ConnectionADODotNet
        Run(Cn, "INSERT INTO tbGLAccount (GUIDAccount, Account, Description, Active) VALUES (@S, '1400', 'Stock', 1), (@L, '5100', 'Shrinkage', 1)", "@S", Stock, "@L", Loss)
        Run(Cn, "INSERT INTO tbINVTransaction (RegNumber, TransactionNumber, DocumentType, GUIDGLInventoryAccount, GUIDGLOffsetAccount) VALUES (@R, 1, 'A', @S, @L)", "@R", Reg, "@S", Stock, "@L", Loss)
        Run(Cn, "INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionDate, Amount, Description, PostedToINV) VALUES (@D, @R, 1, '2026-02-01', -15.46, 'Broken', 1)", "@D", Detail, "@R", Reg)
        NewIntacct("admin-secret").SyncJournals()
        Assert.IsNotNull(Run(Cn, "SELECT j.TxnID FROM tbJournal j JOIN tbINVTransactionDetail d ON d.GUIDJournal=j.GUIDJournal WHERE d.GUIDINVTransactionDetail=@D", "@D", Detail))
    End Sub

    <Test>
    Public Sub DepartmentsLocationsAndProjectsComeBackIntoTheDatabase()
        Dim Sync = CType(NewIntacct("admin-secret"), Intacct), Cn = Session.Connections.ConnectionADODotNet
        Sync.SyncDepartments_Full()
        Sync.SyncLocations_Full()
        Sync.SyncProjects_Full()
        Assert.AreEqual("Sales", Run(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Department' AND DimensionID='SALES'"))
        Assert.AreEqual("Head office", Run(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Location' AND DimensionID='HQ'"))
        Assert.AreEqual("Rollout", Run(Cn, "SELECT Description FROM tbDimension WHERE DimensionType='Project' AND DimensionID='ROLLOUT'"))
    End Sub

    <Test>
    Public Sub CompanyInfoAndPreferencesAreCopied()
        Dim Sync = NewIntacct("admin-secret")
        Sync.CopyCompanyInfo()
        CType(Sync, Intacct).CopyCompanyPrefs()
        Assert.AreEqual("Demo Company", Run(Session.Connections.ConnectionADODotNet, "SELECT Name FROM tbSystem"))
        Assert.IsTrue(Session.Company.GetOptionBool("Intacct", "JITSync"))
        Assert.IsTrue(Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs"))
    End Sub

    <Test>
    Public Sub CustomerSaveSyncsJustInTimeAndTakesTheIntacctID()
        Dim Sync = NewIntacct("admin-secret")
        Sync.CopyCompanyInfo()
        CType(Sync, Intacct).CopyCompanyPrefs()
        Dim Customer = CType(Interop.NewCustomer(Session), Documents.Customer)
        Customer.Name = "Just In Time"
        Customer.Update()
        StringAssert.DoesNotStartWith(ChrW(1), Customer.CustId)
        Assert.AreEqual(Customer.CustId, Run(Session.Connections.ConnectionADODotNet, "SELECT CustId FROM tbCustomer WHERE GUIDCustomer=@G", "@G", New Guid(Customer.GUIDCustomer)))
    End Sub

End Class
