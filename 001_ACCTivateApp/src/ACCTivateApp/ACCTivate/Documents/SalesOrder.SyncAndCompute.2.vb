' Keeps a sales order's in-memory data rows in step with its bridged ADODB recordsets, and
' recomputes line and order amounts, tax and terms. SyncBridges refreshes the header row, then
' either rebuilds the whole detail collection after a failed bridge comparison or syncs the listed
' detail GUIDs through SyncOrderDetail. SyncOrderDetail walks child details and lots recursively
' and removes orphaned rows through DeleteDataTableSubrecords. Recompute runs a fixed pipeline in
' which each step reads values set by the step before, and Reprice and ResetPrices flag ordered
' amounts so the next Recompute recalculates tax. Column-change handlers turn table edits into
' property-change notifications.
Option Explicit On

Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.Tax
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged, IBusinessLogicObject, ISalesOrder

        ''' <summary>
        ''' The header wrapper is replaced only when OrderBridge.Compare reports a difference. With
        ''' no GUID list, a mismatch on either the detail or the lot bridge triggers one full
        ''' rebuild. With a non-empty list, each GUID is synced and the collection is rebuilt once
        ''' afterwards. An empty list changes nothing, but the tax percent text is still refreshed.
        ''' </summary>
        Private Sub ISalesOrder_SyncBridges(Optional ByVal GUIDOrderDetails As System.Collections.ArrayList = Nothing) Implements ISalesOrder.SyncBridges
            If OrderBridge IsNot Nothing Then
                If Not OrderBridge.Compare Then
                    ' Only the first row of the bridge table is read, so that table is treated as
                    ' holding the single order header.
                    tbOrdersDataRow = New tbOrdersDataRow(OrderBridge.DataTable.Rows(0))
                End If
            End If

            If GUIDOrderDetails Is Nothing Then
                Dim bRebuildOrderDetails As Boolean = False

                If DetailBridge IsNot Nothing Then
                    If Not DetailBridge.Compare Then bRebuildOrderDetails = True
                End If

                If LotBridge IsNot Nothing Then
                    ' Both bridges are checked before the rebuild, so a mismatch on both still
                    ' rebuilds only once.
                    If Not LotBridge.Compare Then bRebuildOrderDetails = True
                End If

                If bRebuildOrderDetails Then
                    RebuildOrderDetails()
                End If
            Else
                If GUIDOrderDetails.Count > 0 Then
                    For Each GUIDOrderDetail As String In GUIDOrderDetails
                        SyncOrderDetail(GUIDOrderDetail)
                    Next
                    ' Rebuilding after all GUIDs are synced lets the collection pick up every row
                    ' that was added or deleted in the data tables.
                    RebuildOrderDetails()
                End If
            End If

            UpdateTaxPercentText()
        End Sub

        ''' <summary>
        ''' Deletes the descendants of one detail depth first, following GUIDParentOrderDetail
        ''' links, and then deletes the lot rows of that detail. The row for the given GUID itself
        ''' is left for the caller to delete.
        ''' </summary>
        Private Sub DeleteDataTableSubrecords(ByVal GUIDOrderDetail As Guid)
            Dim Rows() As DataRow
            Dim SubDetailRow As DataRow

            If DetailBridge IsNot Nothing Then
                ' The "D" format gives the hyphenated form without braces, which is what the
                ' Select filter literal compares against.
                Rows = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                ' UBound of an empty array is -1, so this skips the loop when nothing matches.
                If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                    For Each SubDetailRow In Rows
                        ' The child's GUID is read and its subtree is removed before Delete is
                        ' called, because the current values of a deleted DataRow can no longer be
                        ' read.
                        DeleteDataTableSubrecords(CType(SubDetailRow("GUIDOrderDetail"), Guid))
                        SubDetailRow.Delete()
                    Next
                End If
            End If

            If LotBridge IsNot Nothing Then
                Rows = LotBridge.DataTable.Select("GUIDOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                    For Each LotRow In Rows
                        LotRow.Delete()
                    Next
                End If
            End If
        End Sub

        Private Sub SyncOrderDetail(ByVal GUIDOrderDetail As String)
            ' The same GUID is used in two forms: the string form for ADODB Filter expressions and
            ' a Guid for DataTable Select filters.
            Dim GUIDOrderDetailADNETG As Guid = CType(ObjectExtensions.ToAdoDotNetGuid(GUIDOrderDetail), Guid)
            Dim Rows() As DataRow
            Dim DataRow As DataRow

            If DetailBridge IsNot Nothing Then
                'Get the Order Detail record
                Dim rs As Adodb.Recordset = DetailBridge.Recordset.Clone(Adodb.LockTypeEnum.adLockUnspecified)
                ' The filter is applied to a clone, so the bridge's own recordset keeps its
                ' position and filter. When the detail exists, BOF and EOF are both false.
                rs.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"

                'See whether it can be bookmarked in the data table
                If Not rs.BOF And Not rs.EOF Then
                    ' When the record exists, its data row is found through the bridge's bookmark
                    ' mapping rather than by GUID.
                    DataRow = DetailBridge.FindDataRow(rs.Bookmark)
                Else
                    'This is not the primary data table record; look for one with the same GUID
                    Rows = DetailBridge.DataTable.Select("GUIDOrderDetail = '" & GUIDOrderDetailADNETG.ToString & "'")
                    ' When there is no match, DataRow stays Nothing. That tells the code below and
                    ' SyncRecord that the data table has no row for this detail.
                    If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                        DataRow = Rows(0)
                    Else
                        DataRow = Nothing
                    End If
                End If

                'If the record has been deleted but a data row is still found, delete it with all its subrecords
                If rs.BOF And rs.EOF And DataRow IsNot Nothing Then
                    ' The record is gone from the recordset but a row still exists, so its whole
                    ' subtree and its lots are removed before the row itself.
                    DeleteDataTableSubrecords(GUIDOrderDetailADNETG)
                    DataRow.Delete()
                    ' Returning here skips the lot section below. Those lots were already deleted
                    ' by DeleteDataTableSubrecords.
                    Exit Sub
                End If

                'Sync the record
                DetailBridge.SyncRecord(rs, DataRow)

                'Running synchronization for all subrecords detail
                rs.Filter = "GUIDParentOrderDetail = '" & GUIDOrderDetail & "'"
                ' The same clone is refiltered to this detail's children, and each child is synced
                ' recursively, so the whole subtree is added or updated. The count check keeps
                ' MoveFirst from running on an empty set. Each recursive call makes its own clone,
                ' so this loop's position is not disturbed.
                If rs.RecordCount > 0 Then
                    rs.MoveFirst()
                    Do While Not rs.EOF
                        SyncOrderDetail(CStr(rs.Fields("GUIDOrderDetail").Value))
                        rs.MoveNext()
                    Loop
                End If

                'Delete all subrecords that do not have a parent
                Rows = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & GUIDOrderDetailADNETG.ToString & "'")
                ' Rows that still name this detail as parent but have no record in the recordset
                ' are sent back through SyncOrderDetail. There they hit the deleted branch, which
                ' removes each one along with its subtree.
                If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                    For Each DataRow In Rows
                        rs.Filter = "GUIDOrderDetail = '" & Common.ToAdodbGuid(DataRow.Item("GUIDOrderDetail")) & "'"
                        If rs.RecordCount = 0 Then SyncOrderDetail(Common.ToAdodbGuid(DataRow.Item("GUIDOrderDetail")))
                    Next DataRow
                End If
            End If

            If LotBridge IsNot Nothing Then
                ' The lot pass runs even when there is no detail bridge, and it runs for details
                ' that still exist.
                Dim rs As Adodb.Recordset = LotBridge.Recordset.Clone(Adodb.LockTypeEnum.adLockUnspecified)

                'Delete all Lots that are associated with a deleted detail
                Rows = LotBridge.DataTable.Select("GUIDOrderDetail = '" & GUIDOrderDetailADNETG.ToString & "'")
                If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
                    For Each DataRow In Rows
                        ' This filter matches by lot GUID across the whole clone, not only within
                        ' this detail. A lot row is deleted only if its GUID appears nowhere in
                        ' the lot recordset.
                        rs.Filter = "GUIDOrderDetailLot = '" & Common.ToAdodbGuid(DataRow.Item("GUIDOrderDetailLot")) & "'"
                        If rs.RecordCount = 0 Then DataRow.Delete()
                    Next DataRow
                End If

                'Sync detail
                rs.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"
                ' For each lot record of this detail, the matching data row is looked up by lot
                ' GUID. Nothing is passed when no row exists yet, and SyncRecord handles that
                ' case.
                If rs.RecordCount > 0 Then
                    rs.MoveFirst()

                    Do While Not rs.EOF
                        ' DirectCast only succeeds if Common.ToAdoDotNetGuid returns a boxed Guid.
                        Dim GUIDOrderDetailLot As Guid = DirectCast(Common.ToAdoDotNetGuid(rs.Fields("GUIDOrderDetailLot").Value), Guid)

                        Rows = LotBridge.DataTable.Select("GUIDOrderDetailLot = '" & GUIDOrderDetailLot.ToString & "'")
                        If Rows Is Nothing OrElse UBound(Rows) < 0 Then
                            DataRow = Nothing
                        Else
                            DataRow = Rows(0)
                        End If

                        LotBridge.SyncRecord(rs, DataRow)

                        rs.MoveNext()
                    Loop
                End If

            End If
        End Sub

        ''' <summary>
        ''' The steps must run in this order. Line subtotals give the discountable amounts behind
        ''' the order discount percent, that percent feeds line discounts and tax bases, and those
        ''' feed line tax. The Finally block still builds the totals, terms, display values and
        ''' taxable flags if tax calculation throws. The exception still propagates in that case,
        ''' and the invalidation flags are left set.
        ''' </summary>
        Public Sub Recompute(Optional ByVal NoWebserviceCalls As Boolean = False)
            'Create a tax calculator
            Dim TaxCalculator As ITaxCalculator = Operations.OpenTaxCalculator(Session, TaxCategoryID, NoWebserviceCalls)
            Try
                'Calculate leaf-level line values
                ComputeLineSubtotals()

                'Calculate line tax
                ComputeUnroundedDiscountPercent()
                ComputeLineDiscountsAndTaxBases()
                ComputeLineTax(TaxCalculator)
            Finally
                'Calculate order-level rollups
                ComputeSalesOrderTotals()
                ' ComputeTerms reads SchedTotalAmount, so it has to run after
                ' ComputeSalesOrderTotals.
                ComputeTerms()

                'Calculate rounded display values
                ComputeDisplayValues()
                SetTaxCodeFromAmounts(TaxCalculator)
            End Try

            'If DefaultTaxCalculator or Web service calls didn't fail, amounts are now both valid
            If Not NoWebserviceCalls OrElse TypeOf TaxCalculator Is DefaultTaxCalculator Then
                m_OrderedAmountsInvalidated = False
                m_ScheduledAmountsInvalidated = False
            End If
        End Sub

        ''' <summary>
        ''' This runs first because later steps read each line's DiscountableAmount and related
        ''' subtotals.
        ''' </summary>
        Private Sub ComputeLineSubtotals()
            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                SalesOrderDetail.ComputeSubtotals()
            Next
        End Sub

        ''' <summary>
        ''' For the "$" discount type, the fixed amount is turned into a percentage of the summed
        ''' discountable amount. For example, 25 over 200 gives 12.5. Any other type keeps the
        ''' stored percentage as is.
        ''' </summary>
        Private Sub ComputeUnroundedDiscountPercent()
            If tbOrdersDataRow.DiscountType = "$" Then
                If tbOrdersDataRow.DiscountAmount <> 0 Then
                    Dim DiscountableAmount As Decimal = 0
                    Dim SchedDiscountableAmount As Decimal = 0

                    For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                        DiscountableAmount += SalesOrderDetail.DiscountableAmount
                        SchedDiscountableAmount += SalesOrderDetail.SchedDiscountableAmount
                    Next

                    ' A zero discountable total gives a zero percent, which avoids dividing by
                    ' zero.
                    If DiscountableAmount <> 0 Then
                        OrderDiscountPctUnrounded = CDbl(tbOrdersDataRow.DiscountAmount / DiscountableAmount * 100D)
                    Else
                        OrderDiscountPctUnrounded = 0
                    End If

                    ' The stored percent is rounded to 2 places, while the unrounded value is kept
                    ' in OrderDiscountPctUnrounded. For example, 10 over 300 stores 3.33 and keeps
                    ' 3.333….
                    tbOrdersDataRow.InvoiceDiscountPct = Common.SymArithRound(CDec(OrderDiscountPctUnrounded), 2)
                Else
                    OrderDiscountPctUnrounded = 0
                    tbOrdersDataRow.InvoiceDiscountPct = 0
                End If
            Else
                OrderDiscountPctUnrounded = CDbl(tbOrdersDataRow.InvoiceDiscountPct)
            End If
        End Sub

        Private Sub ComputeLineDiscountsAndTaxBases()
            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                SalesOrderDetail.ComputeDiscountAndTaxBases()
            Next
        End Sub

        ''' <summary>
        ''' With a non-default calculator, each line counts as taxable exactly when its calculated
        ''' LineTaxAmount is non-zero, and the order counts as taxable if any line is. Each flag is
        ''' written only when it differs from the current value. The default calculator leaves the
        ''' flags as they are.
        ''' </summary>
        Private Sub SetTaxCodeFromAmounts(ByVal TaxCalculator As ITaxCalculator)
            If TaxCalculator Is Nothing Then Exit Sub

            If Not TypeOf TaxCalculator Is DefaultTaxCalculator Then
                Dim TaxFound As Boolean = False
                For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                    Dim Taxable As Boolean = SalesOrderDetail.LineTaxAmount <> 0D
                    TaxFound = TaxFound Or Taxable
                    If (SalesOrderDetail.Taxable = Not Taxable) Then SalesOrderDetail.Taxable = Taxable
                Next
                If (Me.Taxable = Not TaxFound) Then Me.Taxable = TaxFound
            End If

            UpdateTaxPercentText()
        End Sub

        ''' <summary>
        ''' Ordered tax is calculated only when ordered amounts are invalidated, and scheduled tax
        ''' only when scheduled amounts are invalidated and the order type is not "Q". A Nothing
        ''' calculator skips both.
        ''' </summary>
        Private Sub ComputeLineTax(ByVal TaxCalculator As ITaxCalculator)
            If TaxCalculator Is Nothing Then Exit Sub

            'Calculate and distribute ordered tax
            If OrderedAmountsInvalidated Then
                TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Ordered, "", #1/1/1900#))

                'The web service calculates tax at the line level for us, but for simplicitly we always illustrate
                'this assuming that we have an aggregate tax.  For the default tax calucator, then distribute total
                'tax to the three prices.
                If TypeOf TaxCalculator Is DefaultTaxCalculator Then
                    ' The default calculator makes a second pass on the Price field, which spreads
                    ' the aggregate tax across prices itself.
                    TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Price, "", #1/1/1900#))
                Else
                    Dim Factor As Decimal
                    For I As Integer = 0 To SalesOrderDetails.Count - 1
                        With SalesOrderDetails(I)
                            ' Per-unit tax is the line tax divided by QtyOrderedFactor, or 0 when
                            ' the factor is 0. For a tax-included line, Price moves by the change
                            ' in per-unit tax. For example, line tax 6 with factor 3 gives 2, and
                            ' a previous LineTaxPrice of 1.5 lowers a price of 20 to 19.5.
                            Factor = CDec(If(.QtyOrderedFactor <> 0, .LineTaxAmount / .QtyOrderedFactor, 0))
                            If TaxIncluded Then .tbOrderDetailDataRow.Price -= Factor - .LineTaxPrice
                            .LineTaxPrice = Factor
                        End With
                    Next
                End If
            End If

            'Check for scheduled amounts changed
            If ScheduledAmountsInvalidated AndAlso OrderType <> "Q" Then
                Dim QtyScheduledNotEqualQtyOrdered As Boolean = False
                For I As Integer = 0 To SalesOrderDetails.Count - 1
                    ' One line with a scheduled quantity that differs from its ordered quantity is
                    ' enough to need a separate scheduled tax calculation.
                    If SalesOrderDetails(I).QtyScheduled <> SalesOrderDetails(I).QtyOrdered Then
                        QtyScheduledNotEqualQtyOrdered = True
                        Exit For
                    End If
                Next I

                If QtyScheduledNotEqualQtyOrdered Then
                    'Calculate scheduled tax
                    TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Scheduled, "", #1/1/1900#))
                Else
                    'Copy Line Tax Amount to Sched Line Tax Amount
                    For I As Integer = 0 To SalesOrderDetails.Count - 1
                        ' When every scheduled quantity equals its ordered quantity, scheduled tax
                        ' equals line tax, so it is copied and no second calculation is made.
                        SalesOrderDetails(I).SchedLineTaxAmount = SalesOrderDetails(I).LineTaxAmount
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The totals are rebuilt from scratch on every call. For the "%" discount type,
        ''' DiscountAmount is re-summed from the lines. For the "$" type, it keeps the entered
        ''' amount.
        ''' </summary>
        Private Sub ComputeSalesOrderTotals()
            tbOrdersDataRow.SubTotal = 0
            tbOrdersDataRow.SchedSubTotal = 0
            If (DiscountType = "%") Then
                tbOrdersDataRow.DiscountAmount = 0
                tbOrdersDataRow.SchedDiscountAmount = 0
            End If

            Dim LineAmount As Decimal
            Dim LineSchedAmount As Decimal
            Dim Amount As Decimal
            Dim SchedAmount As Decimal
            Dim DiscountableAmount As Decimal = 0
            Dim SchedDiscountableAmount As Decimal = 0
            Dim LineTaxAmount As Decimal = 0
            Dim SchedLineTaxAmount As Decimal = 0
            SchedShippingCharge = 0
            SchedShippingTaxBasis = 0
            ShippingTaxBasis = 0
            Dim InvoiceDiscountAmount As Decimal
            Dim SchedInvoiceDiscountAmount As Decimal

            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                ' Lines with an empty GUIDOrder are left out of every total.
                If SalesOrderDetail.GUIDOrder = "" Then Continue For
                Amount += SalesOrderDetail.Amount
                SchedAmount += SalesOrderDetail.SchedAmount
                LineAmount += SalesOrderDetail.LineAmount
                LineSchedAmount += SalesOrderDetail.LineSchedAmount
                LineTaxAmount += SalesOrderDetail.LineTaxAmount
                SchedLineTaxAmount += SalesOrderDetail.SchedLineTaxAmount

                If DiscountType = "%" Then
                    tbOrdersDataRow.DiscountAmount += SalesOrderDetail.InvoiceDiscountAmount
                    tbOrdersDataRow.SchedDiscountAmount += SalesOrderDetail.SchedInvoiceDiscountAmount
                End If

                InvoiceDiscountAmount += SalesOrderDetail.InvoiceDiscountAmount
                SchedInvoiceDiscountAmount += SalesOrderDetail.SchedInvoiceDiscountAmount

                DiscountableAmount += SalesOrderDetail.DiscountableAmount
                SchedDiscountableAmount += SalesOrderDetail.SchedDiscountableAmount

                ' Freight lines add to the shipping charge and the shipping tax bases, on top of
                ' the general totals.
                If SalesOrderDetail.Freight Then
                    SchedShippingCharge += SalesOrderDetail.SchedAmount
                    SchedShippingTaxBasis += SalesOrderDetail.SchedTaxBasis
                    ShippingTaxBasis += SalesOrderDetail.TaxBasis
                End If
            Next SalesOrderDetail

            'Compute SchedDiscountAmount
            If DiscountableAmount = 0 Then
                tbOrdersDataRow.SchedDiscountAmount = 0
            Else
                ' The loop's accumulated SchedDiscountAmount is replaced here by a share of
                ' DiscountAmount proportional to the discountable amounts. For example, 30 × 50 /
                ' 150 gives 10.00.
                tbOrdersDataRow.SchedDiscountAmount = Common.SymArithRound(((tbOrdersDataRow.DiscountAmount * SchedDiscountableAmount) / DiscountableAmount), 2)
            End If

            ' When ordered amounts are invalidated, both tax totals come from the line sums.
            ' Otherwise the stored SalesTax is kept and scheduled tax is scaled by the line ratio.
            ' For example, 8 × 3 / 12 gives 2.
            If m_OrderedAmountsInvalidated Then
                tbOrdersDataRow.SalesTax = LineTaxAmount
                tbOrdersDataRow.SchedSalesTax = SchedLineTaxAmount
            Else
                If LineTaxAmount = CDec(0) Then
                    tbOrdersDataRow.SchedSalesTax = 0
                Else
                    tbOrdersDataRow.SchedSalesTax = (tbOrdersDataRow.SalesTax * SchedLineTaxAmount) / LineTaxAmount
                End If
            End If
            With tbOrdersDataRow
                Dim TaxIncludedFlag As Boolean = .TaxIncluded
                .SalesTax = Common.SymArithRound(.SalesTax, 2)
                .SchedSalesTax = Common.SymArithRound(.SchedSalesTax, 2)
                ' With tax-included pricing, the line amounts already contain tax, so the total is
                ' the rounded line amount less the discount. Otherwise SubTotal comes from the
                ' line amounts, and the total adds SalesTax to Amount and subtracts the discount.
                If TaxIncludedFlag Then
                    .TotalAmount = Common.SymArithRound(LineAmount, 2) - .DiscountAmount
                    .SchedTotalAmount = Common.SymArithRound(LineSchedAmount, 2) - .SchedDiscountAmount
                    .SubTotal = Common.SymArithRound(Amount, 2)
                    .SchedSubTotal = Common.SymArithRound(SchedAmount, 2)
                Else
                    .SubTotal = Common.SymArithRound(LineAmount, 2)
                    .SchedSubTotal = Common.SymArithRound(LineSchedAmount, 2)
                    .TotalAmount = Amount + .SalesTax - .DiscountAmount
                    .SchedTotalAmount = SchedAmount + .SchedSalesTax - .SchedDiscountAmount
                End If
            End With
        End Sub
        ''' <summary>
        ''' A missing terms row clears the description and the available discount. A null
        ''' DiscountPct counts as zero. For example, a SchedTotalAmount of 500 at 2% gives 10.00.
        ''' </summary>
        Private Sub ComputeTerms()
            'Compute Terms-related fields
            Dim TermsCodeRow As DataRow = Session.Company.GetTermsCodeFromTermsCodePK(TermsCodePK)

            If TermsCodeRow IsNot Nothing Then
                ' Concatenating an empty string turns a DBNull description into empty text.
                tbOrdersDataRow.TermsDescription = TermsCodeRow.Item("Description") & ""
                tbOrdersDataRow.SchedTermsDiscountAvailable = Common.SymArithRound((SchedTotalAmount * Common.ZeroIfNull(TermsCodeRow.Item("DiscountPct"))) / 100, 2)
            Else
                tbOrdersDataRow.TermsDescription = ""
                tbOrdersDataRow.SchedTermsDiscountAvailable = 0
            End If
        End Sub

        ''' <summary>
        ''' Each line's rounded display values are computed only after all order-level amounts are
        ''' final.
        ''' </summary>
        Private Sub ComputeDisplayValues()
            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                SalesOrderDetail.ComputeDisplayValues()
            Next
        End Sub

        ''' <summary>
        ''' The order is first recomputed with web service calls disabled. A second calculator is
        ''' then opened with calls enabled. Only for the calculator type tested below is scheduled
        ''' tax recalculated, this time carrying the invoice number and date. For any other type,
        ''' nothing happens beyond the recompute.
        ''' </summary>
        Public Sub SubmitInvoice(ByVal InvoiceNumber As String, ByVal InvoiceDate As Date)

            'Create a tax calculator
            Recompute(True)
            Dim TaxCalculator As ITaxCalculator = Operations.OpenTaxCalculator(Session, TaxCategoryID, False)

            'Calculate scheduled tax
            If TaxCalculator Is Nothing Then Exit Sub
            If TypeOf TaxCalculator Is AvalaraTaxCalculator Then TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Scheduled, InvoiceNumber, InvoiceDate))
        End Sub
        ''' <summary>
        ''' Nothing is treated as DBNull. Two nulls compare equal, and one null against a value
        ''' compares unequal, so (Nothing, DBNull.Value) gives True and (5, Nothing) gives False.
        ''' Two non-null values go through VB's late-bound "=" comparison.
        ''' </summary>
        Friend Shared Function SqlEquals(ByVal a As Object, ByVal b As Object) As Boolean
            If a Is Nothing Then
                a = DBNull.Value
            End If
            If b Is Nothing Then
                b = DBNull.Value
            End If

            Select Case True
                Case a Is DBNull.Value And b Is DBNull.Value
                    Return True
                Case a Is DBNull.Value
                    Return False
                Case b Is DBNull.Value
                    Return False
                Case Else
                    Return (a = b)
            End Select
        End Function

        Public Sub Reprice()
            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                SalesOrderDetail.Reprice()
            Next
            ' Only ordered amounts are flagged, so the next Recompute recalculates ordered tax.
            ' Scheduled amounts keep their current flag.
            m_OrderedAmountsInvalidated = True
        End Sub

        Public Sub ResetPrices()
            For Each SalesOrderDetail As SalesOrderDetail In SalesOrderDetails
                SalesOrderDetail.ResetPrice()
            Next
            ' Same as Reprice: after resetting, ordered tax must be recalculated on the next
            ' Recompute.
            m_OrderedAmountsInvalidated = True
        End Sub


