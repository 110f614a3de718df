Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Documents

' Inventory jobs through ComInterop and the inventory documents, against the SQL Server stand-in
' (stubs/SqlServer, which .ci/run starts). The setup is the start chain of StartTests; each test
' stocks its own product in the test warehouse.
<TestFixture>
Public Class InventoryTests

    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "TST"
    Private Const Password As String = "pw1"
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session
    Private Warehouse As Guid = Guid.NewGuid()

    <OneTimeSetUp>
    Public Sub OpenSession()
        Dim Folder = MakeInstallationFolder("InventoryTests", CompanyID)
        Interop = New ComInterop
        App = Interop.NewApplication2(Interop.NewApplicationConfiguration3("Acctivate", "1.0", Folder), ENAllocApplicationLicense.ALLOCATION)
        AddUser(App, CompanyID, Logon, Password)
        Execute("INSERT INTO tbWarehouse (GUIDWarehouse, WarehouseID, Description, Active, MaintainInventory) VALUES (@G, @ID, 'Inventory Tests', 1, 1)", "@G", Warehouse, "@ID", "IT" & Warehouse.ToString("N").Substring(0, 6))
        Execute("INSERT INTO tbNumbers (NumberType, Prefix, NextNumber, LowNumber, HighNumber, NoWrap) SELECT 'Inventory', '', 1, 1, 999999, 1 WHERE NOT EXISTS (SELECT * FROM tbNumbers WHERE NumberType = 'Inventory')")
        User = CType(App.OpenUser(CompanyID, Logon, Password, Environment.MachineName, True), User)
        Session = CType(User.OpenSession(), Session)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        If Session IsNot Nothing Then Session.Dispose()
        If User IsNot Nothing Then User.Dispose()
        If App IsNot Nothing Then App.Close()
    End Sub

    Private Sub Execute(ByVal Sql As String, ParamArray NamesAndValues() As Object)
        Using Cn = App.OpenCompanyConnectionInformation(CompanyID).OpenDBConnectionADODotNet()
            Using Cmd As New Data.SqlClient.SqlCommand(Sql, Cn)
                For i = 0 To NamesAndValues.Length - 1 Step 2
                    Cmd.Parameters.AddWithValue(CStr(NamesAndValues(i)), NamesAndValues(i + 1))
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' A product stocked in the test warehouse, costed FIFO, with the control type given (S, L or #).
    Private Function NewProduct(Optional ByVal ControlType As String = "S") As Guid
        Dim GUIDProduct = Guid.NewGuid()
        Execute("INSERT INTO tbProduct (GUIDProduct, ProductID, Description, Unit, CostMethod, InventoryControlType, MaintainInventoryType, Status) VALUES (@P, @ID, 'Inventory test item', 'ea', 'F', @T, 1, 1);" &
                "INSERT INTO tbProductWarehouse (GUIDProduct, GUIDWarehouse, Location) VALUES (@P, @W, 'A1')",
                "@P", GUIDProduct, "@ID", "IT" & GUIDProduct.ToString("N").Substring(0, 8), "@T", ControlType, "@W", Warehouse)
        Return GUIDProduct
    End Function

    Private Function OnHand(ByVal GUIDProduct As Guid) As Decimal
        Return CDec(Session.Connections.ReturnValue("SELECT COALESCE(SUM(Quantity), 0) FROM tbINVTransactionDetail WHERE PostedToINV = 1 AND GUIDProduct = '" & GUIDProduct.ToString & "'", Nothing))
    End Function

    ' A posted receipt of Quantity at UnitCost; returns its register number.
    Private Function Receive(ByVal GUIDProduct As Guid, ByVal Quantity As Decimal, ByVal UnitCost As Decimal, Optional ByVal LotNumber As String = "") As Integer
        Dim Receipt As New InventoryReceiptSession(Session)
        Dim Transaction = Receipt.CreateTransaction()
        Transaction.GUIDWarehouse = Warehouse.ToString("B")
        Dim Line = Transaction.CreateDetail()
        Line.GUIDProduct = GUIDProduct.ToString("B")
        If LotNumber <> "" Then Line.LotNumber = LotNumber
        Line.Quantity = Quantity
        Line.Amount = Quantity * UnitCost
        Receipt.Update()
        Inventory.PostInventoryTransaction(Session, Receipt.RegNumber, Nothing)
        Return Receipt.RegNumber
    End Function

    <Test>
    Public Sub ReceiptIsPostedAndThenVoided()
        Dim Product = NewProduct()
        Dim RegNumber = Receive(Product, 10D, 2.5D)
        Assert.AreEqual(10D, OnHand(Product))
        Assert.AreEqual("", Inventory.CanVoidInventorySession(Session, RegNumber))
        Dim POInvoices As List(Of Guid) = Nothing
        Inventory.VoidInventorySession(Session, RegNumber, POInvoices, Nothing)
        Assert.AreEqual(0D, OnHand(Product))
        StringAssert.Contains("already been voided", Inventory.CanVoidInventorySession(Session, RegNumber))
    End Sub

End Class
