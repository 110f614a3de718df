' Reads product inventory data for a product and warehouse, using connections opened through
' m_User, and returns ADO.NET tables. The two lot/serial methods each run one filtered query into
' a DataTable. The analysis method runs its commands in turn on one connection and adds each
' result to a single DataSet. It loads average monthly sales and purchases first. For inventoried
' products it then adds warehouse statistics and a day-by-day running quantity and value series,
' and writes that series' mean back into the statistics row. Shipment totals come last.
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports ACCTivateApp.ACCTivate.Common
Imports ACCTivateApp.Common

Namespace ACCTivateApp.ACCTivate.DataPresentation

Partial Public Class Queries

#Region " Inventory Item - Lot/Serial Inventory "

    ''' <summary>
    ''' Gets the lot/serial inventory data for a given product and warehouse.
    ''' </summary>
    Async Function GetProductVariationsAsync(GUIDProduct As Guid, GUIDWarehouse As Guid, IncludeInactive As Boolean) As Task(Of DataTable)

        Dim strUnitCostAmount As String
        ' Cost columns are selected only with the ViewCost permission. Otherwise NULL columns with
        ' the same aliases are selected, so the table always has the same column names.
        If m_User.GetAccessPermission("Inventory", "ViewCost") = Common.AccessPermissionType.AllowPermission Then
            strUnitCostAmount = "UnitCost,Amount"
        Else
            strUnitCostAmount = "NULL AS UnitCost,NULL AS Amount"
        End If

        ' Unless IncludeInactive is set, closed lots are left out. Rows sort with LotClosed
        ' descending, then by expiration date with missing dates treated as far future so they
        ' come last, then by lot number.
        Using cnn As SqlConnection = m_User.OpenDBConnectionADODotNet()
            ' Load lot/serial entries.
            Using cmd As New SqlCommand(
              "SELECT LotClosed,LotNumber,TransactionDate,QtyReceived,QtyIssued,OnHand" & _
                  ",Available,Transfer,PONumber," & strUnitCostAmount & ",Location,Reference,Specification,ExpirationDate" & _
              " FROM LotSerialInventory" & _
              " WHERE GUIDProduct=@GUIDProduct AND GUIDWarehouse=@GUIDWarehouse" & _
                  If(IncludeInactive, "", " AND LotClosed=0") & _
              " ORDER BY LotClosed DESC, COALESCE(ExpirationDate,'2999-12-31'), LotNumber", cnn)
                cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse)
                ' ConfigureAwait(False) lets the rest of the method run off the caller's context,
                ' which suits a method that only builds and returns a DataTable.
                Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    Dim dt As New DataTable
                    ' Load reads the whole result set before the reader, command and connection
                    ' are disposed by the enclosing Using blocks.
                    dt.Load(dr)
                    Return dt
                End Using
            End Using
        End Using
    End Function

#End Region

#Region " Inventory Item - Lot/Serial Location Summary "

    ''' <summary>
    ''' Gets the lot/serial inventory location summary by lot/serial # for the given product/warehouse.
    ''' </summary>
    Async Function GetProductVariationsByLocAsync(GUIDProduct As Guid, GUIDWarehouse As Guid, IncludeInactive As Boolean) As Task(Of DataTable)

        ' Unless IncludeInactive is set, only rows with nonzero OnHand are returned. They are
        ' ordered by location, then lot number.
        Using cnn As SqlConnection = m_User.OpenDBConnectionADODotNet()
            ' Load lot/serial entries.
            Using cmd As New SqlCommand(
              "SELECT Location,LotNumber,OnHand,Available" & _
              " FROM LotSerialLocationSummary" & _
              " WHERE GUIDProduct=@GUIDProduct AND GUIDWarehouse=@GUIDWarehouse" & _
                  If(IncludeInactive, "", " AND OnHand<>0") & _
              " ORDER BY Location, LotNumber", cnn)

                cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse)
                Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    Dim dt As New DataTable
                    dt.Load(dr)
                    Return dt
                End Using
            End Using
        End Using

    End Function