#Region "INotifyPropertyChanged and PropertyChanged event support"
        Public Property RaisePropertyChangedEvents() As Boolean
            Get
                Return m_RaisePropertyChangedEvents
            End Get
            Set(ByVal Value As Boolean)
                ' Leaving early when the value is unchanged means a handler is never attached
                ' twice, which would send each notification twice.
                If Value = m_RaisePropertyChangedEvents Then Exit Property
                If Value Then
                    AddHandler SalesOrderTable.ColumnChanged, AddressOf SalesOrderTable_ColumnChanged
                    AddHandler SalesOrderDetailTable.ColumnChanged, AddressOf SalesOrderDetailTable_ColumnChanged
                Else
                    RemoveHandler SalesOrderTable.ColumnChanged, AddressOf SalesOrderTable_ColumnChanged
                    RemoveHandler SalesOrderDetailTable.ColumnChanged, AddressOf SalesOrderDetailTable_ColumnChanged
                End If
                m_RaisePropertyChangedEvents = Value
            End Set
        End Property

        'When a column of the sales order table changes, this handler raises the
        'matching property changed notification.
        Private Sub SalesOrderTable_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
            ' The column name is used directly as the property name in the notification.
            NotifyPropertyChanged(e.Column.ColumnName)
        End Sub
        Private Sub SalesOrderDetailTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
            If e.Row IsNot Nothing Then
                ' Only rows that have both GUIDs and belong to this order are forwarded, so rows
                ' in the detail table that belong to other orders are ignored.
                If Not IsDBNull(e.Row("GUIDOrder")) AndAlso Not IsDBNull(e.Row("GUIDOrderDetail")) Then
                    Dim Key As Guid = Common.ToGuid(tbOrdersDataRow.GUIDOrder)
                    If Key.Equals(e.Row.Value(Of Guid)("GUIDOrder")) Then
                        ' A row whose detail is not in the loaded collection raises no
                        ' notification.
                        Dim SalesOrderDetail As SalesOrderDetail = SalesOrderDetails.FindByGUIDOrderDetail(e.Row.Value(Of Guid)("GUIDOrderDetail"))
                        If SalesOrderDetail IsNot Nothing Then
                            SalesOrderDetail.NotifyPropertyChanged(e.Column.ColumnName)
                        End If
                    End If
                End If
            End If
        End Sub


