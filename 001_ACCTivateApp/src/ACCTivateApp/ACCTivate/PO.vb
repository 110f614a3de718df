' Reads purchase orders and their lines from SQL Server and checks that stored PO totals agree
' with their lines. Lookups by PO number or line GUID return open readers or DataSets on the
' session's ADO.NET connection. GetPOByPONumber joins the header query and the detail query into
' one DataSet. PO_CheckTotals walks an ADODB recordset of lines, such as one from PODetailRS, and
' corrects line and header amount columns in place through PODetail_AmountNeedsUpdate, reporting
' each change. RecalcPODetailTax rewrites approved VAT on every line of a PO when the company uses
' VAT.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ADODB

Namespace ACCTivateApp.ACCTivate
    Public Class PO
        Implements IPO

        ''' <summary>
        ''' Column expressions for the received and invoiced aggregates, written against the alias
        ''' pod and matching the columns inlined in PODetailRS. Received sums count only posted
        ''' transactions of type 'R'. Quantities are divided by DisplayUnitFactor, or by 1 when it
        ''' is null, so 24 units received on a line with factor 12 give 2.
        ''' </summary>
        Public Const PODetailQtyReceived As String = "[QuantityReceived]=CAST((SELECT COALESCE(SUM([Quantity]),0) FROM [tbINVTransactionDetail] AS itd WHERE itd.[GUIDPODetail]=pod.[GUIDPODetail] AND itd.[TransactionType]='R' AND itd.[PostedToINV]=1)/COALESCE([DisplayUnitFactor],1) AS DECIMAL(19,7))"
        Public Const PODetailAmtReceived As String = "[AmountReceived]=CAST((SELECT COALESCE(SUM([Amount]),0) FROM [tbINVTransactionDetail] AS itd WHERE itd.[GUIDPODetail]=pod.[GUIDPODetail] AND itd.[TransactionType]='R' AND itd.[PostedToINV]=1) AS DECIMAL(19,7))"
        Public Const PODetailQtyInvoiced As String = "[QuantityInvoiced]=CAST((SELECT COALESCE(SUM([Quantity]),0) FROM [tbPOInvoiceDetail] AS pid WHERE pid.[GUIDPODetail]=pod.[GUIDPODetail])/COALESCE([DisplayUnitFactor],1) AS DECIMAL(19,7))"
        Public Const PODetailAmtInvoiced As String = "[AmountInvoiced]=CAST((SELECT COALESCE(SUM([LineAmount]),0) FROM [tbPOInvoiceDetail] AS pid WHERE pid.[GUIDPODetail]=pod.[GUIDPODetail]) AS DECIMAL(19,7))"

        ''' <summary>
        ''' Returns an open reader that the caller must close, on the session's connection and
        ''' transaction. Its QuantityReceived sums every posted transaction for the line, with no
        ''' TransactionType filter and no division by DisplayUnitFactor.
        ''' </summary>
        Public Shared Function FindPODetailByGUIDPODetail(Session As Session, GUIDPODetail As Guid) As SqlDataReader
            Dim cmd As New SqlCommand("Select *,(SELECT COALESCE(SUM(Quantity),0) FROM tbINVTransactionDetail AS itd WHERE itd.GUIDPODetail=tbPODetail.GUIDPODetail AND itd.PostedToINV=1) AS QuantityReceived From tbPODetail Where GUIDPODetail=@GUIDPODetail", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            cmd.Parameters.Add("@GUIDPODetail", SqlDbType.UniqueIdentifier).Value = GUIDPODetail
            Return cmd.ExecuteReader()
        End Function

        ''' <summary>
        ''' Returns an open reader on the session connection; the caller must close it before
        ''' running another command there. The joined WarehouseID is exposed as the column
        ''' Warehouse, and it is null when the PO has no matching warehouse.
        ''' </summary>
        Public Shared Function FindPOByNumber(Session As Session, PONumber As String) As SqlDataReader
            Dim cmd As New SqlCommand("Select *, tbWarehouse.WarehouseID As Warehouse From tbPO LEFT OUTER JOIN tbWarehouse on tbWarehouse.GUIDWarehouse = tbPO.GUIDWarehouse Where PONumber = @PONumber", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            cmd.Parameters.Add("@PONumber", SqlDbType.VarChar)
            cmd.Parameters("@PONumber").Value = PONumber

            Return cmd.ExecuteReader
        End Function

        ''' <summary>
        ''' See GetPOByPONumber().
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="PONumber"></param>
        ''' <returns></returns>
        Public Shared Function GetPOHeaderByPONumber(Session As Session, PONumber As String) As DataSet
            ' Adds the vendor's GUIDCurrency and the warehouse ID to every tbPO column. The rows
            ' are returned as a DataSet table named "PO".
            Dim cmd As New SqlCommand("Select tbPO.*, tbVendor.GUIDCurrency, tbWarehouse.WarehouseID As Warehouse From tbPO LEFT OUTER JOIN tbWarehouse on tbWarehouse.GUIDWarehouse = tbPO.GUIDWarehouse LEFT OUTER JOIN tbVendor ON tbVendor.GUIDVendor = tbPO.GUIDVendor Where PONumber = @PONumber")
            cmd.Parameters.Add("@PONumber", SqlDbType.VarChar)
            cmd.Parameters("@PONumber").Value = PONumber

            Return Session.Connections.ReturnDataSet(cmd, "PO", False)
        End Function

        ''' <summary>
        ''' See GetPOByPONumber().
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="PONumber"></param>
        ''' <returns></returns>
        Public Shared Function GetPODetailsByPONumber(Session As Session, PONumber As String) As DataSet
            ' The header reader is read only for GUIDPO. It is closed in Finally before the detail
            ' command runs, because the same connection is then reused.
            Dim dr As SqlDataReader = FindPOByNumber(Session, PONumber)

            Dim GUIDPO As Object
            Try

                If dr.Read Then
                    GUIDPO = dr("GUIDPO")
                Else
                    ' An unknown PO number stops here, so callers get an exception rather than an
                    ' empty detail table.
                    Throw New ACCTivateException("PO#" & PONumber & " not found")
                End If
            Finally
                dr.Close()
            End Try

            ' The query starts from tbPO with left joins, so a PO with no lines still returns one
            ' row whose detail columns are null. QuantityRemainingToPick never goes negative: with
            ' 10 ordered, 4 received gives 6, and 12 received gives 0. PurchaseUnitFactor falls
            ' back to 1 when the unit factor is null or zero. Location prefers the warehouse
            ' location's description over the product-warehouse text.
            Dim sqlPODetail As String = "SELECT pod.*, qr.QuantityReceived, qr.QuantityRemainingToPick, p.MaintainInventoryType, p.InventoryControlType, p.PurchaseUnit, COALESCE(NULLIF(pu.Factor, 0), 1) AS PurchaseUnitFactor, pu.FactorBasis AS PurchaseUnitFactorBasis, pu.Discrete AS PurchaseUnitDiscrete, pw.GUIDWHLocation, COALESCE(tbWHLocation.[Description], pw.Location) AS Location FROM tbPO po LEFT OUTER JOIN PODetail pod ON pod.GUIDPO = po.GUIDPO LEFT OUTER JOIN tbProduct p ON p.GUIDProduct = pod.GUIDProduct LEFT OUTER JOIN ProductAltUnit pu ON pu.GUIDProduct = p.GUIDProduct AND pu.StockingUnits = p.Unit AND pu.Unit = p.PurchaseUnit  LEFT OUTER JOIN tbProductWarehouse pw ON pw.GUIDProduct = pod.GUIDProduct AND pw.GUIDWarehouse = po.GUIDWarehouse LEFT OUTER JOIN tbWHLocation ON tbWHLocation.GUIDWHLocation = pw.GUIDWHLocation OUTER APPLY (SELECT COALESCE(SUM(Quantity), 0) AS QuantityReceived, CASE WHEN pod.QuantityOrdered > COALESCE(SUM(Quantity), 0) THEN COALESCE(pod.QuantityOrdered, 0) - COALESCE(SUM(Quantity), 0) ELSE 0 END AS QuantityRemainingToPick FROM tbINVTransactionDetail AS itd WHERE itd.GUIDPODetail=pod.GUIDPODetail AND itd.PostedToINV=1) qr WHERE po.GUIDPO = @GUIDPO"
            Dim cmdPODetail As New SqlCommand(sqlPODetail, Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)

            cmdPODetail.Parameters.Add("@GUIDPO", SqlDbType.UniqueIdentifier)
            cmdPODetail.Parameters("@GUIDPO").Value = GUIDPO

            Return Session.Connections.ReturnDataSet(cmdPODetail, "PODetail", False)

        End Function

        Public Shared Function GetPOByPONumber(Session As Session, PONumber As String) As DataSet
            ' The PO number is looked up twice, once for the header and again inside
            ' GetPODetailsByPONumber.
            Dim ds As DataSet = GetPOHeaderByPONumber(Session, PONumber)
            Dim dsDetail As DataSet = GetPODetailsByPONumber(Session, PONumber)

            Dim dt As DataTable = dsDetail.Tables(0)
            ' A DataTable can belong to only one DataSet, so it must be removed before it is
            ' added. The result holds the tables "PO" and "PODetail".
            dsDetail.Tables.Remove(dt)

            ds.Tables.Add(dt)

            Return ds
        End Function

        ''' <summary>
        ''' Returns False and leaves Warehouse untouched when the PO is not found. When it is found,
        ''' Warehouse becomes Nothing if the PO has no warehouse.
        ''' </summary>
        Public Shared Function GetPOWarehouse(Session As Session, PONumber As String, ByRef Warehouse As String) As Boolean

            Dim dr As SqlDataReader = FindPOByNumber(Session, PONumber)

            Try
                If dr.Read Then
                    Warehouse = NothingIfNull(Of String)(dr("Warehouse"))
                    Return True
                Else
                    Return False
                End If
            Finally
                dr.Close()
            End Try

        End Function


        ''' <summary>
        ''' Holds amounts for one line during PO_CheckTotals, and also the running totals for the
        ''' whole PO. Message collects comma-separated change notes from PODetail_AmountNeedsUpdate,
        ''' and HasError records whether any column was changed.
        ''' </summary>
        Public Class PODetailAmts
            Public HasError As Boolean = False
            Public Amount As Decimal = 0
            Public DispAmt As Decimal = 0
            Public OpenAmt As Decimal = 0
            Public Received As Decimal = 0
            Public Approved As Decimal = 0
            Public Invoiced As Decimal = 0
            Public OtherAmt As Decimal = 0
            Public TaxAmt As Decimal = 0
            Public TaxAppr As Decimal = 0
            Public Message As String = ""
        End Class

        <CLSCompliant(False)>
        Private Function PO_CheckTotals(Session As ISession, ByRef rsPO As Recordset, ByRef rsPODetail As Recordset, ByRef BalanceMsg As String) As Boolean Implements IPO.PO_CheckTotals
            ' Interface entry point that casts ISession to the concrete Session. The cast fails
            ' for any other ISession implementation.
            Return PO_CheckTotals(CType(Session, Session), rsPO, rsPODetail, BalanceMsg)
        End Function

        <CLSCompliant(False)>
        Public Shared Function PO_CheckTotals(Session As Session, ByRef rsPO As Recordset, ByRef rsPODetail As Recordset, ByRef BalanceMsg As String) As Boolean
            Dim location As String = ""
            Try
                BalanceMsg = ""

                If rsPO.HasRecords().IsFalse Then
                    Return True
                Else
                    location = "Rate/TaxIncl"
                    ' The exchange rate, read through IfNullOr with 0 and 1, divides each line's
                    ' received amount below.
                    Dim rate = IfNullOr(Of Decimal)(rsPO.Fields("ExchangeRate").Value, 0, 1)
                    Dim fTaxIncluded As Boolean = rsPO.Fields("TaxIncluded").Value

                    Dim PO As New PODetailAmts
                    Dim pdtl As PODetailAmts

                    location = "DetailLoop"
                    If rsPODetail.HasRecords() Then
                        While Not rsPODetail.EOF
                            pdtl = New PODetailAmts
                            ' Only the listed types are costed. Any other non-empty type leaves
                            ' pdtl at zero, so the LineAmount and DisplayAmount checks further
                            ' down compare against zero.
                            Select Case rsPODetail.Fields("LineType").AsString(-1).IfEmpty("")
                                Case "P", "D", "S", "N", "J"
                                    location = "Non-Charge"
                                    ' A zero or null invoiced price is filled from the requested
                                    ' price before any totals are taken.
                                    If rsPODetail.Fields("PriceInvoiced").IfNull(Of Decimal)(0) = 0 Then
                                        rsPODetail.Fields("PriceInvoiced").Value = rsPODetail.Fields("PriceRequested").IfNull(Of Decimal)(0)
                                    End If

                                    Dim dispUnitFactor = IfNullOr(Of Decimal)(rsPODetail.Fields("DisplayUnitFactor").Value, 0, 1)
                                    ' DisplayPrice is rebuilt from DisplayAmount over the display
                                    ' quantity. For example, QuantityOrdered 24 with
                                    ' DisplayUnitFactor 12 and DisplayAmount 120 gives a quantity
                                    ' of 2 and a price of 60. Lines with no positive quantity keep
                                    ' their price.
                                    Dim dispQty = rsPODetail.Fields("QuantityOrdered").IfNull(Of Decimal)(0) / dispUnitFactor
                                    If dispQty > 0 Then
                                        Dim dispPrice = CDec(rsPODetail.Fields("DisplayAmount").Value) / dispQty
                                        If CDec(rsPODetail.Fields("DisplayPrice").Value) <> dispPrice Then
                                            rsPODetail.Fields("DisplayPrice").Value = dispPrice
                                        End If
                                    End If

                                    With pdtl
                                        If Session.Company.IsVAT Then
                                            .TaxAmt = rsPODetail.Fields("SalesTax").IfNull(Of Decimal)(0)
                                            .TaxAppr = rsPODetail.Fields("SalesTaxAmountApproved").IfNull(Of Decimal)(0)
                                        End If
                                        .Amount = rsPODetail.Fields("LineAmount").IfNull(Of Decimal)(0)
                                        ' With tax-included pricing, LineAmount must equal
                                        ' DisplayAmount less tax. DisplayAmount 110 with SalesTax
                                        ' 10 gives a LineAmount of 100, which is written back when
                                        ' it differs.
                                        If .Amount <> rsPODetail.Fields("DisplayAmount").IfNull(Of Decimal)(0) - If(fTaxIncluded, .TaxAmt, 0) Then
                                            .Amount = rsPODetail.Fields("DisplayAmount").IfNull(Of Decimal)(0) - If(fTaxIncluded, .TaxAmt, 0)
                                            rsPODetail.Fields("LineAmount").Value = .Amount
                                        End If

                                        ' A completed line counts nothing toward approved amounts,
                                        ' and its AmountApproved column is reset to zero by the
                                        ' check below.
                                        If rsPODetail.Fields("Complete").Value Then
                                            .Approved = 0
                                        Else
                                            .Approved = rsPODetail.Fields("AmountApproved").IfNull(Of Decimal)(0)
                                        End If

                                        .Invoiced = rsPODetail.Fields("AmountInvoiced").IfNull(Of Decimal)(0)
                                        .DispAmt = rsPODetail.Fields("DisplayAmount").IfNull(Of Decimal)(0)
                                        ' Received is converted back by the exchange rate and
                                        ' rounded to 2 places. AmountReceived 150 at rate 1.5
                                        ' gives 100.00.
                                        .Received = SymArithRound(rsPODetail.Fields("AmountReceived").IfNull(Of Decimal)(0) / rate, 2)
                                        .HasError = .HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="AmountApproved", MatchAmt:=.Approved, Msg:=.Message)
                                    End With
                                Case "C"
                                    location = "Charge"
                                    With pdtl
                                        .Amount = rsPODetail.Fields("LineAmount").IfNull(Of Decimal)(0)
                                        .Approved = 0
                                        ' A charge line's approved amount goes into OtherAmt
                                        ' instead of Approved, so it feeds TotalOtherAmount and
                                        ' TotalAmountApproved but not SubTotalAmountApproved.
                                        .OtherAmt = rsPODetail.Fields("AmountApproved").IfNull(Of Decimal)(0)
                                        If Session.Company.IsVAT Then
                                            .TaxAmt = rsPODetail.Fields("SalesTax").IfNull(Of Decimal)(0)
                                            .TaxAppr = rsPODetail.Fields("SalesTaxAmountApproved").IfNull(Of Decimal)(0)
                                        End If
                                        .DispAmt = rsPODetail.Fields("DisplayAmount").IfNull(Of Decimal)(0)
                                        .Received = SymArithRound(rsPODetail.Fields("AmountReceived").IfNull(Of Decimal)(0) / rate, 2)
                                        .HasError = .HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="AmountApproved", MatchAmt:=.OtherAmt, Msg:=.Message)
                                    End With
                            End Select

                            ' These use the non-short-circuit Or, so every check runs and writes
                            ' its correction even after an earlier one has flagged a change.
                            ' OrElse would skip the later corrections.
                            If Session.Company.IsVAT Then
                                pdtl.HasError = pdtl.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="SalesTax", MatchAmt:=pdtl.TaxAmt, Msg:=pdtl.Message)
                                pdtl.HasError = pdtl.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="SalesTaxAmountApproved", MatchAmt:=pdtl.TaxAppr, Msg:=pdtl.Message)
                            End If

                            pdtl.HasError = pdtl.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="LineAmount", MatchAmt:=pdtl.Amount, Msg:=pdtl.Message)
                            pdtl.HasError = pdtl.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPODetail, ColName:="DisplayAmount", MatchAmt:=pdtl.DispAmt, Msg:=pdtl.Message)

                            ' The empty-type check runs only after this line's columns were
                            ' already corrected. The exception is rewrapped by the Catch below
                            ' with the PO, line and product.
                            If rsPODetail.Fields("LineType").AsString(-1).IsEmpty Then Throw New ACCTivateException("Invalid line type, please edit the Purchase Order and correct the item.")
                            ' The open amount comes from Inventory.AmountOutstandingFromRS for
                            ' every line, charges included.
                            pdtl.OpenAmt = Inventory.AmountOutstandingFromRS(Session, rsPODetail, rate, fTaxIncluded)

                            PO.Amount += pdtl.Amount
                            PO.OtherAmt += pdtl.OtherAmt
                            PO.TaxAmt += pdtl.TaxAmt
                            PO.Approved += pdtl.Approved
                            PO.TaxAppr += pdtl.TaxAppr
                            PO.OpenAmt += pdtl.OpenAmt
                            PO.DispAmt += pdtl.DispAmt
                            PO.Received += pdtl.Received
                            PO.Invoiced += pdtl.Invoiced
                            If pdtl.HasError Then
                                ' Each changed line adds a block headed by its line number and
                                ' product ID, falling back to the description. Its comma-separated
                                ' notes are split onto tabbed lines.
                                BalanceMsg &= vbCrLf & "Line" & rsPODetail.Fields("LineNumber").AsString(-1).IfEmpty("?").PadLeft(4) & ": " & rsPODetail.Fields("ProductID").AsString(-1).IfEmpty(rsPODetail.Fields("Description").AsString(-1).IfEmpty("<unknown>")).PadRight(16) & vbCrLf & vbTab & pdtl.Message.Replace(", ", vbCrLf & vbTab)
                            End If

                            rsPODetail.MoveNext()
                        End While
                        ' The cursor is rewound so the caller can walk the corrected lines again.
                        rsPODetail.MoveFirst()
                    End If

                    ' Any line-level change marks the whole PO as unbalanced, even when the header
                    ' totals match.
                    PO.HasError = BalanceMsg.IsEmpty.IsFalse

                    If Session.Company.IsVAT Then
                        PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="SalesTax", MatchAmt:=PO.TaxAmt, Msg:=PO.Message)
                        PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="SalesTaxAmountApproved", MatchAmt:=PO.TaxAppr, Msg:=PO.Message)

                        ' With VAT, TotalAmount includes tax. Lines of 100 and 50 with tax of 10
                        ' and 5 need a TotalAmount of 165.
                        PO.Amount += PO.TaxAmt
                    End If
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalAmount", MatchAmt:=PO.Amount, Msg:=PO.Message)
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalAmountOutstanding", MatchAmt:=PO.OpenAmt, Msg:=PO.Message)

                    ' The received total is checked only when it differs or when it or
                    ' SubTotalAmountApproved is null.
                    If PO.Received <> rsPO.Fields("TotalAmountReceived").IfNull(Of Decimal)(0) Or rsPO.Fields("TotalAmountReceived").Value Is System.DBNull.Value Or rsPO.Fields("SubTotalAmountApproved").Value Is System.DBNull.Value Then
                        PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalAmountReceived", MatchAmt:=PO.Received, Msg:=PO.Message)
                    End If

                    ' Approved subtotal is line approvals plus approved tax, and the grand total
                    ' adds charge approvals. Approvals of 50 and 30 with tax of 5 and 3 and a
                    ' charge of 20 give 88 and 108.
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="SubTotalAmountApproved", MatchAmt:=PO.Approved + PO.TaxAppr, Msg:=PO.Message)
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalOtherAmount", MatchAmt:=PO.OtherAmt, Msg:=PO.Message)
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalAmountApproved", MatchAmt:=PO.Approved + PO.TaxAppr + PO.OtherAmt, Msg:=PO.Message)
                    PO.HasError = PO.HasError Or PODetail_AmountNeedsUpdate(Data:=rsPO, ColName:="TotalAmountInvoiced", MatchAmt:=PO.Invoiced, Msg:=PO.Message)

                    If PO.HasError Then
                        ' The header notes come first, then the per-line blocks already gathered
                        ' in BalanceMsg. BalanceMsg is replaced by the combined text, which stays
                        ' empty when nothing changed.
                        PO.Message = "Balancing discrepancy in PO: " & rsPO.Fields("PONumber").AsString(-1).IfEmpty("???") & vbCrLf & vbCrLf & PO.Message.Replace(", ", vbCrLf) & vbCrLf & BalanceMsg
                    End If

                    BalanceMsg = PO.Message

                    Return PO.HasError.IsFalse
                End If
            Catch ex As Exception
                Dim logUserLoc As String = ""
                Try
                    ' Adds the PO number and the current detail row's line and product to the
                    ' rethrown message, so the failing line can be identified.
                    If rsPO.HasRecords Then logUserLoc = " - PO {0}".FormatWith(rsPO.Fields("PONumber").AsString(-1).IfEmpty("<unknown>"))
                    If rsPODetail.HasRecords Then logUserLoc = "{0}, line {1}, product {2}".FormatWith(logUserLoc, rsPODetail.Fields("LineNumber").AsString(-1).IfEmpty("<unknown>"), rsPODetail.Fields("ProductID").AsString(-1).IfEmpty("<unknown>"))
                Finally

                End Try
                Throw New ACCTivateException(ex.Message & logUserLoc, ex)
            End Try
        End Function

        <CLSCompliant(False)>
        Private Shared Function PODetail_AmountNeedsUpdate(ByVal MatchAmt As Decimal, ByRef Data As Recordset, ByVal ColName As String, Optional ByRef Msg As String = "") As Boolean
            Try

                Dim lMsg As String
                Dim fIsNull As Boolean = Data.Fields(ColName).IsNull
                Dim CurrAmt As Decimal = Data.Fields(ColName).IfNull(Of Decimal)(0)
                If fIsNull And MatchAmt = 0 Then
                    Data.Fields(ColName).Value = MatchAmt
                    Return False
                ElseIf SymArithRound(MatchAmt, 2) = SymArithRound(CurrAmt, 2) Then
                    Return False
                ElseIf fIsNull Or MatchAmt <> CurrAmt Then
                    ' Appends a note such as "TotalAmount:" padded to 24 characters, followed by
                    ' the old and new amounts to 2 places. Notes are comma-separated so that
                    ' callers can split them into lines.
                    lMsg = "{0}{1}{2}{3}{4}{5}".FormatWith(Msg,
                                                     If(Msg.IsEmpty, "", ", "),
                                                     (ColName & ":").PadRight(24),
                                                     Format(CurrAmt, "0.00").PadLeft(12),
                                                     " to ",
                                                     Format(MatchAmt, "0.00").PadLeft(12))
                    Msg = lMsg
                    Data.Fields(ColName).Value = MatchAmt
                    Return True
                Else

                    Return False
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        <CLSCompliant(False)>
        Public Shared Function PODetailRS(Session As Session, RegNum As Integer, TranNum As Integer, GUIDWarehouse As String, GUIDPO As String, Optional OnlyInventoriedLineTypes As Boolean = False) As Recordset
            ' Supplies every column PO_CheckTotals reads, including the received and invoiced
            ' aggregates from the constants above. The VAT columns are selected only for VAT
            ' companies, which matches PO_CheckTotals reading them only then.
            ' OnlyInventoriedLineTypes keeps P and S lines whose product MaintainInventoryType is
            ' 1 or 3. Rows are ordered by LineNumber.
            Dim sql As String = "SELECT pod.LineNumber,pod.LineAmount,pod.DisplayAmount,pod.QuantityInvoiceApproved,pod.PriceInvoiced,pod.AmountApproved,pod.GUIDPODetail,(SELECT GUIDOrder FROM tbOrderDetail WHERE GUIDOrderDetail = pod.GUIDOrderDetail) AS GUIDOrder,pod.GUIDOrderDetail,pod.GUIDProduct,p.ProductID,COALESCE(pod.Description, p.Description) AS Description,pod.PriceRequested,pod.LineType,pod.QuantityOrdered,pod.DisplayPrice" & If(Session.Company.IsVAT, ",pod.SalesTax,pod.SalesTaxAmountApproved,pod.GUIDTaxCode", "") & ",[QuantityReceived]=CAST((SELECT COALESCE(SUM([Quantity]),0) FROM [tbINVTransactionDetail] AS itd WHERE itd.[GUIDPODetail]=pod.[GUIDPODetail] AND itd.[TransactionType]='R' AND itd.[PostedToINV]=1)/COALESCE([DisplayUnitFactor],1) AS DECIMAL(19,7)),[AmountReceived]=CAST((SELECT COALESCE(SUM([Amount]),0) FROM [tbINVTransactionDetail] AS itd WHERE itd.[GUIDPODetail]=pod.[GUIDPODetail] AND itd.[TransactionType]='R' AND itd.[PostedToINV]=1) AS DECIMAL(19,7)),[QuantityInvoiced]=CAST((SELECT COALESCE(SUM([Quantity]),0) FROM [tbPOInvoiceDetail] AS pid WHERE pid.[GUIDPODetail]=pod.[GUIDPODetail])/COALESCE([DisplayUnitFactor],1) AS DECIMAL(19,7)),[AmountInvoiced]=CAST((SELECT COALESCE(SUM([LineAmount]),0) FROM [tbPOInvoiceDetail] AS pid WHERE pid.[GUIDPODetail]=pod.[GUIDPODetail]) AS DECIMAL(19,7)),pod.DisplayUnit,pod.DisplayUnitFactor,pod.SupplierProductID,p.Unit,p.InventoryControlType,[MaintainInventoryType]=COALESCE(p.MaintainInventoryType,0),pw.Location,pw.GUIDWHLocation,pod.Complete FROM tbPODetail AS pod LEFT JOIN tbProduct AS p ON pod.GUIDProduct = p.GUIDProduct LEFT JOIN tbProductWarehouse AS pw ON pod.GUIDProduct=pw.GUIDProduct AND pw.GUIDWarehouse=" & DBQuote(GUIDWarehouse, False) & " WHERE pod.GUIDPO=" & DBQuote(GUIDPO, False) & If(OnlyInventoriedLineTypes, " AND pod.LineType IN (" & DBQuote("P", False) & "," & DBQuote("S", False) & ") AND p.MaintainInventoryType IN (" & 1 & "," & 3 & ")", "") & " ORDER BY pod.LineNumber"
            ' A client-side cursor with batch-optimistic locking lets PO_CheckTotals edit field
            ' values on the returned rows.
            Return Session.Connections.ReturnRS(sql, CursorTypeEnum.adOpenForwardOnly, CursorLocationEnum.adUseClient, LockTypeEnum.adLockBatchOptimistic, CommandTypeEnum.adCmdText, False)
        End Function

        ''' <summary>
        ''' Recalculates the sales tax for PODetail lines when taxes are active.
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="GUIDPO"></param>
        ''' <remarks></remarks>
        Public Shared Sub RecalcPODetailTax(Session As Session, GUIDPO As Guid)
            ' Without VAT nothing is recalculated or written.
            If Session.Company.IsVAT Then
                Using cmd As New SqlCommand("SELECT GUIDPODetail,AmountApproved,SalesTaxAmountApproved,GUIDTaxCode FROM tbPODetail WHERE GUIDPO=@GUIDPO", Session.Connections.ConnectionADODotNet)
                    cmd.Parameters.AddWithValue("@GUIDPO", GUIDPO)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dtdm As New DataTable
                        ' The command builder attaches itself to the adapter and derives the
                        ' UPDATE command from the SELECT, which da.Update needs. That is why it is
                        ' created though never referenced again.
                        Dim s As New SqlCommandBuilder(da)

                        da.Fill(dtdm)

                        Const rounding As Integer = 2

                        Dim rsCodeRates As Recordset = GetVATCodeRates(Session)

                        For Each row As DataRow In dtdm.Rows
                            ' Each line's approved tax is recomputed from its approved amount and
                            ' tax code using the shared code rates, rounded to 2 places. Null
                            ' amounts are treated as zero.
                            row("SalesTaxAmountApproved") = RoundedVATUsingTaxRateRS(Session.Company.IsVAT,
                                                                                         rsCodeRates,
                                                                                         ZeroIfNull(row("AmountApproved")),
                                                                                         ToStringGuid(row("GUIDTaxCode")),
                                                                                         False,
                                                                                         False,
                                                                                         True,
                                                                                         rounding)
                        Next

                        ' Only rows whose values changed are sent back to tbPODetail.
                        da.Update(dtdm)
                    End Using
                End Using
            End If
        End Sub

        <CLSCompliant(False)>
        Public Sub RecalcPODetailTax_ComInterop(Session As ISession, GUIDPO As String) Implements IPO.RecalcPODetailTax
            RecalcPODetailTax(CType(Session, Session), ToGuid(GUIDPO))
        End Sub
    End Class
End Namespace
