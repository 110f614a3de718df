Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory

    ''' <summary>
    ''' Posts an inventory session to inventory through the routine of its register's Source:
    ''' R receipt, P assembly, V balance adjustment, X transfer, C count, A adjustment, I issue.
    ''' </summary>
    Public Shared Sub PostInventoryTransaction(ByVal Session As Session, ByVal RegNumber As Integer, ByVal Process As BackgroundProcessReporter)
        Dim Source As String = Common.CStr2(RegisterValue(Session, RegNumber, "Source"))
        Select Case Source
            Case "R" : PostReceipts(Session, RegNumber, Process)
            Case "P" : PostAssemblies(Session, RegNumber, Process)
            Case "V" : PostBalanceAdjustments(Session, RegNumber, Process)
            Case "X" : PostTransfers(Session, RegNumber, Process)
            Case "C" : PostCount(Session, RegNumber, Process)
            Case "A" : PostAdjustments(Session, RegNumber, Process)
            Case "I" : PostIssues(Session, RegNumber, Process)
            Case Else : Throw New ACCTivateException("Inventory session " & RegNumber & " of type '" & Source & "' cannot be posted.")
        End Select
    End Sub

    ''' <summary>
    ''' Posts receipts: each line comes into its transaction's warehouse as a cost layer of its own
    ''' (CostReceipt), which also counts it as received on its PO line; the transaction is stamped
    ''' posted with the warehouse's inventory and purchase accounts.
    ''' </summary>
    Private Shared Sub PostReceipts(ByVal Session As Session, ByVal RegNumber As Integer, ByVal Process As BackgroundProcessReporter)
        PostTransactions(Session, RegNumber, "GUIDPurchaseAccount", Sub(rsReg As ADODB.Recordset, rsTrans As ADODB.Recordset, Decimals As Integer)
                Dim rsDetail As ADODB.Recordset = OpenRegisterRecordset(Session, "SELECT * FROM tbINVTransactionDetail WHERE RegNumber = ? AND TransactionNumber = ? ORDER BY TransactionLine", RegNumber, CInt(rsTrans.Fields("TransactionNumber").Value))
                Do While Not rsDetail.EOF
                    rsDetail.Fields("GUIDWarehouse").Value = rsTrans.Fields("GUIDWarehouse").Value
                    rsDetail.Fields("PONumber").Value = rsTrans.Fields("PONumber").Value
                    rsDetail.Fields("TransactionPeriod").Value = rsReg.Fields("TransactionPeriod").Value
                    rsDetail.Fields("TransactionYear").Value = rsReg.Fields("TransactionYear").Value
                    CostReceipt(Session, RegNumber, rsReg.Fields("TransactionDate").Value, rsDetail, Decimals, True, Process)
                    rsDetail.MoveNext()
                Loop
                rsDetail.Close()
            End Sub)
    End Sub

    ''' <summary>
    ''' Posts assemblies: each transaction's components (lines of type C, their quantity negative,
    ''' each in its own warehouse or else the transaction's) go out at their cost (CostTransaction),
    ''' and its assembled products (type P) come into the transaction's warehouse (CostReceipt) with
    ''' that cost, shared by their quantities; the transaction is stamped posted with the warehouse's
    ''' inventory account on both sides.
    ''' </summary>
    Private Shared Sub PostAssemblies(ByVal Session As Session, ByVal RegNumber As Integer, ByVal Process As BackgroundProcessReporter)
        PostTransactions(Session, RegNumber, "GUIDInventoryAccount", Sub(rsReg As ADODB.Recordset, rsTrans As ADODB.Recordset, Decimals As Integer)
                Dim ComponentCost As Decimal = 0D
                For Each LineType As String In {"C", "P"}
                    Dim rsDetail As ADODB.Recordset = OpenRegisterRecordset(Session, "SELECT * FROM tbINVTransactionDetail WHERE RegNumber = ? AND TransactionNumber = ? AND TransactionType = ? ORDER BY TransactionLine", RegNumber, CInt(rsTrans.Fields("TransactionNumber").Value), LineType)
                    Dim Built As Decimal = 0D
                    If LineType = "P" AndAlso Not rsDetail.EOF Then
                        Do While Not rsDetail.EOF
                            Built += Common.CDec2(rsDetail.Fields("Quantity").Value, 0D)
                            rsDetail.MoveNext()
                        Loop
                        rsDetail.MoveFirst()
                    End If
                    Do While Not rsDetail.EOF
                        If LineType = "P" OrElse IsDBNull(rsDetail.Fields("GUIDWarehouse").Value) Then rsDetail.Fields("GUIDWarehouse").Value = rsTrans.Fields("GUIDWarehouse").Value
                        rsDetail.Fields("TransactionPeriod").Value = rsReg.Fields("TransactionPeriod").Value
                        rsDetail.Fields("TransactionYear").Value = rsReg.Fields("TransactionYear").Value
                        If LineType = "C" Then
                            Dim Cost As Decimal
                            CostTransaction(Session, RegNumber, rsReg.Fields("TransactionDate").Value, rsDetail, Decimals, Cost)
                            ComponentCost += Cost
                            rsDetail.Update()
                        Else
                            rsDetail.Fields("Amount").Value = If(Built = 0D, 0D, Common.SymArithRound(ComponentCost * Common.CDec2(rsDetail.Fields("Quantity").Value, 0D) / Built, 2))
                            CostReceipt(Session, RegNumber, rsReg.Fields("TransactionDate").Value, rsDetail, Decimals, True, Process)
                        End If
                        rsDetail.MoveNext()
                    Loop
                    rsDetail.Close()
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' What receipts and assemblies post alike: the lots and locations are checked, then in one
    ''' transaction each of the register's transactions, in a valid warehouse, has its lines posted
    ''' by PostLines (given the register, the transaction and the cost decimals) and is stamped posted
    ''' with the warehouse's inventory account and, as its offset, the warehouse's account named.
    ''' </summary>
    Private Shared Sub PostTransactions(ByVal Session As Session, ByVal RegNumber As Integer, ByVal OffsetAccount As String, ByVal PostLines As Action(Of ADODB.Recordset, ADODB.Recordset, Integer))
        If Not CheckLotSerials(Session, RegNumber) Then Return
        CheckLocations(Session, RegNumber)
        Dim Decimals As Integer = Session.Company.GetMaxDecimalsForCosts
        Using Trans As Transaction = Session.Connections.BeginTransaction()
            Dim rsReg As ADODB.Recordset = INVRegister_Get(Session, RegNumber)
            Dim rsTrans As ADODB.Recordset = Nothing
            Dim ErrorMessage As String = ""
            If Not INVTransaction_Get(Session, rsTrans, RegNumber, ErrorMessage) Then Throw New ACCTivateException(ErrorMessage)
            Do While Not rsTrans.EOF
                Dim drWarehouse As DataRow = Session.Company.GetWarehouseRowFromGUIDWarehouse(rsTrans.Fields("GUIDWarehouse").Value)
                If drWarehouse Is Nothing Then Throw New ACCTivateException("Warehouse is invalid--cannot post.")
                PostLines(rsReg, rsTrans, Decimals)
                rsTrans.Fields("PostedToINV").Value = True
                rsTrans.Fields("PostedToGL").Value = Not Session.Company.GetOptionBool("Inventory", "UpdateCYMAGLInventory")
                rsTrans.Fields("GUIDGLInventoryAccount").Value = Common.DBGUIDToString(drWarehouse("GUIDInventoryAccount"))
                rsTrans.Fields("GUIDGLOffsetAccount").Value = Common.DBGUIDToString(drWarehouse(OffsetAccount))
                rsTrans.Update()
                rsTrans.MoveNext()
            Loop
            rsReg.Update()
            Trans.Commit()
        End Using
    End Sub

    Private Shared Function RegisterValue(ByVal Session As Session, ByVal RegNumber As Integer, ByVal ColumnName As String) As Object
        Dim Cmd As New SqlCommand("SELECT * FROM tbINVRegister WHERE RegNumber = @RegNumber")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Dim Row As DataRow = Session.Connections.ReturnDataRow(Cmd, "tbINVRegister")
        If Row Is Nothing Then Throw New ACCTivateException("Inventory session " & RegNumber & " not found.")
        Return Row(ColumnName)
    End Function

    Friend Shared Function MultipleBinLocationsEnabled(ByVal Session As Session) As Boolean
        Return Session.Company.IsMultipleBinLocationsEnabled
    End Function

    ''' <summary>
    ''' Opens the register for posting, already stamped as posted to inventory by the session's
    ''' user; the posting routine saves it with Update. A register posted before throws.
    ''' </summary>
    <CLSCompliant(False)>
    Friend Shared Function INVRegister_Get(ByVal Session As Session, ByVal RegNumber As Integer) As ADODB.Recordset
        Dim rs As ADODB.Recordset = OpenRegisterRecordset(Session, "SELECT * FROM tbINVRegister WHERE RegNumber = ?", RegNumber)
        If rs.EOF Then Throw New ACCTivateException("Inventory session " & RegNumber & " not found.")
        If Common.FalseIfNull(rs.Fields("PostedToINV").Value) Then Throw New ACCTivateException("Inventory session " & RegNumber & " has already been posted.")
        rs.Fields("PostedToINV").Value = True
        rs.Fields("PostedToINVBy").Value = Session.User.LogonID
        rs.Fields("DatePostedToINV").Value = Now()
        Return rs
    End Function

    ''' <summary>
    ''' Opens the register's transactions, in transaction order, for posting. Returns False with a
    ''' message when the register has none.
    ''' </summary>
    <CLSCompliant(False)>
    Friend Shared Function INVTransaction_Get(ByVal Session As Session, ByRef rs As ADODB.Recordset, ByVal RegNumber As Integer, ByRef ErrorMessage As String) As Boolean
        rs = OpenRegisterRecordset(Session, "SELECT * FROM tbINVTransaction WHERE RegNumber = ? ORDER BY TransactionNumber", RegNumber)
        If rs.EOF Then
            ErrorMessage = "Inventory session " & RegNumber & " has no transactions to post."
            Return False
        End If
        Return True
    End Function

    Private Shared Function OpenRegisterRecordset(ByVal Session As Session, ByVal Sql As String, ParamArray Values() As Object) As ADODB.Recordset
        Dim Cmd As New ADODB.Command
        Cmd.CommandText = Sql
        For Each Value As Object In Values
            Cmd.Parameters.Append(Cmd.CreateParameter("", If(TypeOf Value Is String, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adInteger), ADODB.ParameterDirectionEnum.adParamInput, Len(Value), Value))
        Next
        Return Session.Connections.ReturnRS(Cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
    End Function

    ''' <summary>
    ''' Every lot- or serial-controlled line ("L" or "#") must name its lot or serial. Returns False
    ''' when one does not.
    ''' </summary>
    Friend Shared Function CheckLotSerials(ByVal Session As Session, ByVal RegNumber As Integer) As Boolean
        Dim Cmd As New SqlCommand("SELECT COUNT(*) FROM tbINVTransactionDetail AS d INNER JOIN tbProduct AS p ON p.GUIDProduct = d.GUIDProduct WHERE d.RegNumber = @RegNumber AND p.InventoryControlType IN ('L', '#') AND d.GUIDINVLotSerial IS NULL")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Return Common.CInt2(Session.Connections.ReturnValue(Cmd, Nothing)) = 0
    End Function

    ''' <summary>
    ''' Lines without a location take the product's location in their warehouse. With multiple bin
    ''' locations, a line without a bin throws.
    ''' </summary>
    Friend Shared Sub CheckLocations(ByVal Session As Session, ByVal RegNumber As Integer)
        Dim Cmd As New SqlCommand("UPDATE d SET Location = pw.Location FROM tbINVTransactionDetail AS d INNER JOIN tbINVTransaction AS t ON t.RegNumber = d.RegNumber AND t.TransactionNumber = d.TransactionNumber INNER JOIN tbProductWarehouse AS pw ON pw.GUIDProduct = d.GUIDProduct AND pw.GUIDWarehouse = t.GUIDWarehouse WHERE d.RegNumber = @RegNumber AND COALESCE(d.Location, '') = ''")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Session.Connections.ExecuteADODotNetCommand(Cmd)
        If MultipleBinLocationsEnabled(Session) Then
            Cmd = New SqlCommand("SELECT COUNT(*) FROM tbINVTransactionDetail WHERE RegNumber = @RegNumber AND GUIDWHLocation IS NULL AND NOT GUIDProduct IS NULL")
            Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
            If Common.CInt2(Session.Connections.ReturnValue(Cmd, Nothing)) > 0 Then Throw New ACCTivateException("Inventory session " & RegNumber & " has lines without a bin location.")
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the session may be voided, else the reason: it must exist, be posted to
    ''' inventory and not be voided already.
    ''' </summary>
    Public Shared Function CanVoidInventorySession(ByVal Session As Session, ByVal RegNumber As Integer) As String
        Dim Cmd As New SqlCommand("SELECT PostedToINV, VoidedBy FROM tbINVRegister WHERE RegNumber = @RegNumber")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Dim Row As DataRow = Session.Connections.ReturnDataRow(Cmd, "tbINVRegister")
        If Row Is Nothing Then Return "Inventory session " & RegNumber & " not found."
        If Not Common.FalseIfNull(Row("PostedToINV")) Then Return "Inventory session " & RegNumber & " has not been posted."
        If Not IsDBNull(Row("VoidedBy")) Then Return "Inventory session " & RegNumber & " has already been voided."
        Return ""
    End Function

    ''' <summary>
    ''' Reverses a posted session: each posted line gets a reversing line (type Z, quantity and
    ''' amount negated, linked through GUIDAssociatedITD) and the register is stamped as voided.
    ''' POInvoices receives the purchase invoices of the received PO lines, which are not voided
    ''' here.
    ''' </summary>
    Public Shared Sub VoidInventorySession(ByVal Session As Session, ByVal RegNumber As Integer, ByRef POInvoices As List(Of Guid), ByVal Process As BackgroundProcessReporter)
        Dim Message As String = CanVoidInventorySession(Session, RegNumber)
        If Message <> "" Then Throw New ACCTivateWarningException(Message)

        Dim Cmd As New SqlCommand("SELECT DISTINCT pid.GUIDPOInvoice FROM tbPOInvoiceDetail AS pid INNER JOIN tbINVTransactionDetail AS d ON d.GUIDPODetail = pid.GUIDPODetail WHERE d.RegNumber = @RegNumber")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        POInvoices = (From Row As DataRow In Session.Connections.ReturnDataTable(Cmd, "POInvoices", False).Rows Select Common.ToGuid(Row("GUIDPOInvoice"))).ToList()

        Dim Statements As New ArrayList
        Cmd = New SqlCommand("INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, Description, GUIDINVLotSerial, Quantity, Unit, DisplayUnit, DisplayUnitFactor, UnitCost, Amount, Location, GUIDWHLocation, PostedToINV, TransactionDate, GUIDWarehouse, CostLayer, PostedTimestamp, TransactionLine, TransactionPeriod, TransactionYear, GUIDLayerBatch, GUIDAssociatedITD)" _
            & " SELECT NEWID(), RegNumber, TransactionNumber, 'Z', GUIDProduct, ProductID, Description, GUIDINVLotSerial, -Quantity, Unit, DisplayUnit, DisplayUnitFactor, UnitCost, -Amount, Location, GUIDWHLocation, 1, @VoidedDate, GUIDWarehouse, CostLayer, @VoidedDate, TransactionLine, TransactionPeriod, TransactionYear, GUIDLayerBatch, GUIDINVTransactionDetail" _
            & " FROM tbINVTransactionDetail WHERE RegNumber = @RegNumber AND PostedToINV = 1 AND TransactionType <> 'Z'")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Cmd.Parameters.Add("@VoidedDate", SqlDbType.DateTime).Value = Now()
        Statements.Add(Cmd)
        Cmd = New SqlCommand("UPDATE tbINVRegister SET VoidedBy = @VoidedBy, VoidedDate = @VoidedDate WHERE RegNumber = @RegNumber")
        Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        Cmd.Parameters.Add("@VoidedBy", SqlDbType.VarChar).Value = Session.User.LogonID
        Cmd.Parameters.Add("@VoidedDate", SqlDbType.DateTime).Value = Now()
        Statements.Add(Cmd)
        Session.Connections.ExecuteADODotNetCommands(Statements, True)
    End Sub

End Class
End Namespace
