Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory
    Implements IInventory


#Region " Transaction Register - INVRegister "

    ''' <summary>
    ''' Posts every transaction of the register as an issue. Returns False only when the lot/serial
    ''' check fails; other failures throw, and the transaction is not committed.
    ''' </summary>
    Private Shared Function PostIssues(ByVal Session As Session, ByVal RegNumber As Integer, Optional ByVal Process As BackgroundProcessReporter = Nothing) As Boolean

        Dim rsR As New ADODB.Recordset
        Dim rsT As New ADODB.Recordset
        Dim rsD As New ADODB.Recordset
        Dim COGS As Decimal
        Dim sError As String = ""
        Dim drWarehouse As DataRow
        Dim ProgressTracker As ProgressTracker = If(Process Is Nothing, Nothing, Process.ProgressTracker)

        ' Get the number of decimals to be used for costs
        Dim decimals As Integer = Session.Company.GetMaxDecimalsForCosts()

        ' It is not necessary to link issues to lot/serials.

        ' Check and assign locations if needed
        If Not CheckLotSerials(Session, RegNumber) Then Return False
        CheckLocations(Session, RegNumber)

        ' All recordset updates below share this transaction; an exception skips the Commit after
        ' the Try block.
        Using _cnTran As Transaction = Session.Connections.BeginTransaction
            Try
                ' Load INVRegister
                rsR = INVRegister_Get(Session, RegNumber)

                ' Load all transactions
                If Not INVTransaction_Get(Session, rsT, RegNumber, sError) Then Throw New ACCTivateException(sError)

                ' Check warehouse
                drWarehouse = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsT.Fields("GUIDWarehouse").Value)
                ' The warehouse is checked here for the first transaction and again for each
                ' transaction, whose own inventory account is stamped on it.
                If drWarehouse Is Nothing Then
                    Throw New ACCTivateException("Warehouse is invalid--cannot post.")
                End If

                ' The total is the transaction count; progress advances once per transaction, not
                ' per detail line.
                If Not ProgressTracker Is Nothing Then ProgressTracker.SetProgress("Posting Issues", 0, rsT.RecordCount)
                Do While Not rsT.EOF
                    drWarehouse = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsT.Fields("GUIDWarehouse").Value)
                    If drWarehouse Is Nothing Then Throw New ACCTivateException("Warehouse is invalid--cannot post.")
                    ' Need to update COGS,PostedToINV,PostedToGL
                    rsT.Fields("PostedToINV").Value = True

                    ' Update all transaction details and compute COGS
                    Dim sql As String = "SELECT tbINVTransactionDetail.*,tbProduct.CostMethod,tbProduct.InventoryControlType" & _
                                        " FROM tbINVTransactionDetail" & _
                                        " INNER JOIN tbProduct ON tbINVTransactionDetail.GUIDProduct=tbProduct.GUIDProduct" & _
                                        " WHERE tbINVTransactionDetail.RegNumber=" & RegNumber & _
                                        " AND tbINVTransactionDetail.TransactionNumber=" & Str(rsT.Fields("TransactionNumber").Value) & _
                                        " ORDER BY TransactionLine,TransactionType DESC"
                    ' Details are costed in line order; within a line, higher TransactionType
                    ' comes first.
                    rsD = Session.Connections.ReturnRS(sql)
                    Do While Not rsD.EOF
                        ' Make the quantity negative because it was an issue
                        rsD.Fields("Quantity").Value = rsD.Fields("Quantity").Value * -1
                        ' Warehouse and period are set before CostTransaction, which receives this
                        ' row.
                        rsD.Fields("GUIDWarehouse").Value = rsT.Fields("GUIDWarehouse").Value
                        rsD.Fields("TransactionYear").Value = rsR.Fields("TransactionYear").Value
                        rsD.Fields("TransactionPeriod").Value = rsR.Fields("TransactionPeriod").Value
                        ' Calculate the COGS
                        CostTransaction(Session, rsR.Fields("RegNumber").Value, rsR.Fields("TransactionDate").Value, rsD, decimals, COGS)

                        UpdateCOGS(Session, rsD.Fields("GUIDINVTransactionDetail").Value, True)
                        rsD.MoveNext()
                    Loop
                    rsD.Close()
                    rsT.Fields("PostedToINV").Value = True
                    ' With the VELVATRA GL option off, no GL update is needed, so the transaction is
                    ' marked posted to GL; with it on, it is left unposted.
                    rsT.Fields("PostedToGL").Value = Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")
                    rsT.Fields("GUIDGLInventoryAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDInventoryAccount"))
                    rsT.Update()
                    rsT.MoveNext()
                    If Not ProgressTracker Is Nothing Then ProgressTracker.IncrementProgress()
                Loop

                ' Update INVRegister
                rsR.Update()

            Finally
                Common.CloseRecordset(rsD)
                Common.CloseRecordset(rsR)
                Common.CloseRecordset(rsT)
            End Try

            ' Reached only when every transaction posted without an exception.
            _cnTran.Commit()
        End Using ' _cnTran

        Return True
    End Function

#End Region

End Class
End Namespace
