Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory

    ''' <summary>
    ''' Marks an inventory transaction (a count section) as in progress for the session's user,
    ''' in tbINVTransaction.GUIDInProgressUser and InProgressDate. Another user's mark refuses the
    ''' lock unless Force is set; then LockedByLogonID and LockedDate tell who holds it since when.
    ''' On success LockedDate is the date that UnlockTransaction needs.
    ''' </summary>
    Public Shared Function LockTransaction(ByVal Session As Session, ByVal RegNumber As Integer, ByVal TransactionNumber As Integer, ByVal Force As Boolean,
                                           ByRef LockedByLogonID As String, ByRef LockedDate As Date) As Boolean
        Dim Cmd As New SqlCommand("SELECT t.GUIDInProgressUser, t.InProgressDate, a.ID FROM tbINVTransaction t LEFT JOIN tbAccess a ON a.GUIDAccess = t.GUIDInProgressUser" &
                                  " WHERE t.RegNumber = @RegNumber AND t.TransactionNumber = @TransactionNumber")
        Cmd.Parameters.AddWithValue("@RegNumber", RegNumber)
        Cmd.Parameters.AddWithValue("@TransactionNumber", TransactionNumber)
        Dim Holder As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbINVTransaction")
        If Holder.Rows.Count = 0 Then Return False
        Dim HeldBy As Guid? = Common.ToNullableGuid(Holder.Rows(0)("GUIDInProgressUser"))
        If HeldBy.HasValue AndAlso HeldBy.Value <> Session.User.GUIDAccess AndAlso Not Force Then
            LockedByLogonID = Holder.Rows(0)("ID") & ""
            LockedDate = CDate(If(Common.NothingIfNull(Holder.Rows(0)("InProgressDate")), Date.MinValue))
            Return False
        End If
        LockedDate = New Date(Date.Now.Ticks - Date.Now.Ticks Mod TimeSpan.TicksPerSecond)
        Cmd = New SqlCommand("UPDATE tbINVTransaction SET GUIDInProgressUser = @GUIDAccess, InProgressDate = @InProgressDate WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber")
        Cmd.Parameters.AddWithValue("@GUIDAccess", Session.User.GUIDAccess)
        Cmd.Parameters.AddWithValue("@InProgressDate", LockedDate)
        Cmd.Parameters.AddWithValue("@RegNumber", RegNumber)
        Cmd.Parameters.AddWithValue("@TransactionNumber", TransactionNumber)
        Session.Connections.ExecuteADODotNetCommands(New ArrayList From {Cmd}, True)
        Return True
    End Function

    ''' <summary>
    ''' Clears the in-progress mark that LockTransaction set at LockDate; a mark set later (a forced
    ''' lock by someone else) stays. True when the mark was cleared.
    ''' </summary>
    Public Shared Function UnlockTransaction(ByVal Session As Session, ByVal RegNumber As Integer, ByVal TransactionNumber As Integer, ByVal LockDate As Date) As Boolean
        Dim Cmd As New SqlCommand("SELECT COUNT(*) FROM tbINVTransaction WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber AND InProgressDate = @InProgressDate")
        Cmd.Parameters.AddWithValue("@RegNumber", RegNumber)
        Cmd.Parameters.AddWithValue("@TransactionNumber", TransactionNumber)
        Cmd.Parameters.AddWithValue("@InProgressDate", LockDate)
        If CInt(Session.Connections.ReturnValue(Cmd)) = 0 Then Return False
        Cmd = New SqlCommand("UPDATE tbINVTransaction SET GUIDInProgressUser = NULL, InProgressDate = NULL WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber AND InProgressDate = @InProgressDate")
        Cmd.Parameters.AddWithValue("@RegNumber", RegNumber)
        Cmd.Parameters.AddWithValue("@TransactionNumber", TransactionNumber)
        Cmd.Parameters.AddWithValue("@InProgressDate", LockDate)
        Session.Connections.ExecuteADODotNetCommands(New ArrayList From {Cmd}, True)
        Return True
    End Function

    ''' <summary>
    ''' Copies the fields of the current record of one recordset into the current record of
    ''' another, by name, where the target has the field and it is not listed in Except.
    ''' </summary>
    Public Shared Sub CopyRecord(ByVal FromRS As ADODB.Recordset, ByVal ToRS As ADODB.Recordset, Optional ByVal [Except] As String() = Nothing)
        For Each Field As ADODB.Field In FromRS.Fields
            If [Except] IsNot Nothing AndAlso Array.IndexOf([Except], Field.Name) >= 0 Then Continue For
            For Each Target As ADODB.Field In ToRS.Fields
                If String.Equals(Target.Name, Field.Name, StringComparison.OrdinalIgnoreCase) Then
                    Target.Value = Field.Value
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The posted quantity and value of a product in a warehouse (and bin location, when one is
    ''' given) from tbINVTransactionDetail, up to and including AsOfDate when it has a value, with
    ''' the unit cost they give (value / quantity, rounded to Decimals; 0 with nothing on hand).
    ''' </summary>
    Public Shared Sub GetInventoryOnHand(ByVal Session As Session, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String, ByRef Quantity As Decimal, ByRef Value As Decimal,
                                         ByVal Decimals As Integer, ByRef UnitCost As Decimal, Optional ByVal AsOfDate As Date? = Nothing, Optional ByVal GUIDWHLocation As String = "")
        Dim Cmd As New SqlCommand("SELECT COALESCE(SUM(Quantity), 0) AS Quantity, COALESCE(SUM(Amount), 0) AS Amount FROM tbINVTransactionDetail" &
                                  " WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse AND PostedToINV = 1" &
                                  If(AsOfDate.HasValue, " AND TransactionDate < @Before", "") &
                                  If(GUIDWHLocation <> "", " AND GUIDWHLocation = @GUIDWHLocation", ""))
        Cmd.Parameters.AddWithValue("@GUIDProduct", Common.ToGuid(GUIDProduct))
        Cmd.Parameters.AddWithValue("@GUIDWarehouse", Common.ToGuid(GUIDWarehouse))
        If AsOfDate.HasValue Then Cmd.Parameters.AddWithValue("@Before", AsOfDate.Value.Date.AddDays(1))
        If GUIDWHLocation <> "" Then Cmd.Parameters.AddWithValue("@GUIDWHLocation", Common.ToGuid(GUIDWHLocation))
        Dim Totals As DataRow = Session.Connections.ReturnDataTable(Cmd, "OnHand").Rows(0)
        Quantity = Common.CDec2(Totals("Quantity"), 0D)
        Value = Common.CDec2(Totals("Amount"), 0D)
        UnitCost = If(Quantity = 0, 0D, Common.SymArithRound(Value / Quantity, Decimals))
    End Sub

    ''' <summary>
    ''' The fiscal year and period of a date (today when none is given), from the company's first
    ''' fiscal month.
    ''' </summary>
    Public Shared Sub GetFinancialYearPeriod(ByVal Session As Session, ByRef FiscalYear As Integer, ByRef Period As Integer, Optional ByVal TransactionDate As Date? = Nothing)
        Dim Description As String = ""
        Session.Company.GetAccountingPeriod(If(TransactionDate, Date.Today), FiscalYear, Period, Description)
    End Sub
    ''' <summary>
    ''' Gives a product its tbProductWarehouse record in a warehouse when it has none. False, with
    ''' the reason in ErrorMessage, when the product or the warehouse is missing.
    ''' </summary>
    Public Shared Function AddProductWarehouse(ByVal Session As Session, ByVal GUIDProduct As Object, ByVal GUIDWarehouse As Object, Optional ByRef ErrorMessage As String = "") As Boolean
        Dim Product As Guid? = Common.ToNullableGuid(GUIDProduct)
        Dim Warehouse As Guid? = Common.ToNullableGuid(GUIDWarehouse)
        If Not Product.HasValue OrElse Not Warehouse.HasValue Then
            ErrorMessage = "A product and a warehouse are needed for a product warehouse record."
            Return False
        End If
        Dim Cmd As New SqlCommand("SELECT COUNT(*) FROM tbProductWarehouse WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse")
        Cmd.Parameters.AddWithValue("@GUIDProduct", Product.Value)
        Cmd.Parameters.AddWithValue("@GUIDWarehouse", Warehouse.Value)
        If CInt(Session.Connections.ReturnValue(Cmd)) > 0 Then Return True
        Cmd = New SqlCommand("INSERT INTO tbProductWarehouse (GUIDProductWarehouse, GUIDProduct, GUIDWarehouse) VALUES (@GUIDProductWarehouse, @GUIDProduct, @GUIDWarehouse)")
        Cmd.Parameters.AddWithValue("@GUIDProductWarehouse", Guid.NewGuid())
        Cmd.Parameters.AddWithValue("@GUIDProduct", Product.Value)
        Cmd.Parameters.AddWithValue("@GUIDWarehouse", Warehouse.Value)
        Session.Connections.ExecuteADODotNetCommands(New ArrayList From {Cmd}, True)
        Return True
    End Function

    ''' <summary>
    ''' The warehouses of a product with its quantities: on hand (posted inventory transactions),
    ''' scheduled and backordered (order lines), and available (on hand less scheduled). Without
    ''' AllWarehouses only those that stock the product (tbProductWarehouse) are listed; with
    ''' ActiveOnly inactive warehouses are left out.
    ''' </summary>
    Public Shared Function GetWarehouseDataTable(ByVal Session As Session, ByVal GUIDProduct As String, ByVal ActiveOnly As Boolean, ByVal AllWarehouses As Boolean) As DataTable
        Dim Cmd As New SqlCommand("SELECT w.GUIDWarehouse, w.WarehouseID AS Warehouse, w.Description, q.QtyOnHand, o.QtyScheduled, o.QtyBackordered, q.QtyOnHand - o.QtyScheduled AS Available " &
                                  "FROM tbWarehouse w " &
                                  "OUTER APPLY (SELECT COALESCE(SUM(itd.Quantity), 0) AS QtyOnHand FROM tbINVTransactionDetail itd WHERE itd.GUIDProduct = @GUIDProduct AND itd.GUIDWarehouse = w.GUIDWarehouse AND itd.PostedToINV = 1) q " &
                                  "OUTER APPLY (SELECT COALESCE(SUM(od.QtyScheduled), 0) AS QtyScheduled, COALESCE(SUM(od.QtyBackordered), 0) AS QtyBackordered FROM tbOrderDetail od WHERE od.GUIDProduct = @GUIDProduct AND od.GUIDWarehouse = w.GUIDWarehouse) o " &
                                  "WHERE (@AllWarehouses = 1 OR EXISTS (SELECT * FROM tbProductWarehouse pw WHERE pw.GUIDProduct = @GUIDProduct AND pw.GUIDWarehouse = w.GUIDWarehouse)) " &
                                  "AND (@ActiveOnly = 0 OR COALESCE(w.Active, 1) <> 0) ORDER BY w.WarehouseID")
        Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(GUIDProduct)
        Cmd.Parameters.AddWithValue("@ActiveOnly", ActiveOnly)
        Cmd.Parameters.AddWithValue("@AllWarehouses", AllWarehouses)
        Return Session.Connections.ReturnDataTable(Cmd, "tbWarehouse")
    End Function

    ''' <summary>
    ''' The locations of a warehouse, by Sequence, with the product's quantity on hand in each
    ''' (posted inventory transactions; Available is the same figure). Without AllLocations only
    ''' the locations that hold some of the product, or are its location in tbProductWarehouse, are
    ''' listed; with ActiveOnly inactive locations are left out.
    ''' </summary>
    Public Shared Function GetLocationsDataTable(ByVal Session As Session, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String, Optional ByVal ActiveOnly As Boolean = False, Optional ByVal AllLocations As Boolean = False) As DataTable
        Dim Cmd As New SqlCommand("SELECT l.GUIDWHLocation, l.Description, l.Description AS Location, l.Sequence, q.OnHand, q.OnHand AS Available " &
                                  "FROM tbWHLocation l " &
                                  "OUTER APPLY (SELECT COALESCE(SUM(itd.Quantity), 0) AS OnHand FROM tbINVTransactionDetail itd WHERE itd.GUIDProduct = @GUIDProduct AND itd.GUIDWarehouse = l.GUIDWarehouse AND itd.GUIDWHLocation = l.GUIDWHLocation AND itd.PostedToINV = 1) q " &
                                  "WHERE l.GUIDWarehouse = @GUIDWarehouse AND (@ActiveOnly = 0 OR COALESCE(l.Active, 1) <> 0) " &
                                  "AND (@AllLocations = 1 OR q.OnHand <> 0 OR EXISTS (SELECT * FROM tbProductWarehouse pw WHERE pw.GUIDProduct = @GUIDProduct AND pw.GUIDWarehouse = l.GUIDWarehouse AND pw.GUIDWHLocation = l.GUIDWHLocation)) " &
                                  "ORDER BY l.Sequence")
        Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(GUIDProduct)
        Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(GUIDWarehouse)
        Cmd.Parameters.AddWithValue("@ActiveOnly", ActiveOnly)
        Cmd.Parameters.AddWithValue("@AllLocations", AllLocations)
        Return Session.Connections.ReturnDataTable(Cmd, "tbWHLocation")
    End Function

    ''' <summary>
    ''' The amount still open on a PO line: its amount (DisplayAmount, less SalesTax when tax is
    ''' included) less what was received, converted by the exchange rate and rounded to 2 places.
    ''' Complete lines, and lines received in full, are open for 0.
    ''' </summary>
    Public Shared Function AmountOutstandingFromRS(ByVal Session As Session, ByVal Data As ADODB.Recordset, ByVal Rate As Decimal, ByVal TaxIncluded As Boolean) As Decimal
        If Data.Fields("Complete").Value Then Return 0
        Dim Amount As Decimal = Common.CDec2(Data.Fields("DisplayAmount").Value, 0D)
        If TaxIncluded AndAlso Session.Company.IsVAT Then Amount -= Common.CDec2(Data.Fields("SalesTax").Value, 0D)
        Return Math.Max(0D, Amount - Common.SymArithRound(Common.CDec2(Data.Fields("AmountReceived").Value, 0D) / Rate, 2))
    End Function

    ''' <summary>
    ''' Adds to UnitCost, StdCost and MarketCost the costs of Quantity assemblies of a product:
    ''' each component (tbProductComponent) times its quantity, from the component's warehouse (or
    ''' the given one). Kit and build components (K, B) are rolled up in turn; the others take
    ''' UnitCost, StdCost and, as market cost, LastCost when positive, otherwise UnitCost.
    ''' </summary>
    Public Shared Sub RollupComponentCosts(ByVal Session As Session, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String,
                                           ByRef UnitCost As Decimal, ByRef StdCost As Decimal, ByRef MarketCost As Decimal, ByVal Quantity As Decimal)
        Dim Cmd As New SqlCommand("SELECT pc.ComponentGUIDProduct, COALESCE(pc.GUIDComponentWarehouse, @GUIDWarehouse) AS GUIDWarehouse, pc.Quantity, p.AssemblyType, pw.UnitCost, pw.StdCost, pw.LastCost " &
                                  "FROM tbProductComponent pc INNER JOIN tbProduct p ON p.GUIDProduct = pc.ComponentGUIDProduct " &
                                  "LEFT OUTER JOIN tbProductWarehouse pw ON pw.GUIDProduct = pc.ComponentGUIDProduct AND pw.GUIDWarehouse = COALESCE(pc.GUIDComponentWarehouse, @GUIDWarehouse) " &
                                  "WHERE pc.GUIDProduct = @GUIDProduct")
        Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(GUIDProduct)
        Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(GUIDWarehouse)
        For Each Row As DataRow In Session.Connections.ReturnDataTable(Cmd, "tbProductComponent").Rows
            Dim ComponentQuantity As Decimal = Quantity * Common.CDec2(Row("Quantity"), 0D)
            If Common.IsIn(Row("AssemblyType") & "", "K", "B") Then
                RollupComponentCosts(Session, Common.ToStringGuid(Row("ComponentGUIDProduct")), Common.ToStringGuid(Row("GUIDWarehouse")), UnitCost, StdCost, MarketCost, ComponentQuantity)
            Else
                Dim Unit As Decimal = Common.CDec2(Row("UnitCost"), 0D)
                Dim Last As Decimal = Common.CDec2(Row("LastCost"), 0D)
                UnitCost += ComponentQuantity * Unit
                StdCost += ComponentQuantity * Common.CDec2(Row("StdCost"), 0D)
                MarketCost += ComponentQuantity * If(Last > 0, Last, Unit)
            End If
        Next
    End Sub
End Class
End Namespace