#End Region

#Region "Transparent Accessors"

#Region "Table tbOrders"
        Public Property GUIDTemplate() As String Implements ISalesOrder.GUIDTemplate
            Get
                Return tbOrdersDataRow.GUIDTemplate
            End Get
            Set(ByVal Value As String)
                tbOrdersDataRow.GUIDTemplate = Value
            End Set
        End Property
        Public Property TemplateID() As String Implements ISalesOrder.TemplateID
            Get
                ' An empty GUIDTemplate returns an empty ID without querying tbImport.
                If tbOrdersDataRow.GUIDTemplate = "" Then Return ""

                Return CStr(Session.Connections.ReturnValue("SELECT TemplateID FROM tbImport WHERE GUIDTemplate = '" & _
                        Common.PrepLIKEString(tbOrdersDataRow.GUIDTemplate) & "'", "TemplateID"))
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    tbOrdersDataRow.GUIDTemplate = ""
                Else
                    ' The template ID is resolved to its GUID through tbImport, and the value is
                    ' first passed through Common.PrepLIKEString.
                    Dim GUIDTemplate As String = Common.DBGUIDToString(Session.Connections.ReturnValue("SELECT GUIDTemplate FROM tbImport WHERE TemplateID = '" & _
                        Common.PrepLIKEString(Value) & "'", "GUIDTemplate")) & ""

                    If GUIDTemplate = "" Then
                        ' An unknown ID throws before GUIDTemplate is touched, so the previous
                        ' template stays assigned.
                        Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                    End If
                    tbOrdersDataRow.GUIDTemplate = GUIDTemplate
                End If
            End Set
        End Property

        ''' <summary>
        ''' The web order fields are passed straight through to the header row with no lookup or
        ''' validation.
        ''' </summary>
        Public Property WebOrderNumber() As String Implements ISalesOrder.WebOrderNumber
            Get
                Return tbOrdersDataRow.WebOrderNumber
            End Get
            Set(ByVal Value As String)
                tbOrdersDataRow.WebOrderNumber = Value
            End Set
        End Property
        Public Property WebOrderID() As String Implements ISalesOrder.WebOrderID
            Get
                Return tbOrdersDataRow.WebOrderID
            End Get
            Set(ByVal Value As String)
                tbOrdersDataRow.WebOrderID = Value
            End Set
        End Property

#End Region

#End Region

    End Class

End Namespace
