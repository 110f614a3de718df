' Posts inventory count and adjustment registers and builds the lot queries used to read lot
' balances. Both posting routines check locations first, then open one transaction. Inside it they
' load the register and its transactions, cost each detail line through CostTransaction, mark each
' transaction posted with the warehouse's GL accounts, save the register and commit. Count posting
' defers UpdateCOGS until every line is costed, calling it once per product/warehouse/lot key,
' while adjustment posting calls it per line. CreateLastLotReceiptTempTable fills #LastReceipt,
' which the command from GetLotsCommand joins to, so it must run first on the same connection.
Imports System.Data.SqlTypes
Imports ACCTivate_Classes.ACCTivateAPIInterface
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivateAppInterfaces.Exceptions

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory
    Implements IInventory

#Region " Methods "

#Region " Methods combined with public interface "


#Region "'Actual work' Functions"

    ''' <summary>
    ''' Updates inventory when a count transaction is posted.
    ''' </summary>
    Private Overloads Shared Sub PostCount(ByVal Session As Session, ByVal RegNumber As Integer, Optional ByVal Process As BackgroundProcessReporter = Nothing)
        Dim sSQL As String
        Dim drWarehouse As DataRow
        Dim rsReg As New ADODB.Recordset
        Dim rsTransaction As New ADODB.Recordset
        Dim rsItemDetail As New ADODB.Recordset
        ' Starts as Nothing because it is only assigned inside the line loop, yet the Finally
        ' block closes it whatever happened.
        Dim rsInventory As ADODB.Recordset = Nothing
        Dim rsSerial As New ADODB.Recordset
        Dim rsLot As New ADODB.Recordset
        Dim decCost As Decimal
        ' Held as Object because both values come straight from recordset fields and are
        ' subtracted together when the line's Quantity is set.
        Dim qty As Object
        Dim qtyCounted As Object
        Dim fSetLocCount As Boolean
        Dim iMaxDecimals As Integer
        Dim MultiBinEnabled As Boolean
        Dim errorMessage As String = ""
        Dim Progress As ProgressTracker = If(Process Is Nothing, Nothing, Process.ProgressTracker)

        ' One entry per product, warehouse and (for cost method "C" only) lot/serial, holding the
        ' first detail line seen for that key, so UpdateCOGS runs once per key after all costing
        ' is done.
        Dim counts As New Dictionary(Of ProductWarehouse, Guid)
        ' Shared by every CostTransaction call in this post, so it collects entries for all lines
        ' of the register.
        Dim changeLogTable As New DataTable

        iMaxDecimals = Session.Company.GetMaxDecimalsForCosts
        ' Read once; decides whether the count overwrites the single Location stored on the
        ' product warehouse row.
        MultiBinEnabled = MultipleBinLocationsEnabled(Session)

        ' Runs before the transaction opens, so it sees only data already committed.
        CheckLocations(Session, RegNumber)

        ' All writes below share this transaction; Commit is reached only if the Try body finishes
        ' without throwing, otherwise the exception leaves the Using block first.
        Using trans As Transaction = Session.Connections.BeginTransaction()
            Try
                rsReg = INVRegister_Get(Session, RegNumber)
                ' Fills rsTransaction by reference and reports failure through errorMessage, which
                ' becomes the exception text.
                If (Not INVTransaction_Get(Session, rsTransaction, RegNumber, errorMessage)) Then
                    Throw New ACCTivateException(errorMessage)
                Else
                    ' The warehouse is resolved once from the first transaction row, and its
                    ' accounts are then written to every transaction of the register.
                    drWarehouse = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsTransaction.Fields("GUIDWarehouse").Value)
                    If drWarehouse Is Nothing Then
                        Throw New ACCTivateException("Warehouse is invalid--cannot post.")
                    End If

                    If Not Progress Is Nothing Then
                        ' The total is one step per transaction plus one more for the COGS phase,
                        ' which increments at the end.
                        Progress.SetProgress("Posting Count", 0, rsTransaction.RecordCount + 1)
                    End If

                    Do While Not rsTransaction.EOF
                        ' Only lines not yet posted are read; CostMethod is joined in to decide
                        ' whether the lot/serial is part of the COGS key.
                        sSQL = "SELECT d.*,p.CostMethod FROM tbINVTransactionDetail AS d INNER JOIN tbProduct AS p ON p.GUIDProduct=d.GUIDProduct WHERE RegNumber = " & CStr(RegNumber) & " AND TransactionNumber = " & rsTransaction.Fields("TransactionNumber").Value & " AND PostedTimestamp IS NULL"
                        rsItemDetail = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic)
                        With rsItemDetail
                            ' The detail recordset comes from a join, so these properties tell ADO
                            ' which table the later Update and Delete calls write to.
                            .Properties("Unique Catalog").Value = Session.CompanyConnectionInformation.Database
                            .Properties("Unique Table").Value = "tbINVTransactionDetail"
                        End With

                        If Not Progress Is Nothing Then
                            Progress.Subprogress = New ProgressTracker
                            Progress.Subprogress.SetProgress("", 0, rsItemDetail.RecordCount)
                        End If

                        Do While Not rsItemDetail.EOF
                            ' Lines with no physical count entered are removed from the register
                            ' instead of being posted.
                            If IsDBNull(rsItemDetail.Fields("PhysicalCount").Value) Then
                                rsItemDetail.Delete(ADODB.AffectEnum.adAffectCurrent)
                            Else
                                ' The frozen count is the quantity on hand when the count started,
                                ' taken as zero if missing.
                                qtyCounted = Common.ZeroIfNull(rsItemDetail.Fields("FreezeCount").Value)
                                qty = rsItemDetail.Fields("PhysicalCount").Value

                                sSQL = "SELECT p.InventoryControlType, pw.LastCountDate, pw.Location FROM tbProduct AS p INNER JOIN tbProductWarehouse AS pw ON pw.GUIDProduct=p.GUIDProduct  " _
                                & "WHERE p.GUIDProduct = '" & rsItemDetail.Fields("GUIDProduct").Value & "'" _
                                & " AND pw.GUIDWarehouse = '" & rsTransaction.Fields("GUIDWarehouse").Value & "'"
                                rsInventory = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseServer, ADODB.LockTypeEnum.adLockOptimistic)
                                ' If the product has no row for this warehouse, nothing is stamped
                                ' and the line is still costed.
                                If Not rsInventory.EOF Then
                                    rsInventory.Fields("LastCountDate").Value = Today()

                                    ' Location is copied only when multi-bin is off and the
                                    ' control type is neither "L" nor "#"; a product with type "L"
                                    ' keeps its stored location.
                                    If Not MultiBinEnabled AndAlso Not Common.IsIn(Common.DefaultIfNull(rsInventory.Fields("InventoryControlType").Value, ""), "L", "#") Then
                                        rsInventory.Fields("Location").Value = rsItemDetail.Fields("Location").Value
                                    End If


                                    rsInventory.Update()
                                End If

                                Common.CloseRecordset(rsInventory)

                                With rsItemDetail
                                    ' The line becomes the adjustment: counted 12 with frozen 10
                                    ' gives +2, counted 7 gives -3.
                                    .Fields("Quantity").Value = qty - qtyCounted
                                    .Fields("GUIDWarehouse").Value = rsTransaction.Fields("GUIDWarehouse").Value
                                    .Fields("TransactionPeriod").Value = rsReg.Fields("TransactionPeriod").Value
                                    .Fields("TransactionYear").Value = rsReg.Fields("TransactionYear").Value

                                    decCost = 0
                                    ' Quantity, warehouse and period are set above because
                                    ' CostTransaction costs the current row of rsItemDetail.
                                    CostTransaction(Session, rsReg!RegNumber.Value, rsReg!TransactionDate.Value, rsItemDetail, iMaxDecimals, decCost, False, changeLogTable, "")

                                    Dim guidINVLotSerial As Guid
                                    ' Only cost method "C" keys COGS by lot/serial; a null lot
                                    ' becomes Guid.Empty, and every other method uses Guid.Empty
                                    ' so all lots share one key.
                                    If Common.DefaultIfNull(rsItemDetail.Fields("CostMethod").Value, "") = "C" Then
                                        Dim serial As Object = rsItemDetail.Fields("GUIDINVLotSerial").Value
                                        guidINVLotSerial = New Guid(Common.DefaultIfNull(serial, Guid.Empty.ToString))
                                    Else
                                        guidINVLotSerial = Guid.Empty
                                    End If

                                    Dim pw As New ProductWarehouse With {
                                                                            .GUIDProduct = New Guid(CStr(rsItemDetail.Fields("GUIDProduct").Value)),
                                                                            .GUIDWarehouse = New Guid(CStr(rsItemDetail.Fields("GUIDWarehouse").Value)),
                                                                            .GUIDINVLotSerial = guidINVLotSerial
                                                                        }

                                    ' Later lines with the same key are costed but add no extra
                                    ' UpdateCOGS call.
                                    If Not counts.ContainsKey(pw) Then
                                        counts.Add(pw, New Guid(CStr(rsItemDetail.Fields("GUIDINVTransactionDetail").Value)))
                                    End If

                                    .Update()
                                End With
                            End If

                            ' Both the delete and the update branch fall through to this move, so
                            ' each line is visited once.
                            rsItemDetail.MoveNext()

                            If Not Progress Is Nothing Then
                                Progress.Subprogress.IncrementProgress()
                            End If
                        Loop

                        'the transaction is posted--set the flag to true and get the inventory and offset accounts
                        With rsTransaction
                            .Fields("PostedToInv").Value = True
                            ' When the GL inventory option is off the transaction is marked as
                            ' already posted to GL, leaving GL posting pending only when the
                            ' option is on.
                            .Fields("PostedToGL").Value = Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")
                            .Fields("GUIDGLInventoryAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDInventoryAccount"))
                            .Fields("GUIDGLOffsetAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDAdjustmentAccount"))
                            .Update()
                            ' Saves this transaction's flags and accounts, then advances the outer
                            ' loop.
                            .MoveNext()
                        End With

                        If Not Progress Is Nothing Then
                            Progress.IncrementProgress()
                        End If
                    Loop

                    ' The register row is saved once, after every transaction has been processed.
                    rsReg.Update()

                    If Not Progress Is Nothing Then
                        Progress.Subprogress = New ProgressTracker
                        Progress.Subprogress.SetProgress("Updating COGS", 0, counts.Count)
                    End If

                    ' Runs after all lines of all transactions are costed, so each key is
                    ' recalculated against the final set of count lines.
                    For Each guidTransactionDetail In counts.Values
                        UpdateCOGS(Session, guidTransactionDetail, True)

                        If Not Progress Is Nothing Then
                            Progress.Subprogress.IncrementProgress()
                        End If
                    Next

                    If Not Progress Is Nothing Then
                        Progress.IncrementProgress()
                    End If
                End If

            Finally
                ' Recordsets are closed whether or not posting failed; an exception still
                ' propagates and skips the Commit.
                Common.CloseRecordset(rsItemDetail)
                Common.CloseRecordset(rsReg)
                Common.CloseRecordset(rsTransaction)
                Common.CloseRecordset(rsSerial)
                Common.CloseRecordset(rsLot)
                Common.CloseRecordset(rsInventory)
            End Try

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Posts adjustments. Does not update the product warehouse table
    ''' </summary>
    Private Overloads Shared Sub PostAdjustments(ByVal Session As Session, ByVal RegNumber As Integer, Optional ByVal Process As BackgroundProcessReporter = Nothing)
        Dim sSQL As String
        Dim drWarehouse As DataRow
        Dim rsReg As New ADODB.Recordset
        Dim rsTransaction As New ADODB.Recordset
        Dim rsItemDetail As New ADODB.Recordset
        Dim errorMessage As String = ""
        Dim cost As Decimal
        Dim precision As Integer
        Dim Progress As ProgressTracker = If(Process Is Nothing, Nothing, Process.ProgressTracker)

        precision = Session.Company.GetMaxDecimalsForCosts

        'Since adjustments by lot or serial affect the inventory, check if all lots/serials
        'exist before adjusting.
        errorMessage = ""
        ' A failed lot/serial check returns quietly before any transaction opens, so nothing in
        ' the register is posted.
        If Not CheckLotSerials(Session, RegNumber) Then
            Exit Sub
        End If

        ' Runs outside the transaction, like the count posting.
        CheckLocations(Session, RegNumber)

        Using trans As Transaction = Session.Connections.BeginTransaction()
            Try
                rsReg = INVRegister_Get(Session, RegNumber)
                'posting
                If Not INVTransaction_Get(Session, rsTransaction, RegNumber, errorMessage) Then
                    Throw New ACCTivateException(errorMessage)
                Else
                    drWarehouse = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsTransaction.Fields("GUIDWarehouse").Value)
                    If drWarehouse Is Nothing Then
                        Throw New ACCTivateException("Warehouse is invalid--cannot post.")
                    End If

                    If Not Progress Is Nothing Then
                        ' No extra step is added here because COGS is updated line by line, not in
                        ' a separate phase.
                        Progress.SetProgress("Posting Adjustments", 0, rsTransaction.RecordCount)
                    End If

                    Do While Not rsTransaction.EOF
                        'transaction is posted
                        rsTransaction.Fields("PostedToINV").Value = True
                        'Get the items on the transaction
                        sSQL = "SELECT itd.*,p.CostMethod,p.InventoryControlType" _
                        & " FROM tbINVTransactionDetail AS itd" _
                        & " INNER JOIN tbProduct AS p ON itd.GUIDProduct=p.GUIDProduct" _
                        & " WHERE itd.RegNumber=" & RegNumber & " AND itd.TransactionNumber=" & rsTransaction.Fields("TransactionNumber").Value _
                        & " ORDER BY SIGN(Quantity) DESC,TransactionLine,TransactionType DESC"
                        ' Lines with positive quantity come first, then by line number and type
                        ' descending, so a +5 receipt on a transaction is costed before a -5 issue
                        ' of the same item.
                        rsItemDetail = Session.Connections.ReturnRS(sSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic)

                        If Not Progress Is Nothing Then
                            Progress.Subprogress = New ProgressTracker
                            Progress.Subprogress.SetProgress("", 0, rsItemDetail.RecordCount)
                        End If

                        Do While Not rsItemDetail.EOF 'loop through the items and update the records
                            'Set the values to update the line item record
                            With rsItemDetail
                                .Fields("GUIDWarehouse").Value = rsTransaction.Fields("GUIDWarehouse").Value
                                .Fields("TransactionYear").Value = rsReg.Fields("TransactionYear").Value
                                .Fields("TransactionPeriod").Value = rsReg.Fields("TransactionPeriod").Value
                                ' No change log table is passed here, unlike the count posting.
                                CostTransaction(Session, rsReg!RegNumber.Value, rsReg!TransactionDate.Value, rsItemDetail, precision, cost, False, Nothing, "")
                                ' COGS is recalculated right after each line is costed, in the
                                ' sorted order above.
                                UpdateCOGS(Session, rsItemDetail.Fields("GUIDINVTransactionDetail").Value, True)

                                .MoveNext()

                                If Not Progress Is Nothing Then
                                    Progress.Subprogress.IncrementProgress()
                                End If
                            End With
                        Loop

                        ' Closed before the next transaction's query assigns a new recordset to
                        ' the same variable.
                        rsItemDetail.Close()

                        'the transaction is posted--set the flag to true and get the inventory and offset accounts
                        With rsTransaction
                            .Fields("PostedToINV").Value = True
                            .Fields("PostedToGL").Value = Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")
                            .Fields("GUIDGLInventoryAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDInventoryAccount"))
                            .Fields("GUIDGLOffsetAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDAdjustmentAccount"))
                            .Update()
                            .MoveNext()
                        End With

                        If Not Progress Is Nothing Then
                            Progress.IncrementProgress()
                        End If
                    Loop

                    rsReg.Update()
                End If


            Finally
                Common.CloseRecordset(rsItemDetail)
                Common.CloseRecordset(rsReg)
                Common.CloseRecordset(rsTransaction)
            End Try

            ' Reached only when the Try body completed without an exception.
            trans.Commit()
        End Using
    End Sub
