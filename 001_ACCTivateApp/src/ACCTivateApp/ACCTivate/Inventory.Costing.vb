Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
Partial Public Class Inventory

    ''' <summary>
    ''' The open cost layers of a product in a warehouse before the end of AsOfDate: each
    ''' CostLayer of the posted tbINVTransactionDetail rows with the quantity (OnHand) and value
    ''' (Amount) still in it, oldest first, newest first for LIFO (L). A lot or serial narrows
    ''' them to its own layers (specific cost, C).
    ''' </summary>
    Public Shared Function GetCostLayersRecordSet(ByVal Session As Session, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String, ByVal CostMethod As String,
                                                  ByVal AsOfDate As Date, Optional ByVal GUIDINVLotSerial As String = "") As ADODB.Recordset
        Dim Order As String = If(CostMethod = "L", " DESC", "")
        Dim Cmd As New ADODB.Command
        Cmd.CommandText = "SELECT CostLayer, SUM(Quantity) AS OnHand, SUM(Amount) AS Amount FROM tbINVTransactionDetail" &
                          " WHERE GUIDProduct = ? AND GUIDWarehouse = ? AND PostedToINV = 1 AND CostLayer IS NOT NULL AND TransactionDate < ?" &
                          If(GUIDINVLotSerial <> "", " AND GUIDINVLotSerial = ?", "") &
                          " GROUP BY CostLayer HAVING SUM(Quantity) > 0 ORDER BY MIN(TransactionDate)" & Order & ", CostLayer" & Order
        Cmd.Parameters.Append(Cmd.CreateParameter("GUIDProduct", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDProduct))
        Cmd.Parameters.Append(Cmd.CreateParameter("GUIDWarehouse", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDWarehouse))
        Cmd.Parameters.Append(Cmd.CreateParameter("Before", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, AsOfDate.Date.AddDays(1)))
        If GUIDINVLotSerial <> "" Then Cmd.Parameters.Append(Cmd.CreateParameter("GUIDINVLotSerial", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, 0, GUIDINVLotSerial))
        Return Session.Connections.ReturnRS(Cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
    End Function

    ''' <summary>
    ''' Costs a line that brings stock in (a receipt, a count or value above what is on hand, the
    ''' incoming half of a transfer): it opens a cost layer of its own (its PKID, unless the caller
    ''' set one), its unit cost is its amount over its quantity, and it is posted as of
    ''' TransactionDate. UpdateRecord saves the line.
    ''' </summary>
    Public Shared Sub CostReceipt(ByVal Session As Session, ByVal RegNumber As Integer, ByVal TransactionDate As Object, ByVal Detail As ADODB.Recordset, ByVal Decimals As Integer,
                                  ByVal UpdateRecord As Boolean, ByVal Process As BackgroundProcessReporter, Optional ByVal ComplexAverageCosting As Boolean = False, Optional ByVal ChangeLog As DataTable = Nothing)
        Dim Quantity As Decimal = Common.CDec2(Detail.Fields("Quantity").Value, 0D)
        Dim Amount As Decimal = Common.CDec2(Detail.Fields("Amount").Value, 0D)
        If IsDBNull(Detail.Fields("CostLayer").Value) Then Detail.Fields("CostLayer").Value = Detail.Fields("PKIDINVTransactionDetail").Value
        Detail.Fields("UnitCost").Value = If(Quantity = 0, 0D, Common.SymArithRound(Amount / Quantity, Decimals))
        MarkPosted(Session, Detail, TransactionDate)
        If UpdateRecord Then Detail.Update()
    End Sub

    ''' <summary>
    ''' Costs a line by the product's cost method. Stock going out (a negative quantity) is taken
    ''' from the open layers for FIFO (F), LIFO (L) and specific cost (C): the line keeps the first
    ''' layer's part, and each further layer gets a row of its own that names the line in
    ''' GUIDLayerBatch; what the layers cannot cover goes out at the last layer's unit cost. Other
    ''' methods, and stock coming in, are costed at the average unit cost on hand. Cost returns the
    ''' line's total cost (positive for stock going out).
    ''' </summary>
    Public Shared Sub CostTransaction(ByVal Session As Session, ByVal RegNumber As Integer, ByVal TransactionDate As Object, ByVal Detail As ADODB.Recordset, ByVal Decimals As Integer,
                                      ByRef Cost As Decimal, Optional ByVal ComplexAverageCosting As Boolean = False, Optional ByVal ChangeLog As DataTable = Nothing, Optional ByVal LayerBatch As String = "")
        Dim Quantity As Decimal = Common.CDec2(Detail.Fields("Quantity").Value, 0D)
        Dim GUIDProduct As String = Detail.Fields("GUIDProduct").Value & ""
        Dim GUIDWarehouse As String = Detail.Fields("GUIDWarehouse").Value & ""
        Dim AsOf As Date = CDate(TransactionDate)
        Dim CostMethod As String = ProductCostMethod(Session, GUIDProduct)
        Cost = 0D

        If Quantity < 0 AndAlso Common.IsIn(CostMethod, "F", "L", "C") Then
            Dim Layers As ADODB.Recordset = GetCostLayersRecordSet(Session, GUIDProduct, GUIDWarehouse, CostMethod, AsOf, If(CostMethod = "C", Detail.Fields("GUIDINVLotSerial").Value & "", ""))
            Dim Remaining As Decimal = -Quantity
            Dim LastUnitCost As Decimal = 0D
            Dim Splits As ADODB.Recordset = Nothing
            Dim Parts As Integer = 0
            Do While Remaining > 0
                Dim Take As Decimal = Remaining
                Dim TakeAmount As Decimal
                Dim Layer As Object = Detail.Fields("PKIDINVTransactionDetail").Value
                If Not Layers.EOF Then
                    Dim OnHand As Decimal = Common.CDec2(Layers.Fields("OnHand").Value, 0D)
                    LastUnitCost = Common.CDec2(Layers.Fields("Amount").Value, 0D) / OnHand
                    Take = Math.Min(Remaining, OnHand)
                    Layer = Layers.Fields("CostLayer").Value
                    Layers.MoveNext()
                End If
                TakeAmount = Common.SymArithRound(Take * LastUnitCost, 2)
                Dim Target As ADODB.Recordset = Detail
                If Parts > 0 Then
                    If Splits Is Nothing Then Splits = Session.Connections.ReturnRS("SELECT * FROM tbINVTransactionDetail WHERE PKIDINVTransactionDetail = 0")
                    Splits.AddNew()
                    CopyRecord(Detail, Splits, {"PKIDINVTransactionDetail", "GUIDINVTransactionDetail"})
                    Splits.Fields("GUIDINVTransactionDetail").Value = Common.GetGUID()
                    Splits.Fields("GUIDLayerBatch").Value = Detail.Fields("GUIDINVTransactionDetail").Value
                    Target = Splits
                End If
                Target.Fields("CostLayer").Value = Layer
                Target.Fields("Quantity").Value = -Take
                Target.Fields("Amount").Value = -TakeAmount
                Target.Fields("UnitCost").Value = Common.SymArithRound(LastUnitCost, Decimals)
                MarkPosted(Session, Target, AsOf)
                If Parts > 0 Then Splits.Update()
                Cost += TakeAmount
                Remaining -= Take
                Parts += 1
            Loop
            Layers.Close()
        Else
            Dim OnHandQuantity, OnHandValue, UnitCost As Decimal
            GetInventoryOnHand(Session, GUIDProduct, GUIDWarehouse, OnHandQuantity, OnHandValue, Decimals, UnitCost, AsOf)
            Detail.Fields("UnitCost").Value = UnitCost
            Detail.Fields("Amount").Value = Common.SymArithRound(Quantity * UnitCost, 2)
            Cost = -Common.SymArithRound(Quantity * UnitCost, 2)
            MarkPosted(Session, Detail, AsOf)
        End If
    End Sub

    ''' <summary>
    ''' Sets the unit cost of the invoice line an inventory line went out for (its GUIDInvoiceDetail)
    ''' from the cost of all inventory lines posted for that invoice line, the line's layer rows
    ''' included. Lines for no invoice are left alone.
    ''' </summary>
    Public Shared Sub UpdateCOGS(ByVal Session As Session, ByVal GUIDINVTransactionDetail As Object, ByVal PostedOnly As Boolean)
        Dim Cmd As New SqlCommand("SELECT GUIDInvoiceDetail FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail")
        Cmd.Parameters.AddWithValue("@GUIDINVTransactionDetail", Common.ToGuid(GUIDINVTransactionDetail))
        Dim GUIDInvoiceDetail As Guid? = Common.ToNullableGuid(Session.Connections.ReturnValue(Cmd))
        If Not GUIDInvoiceDetail.HasValue Then Return
        Cmd = New SqlCommand("SELECT COALESCE(SUM(Quantity), 0) AS Quantity, COALESCE(SUM(Amount), 0) AS Amount FROM tbINVTransactionDetail WHERE GUIDInvoiceDetail = @GUIDInvoiceDetail" &
                             If(PostedOnly, " AND PostedToINV = 1", ""))
        Cmd.Parameters.AddWithValue("@GUIDInvoiceDetail", GUIDInvoiceDetail.Value)
        Dim Totals As DataRow = Session.Connections.ReturnDataTable(Cmd, "COGS").Rows(0)
        Dim Quantity As Decimal = Common.CDec2(Totals("Quantity"), 0D)
        If Quantity = 0 Then Return
        Cmd = New SqlCommand("UPDATE tbInvoiceDetail SET UnitCost = @UnitCost WHERE GUIDInvoiceDetail = @GUIDInvoiceDetail")
        Cmd.Parameters.AddWithValue("@UnitCost", Common.SymArithRound(Common.CDec2(Totals("Amount"), 0D) / Quantity, Session.Company.GetMaxDecimalsForCosts))
        Cmd.Parameters.AddWithValue("@GUIDInvoiceDetail", GUIDInvoiceDetail.Value)
        Session.Connections.ExecuteADODotNetCommands(New ArrayList From {Cmd}, True)
    End Sub

    Private Shared Function ProductCostMethod(ByVal Session As Session, ByVal GUIDProduct As String) As String
        Dim Cmd As New SqlCommand("SELECT CostMethod FROM tbProduct WHERE GUIDProduct = @GUIDProduct")
        Cmd.Parameters.AddWithValue("@GUIDProduct", Common.ToGuid(GUIDProduct))
        Return Session.Connections.ReturnValue(Cmd) & ""
    End Function

    Private Shared Sub MarkPosted(ByVal Session As Session, ByVal Detail As ADODB.Recordset, ByVal TransactionDate As Object)
        If IsDBNull(Detail.Fields("TransactionDate").Value) Then Detail.Fields("TransactionDate").Value = TransactionDate
        Detail.Fields("PostedToINV").Value = True
        Detail.Fields("PostedTimestamp").Value = Date.Now
    End Sub
End Class
End Namespace
