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
End Class
End Namespace