#End Region

#Region " Lot/Serial "
    ''' <summary>
    ''' Fills #LastReceipt with one row per product, warehouse and lot/serial: the latest
    ''' receipt-type details and the latest location. The default AsOfDate leaves dates unlimited. A
    ''' temporary table lives on its connection, so GetLotsCommand must run on that connection, and
    ''' calling this twice there fails at CREATE TABLE.
    ''' </summary>
    Public Shared Sub CreateLastLotReceiptTempTable(Session As Session, GUIDProduct As String, GUIDWarehouse As String, Optional AsOfDate As Date = #12/31/9999#)
        Dim cmd As New SqlCommand
        ' The same command object is reused: first it creates the table with no parameters, then
        ' it runs the insert with the parameters added below.
        cmd.CommandText = "CREATE TABLE #LastReceipt (GUIDProduct uniqueidentifier, GUIDWarehouse uniqueidentifier,LotNumber varchar(40), TransactionType varchar(1), PONumber varchar(40), Reference varchar(50),Specification varchar(4095), ExpirationDate datetime, Location varchar(80), GUIDWHLocation uniqueidentifier)"
        Session.Connections.ExecuteADODotNetCommand(cmd)

        ' Only posted lines that add stock can rank as a lot's latest entry.
        Dim where As String =
            " AND d.Quantity > 0" &
            " AND d.PostedToINV = 1"

        ' An empty product or warehouse adds no filter, so rows are built for all of them.
        If GUIDProduct <> "" Then
            where &= " AND d.GUIDProduct=@GUIDProduct"
            cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
        End If

        If GUIDWarehouse <> "" Then
            where &= " AND d.GUIDWarehouse=@GUIDWarehouse"
            cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDWarehouse)
        End If

        where &= " AND d.TransactionDate<=@AsOfDate"
        ' Only the date part of AsOfDate is sent.
        cmd.Parameters.Add("@AsOfDate", SqlDbType.DateTime).Value = AsOfDate.Date

        ' lr ranks the receipt-type lines (R, P, C, N, or X with an Amount) per product, warehouse
        ' and lot, newest first, breaking ties by posted time and then primary key. ll uses the
        ' same ranking over all X lines too, to supply the latest location. Joining both rn = 1
        ' rows gives one row per lot. The shared where text repeats the parameter names, so each
        ' is added once.
        Dim Query As String = "" &
            ";WITH lr AS (" &
            " SELECT ROW_NUMBER() OVER(PARTITION BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial ORDER BY d.TransactionDate DESC, d.PostedTimestamp DESC, d.PKIDINVTransactionDetail DESC) AS rn," &
            " d.GUIDProduct, d.GUIDWarehouse, l.Number AS LotNumber, d.TransactionType, d.PONumber, l.Reference, CAST(l.Specification AS VARCHAR(4095)) AS Specification, l.ExpirationDate, d.GUIDINVLotSerial" &
            " FROM tbINVTransactionDetail d" &
            " INNER JOIN tbINVLotSerial l ON l.GUIDINVLotSerial = d.GUIDINVLotSerial" &
            " WHERE (d.TransactionType IN ('R', 'P', 'C', 'N') OR (TransactionType = 'X' AND Amount IS NOT NULL))" &
            where &
            ")" &
            " , ll AS (" &
            " SELECT ROW_NUMBER() OVER(PARTITION BY d.GUIDProduct, d.GUIDWarehouse, d.GUIDINVLotSerial ORDER BY d.TransactionDate DESC, d.PostedTimestamp DESC, d.PKIDINVTransactionDetail DESC) AS rn," &
            " d.GUIDProduct, d.GUIDWarehouse, l.Number AS LotNumber, d.Location, d.GUIDWHLocation, d.GUIDINVLotSerial" &
            " FROM tbINVTransactionDetail d" &
            " INNER JOIN tbINVLotSerial l ON l.GUIDINVLotSerial = d.GUIDINVLotSerial" &
            " WHERE d.TransactionType IN ('R', 'P', 'C', 'N', 'X')" &
            where &
            ")" &
            " INSERT INTO #LastReceipt" &
            " SELECT lr.GUIDProduct, lr.GUIDWarehouse, lr.LotNumber, TransactionType, PONumber, Reference, Specification, ExpirationDate, Location, GUIDWHLocation" &
            " FROM lr" &
            " INNER JOIN ll ON ll.GUIDProduct = lr.GUIDProduct AND ll.GUIDWarehouse = lr.GUIDWarehouse AND ll.GUIDINVLotSerial = lr.GUIDINVLotSerial" &
            " WHERE lr.rn = 1 AND ll.rn = 1"

        cmd.CommandText = Query
        cmd.CommandType = CommandType.Text
        ' 300 seconds, since the ranking scans the whole transaction detail table when no product
        ' or warehouse is given.
        cmd.CommandTimeout = 5 * 60 'allow up to 5 minutes to run
        Session.Connections.ExecuteADODotNetCommand(cmd)
    End Sub

    Friend Shared Function GetLotsCommand(Session As Session, Optional ActiveLotsOnly As Boolean = False) As SqlCommand
        ' LotClosed casts the summed quantity to BIT (1 for any nonzero sum) and subtracts 1, so
        ' on hand 5 gives 0 and on hand 0 gives -1. X lines without an Amount are left out of
        ' received, issued and the receipt date but still count toward OnHand.
        Dim lots As String =
            "SELECT p.GUIDProduct,p.ProductID,d.GUIDWarehouse,w.WarehouseID AS Warehouse,CAST(COALESCE(SUM(d.Quantity),0) AS BIT) - 1 AS LotClosed,l.Number AS LotNumber,MAX(CASE WHEN (d.Quantity>0 AND NOT (d.TransactionType = 'X' AND d.Amount IS Null)) THEN d.TransactionDate ELSE NULL END) AS TransactionDate,p.Description,SUM(CASE WHEN (d.Quantity > 0 AND NOT (d.TransactionType = 'X' AND d.Amount IS Null)) THEN COALESCE(d.Quantity,0) ELSE 0 END) AS QtyReceived,SUM(CASE WHEN (d.Quantity<=0 AND NOT (d.TransactionType = 'X' AND d.Amount IS Null)) THEN COALESCE(d.Quantity,0) ELSE 0 END) AS QtyIssued,COALESCE (SUM(d.Quantity), 0) AS OnHand"

        ' Available starts from on hand. It subtracts uninvoiced lot quantities on orders with
        ' status "S" that are not on a picklist with status O, C or B, and subtracts lot
        ' quantities already picked on such picklists. It adds unposted component lots and
        ' subtracts unposted transfer quantity, which is also returned as Transfer.
        lots &= ",[Available]=COALESCE(SUM(d.Quantity),0)-COALESCE((SELECT SUM(lot.Quantity) FROM tbOrders o INNER JOIN tbOrderDetail od ON o.GUIDOrder = od.GUIDOrder INNER JOIN tbOrderDetailLot AS lot ON od.GUIDOrderDetail = lot.GUIDOrderDetail WHERE od.GUIDProduct = p.GUIDProduct AND od.GUIDWarehouse = d.GUIDWarehouse AND lot.GUIDINVLotSerial = d.GUIDINVLotSerial AND lot.GUIDInvoiceDetail IS NULL AND o.OrderStatus = 'S' AND NOT EXISTS(SELECT * FROM tbPicklistDetail pd INNER JOIN tbPicklist plist ON plist.GUIDPicklist = pd.GUIDPicklist WHERE plist.PicklistStatus IN ('O', 'C', 'B') AND pd.GUIDOrderDetail = od.GUIDOrderDetail)), 0)" &
            "- COALESCE((SELECT SUM(pdl.QtyPicked) FROM tbPicklistDetailLot pdl INNER JOIN tbPicklistDetail pd ON pd.GUIDPicklistDetail = pdl.GUIDPicklistDetail INNER JOIN tbOrderDetail od ON od.GUIDOrderDetail = pd.GUIDOrderDetail INNER JOIN tbPicklist plist ON plist.GUIDPicklist = pdl.GUIDPicklist WHERE plist.PicklistStatus IN ('O', 'C', 'B') AND od.GUIDProduct = p.GUIDProduct AND od.GUIDWarehouse = d.GUIDWarehouse AND pdl.GUIDINVLotSerial = d.GUIDINVLotSerial), 0)" &
            "+COALESCE((SELECT SUM(ul.Quantity) FROM UnpostedComponentLotSummary AS ul WHERE ul.GUIDProduct = p.GUIDProduct AND ul.GUIDWarehouse = d.GUIDWarehouse AND ul.GUIDINVLotSerial = d.GUIDINVLotSerial),0)" &
            "- COALESCE(uptls.[Quantity],0),[Transfer]=COALESCE(uptls.[Quantity],0)"

        ' UnitCost is total amount over on hand. A zero total falls back to the received amount,
        ' and zero on hand divides by received quantity, or by 1 if nothing was received. E.g. 10
        ' received for 50 and all issued gives 50 / 10 = 5.
        lots &= ",p.Unit,CASE WHEN COALESCE(SUM(d.Amount),0)=0 THEN SUM(CASE WHEN d.Quantity > 0 THEN COALESCE(d.Amount,0) ELSE 0 END) ELSE COALESCE(SUM(d.Amount),0) END / CASE WHEN COALESCE(SUM(d.Quantity),0) <> 0 THEN COALESCE(SUM(d.Quantity),0) ELSE CASE WHEN SUM(CASE WHEN d.Quantity > 0 THEN COALESCE(d.Quantity,0) ELSE 0 END) = 0 THEN 1 ELSE SUM(CASE WHEN d.Quantity > 0 THEN COALESCE(d.Quantity,0) ELSE 0 END) END END AS UnitCost,SUM(CASE WHEN d.Quantity > 0 THEN COALESCE(d.Amount,0) ELSE 0 END) AS AmtReceived,SUM(CASE WHEN d.Quantity <= 0 THEN COALESCE(d.Amount,0) ELSE 0 END) AS AmtIssued,COALESCE(SUM(d.Amount),0) AS Amount,d.GUIDINVLotSerial"

        ' Only lot or serial controlled products, posted lines and lots with a nonblank number are
        ' grouped; @GUIDINVLotSerial narrows to one lot when it is not null.
        lots &=
            " FROM tbProduct AS p" &
            " INNER JOIN tbINVTransactionDetail AS d ON p.GUIDProduct = d.GUIDProduct" &
            " LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse = d.GUIDWarehouse" &
            " INNER JOIN tbINVLotSerial l ON l.GUIDINVLotSerial = d.GUIDINVLotSerial" &
            " LEFT JOIN UnpostedTransferLotSummary uptls ON uptls.GUIDINVLotSerial = d.GUIDINVLotSerial AND uptls.GUIDWarehouse = d.GUIDWarehouse AND uptls.GUIDProduct = d.GUIDProduct" &
            " WHERE p.InventoryControlType IN ('L','#') AND d.PostedToINV = 1 AND l.Number <> ''" &
            " AND d.GUIDProduct=@GUIDProduct AND d.GUIDWarehouse=@GUIDWarehouse AND d.TransactionDate<=@AsOfDate" &
            " AND (d.GUIDINVLotSerial=@GUIDINVLotSerial OR @GUIDINVLotSerial IS NULL)" &
            " GROUP BY p.GUIDProduct,p.ProductID,p.Unit,p.Description,w.WarehouseID,d.GUIDWarehouse,d.GUIDINVLotSerial,l.GUIDINVLotSerial,l.Number,uptls.[Quantity]"

        Dim selectClause As String = "" &
            "SELECT lot.*,lr.TransactionType,lr.PONumber,lr.Location,lr.GUIDWHLocation,lr.Reference,lr.Specification,lr.ExpirationDate" &
            " FROM ("
        ' When ActiveLotsOnly is set, the HAVING lands inside the subquery and drops lots whose on
        ' hand is zero. Lots join #LastReceipt by lot number, and open lots (LotClosed 0) sort
        ' before closed ones (-1).
        Dim additionalClause As String = "" &
            If(ActiveLotsOnly, " HAVING COALESCE(SUM(d.Quantity), 0) <> 0", "") &
            ") AS lot " &
            " INNER JOIN #LastReceipt AS lr ON lr.GUIDProduct=lot.GUIDProduct AND lr.GUIDWarehouse=lot.GUIDWarehouse AND lr.LotNumber=lot.LotNumber" &
            " ORDER BY LotClosed DESC, lot.LotNumber"

        Dim cmd As New SqlCommand
        cmd.CommandText = selectClause & lots & additionalClause
        cmd.CommandType = CommandType.Text
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
        cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier)
        cmd.Parameters.Add("@AsOfDate", SqlDbType.DateTime)
        ' Defaults to DBNull so every lot is returned unless the caller sets a specific lot.
        cmd.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Value = DBNull.Value

        Return cmd
    End Function
#End Region
#End Region
#End Region

End Class
End Namespace