#End Region

    ''' <summary>
    ''' Gets the product analysis statistics for the given period.
    ''' </summary>
    Async Function GetProductAnalysisAsync(GUIDProduct As Guid, GUIDWarehouse As Guid?, AnalysisPeriod As Integer, IsInventoried As Boolean) As Task(Of DataSet)

        ' Collects the tables ProductStats, then ProductWarehouseStats and DailyValues when
        ' IsInventoried is true, then ProductWarehouseStats2.
        Dim ds As New DataSet
        ' The warehouse filter is spliced into the SQL only when a warehouse is given. The
        ' matching parameter is also added only then, so the text and the parameter list stay in
        ' step.
        Dim strWarehouse As String = If(GUIDWarehouse.HasValue, " AND GUIDWarehouse=@GUIDWarehouse", "")

        Using cnn As SqlConnection = m_User.OpenDBConnectionADODotNet()

            ' Get average monthly sales and purchases for the period.
            Using cmd As New SqlCommand(
              "SELECT COALESCE((SELECT SUM(QtyOrdered)/@NumMonths" & _
                " FROM tbOrderDetail AS d INNER JOIN tbOrders AS o ON o.GUIDOrder=d.GUIDOrder" & _
                " WHERE GUIDProduct=@GUIDProduct" & strWarehouse & _
                " AND OrderDate>=DATEADD(m,-@NumMonths,GETDATE())),0) AS AverageQtySold" & _
              ",COALESCE((SELECT SUM(QuantityOrdered)/@NumMonths" & _
                " FROM tbPODetail AS d INNER JOIN tbPO AS o ON o.GUIDPO=d.GUIDPO" & _
                " WHERE GUIDProduct=@GUIDProduct " & strWarehouse & _
                " AND DateEntered>=DATEADD(m,-@NumMonths,GETDATE())),0) AS AverageQtyPurchased", cnn)
                cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                ' @NumMonths is both the divisor and the DATEADD offset, so AnalysisPeriod must be
                ' nonzero. For example, 120 units ordered over 6 months gives 20. COALESCE turns a
                ' period with no orders into 0.
                cmd.Parameters.AddWithValue("@NumMonths", AnalysisPeriod)
                If GUIDWarehouse.HasValue Then cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse.Value)

                Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    ds.Tables.Add("ProductStats").Load(dr)
                End Using
            End Using

            ' If the product is currently tracked in inventory for the given warehouse, get additional data...
            If IsInventoried Then
                ' Period end is tomorrow, so the "< @PeriodEnd" tests and the daily loop include
                ' today.
                Dim dtPeriodEnd As Date = Date.Today.AddDays(1)
                ' The start is moved back AnalysisPeriod months and then snapped to the first of
                ' that month. A 3-month period run mid-month starts on the 1st of the month three
                ' months earlier.
                Dim dtPeriodStart As Date = Date.Today.AddMonths(-AnalysisPeriod)
                dtPeriodStart = New Date(dtPeriodStart.Year, dtPeriodStart.Month, 1)

                ' Get green book data.
                Dim dsGreenBook As New DataSet
                ' Demand negates the summed I/S/C transaction quantities and divides by the number
                ' of days in the period. LeadTime comes from the preferred supplier with the
                ' lowest VendorID. COGSAmount sums invoice cost for the period.
                ' StartingOnHandValue is the posted value up to the period start.
                Using cmd As New SqlCommand("DECLARE @NumDays int" & _
                    " SET @NumDays=DATEDIFF(d,@PeriodStart,@PeriodEnd)" & _
                    " SELECT (SELECT -SUM(Quantity)/@NumDays FROM tbINVTransactionDetail WHERE GUIDProduct=@GUIDProduct" & strWarehouse & " AND TransactionType IN ('I','S','C') AND TransactionDate >= @PeriodStart AND TransactionDate < @PeriodEnd) AS Demand" & _
                    ",(SELECT TOP 1 LeadTime" & _
                       " FROM tbProductSupplier AS ps INNER JOIN tbVendor AS v ON v.GUIDVendor=ps.GUIDVendor" & _
                       " WHERE GUIDProduct=@GUIDProduct AND Preferred=1 ORDER BY VendorID) AS LeadTime" & _
                    ",(SELECT SUM(CGSAmount) FROM tbInvoiceDetail AS d INNER JOIN tbInvoice AS i ON i.GUIDInvoice=d.GUIDInvoice" & _
                       " WHERE d.GUIDProduct=@GUIDProduct" & If(GUIDWarehouse.HasValue, " AND d.GUIDWarehouse=@GUIDWarehouse", "") & _
                       " AND i.InvoiceDate >= @PeriodStart AND i.InvoiceDate < @PeriodEnd) AS COGSAmount" & _
                    ",(SELECT COALESCE(SUM(Amount),0) FROM tbINVTransactionDetail WHERE GUIDProduct=@GUIDProduct AND PostedToINV=1 AND TransactionDate<=@PeriodStart" & If(GUIDWarehouse.HasValue, " AND GUIDWarehouse=@GUIDWarehouse", "") & ") AS StartingOnHandValue", cnn)
                    cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                    If GUIDWarehouse.HasValue Then cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse.Value)
                    cmd.Parameters.AddWithValue("@PeriodStart", dtPeriodStart)
                    cmd.Parameters.AddWithValue("@PeriodEnd", dtPeriodEnd)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                        ' Get greenbook data for product/warehouse.
                        ds.Tables.Add("ProductWarehouseStats").Load(dr)
                    End Using
                    ' MeanValue starts empty and is filled after the daily loop. Rows(0) exists
                    ' there because the SELECT has no FROM and so returns exactly one row.
                    With ds.Tables("ProductWarehouseStats").Columns
                        .Add("MeanValue", GetType(Decimal))
                    End With
                End Using

                ' Get beginning inventory and daily changes.
                Using cmd As New SqlCommand("SELECT COALESCE(SUM(Quantity),0) AS StartingQty,COALESCE(SUM(Amount),0) AS StartingValue" & _
                     " FROM tbINVTransactionDetail" & _
                     " WHERE GUIDProduct=@GUIDProduct AND PostedToINV=1 AND TransactionDate<=@PeriodStart" & If(GUIDWarehouse.HasValue, " AND GUIDWarehouse=@GUIDWarehouse", "") & _
                     " SELECT TransactionDate,SUM(Quantity) AS Quantity,SUM(Amount) AS Amount" & _
                     " FROM tbINVTransactionDetail" & _
                     " WHERE GUIDProduct=@GUIDProduct AND PostedToINV=1 AND TransactionDate>@PeriodStart" & If(GUIDWarehouse.HasValue, " AND GUIDWarehouse=@GUIDWarehouse", "") & _
                     " GROUP BY TransactionDate ORDER BY TransactionDate", cnn)
                    ' The batch returns two result sets. The first is the posted balance through
                    ' the start date, inclusive. The second is posted totals grouped per day after
                    ' that date, so a start-day transaction is counted only once.
                    cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                    If GUIDWarehouse.HasValue Then cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse.Value)
                    cmd.Parameters.AddWithValue("@PeriodStart", dtPeriodStart)
                    cmd.Parameters.AddWithValue("@PeriodEnd", dtPeriodEnd)
                    ' The two result sets map in order to the "Start" and "Daily" tables.
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                        ' Get starting inventory and daily changes.
                        dsGreenBook.Load(dr, LoadOption.OverwriteChanges, "Start", "Daily")
                    End Using
                End Using

                ' Grab starting on hand.
                Dim dt As DataTable = dsGreenBook.Tables("Start")
                ' Both sums default to zero if Start has no row or holds NULLs, so the series
                ' begins from an empty balance.
                Dim decQuantity, decTotalValue As Decimal
                If dt.Rows.Count > 0 Then
                    decQuantity = dt.Rows(0).Field(Of Decimal?)("StartingQty").GetValueOrDefault()
                    decTotalValue = dt.Rows(0).Field(Of Decimal?)("StartingValue").GetValueOrDefault()
                End If
                ' dtDay walks one calendar day at a time from the period start up to today.
                Dim dtDay As Date = dtPeriodStart
                Dim intCount As Integer = 0
                ' decMean is the running average of the end-of-day value over every day in the
                ' period, including days with no transactions.
                Dim decMean As Decimal

                ' Loop through transaction data...
                dt = dsGreenBook.Tables("Daily")

                ' Create table for daily values.
                Dim dtInventory As DataTable = ds.Tables.Add("DailyValues")
                With dtInventory.Columns
                    .Add("Date", GetType(Date))
                    .Add("Quantity", GetType(Decimal))
                    .Add("Value", GetType(Decimal))
                End With
                ' i is a cursor into Daily, which is sorted by date with one row per date. The
                ' loop merges it with the calendar walk.
                Dim i As Integer = 0
                Dim intMax As Integer = dt.Rows.Count
                While dtDay < dtPeriodEnd
                    ' Are there transactions for the day?
                    If i < intMax Then
                        Dim dr As DataRow = dt.Rows(i)
                        ' A Daily row is consumed only when its date equals the current day. On
                        ' other days the previous quantity and value carry forward unchanged.
                        If CDate(dr("TransactionDate")) = dtDay Then
                            With dr
                                ' Add/remove from quantity and total value based on qty in/out.
                                decQuantity += CDec2(.Item("Quantity"))
                                ' CDec2 converts the grouped Amount before adding it to the
                                ' running value.
                                decTotalValue += CDec2(.Item("Amount"))
                            End With
                            i += 1
                        End If
                    End If

                    ' Put day's results in new row.
                    Dim drNew As DataRow = dtInventory.NewRow
                    ' Each day in the period gets exactly one row, so DailyValues has one row per
                    ' day from the start through today.
                    With drNew
                        .Item("Date") = dtDay
                        .Item("Quantity") = decQuantity
                        .Item("Value") = decTotalValue
                    End With
                    dtInventory.Rows.Add(drNew)

                    ' Mean running total = mean + (input - mean)/n
                    decMean += (decTotalValue - decMean) / (intCount + 1)

                    ' Increment for next iteration through loop.
                    dtDay = dtDay.AddDays(1)
                    ' intCount is the number of days already averaged, so intCount + 1 is n in the
                    ' incremental mean. For end-of-day values 100, 100 and 130, the mean goes 100,
                    ' 100, then 100 + 30/3 = 110.
                    intCount += 1
                End While

                ' Set mean value.
                ds.Tables("ProductWarehouseStats").Rows(0).Item("MeanValue") = SymArithRound(decMean, 2)
            End If

            ' Get shipment totals for the period.
            Using cmd As New SqlCommand("SELECT SUM(CustShipmentsRequested) AS CustShipmentsRequested" & _
                   ",SUM(CustShipmentsOnTime) AS CustShipmentsOnTime" & _
                   ",SUM(VendorShipmentsRequested) AS VendorShipmentsRequested" & _
                   ",SUM(VendorShipmentsOnTime) AS VendorShipmentsOnTime" & _
                   " FROM ProductAnalysisByMonth" & _
                   " WHERE GUIDProduct=@GUIDProduct AND MonthEnd BETWEEN DATEADD(m, -@NumMonths, GETDATE()) AND GETDATE()" & If(GUIDWarehouse.HasValue, " AND GUIDWarehouse=@GUIDWarehouse", ""), cnn)
                ' Monthly rows whose MonthEnd falls in the last @NumMonths months are summed.
                ' These SUMs have no COALESCE, so they come back NULL when no rows match.
                cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct)
                If GUIDWarehouse.HasValue Then cmd.Parameters.AddWithValue("@GUIDWarehouse", GUIDWarehouse.Value)
                cmd.Parameters.AddWithValue("@NumMonths", AnalysisPeriod)
                ' This command is given a 60-second timeout, which raises the limit for the
                ' monthly analysis query.
                cmd.CommandTimeout = 60
                Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    ' Get shipment statistics for product/warehouse.
                    ds.Tables.Add("ProductWarehouseStats2").Load(dr)
                End Using
            End Using
        End Using

        ' The caller gets three tables when IsInventoried is false and four when it is true. The
        ' tables are looked up by name.
        Return ds
    End Function

End Class

End Namespace
