' Posts one inventory transfer register in two phases. First it runs read-only checks: stock on
' hand for every detail line as of the register date, and that every From and To warehouse exists.
' Then, inside one database transaction, it walks each transfer transaction and its detail lines.
' Each line becomes a negated "X" entry in the source warehouse, and for that line and its batched
' layer rows it writes mirrored rows in the destination warehouse, each costed as a receipt. The
' register row supplies the date, year and period, and the transaction row supplies the
' warehouses. GUIDLayerBatch and GUIDAssociatedITD tie each copy to its source row.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Partial Public Class Inventory
        Implements IInventory

#Region "Post"

        ''' <summary>
        ''' Returns False only when the lot/serial check fails, before anything is read or written.
        ''' Every other validation failure throws ACCTivateException, and True is returned only
        ''' after the commit. Process is optional; without it no progress is reported.
        ''' </summary>
        Private Shared Function PostTransfers(ByVal Session As ACCTivateApp.ACCTivate.Session, ByVal RegNumber As Integer, Optional ByVal Process As BackgroundProcessReporter = Nothing) As Boolean
            ' Set processing parameters.
            Dim rsInvReg As New ADODB.Recordset
            Dim rsTransFrom As New ADODB.Recordset
            Dim rsTransFromCopy As New ADODB.Recordset
            Dim rsTransfer As New ADODB.Recordset
            Dim rsLayer As ADODB.Recordset
            Dim rsForCount As New ADODB.Recordset
            Dim callCostTran As Boolean
            Dim layerBatchGUID As String
            Dim rsCheck As ADODB.Recordset = Nothing
            Dim rsQuantity As ADODB.Recordset = Nothing
            Dim SQL As String
            Dim UnitCost As Decimal = 0
            Dim DecimalPlaces As Integer
            Dim LastError As String = ""
            Const ZeroCost As Decimal = 0
            Dim ExtendCost As Decimal = 0
            Dim FromUnitCost As Decimal = 0
            Dim FromExtendCost As Decimal = 0
            Dim ToUnitCost As Decimal = 0
            Dim ToExtendCost As Decimal = 0
            Dim DifferenceUnitCost As Decimal = 0
            Dim DifferenceExtendCost As Decimal = 0
            Dim QuantityOnHand As Decimal = 0
            Dim LotSerialQOH As Decimal = 0
            Dim GUIDLayer As String = ""
            Dim BinLot As Boolean = False
            Dim GUIDAssociatedITD As String = ""
            Dim CheckGUIDAssociatedITD As ADODB.Recordset = Nothing
            Dim GUIDAssociatedTransDetail As String = ""
            Dim GUIDParentTransDetail As String = ""
            Dim rsUpdateGUIDAssociatedITD As ADODB.Recordset = Nothing
            Dim PerformLUComplexAvgCosting As Boolean
            Dim UpdateParentCost As Boolean = False
            Dim Delta As Decimal
            Dim ProductWarehouseInitialQuantity As Decimal = 0
            Dim ProductWarehouseCollection As Generic.Dictionary(Of String, ProductWarehouse)
            Dim TransDetailRowCollection As Generic.Dictionary(Of Long, ADODB.Recordset)
            Dim WarehouseCollection As Generic.Dictionary(Of String, Warehouse)
            Dim EntireLayerCostMatchNoAdj As Boolean = True

            ' The tracker exists only when a reporter was passed, so each later progress call is
            ' guarded by a Nothing check.
            Dim ProgressTracker As ProgressTracker =
            If(Process Is Nothing, Nothing, Process.ProgressTracker)


            GetFinancialYearPeriod(Session, Nothing, Nothing)
            ' The cost precision is passed both to the on-hand lookup and to the costing routines,
            ' so quantities and costs are compared and stored at the same scale.
            DecimalPlaces = Session.Company.GetMaxDecimalsForCosts
            ' When multiple bin locations are on, the on-hand check works per location and its
            ' error message names the location; otherwise an empty location is passed.
            BinLot = MultipleBinLocationsEnabled(Session)
            ' CheckLocations' result is not tested, so only the lot/serial check can stop posting
            ' with a False return.
            If Not CheckLotSerials(Session, RegNumber) Then Return False

            CheckLocations(Session, RegNumber)

            ' Everything in this block only reads, so a thrown validation error leaves the
            ' register untouched. The Finally closes whatever a failed check left open.
            Try

                'Check Quantities
                SQL = "SELECT r.RegNumber," + _
                        "r.TransactionDate," + _
                        "t.TransactionNumber," + _
                        "[GUIDWarehouse]=CASE WHEN d.Quantity>=0 THEN t.GUIDWarehouse ELSE t.GUIDToWarehouse END," +
                        "d.ProductID," +
                        "d.GUIDProduct," +
                        "d.Quantity," +
                        "[Location]=CASE WHEN d.Quantity>=0 THEN d.Location ELSE d.ToLocation END," +
                        "[GUIDWHLocation]=CASE WHEN d.Quantity>=0 THEN d.GUIDWHLocation ELSE d.GUIDToWHLocation END " +
                        "FROM tbINVRegister AS r " +
                        "INNER JOIN tbINVTransaction AS t ON r.RegNumber=t.RegNumber " +
                        "INNER JOIN tbINVTransactionDetail AS d ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber " +
                        "INNER JOIN Product AS p ON d.GUIDProduct=p.GUIDProduct " +
                        "WHERE r.RegNumber=" & RegNumber & " AND p.CostMethod<>'S' " +
                        "ORDER BY t.TransactionNumber,d.PKIDINVTransactionDetail"
                ' The CASE columns pick the side that gives up stock. A positive quantity is
                ' checked against the From warehouse and location, and a negative one against the
                ' To side. For example, -5 on a transfer from A to B checks B. Products with cost
                ' method 'S' are excluded.
                rsQuantity = Session.Connections.ReturnRS(SQL)
                While Not rsQuantity.EOF
                    ' On hand is taken as of the register's transaction date and is returned
                    ' through QuantityOnHand for the comparison below. The location GUID is passed
                    ' only when bin locations are enabled.
                    GetInventoryOnHand(Session,
                                       rsQuantity.Fields("GUIDProduct").Value,
                                       rsQuantity.Fields("GUIDWarehouse").Value,
                                       QuantityOnHand,
                                       LotSerialQOH,
                                       DecimalPlaces,
                                       Nothing,
                                       DirectCast(rsQuantity.Fields("TransactionDate").Value, Date?),
                                       IIf(BinLot, Common.IfNull(rsQuantity.Fields("GUIDWHLocation").Value, ""), ""))
                    ' The magnitude is compared, so both directions are covered. For example, a
                    ' line of 10 (or -10) against 8 on hand throws. The message names the
                    ' transaction, product and warehouse, and the location when bin tracking is on
                    ' and the line has one.
                    If Math.Abs(rsQuantity.Fields("Quantity").Value) > QuantityOnHand Then
                        Throw New ACCTivateException(
                        "Transaction " & rsQuantity.Fields("TransactionNumber").Value & ", " &
                        "Product " & Common.QuotedText(rsQuantity.Fields("ProductID").Value) & ":" & vbCrLf &
                        IIf(BinLot And Common.IfNull(rsQuantity.Fields("GUIDWHLocation").Value, "") <> "",
                        "Location " & Common.QuotedText(Common.IfNull(rsQuantity.Fields("Location").Value, "")) & " in ", "") &
                        "Warehouse " & Common.QuotedText(Session.Company.GetWarehouseIDFromGUIDWarehouse(rsQuantity.Fields("GUIDWarehouse").Value)) & " does not have sufficient quantity on hand as of " & rsQuantity.Fields("TransactionDate").Value & " to complete this transaction.")
                    End If
                    rsQuantity.MoveNext()
                End While
                rsQuantity.Close()

                'Check From Warehouse
                SQL = "SELECT t.TransactionNumber,t.GUIDWarehouse FROM tbINVTransaction AS t " +
                            "LEFT OUTER JOIN tbWarehouse w ON t.GUIDWarehouse=w.GUIDWarehouse " +
                            "WHERE t.RegNumber=" & RegNumber &
                            " AND w.GUIDWarehouse IS NULL ORDER BY TransactionNumber"
                ' The left join with IS NULL finds transactions whose From warehouse has no
                ' tbWarehouse row. Because of the ordering, the lowest such transaction number is
                ' reported.
                rsCheck = Session.Connections.ReturnRS(SQL)
                If rsCheck.HasRecords Then
                    Throw New ACCTivateException(
                            "Transaction " & rsCheck.Fields("TransactionNumber").Value & ", " +
                            Common.QuotedText("From") & " Warehouse is invalid--cannot post.")
                End If
                Common.CloseRecordset(rsCheck)

                'Check To Warehouse
                SQL = "SELECT t.TransactionNumber,t.GUIDToWarehouse FROM tbINVTransaction AS t " +
                            "LEFT OUTER JOIN tbWarehouse w ON t.GUIDToWarehouse=w.GUIDWarehouse " +
                            "WHERE t.RegNumber=" & RegNumber &
                            " AND w.GUIDWarehouse IS NULL ORDER BY TransactionNumber"
                ' Same test for the To warehouse, run only after every From warehouse has passed.
                rsCheck = Session.Connections.ReturnRS(SQL)
                If rsCheck.HasRecords Then
                    Throw New ACCTivateException(
                            "Transaction " & rsCheck.Fields("TransactionNumber").Value & ", " +
                            Common.QuotedText("To") & " Warehouse is invalid--cannot post.")
                End If
                Common.CloseRecordset(rsCheck)

            Finally
                Common.CloseRecordset(rsQuantity)
                Common.CloseRecordset(rsCheck)
            End Try

            ProductWarehouseCollection = New Generic.Dictionary(Of String, ProductWarehouse)
            TransDetailRowCollection = New Generic.Dictionary(Of Long, ADODB.Recordset)
            WarehouseCollection = New Generic.Dictionary(Of String, Warehouse)

            ' All writes below share this transaction. Commit is reached only when every
            ' transaction in the register posts without an exception.
            Using Tran As Transaction = Session.Connections.BeginTransaction

                'Transfer Inventory Register
                rsInvReg = INVRegister_Get(Session, RegNumber)

                'Transfer Inventory Transaction
                If Not INVTransaction_Get(Session, rsTransFrom, RegNumber, LastError) Then Throw New ACCTivateException(LastError)

                'Transfer Inventory Transaction Detail
                If Not ProgressTracker Is Nothing Then ProgressTracker.SetProgress("Posting Transfers", 0, rsTransFrom.RecordCount)
                Try
                    While Not rsTransFrom.EOF

                        ' The posted flag is set here and again before the row is saved.
                        rsTransFrom.Fields("PostedToINV").Value = True

                        ' When source and destination warehouse match, this flag goes to
                        ' CostTransaction and also suppresses the UpdateCOGS call after each line.
                        PerformLUComplexAvgCosting = rsTransFrom.Fields("GUIDWarehouse").Value = rsTransFrom.Fields("GUIDToWarehouse").Value

                        SQL = "SELECT tbINVTransactionDetail.*,tbProduct.CostMethod,tbProduct.InventoryControlType" +
                        " FROM tbINVTransactionDetail" +
                        " INNER JOIN tbProduct ON tbINVTransactionDetail.GUIDProduct=tbProduct.GUIDProduct" +
                        " WHERE tbINVTransactionDetail.RegNumber=" & RegNumber &
                        " AND tbINVTransactionDetail.TransactionNumber=" & Str(rsTransFrom.Fields("TransactionNumber").Value) +
                        " ORDER BY TransactionLine,TransactionType DESC"
                        ' A static client-side optimistic cursor lets each detail row be edited
                        ' and written back with Update. Lines come in TransactionLine order, with
                        ' TransactionType descending within a line.
                        rsTransfer = Session.Connections.ReturnRS(SQL,
                                                                  ADODB.CursorTypeEnum.adOpenStatic,
                                                                  ADODB.CursorLocationEnum.adUseClient,
                                                                  ADODB.LockTypeEnum.adLockOptimistic,
                                                                  ADODB.CommandTypeEnum.adCmdText,
                                                                  False)

                        With rsTransfer
                            ' The query joins tbProduct, so these ADO properties name the database
                            ' and table that Update must write to.
                            .Properties("Unique Catalog").Value = Session.CompanyConnectionInformation.Database
                            .Properties("Unique Table").Value = "tbINVTransactionDetail"
                        End With

                        'Transfer Inventory Transaction Detail for - then +
                        SQL = "SELECT * FROM tbINVTransactionDetail WHERE PKIDINVTransactionDetail=0"
                        ' No row has PKID 0, so this returns an empty but updatable recordset with
                        ' the detail table's columns, used only as a target for AddNew.
                        rsTransFromCopy = Session.Connections.ReturnRS(SQL,
                                                                       ADODB.CursorTypeEnum.adOpenStatic,
                                                                       ADODB.CursorLocationEnum.adUseClient,
                                                                       ADODB.LockTypeEnum.adLockOptimistic,
                                                                       ADODB.CommandTypeEnum.adCmdText,
                                                                       False)

                        While Not rsTransfer.EOF

                            ' The original GUID is captured first because it is needed later to
                            ' find the line's layer rows and for UpdateCOGS.
                            Dim PreviousGUIDDetail As String = rsTransfer.Fields("GUIDINVTransactionDetail").Value
                            ' Always negate the entire line.
                            rsTransfer.Fields("TransactionType").Value = "X"
                            ' The line becomes an outgoing "X" entry in the source warehouse,
                            ' dated to the register's year and period.
                            rsTransfer.Fields("GUIDWarehouse").Value = rsTransFrom.Fields("GUIDWarehouse").Value
                            rsTransfer.Fields("TransactionYear").Value = rsInvReg.Fields("TransactionYear").Value
                            rsTransfer.Fields("TransactionPeriod").Value = rsInvReg.Fields("TransactionPeriod").Value

                            ' The sign is flipped before costing, for example 5 becomes -5.
                            ' CostTransaction then costs the row and Update saves it, so the layer
                            ' query below sees the saved row.
                            rsTransfer.Fields("Quantity").Value = rsTransfer.Fields("Quantity").Value * (-1)
                            CostTransaction(Session, rsInvReg.Fields("RegNumber").Value, rsInvReg.Fields("TransactionDate").Value, rsTransfer, DecimalPlaces, ExtendCost, PerformLUComplexAvgCosting)
                            rsTransfer.Update()

                            'Check for ProductWarehouse
                            SQL = "SELECT COUNT(*) AS rCount FROM tbProductWarehouse WHERE GUIDProduct = '" & rsTransfer.Fields("GUIDProduct").Value & "' AND GUIDWarehouse = '" & rsTransFrom.Fields("GUIDToWarehouse").Value & "'"
                            ' Before any receipt is written, the destination warehouse must have a
                            ' tbProductWarehouse row for the product.
                            rsForCount = Session.Connections.ReturnRS(SQL)

                            If rsForCount.Fields("rCount").Value = 0 Then
                                Dim cmd As New ADODB.Command
                                ' The new row gets a server NewID. The ? markers are filled by
                                ' position, so the Append order must match the column list.
                                ' LastCost is seeded from the line's UnitCost as it stands after
                                ' CostTransaction.
                                cmd.CommandText =
                                "INSERT INTO tbProductWarehouse (" & _
                                  "GUIDProductWarehouse, " & _
                                  "GUIDProduct, " & _
                                  "GUIDWarehouse, " & _
                                  "LastCost, " & _
                                  "Location, " + _
                                  "GUIDWHLocation" + _
                                ") VALUES (" & _
                                  "NewID(),?,?,?,?,?)"
                                cmd.Parameters.Append(cmd.CreateParameter("GUIDProduct", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, rsTransfer.Fields("GUIDProduct").Value))
                                cmd.Parameters.Append(cmd.CreateParameter("GUIDWarehouse", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, rsTransFrom.Fields("GUIDToWarehouse").Value))
                                cmd.Parameters.Append(cmd.CreateParameter("LastCost", ADODB.DataTypeEnum.adDecimal, ADODB.ParameterDirectionEnum.adParamInput, 0, rsTransfer.Fields("UnitCost").Value))
                                ' Precision 19 with scale 7 sets the decimal size the LastCost
                                ' parameter is sent with.
                                cmd.Parameters("LastCost").Precision = 19
                                cmd.Parameters("LastCost").NumericScale = 7
                                cmd.Parameters.Append(cmd.CreateParameter("Location", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80, rsTransfer.Fields("ToLocation").Value))
                                cmd.Parameters.Append(cmd.CreateParameter("GUIDWHLocation", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, rsTransfer.Fields("GUIDToWHLocation").Value))
                                cmd.ActiveConnection = Session.Connections.ConnectionADODB
                                cmd.Execute(, , ADODB.CommandTypeEnum.adCmdText Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                                Common.CloseRecordset(rsForCount)
                                ' The same count query is run again after the insert, and an
                                ' exception is thrown when it returns no row.
                                rsForCount = Session.Connections.ReturnRS(SQL)
                                If rsForCount.EOF Then Throw New ACCTivateException("Product """ & rsTransfer.Fields("ProductID").Value & """ could not be added to warehouse """ & Session.Company.GetWarehouseIDFromGUIDWarehouse(rsTransFrom.Fields("GUIDToWarehouse").Value) & """")
                            End If
                            Common.CloseRecordset(rsForCount)

                            'Transfer Inventory Transaction Detail
                            SQL = "SELECT * FROM tbINVTransactionDetail WHERE COALESCE(GUIDLayerBatch,GUIDINVTransactionDetail)='" & PreviousGUIDDetail & "'"
                            ' COALESCE matches rows batched under this line's GUID, and also the
                            ' line itself when it has no batch GUID. So the freshly negated line
                            ' and any layer rows under it are each mirrored.
                            rsLayer = Session.Connections.ReturnRS(SQL,
                                                                   ADODB.CursorTypeEnum.adOpenForwardOnly,
                                                                   ADODB.CursorLocationEnum.adUseClient,
                                                                   ADODB.LockTypeEnum.adLockOptimistic,
                                                                   ADODB.CommandTypeEnum.adCmdText,
                                                                   False)
                            ' One batch GUID per source line is shared by every copy made in the
                            ' loop, grouping them as a single layer batch.
                            layerBatchGUID = GetGUID()
                            Do While Not rsLayer.EOF
                                'Modify layer
                                rsTransFromCopy.AddNew()

                                'Copy from record to a new record and then flip +/- value 
                                CopyRecord(rsLayer, rsTransFromCopy, {"CostMethod",
                                                                      "InventoryControlType"})
                                ' The copy needs its own key, because CopyRecord carried over the
                                ' source row's GUID.
                                rsTransFromCopy.Fields("GUIDINVTransactionDetail").Value = GetGUID()


                                ' The copy belongs to the destination warehouse but keeps the
                                ' register's year and period.
                                rsTransFromCopy.Fields("GUIDWarehouse").Value = rsTransFrom.Fields("GUIDToWarehouse").Value
                                rsTransFromCopy.Fields("TransactionYear").Value = rsInvReg.Fields("TransactionYear").Value
                                rsTransFromCopy.Fields("TransactionPeriod").Value = rsInvReg.Fields("TransactionPeriod").Value
                                ' Negating again restores the receipt sign. For example, a layer
                                ' row of -5 yields a copy of +5. Amount is negated the same way
                                ' unless it is null.
                                rsTransFromCopy.Fields("Quantity").Value = rsLayer.Fields("Quantity").Value * (-1)
                                rsTransFromCopy.Fields("Amount").Value = If(Not IsDBNull(rsTransFromCopy.Fields("Amount").Value),
                                                                            rsTransFromCopy.Fields("Amount").Value * (-1), DBNull.Value)
                                ' The locations are swapped: the copy's Location is the source
                                ' line's ToLocation, and its ToLocation is the source line's
                                ' Location.
                                rsTransFromCopy.Fields("GUIDWHLocation").Value = rsTransfer.Fields("GUIDToWHLocation").Value
                                rsTransFromCopy.Fields("Location").Value = rsTransfer.Fields("ToLocation").Value
                                rsTransFromCopy.Fields("GUIDToWHLocation").Value = rsTransfer.Fields("GUIDWHLocation").Value
                                rsTransFromCopy.Fields("ToLocation").Value = rsTransfer.Fields("Location").Value
                                ' Added transfer link
                                rsTransFromCopy.Fields("GUIDLayerBatch").Value = layerBatchGUID
                                ' The link runs both ways: the source row points to its copy and
                                ' the copy to its source. Both rows are saved before costing.
                                rsLayer.Fields("GUIDAssociatedITD").Value = rsTransFromCopy.Fields("GUIDINVTransactionDetail").Value
                                rsTransFromCopy.Fields("GUIDAssociatedITD").Value = rsLayer.Fields("GUIDINVTransactionDetail").Value
                                rsTransFromCopy.Update()
                                rsLayer.Update()

                                ' Each copy is costed as a receipt into the destination warehouse
                                ' after it has been saved, using the register's number and date.
                                CostReceipt(Session, rsInvReg.Fields("RegNumber").Value, rsInvReg.Fields("TransactionDate").Value, rsTransFromCopy, DecimalPlaces, False, Process)

                                rsLayer.MoveNext()
                            Loop

                            rsLayer.Close()

                            ' Cost of goods for the original line is updated only when goods move
                            ' between different warehouses.
                            If Not PerformLUComplexAvgCosting Then UpdateCOGS(Session, PreviousGUIDDetail, True)

                            rsTransfer.MoveNext()
                        End While

                        ' The copy recordset is closed, and the next transaction reopens an empty
                        ' one.
                        rsTransFromCopy.Close()

                        rsTransfer.Close()
                        rsTransFrom.Fields("PostedToINV").Value = True
                        ' PostedToGL starts True when the "UpdateCYMAGLInventory" option is off,
                        ' and False when it is on.
                        rsTransFrom.Fields("PostedToGL").Value = Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")
                        ' The GL inventory account comes from the source warehouse's row, and the
                        ' offset account from the destination warehouse's row.
                        rsTransFrom.Fields("GUIDGLInventoryAccount").Value = DBGUIDToString(Session.Company.GetWarehouseRowFromGUIDWarehouse(rsTransFrom.Fields("GUIDWarehouse").Value).Item("GUIDInventoryAccount"))
                        rsTransFrom.Fields("GUIDGLOffsetAccount").Value = DBGUIDToString(Session.Company.GetWarehouseRowFromGUIDWarehouse(rsTransFrom.Fields("GUIDToWarehouse").Value).Item("GUIDInventoryAccount"))
                        rsTransFrom.Update()
                        rsTransFrom.MoveNext()
                        ' Progress advances once per transaction, against the total record count
                        ' set before the loop.
                        If Not ProgressTracker Is Nothing Then ProgressTracker.IncrementProgress()
                    End While
                    ' The register row is saved only after every transaction has posted without an
                    ' exception.
                    rsInvReg.Update()
                Finally
                    ' These closes also run when an exception skips the commit, so no recordset
                    ' stays open.
                    Common.CloseRecordset(rsForCount)
                    Common.CloseRecordset(rsTransFromCopy)
                    Common.CloseRecordset(rsTransfer)
                    Common.CloseRecordset(rsInvReg)
                    Common.CloseRecordset(rsTransFrom)
                End Try
                Tran.Commit()
            End Using

            ' This is reached only after validation passed and the commit ran.
            Return True

        End Function

#End Region

    End Class
End Namespace
