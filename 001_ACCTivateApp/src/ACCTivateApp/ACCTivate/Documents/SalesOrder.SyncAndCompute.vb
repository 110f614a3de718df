' Keeps an in-memory sales order in step with its data bridges and recomputes its money fields.
' SyncBridges pulls changed header, detail and lot rows from the bridges into the DataTables,
' recursing through child charge lines, then rebuilds the detail collection. Recompute runs a
' fixed chain: line subtotals, the order discount percent, line discounts and tax bases, line tax,
' then order totals, terms, display values and taxable flags. Two invalidation flags decide
' whether tax is recalculated, and Reprice and ResetPrices set one of them. Column-change
' handlers, attached on demand, turn DataTable edits into property-change notifications for the
' order or for the matching detail line.
Imports ACCTivateApp.ACCTivate.Tables
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Tax
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Preferences
Imports ACCTivateApp.ACCTivate.MetaData
Imports ACCTivateApp.ACCTivate.Order_Settings_Employee_Payroll
Imports ACCTivateApp.ACCTivate.Business_Logic_Interfaces
Imports System.ComponentModel.DataAnnotations
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

    Partial Public Class SalesOrder
        Implements ISalesOrder

#Region "Whole record operations"
        ''' <summary>
        ''' With no GUID list, the header and all detail and lot rows are compared and the detail
        ''' collection is rebuilt only when a detail or lot bridge differs. With a list, only the
        ''' named details are synced, and an empty list syncs and rebuilds nothing. The tax percent
        ''' text is refreshed in every case.
        ''' </summary>
        Private Sub SyncBridges( _
                                 Optional ByVal GUIDOrderDetails As System.Collections.ArrayList = Nothing) _
            Implements ISalesOrder.SyncBridges
            If Not Me.OrderBridge Is Nothing Then
                If Not Me.OrderBridge.Compare() Then
                    ' The header row wrapper is recreated from the first bridge row, so any
                    ' earlier reference to the old m_Row no longer reflects the order.
                    m_Row = New tbOrdersDataRow(OrderBridge.DataTable.Rows(0))
                End If
            End If
            If GUIDOrderDetails Is Nothing Then
                Dim OrderDetailChanged As Boolean
                If Not Me.DetailBridge Is Nothing Then
                    If Not Me.DetailBridge.Compare() Then
                        OrderDetailChanged = True
                    End If
                End If
                If Not Me.LotBridge Is Nothing Then
                    If Not Me.LotBridge.Compare() Then
                        OrderDetailChanged = True
                    End If
                End If
                If OrderDetailChanged Then
                    RebuildOrderDetails()
                End If
            Else
                ' RebuildOrderDetails runs once after all listed details are synced, not once per
                ' detail.
                If GUIDOrderDetails.Count > 0 Then
                    For Each GUIDOrderDetail As String In GUIDOrderDetails
                        SyncOrderDetail(GUIDOrderDetail)
                    Next
                    RebuildOrderDetails()
                End If
            End If
            UpdateTaxPercentText()
        End Sub

        ''' <summary>
        ''' Depth first: each child charge line's own descendants and lots are removed before the
        ''' child row itself is deleted, then this detail's lot rows are deleted. The detail row
        ''' named by the argument is left to the caller.
        ''' </summary>
        Private Sub DeleteDataTableSubrecords(ByVal GUIDOrderDetail As Guid)
            Dim RowsArray() As DataRow
            If Not Me.DetailBridge Is Nothing Then 'Delete all subrecords of GUIDOrderDetail (charges)
                ' The "D" format gives the hyphenated form without braces used by the DataTable
                ' filter.
                RowsArray = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                If Not RowsArray Is Nothing AndAlso UBound(RowsArray) >= 0 Then
                    For Each dt As DataRow In RowsArray
                        DeleteDataTableSubrecords(dt("GUIDOrderDetail"))
                        dt.Delete()
                    Next
                End If
            End If
            If Not Me.LotBridge Is Nothing Then
                RowsArray = LotBridge.DataTable.Select("GUIDOrderDetail = '" & GUIDOrderDetail.ToString("D") & "'")
                If Not RowsArray Is Nothing AndAlso UBound(RowsArray) >= 0 Then
                    For Each dt As DataRow In RowsArray
                        dt.Delete()
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reconciles one detail line, its child lines and its lots between the bridge recordsets
        ''' and the DataTables. A detail that is in the DataTable but no longer in the recordset is
        ''' deleted along with its subrecords. Otherwise the row is synced, and each child line is
        ''' handled by a recursive call.
        ''' </summary>
        Private Sub SyncOrderDetail(ByVal GUIDOrderDetail As String)
            ' The recordset and the DataTable format GUIDs differently, so both the incoming
            ' string form and this converted Guid are kept and each is used against its own store.
            Dim clGUIDOrderDetail As Guid = GUIDOrderDetail.ToAdoDotNetGuid
            Dim rsLookFor As ADODB.Recordset
            Dim dtRow() As DataRow
            Dim dr As DataRow
            If Not Me.DetailBridge Is Nothing Then
                ' A clone is filtered so the bridge's own recordset keeps its filter and position,
                ' and each recursive call works on its own clone.
                rsLookFor = DetailBridge.Recordset.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                rsLookFor.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"
                If Not rsLookFor.BOF And Not rsLookFor.EOF Then
                    dr = DetailBridge.FindDataRow(rsLookFor.Bookmark)
                Else
                    ' No recordset row was found, so the DataTable is checked to tell a deleted
                    ' detail apart from one that exists in neither place.
                    dtRow = DetailBridge.DataTable.Select("GUIDOrderDetail = '" & clGUIDOrderDetail.ToString & "'")
                    If dtRow Is Nothing OrElse UBound(dtRow) < 0 Then
                        dr = Nothing
                    Else
                        dr = dtRow(0)
                    End If
                End If
                ' Empty recordset plus an existing DataTable row means the detail was removed at
                ' the source.
                If rsLookFor.BOF And rsLookFor.EOF And Not dr Is Nothing Then
                    'record deleted
                    DeleteDataTableSubrecords(clGUIDOrderDetail)
                    dr.Delete()
                    rsLookFor.Close()
                    Exit Sub
                End If

                DetailBridge.SyncRecord(rsLookFor, dr) 'sync the parent record
                ' The same clone is refiltered to the child charge lines of this detail, and each
                ' child goes through the full sync, grandchildren included.
                rsLookFor.Filter = "GUIDParentOrderDetail = '" & GUIDOrderDetail & "'"
                If rsLookFor.RecordCount > 0 Then
                    rsLookFor.MoveFirst()
                    Do Until rsLookFor.EOF
                        SyncOrderDetail(rsLookFor.Fields("GUIDOrderDetail").Value)
                        rsLookFor.MoveNext()
                    Loop
                End If
                ' Children still in the DataTable but missing from the recordset are passed back
                ' through SyncOrderDetail, which finds the recordset empty and takes the delete
                ' branch.
                dtRow = DetailBridge.DataTable.Select("GUIDParentOrderDetail = '" & clGUIDOrderDetail.ToString & "'")
                If Not dtRow Is Nothing AndAlso UBound(dtRow) >= 0 Then
                    For Each dr In dtRow
                        ' The filter is reset on every pass because the recursive calls below do
                        ' not share this clone but the loop reuses it.
                        rsLookFor.Filter = "GUIDOrderDetail = '" & ToAdodbGuid(dr.Item("GUIDOrderDetail")) & "'"
                        If rsLookFor.RecordCount = 0 Then
                            'not in recordset, delete it
                            SyncOrderDetail(ToAdodbGuid(dr.Item("GUIDOrderDetail")))
                        End If
                    Next
                End If
                rsLookFor.Close()
            End If

            If Not LotBridge Is Nothing Then
                rsLookFor = LotBridge.Recordset.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                ' First pass deletes lot rows for this detail whose lot GUID no longer appears
                ' anywhere in the lot recordset; second pass syncs every recordset lot for this
                ' detail, with dr left Nothing when the DataTable has no row for it yet.
                dtRow = LotBridge.DataTable.Select("GUIDOrderDetail = '" & clGUIDOrderDetail.ToString & "'")
                If Not dtRow Is Nothing AndAlso UBound(dtRow) >= 0 Then
                    For Each dr In dtRow
                        rsLookFor.Filter = "GUIDOrderDetailLot = '" & ToAdodbGuid(dr.Item("GUIDOrderDetailLot")) & "'"
                        If rsLookFor.RecordCount = 0 Then
                            'lot was removed, delete row
                            dr.Delete()
                        End If
                    Next
                End If
                rsLookFor.Filter = "GUIDOrderDetail = '" & GUIDOrderDetail & "'"
                If rsLookFor.RecordCount > 0 Then
                    rsLookFor.MoveFirst()
                    Do While Not rsLookFor.EOF
                        Dim lot As Guid = DirectCast(ToAdoDotNetGuid(rsLookFor.Fields("GUIDOrderDetailLot").Value), Guid)
                        dtRow = LotBridge.DataTable.Select("GUIDOrderDetailLot = '" & lot.ToString & "'")
                        If dtRow Is Nothing OrElse UBound(dtRow) < 0 Then
                            dr = Nothing
                        Else
                            dr = dtRow(0)
                        End If
                        LotBridge.SyncRecord(rsLookFor, dr)
                        rsLookFor.MoveNext()
                    Loop
                End If
                rsLookFor.Close()
            End If
        End Sub
#End Region

#Region "Compute"
        'Discount THEN tax
        '
        'Assume 35% discount, tax = 130 (before discount)
        'Chocolate chip cookie         7.75 each, discount @ 35%, tax at 8.3%
        'Coconut macaroon              3.95 each, discount @ 35%, tax at 8.3%
        'Oatmeal cookie                6.25 each, discount @ 45%, tax at 6%
        ' 2 chocolate chip cookies @ .10 off each
        ' 3 coconut macaroons         @ free
        ' 1 oatmeal cookie            @stock item, no discount percent
        ' Sales (10%)                - subtotal percent
        ' Promotional item            (15%)
        Public Sub Recompute(Optional ByVal NoWebserviceCalls As Boolean = False) Implements ISalesOrder.Recompute
            ' The calculator is opened with the no-web-service flag, so callers can recompute
            ' without reaching an outside tax service.
            Dim TaxCalculator As ITaxCalculator = Operations.OpenTaxCalculator(Session, Me.TaxCategoryID, NoWebserviceCalls)
            ' The Finally block runs the totals steps even when a line step throws, so header
            ' totals, terms and display values are refreshed from whatever line values exist.
            Try
                'This method first calculates each line subtotal.
                'Then, it discounts each line
                'Then, tax is calculated on the discounted amount.
                ComputeLineSubtotals()
                ' Must run after the line subtotals, since it sums each line's discountable
                ' amounts.
                ComputeUnroundedDiscountPercent()
                ComputeLineDiscountsAndTaxBases()
                ComputeLineTax(TaxCalculator)
            Finally
                'This method sums the line amounts to arrive at a total for the order. It also handles taxes
                'and discount based on total.
                ComputeSalesOrderTotals()
                ComputeTerms()
                ComputeDisplayValues()
                SetTaxCodeFromAmounts(TaxCalculator)
            End Try
            ' The invalidation flags are cleared only when tax was really recalculated: either web
            ' calls were allowed or the default calculator, which needs no web calls, was used.
            ' Otherwise the next Recompute recalculates tax again.
            If Not NoWebserviceCalls OrElse TypeOf (TaxCalculator) Is DefaultTaxCalculator Then
                Me.m_OrderedAmountsInvalidated = False
                Me.m_ScheduledAmountsInvalidated = False
            End If
        End Sub

        'ComputeLineSubtotals does not include adjustments.
        Private Sub ComputeLineSubtotals()
            For Each sod As SalesOrderDetail In SalesOrderDetails
                sod.ComputeSubtotals()
            Next
        End Sub

        'The unrounded formula is now used in computing the percent value for display
        ' in the order screens.
        Private Sub ComputeUnroundedDiscountPercent()
            ' For a dollar discount the percent is derived from the lines. Example: DiscountAmount
            ' 15 over discountable total 120 gives 12.5, stored as 12.5. With 10 over 30 the
            ' unrounded value 33.333... is kept for the line calculations while InvoiceDiscountPct
            ' shows 33.33.
            If m_Row.DiscountType = "$" Then
                If m_Row.DiscountAmount <> 0 Then
                    Dim LinesDiscountablesTotal As Decimal = 0
                    Dim SchedLinesDiscountablesTotal As Decimal = 0
                    For Each od As SalesOrderDetail In SalesOrderDetails
                        LinesDiscountablesTotal = LinesDiscountablesTotal + od.DiscountableAmount
                        SchedLinesDiscountablesTotal = SchedLinesDiscountablesTotal + od.SchedDiscountableAmount
                    Next
                    ' A zero discountable total yields a zero percent instead of dividing by zero.
                    If LinesDiscountablesTotal <> 0 Then
                        OrderDiscountPctUnrounded = (m_Row.DiscountAmount / LinesDiscountablesTotal) * 100D
                    Else
                        OrderDiscountPctUnrounded = 0
                    End If

                    m_Row.InvoiceDiscountPct = SymArithRound(CDec(OrderDiscountPctUnrounded), 2)
                Else 'no discount amount
                    OrderDiscountPctUnrounded = 0
                    m_Row.InvoiceDiscountPct = 0
                End If
            Else 'discount percent is what it is
                ' For a percent discount the stored percent is taken as is, already at two
                ' decimals.
                OrderDiscountPctUnrounded = CDbl(m_Row.InvoiceDiscountPct)
            End If
        End Sub

        'ComputeLineDiscountsAndTaxBases does not include adjustments.
        Private Sub ComputeLineDiscountsAndTaxBases()
            For Each od As SalesOrderDetail In SalesOrderDetails
                od.ComputeDiscountAndTaxBases()
            Next
        End Sub

        Private Sub SetTaxCodeFromAmounts(ByVal TaxCalculator As ITaxCalculator)
            If TaxCalculator Is Nothing Then
                Exit Sub
            End If
            ' The default calculator leaves the Taxable flags as they are; other calculators have
            ' them derived from the tax they actually charged.
            If Not TypeOf (TaxCalculator) Is DefaultTaxCalculator Then
                'Set {Sales Order Detail}.Taxable = "Y"
                'for every item subject to tax in the line item grid.
                'Otherwise, set it to "N".  Set {Sales Order}.Taxable to "Y" if any
                'line items are having tax charged on them.  Otherwise, set it to "N".
                Dim SalesOrderTaxable As Boolean = False
                For Each sod As SalesOrderDetail In Me.SalesOrderDetails
                    Dim ThisLineTaxable As Boolean = (sod.LineTaxAmount <> 0D)
                    If ThisLineTaxable Then
                        SalesOrderTaxable = True
                    End If
                    ' Flags are assigned only when they differ, so unchanged values are not
                    ' rewritten.
                    If sod.Taxable <> ThisLineTaxable Then
                        sod.Taxable = ThisLineTaxable
                    End If
                Next
                If Me.Taxable <> SalesOrderTaxable Then
                    Me.Taxable = SalesOrderTaxable
                End If
            End If
            UpdateTaxPercentText()
        End Sub

        Private Sub ComputeLineTax(ByVal TaxCalculator As ITaxCalculator)
            If TaxCalculator Is Nothing Then
                Exit Sub
            End If
            Dim od As Integer

            ' Ordered amounts are taxed only when invalidated; otherwise the line tax from the
            ' last run is kept.
            If Me.OrderedAmountsInvalidated Then
                TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Ordered, "", #1/1/1900#))
                If TypeOf (TaxCalculator) Is DefaultTaxCalculator Then
                    TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Price, "", #1/1/1900#))
                Else
                    For od = 0 To SalesOrderDetails.Count - 1
                        Dim sod As SalesOrderDetail = SalesOrderDetails(od)
                        ' Per-unit tax is the line tax over the quantity factor, or 0 when that
                        ' factor is 0. Example: LineTaxAmount 1.66 at factor 2 gives 0.83.
                        Dim UnitLineTaxAmount As Decimal = If(sod.QtyOrderedFactor <> 0, sod.LineTaxAmount / sod.QtyOrderedFactor, 0)
                        If TaxIncluded Then
                            ' For tax-included prices the change in unit tax is taken out of the
                            ' price. Example: price 10.83 with a previous LineTaxPrice of 0 and
                            ' new unit tax 0.83 becomes 10.00, and on a later run with the same
                            ' unit tax the difference is 0 and the price stays.
                            sod.m_Row.Price = sod.m_Row.Price - (UnitLineTaxAmount - sod.LineTaxPrice)
                        End If
                        sod.LineTaxPrice = UnitLineTaxAmount
                    Next
                End If
            End If

            If Me.ScheduledAmountsInvalidated Then
                If Me.OrderType <> "Q" Then
                    'Q orders do not have shipped-out amounts

                    Dim IsPartiallyFilled As Boolean = False
                    For od = 0 To SalesOrderDetails.Count - 1
                        ' Stops at the first line whose scheduled quantity differs from its
                        ' ordered quantity.
                        Dim AmountDiffers As Boolean? = SalesOrderDetails(od).QtyScheduled <> SalesOrderDetails(od).QtyOrdered
                        If AmountDiffers Then
                            IsPartiallyFilled = True
                            Exit For
                        End If
                    Next

                    If IsPartiallyFilled Then
                        ' Only a partially scheduled order needs its own tax call; when every line
                        ' is fully scheduled the scheduled tax equals the ordered line tax and is
                        ' copied.
                        TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Scheduled, "", #1/1/1900#))
                    Else
                        For od = 0 To SalesOrderDetails.Count - 1
                            SalesOrderDetails(od).SchedLineTaxAmount = SalesOrderDetails(od).LineTaxAmount
                        Next
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sums the detail lines into the header: subtotals, discount, tax and totals, for both
        ''' ordered and scheduled (shipped-out) amounts. Freight lines also feed the shipping charge
        ''' and shipping tax bases, which are reset here before summing.
        ''' </summary>
        Private Sub ComputeSalesOrderTotals()
            'Fill columns for display
            'First summarize detail rows
            m_Row.SubTotal = 0
            m_Row.SchedSubTotal = 0
            ' Only a percent discount is rebuilt from the lines; a dollar discount keeps the
            ' amount the user entered.
            If DiscountType = "%" Then
                m_Row.DiscountAmount = 0
                m_Row.SchedDiscountAmount = 0
            End If

            Dim LinesAmountTotal As Decimal = 0
            Dim SchedLinesAmountTotal As Decimal = 0
            Dim UndiscountedTotal As Decimal = 0 'Undiscounted Order Total
            Dim SchedUndiscountedTotal As Decimal = 0 'Undiscounted Shipped-out total (scheduled amount)
            Dim UndiscountedTaxTotal As Decimal = 0
            Dim SchedUndiscountedTaxTotal As Decimal = 0
            Dim DiscountableSum As Decimal = 0
            Dim SchedDiscountableSum As Decimal = 0

            SchedShippingCharge = 0
            SchedShippingTaxBasis = 0
            ShippingTaxBasis = 0

            Dim LinesDiscountTotal As Decimal = 0
            Dim SchedLinesDiscountTotal As Decimal = 0

            For Each od As SalesOrderDetail In SalesOrderDetails
                ' Lines with an empty GUIDOrder add nothing to any total.
                If od.GUIDOrder = "" Then
                Else
                    UndiscountedTotal = UndiscountedTotal + od.Amount
                    SchedUndiscountedTotal = SchedUndiscountedTotal + od.SchedAmount
                    'Order total is sum of detail row amounts
                    'Ditto Shipped-out Totals
                    LinesAmountTotal = LinesAmountTotal + od.LineAmount
                    SchedLinesAmountTotal = SchedLinesAmountTotal + od.LineSchedAmount
                    UndiscountedTaxTotal = UndiscountedTaxTotal + od.LineTaxAmount
                    SchedUndiscountedTaxTotal = SchedUndiscountedTaxTotal + od.SchedLineTaxAmount
                    'Order Discount $ is sum of detail row discount amounts (when order discount is percent)
                    'Ditto Shipped-out Totals
                    If DiscountType = "%" Then
                        m_Row.DiscountAmount = m_Row.DiscountAmount + od.InvoiceDiscountAmount
                        m_Row.SchedDiscountAmount = m_Row.SchedDiscountAmount + od.SchedInvoiceDiscountAmount
                    End If
                    LinesDiscountTotal = LinesDiscountTotal + od.InvoiceDiscountAmount
                    SchedLinesDiscountTotal = SchedLinesDiscountTotal + od.SchedInvoiceDiscountAmount
                    'Sum Discountable Amts from lines
                    'Ditto Shipped-out qtys Amounts
                    DiscountableSum = DiscountableSum + od.DiscountableAmount
                    SchedDiscountableSum = SchedDiscountableSum + od.SchedDiscountableAmount

                    If od.Freight Then
                        SchedShippingCharge = SchedShippingCharge + od.SchedAmount
                        SchedShippingTaxBasis += od.SchedTaxBasis
                        ShippingTaxBasis += od.TaxBasis
                    End If
                End If
            Next

            'rounding errors due to Discount % processing
            If DiscountableSum = 0 Then 'discountable sum would usually be 0 if DiscountPercent =100
                m_Row.SchedDiscountAmount = 0
            Else
                ' The scheduled discount is the order discount prorated by scheduled over ordered
                ' discountable amounts, replacing the sum built in the loop. Example: discount 20,
                ' discountable 200, scheduled discountable 50 gives 5.00.
                m_Row.SchedDiscountAmount = SymArithRound((m_Row.DiscountAmount * SchedDiscountableSum) / DiscountableSum, 2)
            End If

            ' This reads the flag before Recompute clears it, so it reflects whether the line tax
            ' was just recalculated.
            If m_OrderedAmountsInvalidated Then
                m_Row.SalesTax = UndiscountedTaxTotal
                m_Row.SchedSalesTax = SchedUndiscountedTaxTotal
            Else
                'Shipped-out tax does not get recomputed, only invoiced tax does.
                'So, in order to avoid overwriting the shipped-out tax when
                'we recalculate shipped-out amounts, we simply redistribute it
                'to SchedSalesTax, which does get recalculated, according
                'to the Shipped-out Sales Tax /order Sales Tax proportion.
                If UndiscountedTaxTotal = 0 Then
                    m_Row.SchedSalesTax = 0
                Else
                    ' Example: stored SalesTax 8.30 with line tax totals 10 ordered and 5
                    ' scheduled gives SchedSalesTax 4.15 before rounding.
                    m_Row.SchedSalesTax = (m_Row.SalesTax * SchedUndiscountedTaxTotal) / UndiscountedTaxTotal
                End If
            End If

            With m_Row
                Dim OrderTaxIncluded As Boolean = .TaxIncluded
                .SalesTax = SymArithRound(.SalesTax, 2)
                .SchedSalesTax = SymArithRound(.SchedSalesTax, 2)
                ' With tax included the line amounts already hold the tax, so the total is lines
                ' less discount and the subtotal is the amount without line-level adjustments.
                ' Otherwise tax is added. Example: 100 + 8.30 - 10 = 98.30.
                If OrderTaxIncluded Then
                    .TotalAmount = SymArithRound(LinesAmountTotal, 2) - .DiscountAmount
                    .SchedTotalAmount = SymArithRound(SchedLinesAmountTotal, 2) - .SchedDiscountAmount
                    .SubTotal = SymArithRound(UndiscountedTotal, 2)
                    .SchedSubTotal = SymArithRound(SchedUndiscountedTotal, 2)
                Else
                    .SubTotal = SymArithRound(LinesAmountTotal, 2)
                    .SchedSubTotal = SymArithRound(SchedLinesAmountTotal, 2)
                    .TotalAmount = UndiscountedTotal + .SalesTax - .DiscountAmount
                    .SchedTotalAmount = SchedUndiscountedTotal + .SchedSalesTax - .SchedDiscountAmount
                End If
            End With
        End Sub

        ''' <summary>
        ''' The terms discount available is the scheduled total times the terms percent. Example:
        ''' 500 at 2 gives 10.00. A null percent counts as 0, and a missing terms code clears both
        ''' fields.
        ''' </summary>
        Private Sub ComputeTerms()
            Dim td As DataRow = Session.Company.GetTermsCodeFromTermsCodePK(TermsCodePK)
            If Not td Is Nothing Then
                ' Appending an empty string turns a DBNull description into an empty string.
                m_Row.TermsDescription = td.Item("Description") & ""
                m_Row.SchedTermsDiscountAvailable = SymArithRound( _
                        Me.SchedTotalAmount _
                        * ZeroIfNull(td.Item("DiscountPct")) _
                        / 100D, 2)
            Else
                m_Row.TermsDescription = ""
                m_Row.SchedTermsDiscountAvailable = 0
            End If
        End Sub

        Private Sub ComputeDisplayValues()
            For Each od As SalesOrderDetail In SalesOrderDetails
                od.ComputeDisplayValues()
            Next
        End Sub

        ''' <summary>
        ''' Recompute runs with web calls off, then a second calculator is opened with web calls
        ''' allowed, and only one particular calculator type gets a scheduled-amount tax call. That
        ''' call carries the invoice number and date, where the Recompute path passes an empty
        ''' number and a fixed date.
        ''' </summary>
        Public Sub SubmitInvoice(ByVal InvoiceNumber As String, ByVal InvoiceDate As Date)
            Recompute(True)
            Dim TaxCalculator As ITaxCalculator = Operations.OpenTaxCalculator(Session, Me.TaxCategoryID, False)
            If TaxCalculator Is Nothing Then Exit Sub
            If TypeOf (TaxCalculator) Is AvalaraTaxCalculator Then
                TaxCalculator.CalculateTax(Session, New SalesOrderTaxDocument(Me, FieldEnum.Scheduled, InvoiceNumber, InvoiceDate))
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Nothing and DBNull count as the same null. Two nulls are equal, a null never equals a
        ''' value, and two values use the late-bound = comparison, so values of different types can
        ''' still compare equal after conversion.
        ''' </summary>
        Friend Shared Function SqlEquals(ByVal a As Object, ByVal b As Object) As Boolean
            'Treat null values like DBNull
            If a Is Nothing Then a = DBNull.Value
            If b Is Nothing Then b = DBNull.Value
            Select Case True
                Case a Is DBNull.Value And b Is DBNull.Value
                    Return True
                Case a Is DBNull.Value, b Is DBNull.Value
                    Return False
                Case Else
                    Return a = b
            End Select
        End Function

        Public Sub Reprice()
            For Each sod As SalesOrderDetail In SalesOrderDetails
                sod.Reprice()
            Next
            ' Setting the flag makes the next Recompute recalculate ordered-amount tax for the new
            ' prices.
            Me.m_OrderedAmountsInvalidated = True
        End Sub

        Public Sub ResetPrices()
            For Each sod As SalesOrderDetail In SalesOrderDetails
                sod.ResetPrice()
            Next
            ' Same as Reprice: new prices mean ordered tax must be recalculated on the next
            ' Recompute.
            Me.m_OrderedAmountsInvalidated = True
        End Sub

        Public Property RaisePropertyChangedEvents() As Boolean
            Get
                Return m_RaisePropertyChangedEvents
            End Get
            Set(ByVal Value As Boolean)
                ' Handlers are added or removed only when the setting changes, so a handler is
                ' never attached twice and events fire once per change.
                If Value <> m_RaisePropertyChangedEvents Then
                    If Value Then
                        AddHandler SalesOrderTable.ColumnChanged, AddressOf SalesOrderTable_ColumnChanged
                        AddHandler SalesOrderDetailTable.ColumnChanged, AddressOf SalesOrderDetailTable_ColumnChanged
                    Else
                        RemoveHandler SalesOrderTable.ColumnChanged, AddressOf SalesOrderTable_ColumnChanged
                        RemoveHandler SalesOrderDetailTable.ColumnChanged, AddressOf SalesOrderDetailTable_ColumnChanged
                    End If
                    m_RaisePropertyChangedEvents = Value
                End If
            End Set
        End Property

        Private Sub SalesOrderTable_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
            NotifyPropertyChanged(e.Column.ColumnName)
        End Sub

        ''' <summary>
        ''' The detail table can hold rows of other orders, so a change is forwarded only when the
        ''' row's GUIDOrder matches this order and a loaded detail has that GUIDOrderDetail. Rows
        ''' with null keys are ignored.
        ''' </summary>
        Private Sub SalesOrderDetailTable_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
            If Not e.Row Is Nothing Then
                'determine if the changed row is related to this sales order
                'If it is, then determine the order detail related to the
                'changed row and broadcast the event.
                If Not IsDBNull(e.Row.Item("GUIDOrder")) _
                        AndAlso Not IsDBNull(e.Row.Item("GUIDOrderDetail")) _
                        AndAlso ToGuid(m_Row.GUIDOrder).Equals(e.Row.Value(Of Guid)("GUIDOrder")) Then

                    Dim sod As SalesOrderDetail = Me.SalesOrderDetails.FindByGUIDOrderDetail(e.Row.Value(Of Guid)("GUIDOrderDetail"))
                    If Not sod Is Nothing Then
                        sod.NotifyPropertyChanged(e.Column.ColumnName)
                    End If
                End If
            End If
        End Sub

        Public Property GUIDTemplate() As String Implements ISalesOrder.GUIDTemplate
            Get
                Return m_Row.GUIDTemplate
            End Get
            Set(ByVal Value As String)
                m_Row.GUIDTemplate = Value
            End Set
        End Property

        Public Property TemplateID() As String Implements ISalesOrder.TemplateID
            Get
                ' An empty GUIDTemplate gives an empty ID without a database lookup.
                If m_Row.GUIDTemplate = "" Then
                    Return ""
                Else
                    Return Session.Connections.ReturnValue( _
                        "SELECT TemplateID FROM tbImport WHERE GUIDTemplate = '" & PrepLIKEString(m_Row.GUIDTemplate) & "'", _
                        "TemplateID")
                End If
            End Get
            Set(ByVal Value As String)
                ' An empty ID clears the template link; any other ID must exist in tbImport, or a
                ' warning exception is thrown and GUIDTemplate keeps its old value.
                If Value = "" Then
                    m_Row.GUIDTemplate = ""
                Else
                    Dim NewGUIDTemplate As String = DBGUIDToString(Session.Connections.ReturnValue( _
                        "SELECT GUIDTemplate FROM tbImport WHERE TemplateID = '" _
                        & PrepLIKEString(Value) & "'", "GUIDTemplate")) & ""
                    If NewGUIDTemplate = "" Then
                        Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                    End If
                    m_Row.GUIDTemplate = NewGUIDTemplate
                End If
            End Set
        End Property

        Public Property WebOrderNumber() As String Implements ISalesOrder.WebOrderNumber
            Get
                Return m_Row.WebOrderNumber
            End Get
            Set(value As String)
                m_Row.WebOrderNumber = value
            End Set
        End Property

        Public Property WebOrderID() As String Implements ISalesOrder.WebOrderID
            Get
                Return m_Row.WebOrderID
            End Get
            Set(value As String)
                m_Row.WebOrderID = value
            End Set
        End Property
    End Class

End Namespace
