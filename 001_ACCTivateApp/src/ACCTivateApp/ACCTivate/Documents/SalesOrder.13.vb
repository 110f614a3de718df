Option Explicit On

Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Tables
Imports ADODB

Namespace ACCTivateApp.ACCTivate.Documents
Partial Public Class SalesOrder
    Implements INotifyPropertyChanged
    Implements IBusinessLogicObject
    Implements ACCTivateAppInterfaces.ISalesOrder

#Region "Common Code"
#Region "Custom Code"

    ''' <summary>
    ''' Without a calculator, the line taxes are left as they are.
    ''' </summary>
    Private Sub ComputeLineTax(ByVal TaxCalculator As ACCTivate.Tax.ITaxCalculator)
        If TaxCalculator Is Nothing Then Exit Sub

        'If this is the first time OR we have computed the totals before OR the taxbasis is manually overridden, compute the ordered tax
        If OrderedAmountsInvalidated Then
            'Force basis to OrderedTaxBasis to make sure taxbasis == ordered
            TaxCalculator.CalculateTax(Session, New ACCTivate.Tax.SalesOrderTaxDocument(Me, ACCTivate.Tax.FieldEnum.Ordered))

            'The default tax calculator does only the estimated amounts once
            If TypeOf TaxCalculator Is ACCTivate.Tax.DefaultTaxCalculator Then
                ' The default calculator computes the price-based estimates in one extra pass.
                ' Other calculators have them derived per line below.
                TaxCalculator.CalculateTax(Session, New ACCTivate.Tax.SalesOrderTaxDocument(Me, ACCTivate.Tax.FieldEnum.Price))
            Else
                Dim I As Integer
                For I = 0 To SalesOrderDetails.Count - 1
                    Dim DetailRow As SalesOrderDetail = SalesOrderDetails.Item(I)
                    ' Per-unit tax is the line tax over the ordered quantity factor, or 0 when
                    ' that factor is 0, which avoids dividing by zero. Example: 12.00 over 4 gives
                    ' 3.00.
                    Dim Price As Decimal = CType(If(DetailRow.QtyOrderedFactor = 0, 0, DetailRow.LineTaxAmount / DetailRow.QtyOrderedFactor), Decimal)

                    'When tax-included, need to take the tax out of the extended amount... it goes in the table price line field.
                    If TaxIncluded Then
                        With DetailRow.dk
                            ' When tax is included, the price drops by the change in per-unit tax
                            ' (new minus previous LineTaxPrice), so the price holds the net
                            ' amount. This must run before LineTaxPrice is overwritten below.
                            ' Example: previous 2.00, new 3.00 gives a price 1.00 lower.
                            .Price -= Price - DetailRow.LineTaxPrice
                        End With
                    End If
                    DetailRow.LineTaxPrice = Price
                Next I
            End If
        End If

        'Compute scheduled tax,  but forget calculating tax if the scheduled qty is the same as the ordered ( causes double tax calculation in the tax line items.  shows the PRICE at the scheduled QTY )
        If ScheduledAmountsInvalidated AndAlso OrderType <> "Q" Then
            Dim HasDifferences As Boolean = False
            Dim I As Integer
            For I = 0 To SalesOrderDetails.Count - 1
                If SalesOrderDetails.Item(I).QtyScheduled <> SalesOrderDetails.Item(I).QtyOrdered Then
                    HasDifferences = True
                    Exit For
                End If
            Next I

            ' The calculator only runs for scheduled amounts when some line's scheduled quantity
            ' differs. Otherwise the ordered tax is copied, so tax lines are not computed twice.
            If HasDifferences Then
                TaxCalculator.CalculateTax(Session, New ACCTivate.Tax.SalesOrderTaxDocument(Me, ACCTivate.Tax.FieldEnum.Scheduled))
            Else
                For I = 0 To SalesOrderDetails.Count - 1
                    SalesOrderDetails.Item(I).SchedLineTaxAmount = SalesOrderDetails.Item(I).LineTaxAmount
                Next I
            End If
        End If
    End Sub
    Private Sub ComputeSalesOrderTotals()
        ' Discount amounts are rebuilt from the lines only for percent discounts. Other discount
        ' types keep the amounts already stored.
        dl.SubTotal = 0
        dl.SchedSubTotal = 0
        If DiscountType = "%" Then
            dl.DiscountAmount = 0
            dl.SchedDiscountAmount = 0
        End If

        Dim QtyOrderedDiscountAmount As Decimal = 0
        Dim QtySchedDiscountAmount As Decimal = 0
        Dim DiscountableAmount As Decimal = 0
        Dim SchedDiscountableAmount As Decimal = 0
        Dim ExtendedAmount As Decimal = 0
        Dim SchedExtendedAmount As Decimal = 0
        Dim TotalLineAmount As Decimal = 0
        Dim TotalLineSchedAmount As Decimal = 0
        Dim QtyOrderedLineTaxAmount As Decimal = 0
        Dim QtyScheduledLineTaxAmount As Decimal = 0
        ' Shipping totals are reset here because the loop only adds freight lines to them.
        SchedShippingCharge = 0 'Used on new invoice form to display shipping charge in the subtotal
        SchedShippingTaxBasis = 0
        ShippingTaxBasis = 0

        Dim detailRow As SalesOrderDetail
        For Each DetailRow In SalesOrderDetails

            ' Lines without an order GUID are left out of every total.
            If DetailRow.GUIDOrder = "" Then
                Continue For
            End If

            ExtendedAmount += DetailRow.Amount
            SchedExtendedAmount += DetailRow.SchedAmount
            TotalLineAmount += DetailRow.LineAmount
            TotalLineSchedAmount += DetailRow.LineSchedAmount
            QtyOrderedLineTaxAmount += DetailRow.LineTaxAmount
            QtyScheduledLineTaxAmount += DetailRow.SchedLineTaxAmount
            If DiscountType = "%" Then
                dl.DiscountAmount += DetailRow.InvoiceDiscountAmount
                dl.SchedDiscountAmount += DetailRow.SchedInvoiceDiscountAmount
            End If

            QtyOrderedDiscountAmount += DetailRow.InvoiceDiscountAmount
            QtySchedDiscountAmount += DetailRow.SchedInvoiceDiscountAmount

            DiscountableAmount += DetailRow.DiscountableAmount
            SchedDiscountableAmount += DetailRow.SchedDiscountableAmount

            If DetailRow.Freight Then
                SchedShippingCharge += DetailRow.SchedAmount
                SchedShippingTaxBasis += DetailRow.SchedTaxBasis
                ShippingTaxBasis += DetailRow.TaxBasis
            End If
        Next detailRow

        'This computes the scheduled discounts for the new invoice form.
        'It can be changed by modifying the amounts.  The invoice discount must stay constant regardless of the scheduled discount changes.
        If DiscountableAmount = 0 Then
            dl.SchedDiscountAmount = 0
        Else
            ' The scheduled discount is the invoice discount in proportion to the discountable
            ' amounts, so the invoice discount itself stays fixed. Example: 10.00 * 50.00 / 200.00
            ' = 2.50. This replaces any per-line sum from the loop.
            dl.SchedDiscountAmount = SymArithRound((dl.DiscountAmount * SchedDiscountableAmount) / DiscountableAmount, 2)
        End If

        'The computations for the new invoice form requires that the qty ordered taxes to remain unchanged when the
        'quantities are changed.
        If m_OrderedAmountsInvalidated Then
            ' When the ordered amounts are invalid, both taxes are taken from the freshly summed
            ' lines.
            dl.SalesTax = QtyOrderedLineTaxAmount
            dl.SchedSalesTax = QtyScheduledLineTaxAmount
        Else
            If QtyOrderedLineTaxAmount = 0 Then
                dl.SchedSalesTax = 0
            Else
                ' Otherwise the stored ordered tax is kept and the scheduled tax is scaled by the
                ' ratio of the line taxes. Example: SalesTax 8.00, scheduled line tax 3.00 and
                ' ordered line tax 6.00 give 4.00. A zero ordered tax gives 0 instead of dividing
                ' by zero.
                dl.SchedSalesTax = (dl.SalesTax * QtyScheduledLineTaxAmount) / QtyOrderedLineTaxAmount
            End If
        End If

        With dl
            Dim IsTaxIncluded As Boolean = .TaxIncluded
            ' Taxes are rounded to cents before they enter the totals.
            .SalesTax = SymArithRound(.SalesTax, 2)
            .SchedSalesTax = SymArithRound(.SchedSalesTax, 2)

            If IsTaxIncluded Then
                ' With tax included, the line amounts already carry the tax, so the totals come
                ' from them and the subtotals from the extended amounts.
                .TotalAmount = SymArithRound(TotalLineAmount, 2) - .DiscountAmount
                .SchedTotalAmount = SymArithRound(TotalLineSchedAmount, 2) - .SchedDiscountAmount
                .SubTotal = SymArithRound(ExtendedAmount, 2)
                .SchedSubTotal = SymArithRound(SchedExtendedAmount, 2)
            Else
                .SubTotal = SymArithRound(TotalLineAmount, 2)
                .SchedSubTotal = SymArithRound(TotalLineSchedAmount, 2)
                ' Without included tax, the total is the extended amount plus the sales tax, less
                ' the discount.
                .TotalAmount = ExtendedAmount + .SalesTax - .DiscountAmount
                .SchedTotalAmount = SchedExtendedAmount + .SchedSalesTax - .SchedDiscountAmount
            End If
        End With
    End Sub
    Private Sub ComputeTerms()
        'Find the terms code
        Dim dr As DataRow = Session.Company.GetTermsCodeFromTermsCodePK(TermsCodePK)

        If dr IsNot Nothing Then
            ' Appending "" lets a null description become an empty string.
            dl.TermsDescription = dr("Description") & ""
            ' The discount available is a percentage of SchedTotalAmount, so the totals must be
            ' current first. Example: 250.00 at 2 gives 5.00. A null percentage gives 0.
            dl.SchedTermsDiscountAvailable = SymArithRound((SchedTotalAmount * ZeroIfNull(dr("DiscountPct"))) / 100, 2)
        Else
            dl.TermsDescription = ""
            dl.SchedTermsDiscountAvailable = 0
        End If
    End Sub
    Private Sub ComputeDisplayValues()
        For Each DetailRow As SalesOrderDetail In SalesOrderDetails
            DetailRow.ComputeDisplayValues()
        Next
    End Sub

    ''' <summary>
    ''' This will submit an invoice.  Specifically, it will record tax basis amount in our tax records 
    ''' as required by the tax partners.
    ''' </summary>
    ''' <param name="InvoiceNumber">The invoice number.</param>
    ''' <param name="InvoiceDate">The invoice date.</param>
    ''' <remarks>The submit cannot be associated with the session because we want permanent tax records
    ''' that cannot be rolled back once we have submitted the invoice.</remarks>
    Public Sub SubmitInvoice(ByVal InvoiceNumber As String, ByVal InvoiceDate As Date)
        ' Amounts are recomputed first so the recorded tax matches the current order.
        Recompute(True)

        Dim TaxCalculator As ACCTivate.Tax.ITaxCalculator = ACCTivate.Tax.Operations.OpenTaxCalculator(Session, TaxCategoryID)
        If TaxCalculator Is Nothing Then Exit Sub

        ' Only the Avalara calculator records the invoice. Other calculators do nothing here.
        If TypeOf TaxCalculator Is ACCTivate.Tax.AvalaraTaxCalculator Then
            TaxCalculator.CalculateTax(Session, New ACCTivate.Tax.SalesOrderTaxDocument(Me, ACCTivate.Tax.FieldEnum.Scheduled, InvoiceNumber, InvoiceDate))
        End If
    End Sub

    'This manual check is required or join queries will not match contact id
    Private Shared Function SqlEquals(ByVal a As Object, ByVal b As Object) As Boolean
        ' Two nulls count as equal and one null as unequal, which lets contact IDs match in the
        ' join.
        If (a Is System.DBNull.Value And b Is System.DBNull.Value) Then
            Return True
        ElseIf (a Is System.DBNull.Value = True Or b Is System.DBNull.Value) Then
            Return False
        Else
            Return a = b
        End If
    End Function

    Public Sub Reprice()
        For Each DetailRow As SalesOrderDetail In SalesOrderDetails
            DetailRow.Reprice()
        Next
    End Sub

    Public Sub ResetPrices()
        For Each DetailRow As SalesOrderDetail In SalesOrderDetails
            DetailRow.ResetPrice()
        Next
    End Sub

    'This function is called when a change to the field is made in the datatable
    Private Sub SalesOrderTable_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        NotifyPropertyChanged(e.Column.ColumnName)
    End Sub

#End Region
#Region "Override Properties"

    ''' <summary>
    ''' Template GUID
    ''' </summary>
    Public Property GUIDTemplate() As String
        Get
            Return dl.GUIDTemplate
        End Get
        Set(ByVal Value As String)
            dl.GUIDTemplate = Value
        End Set
    End Property


    ''' <summary>
    ''' Template ID
    ''' </summary>
    Public Property TemplateID() As String
        Get
            ' An empty template GUID returns "" without querying.
            If dl.GUIDTemplate = "" Then
                Return ""
            End If
            Return CType(Session.Connections.ReturnValue("SELECT TemplateID FROM tbImport WHERE GUIDTemplate = '" & PrepLIKEString(dl.GUIDTemplate) & "'", "TemplateID"), String)
        End Get
        Set(ByVal Value As String)
            If Value = "" Then
                Me.dl.GUIDTemplate = ""
            Else
                Dim s As String = CType(DBGUIDToString(Session.Connections.ReturnValue("SELECT GUIDTemplate FROM tbImport WHERE TemplateID = '" & PrepLIKEString(Value) & "'", "GUIDTemplate")) & "", String)
                ' An unknown template ID is rejected instead of silently clearing the template.
                If s = "" Then Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                dl.GUIDTemplate = s
            End If
        End Set
    End Property

    Public Property WebOrderNumber() As String
        Get
            Return dl.WebOrderNumber
        End Get
        Set(ByVal Value As String)
            dl.WebOrderNumber = Value
        End Set
    End Property

    Public Property WebOrderID() As String
        Get
            Return dl.WebOrderID
        End Get
        Set(ByVal Value As String)
            dl.WebOrderID = Value
        End Set
    End Property

#End Region
#Region "Object Factories"

    ''' <summary>
    ''' Creates sales order detail lines to invoice for pending shipping charges.
    ''' </summary>
    ''' <returns>Newly created sales order detail row</returns>
    ''' <exception cref="ACCTivateWarningException">
    ''' If no default shipping charge product has been configured, or the configured
    ''' product is not in the list of available products; i.e. its GUID is unknown.
    ''' Also, if the associated unit has not been properly configured, a generic
    ''' exception related to units will be thrown after setting a custom message describing
    ''' the situation.
    ''' </exception>
    ''' <remarks>
    ''' Cannot be considered a factory method because the created order line
    ''' is controlled by the sales order object and not returned to the outside world
    ''' for assingment, i.e. the caller should NOT call AddLine. Instead, we rely on the
    ''' sales order to do that as part of its processing.</remarks>
    Public Function ApplyShippingCharges() As SalesOrderDetail
        ' With no pending charge, no line is created and Nothing is returned.
        If ZeroIfNull(PendingShippingCharges) <> 0 Then
            'Get the default shipping charge product, if none has been configured use a const None product
            Dim shipGUID As String = Me.Session.Company.GetOptionStr("OrderProcessing", "DefaultShippingChargeID")
            'If the option is not there or corrupt, default to no shipping charge
            If shipGUID = "" Then shipGUID = "{00000000-0000-0000-0000-000000000000}"

            'Get the default shipping charge
            Dim sql As String = "SELECT [GUIDProduct],[ProductID],[Description],[Unit],[GUIDProductClass],[Taxable] " +
                "FROM tbProduct WHERE GUIDProduct=" + shipGUID.DBQuote
            Dim msg As String = sql
            Dim rs As Recordset = Session.Connections.ReturnRS(sql)
            Try
                ' A missing or unknown shipping product stops the charge with a warning instead of
                ' adding a line without a product.
                If rs.EOF Then
                    Throw New ACCTivateWarningException(
                        "Order " & OrderNumber & " cannot invoice pending shipping charges, default shipping charge product is either missing or invalid." & vbNewLine & vbNewLine & "Check to make sure a default shipping charge is set in Configuration Management.")
                End If
                Dim d As SalesOrderDetail = CreateSalesOrderDetail()
                d.LineType = "C"
                d.GUIDProduct = CStr(rs.Fields("GUIDProduct").Value)
                d.Price = ZeroIfNull(PendingShippingCharges)
                d.QtyOrdered = 1
                ' Only orders with status S are scheduled for the shipping line right away.
                If OrderStatus = "S" Then
                    d.QtyScheduled = 1
                Else
                    d.QtyScheduled = 0
                End If
                d.QtyInvoiced = 0
                d.Freight = True
                ' Pending charges are cleared only after the line is built, so a failure above
                ' leaves them pending.
                PendingShippingCharges = 0
                Return d
            Catch e As Exception
                ' The recordset is still open here because Finally runs after Catch, so the
                ' product and unit can be named in the message.
                If e.Message.ContainsThis("an invalid display unit") Then
                    Throw New Exception(
                        "The Product for shipping charges {0} uses unit {1}, but that unit has not been properly defined in Configuration Management".FormatWith(
                            rs.Fields("ProductID").AsString.QuotedText(""""), rs.Fields("Unit").AsString.QuotedText("""")))
                End If
                ' All other errors are rethrown unchanged.
                Throw
            Finally
                ' The recordset is closed on every path, including the throws above.
                CloseRecordset(rs)
            End Try
        End If
        Return Nothing
    End Function

    Private Function ISalesOrder_ApplyShippingCharges() As ACCTivateAppInterfaces.ISalesOrderDetail _
        Implements ACCTivateAppInterfaces.ISalesOrder.ApplyShippingCharges
        Return ApplyShippingCharges()
    End Function

    Private ReadOnly Property IBusinessLogicObject_Session() As Session Implements IBusinessLogicObject.Session
        Get
            Return Me.Session
        End Get
    End Property

#End Region
    Public Shared Sub UpdateBitFlag(ByVal Session As Session, ByVal GUIDOrderList As String,
                              ByVal FieldName As String,
                              ByVal FieldValue As Boolean)
        Dim Cmd As ADODB.Command
        ' An empty list runs no query and changes nothing.
        If GUIDOrderList = "" Then
            ' this is legal, "UPDATE [dbo].[tbOrders] SET Printed=0 WHERE GUIDOrder IN ()" finds no records 
        Else
            ' The field name goes straight into the SQL text, so only these three names are
            ' accepted. Any other name does nothing.
            If Not FieldName.IsIn("Printed",
                                "PickTicketPrinted",
                                "ShippingDocumentPrinted") Then
                Exit Sub
            End If
            Dim GUIDOrders As New System.Collections.Generic.List(Of String)
            For Each Item As String In GUIDOrderList.Split(","c)
                Dim GUIDOrder As Guid
                ' If any item is not a GUID (single quotes around items are allowed), the whole
                ' update is abandoned and no row changes.
                If Not Guid.TryParse(Item.Trim().Trim("'"c), GUIDOrder) Then Exit Sub
                GUIDOrders.Add(GUIDOrder.ToString("B").DBQuote)
            Next
            Cmd = New ADODB.Command
            With Cmd
                ' Setting PickTicketPrinted also moves the order to the workflow status from the
                ' system option. If that option is blank, it uses the first 'I' status by
                ' Abbreviation.
                .CommandText =
                    If(FieldName = "PickTicketPrinted",
                       "DECLARE @GUIDOrderWorkFlowStatus UNIQUEIDENTIFIER " +
                       "SELECT @GUIDOrderWorkFlowStatus = COALESCE((SELECT CASE WHEN [VALUE] = '' THEN NULL ELSE CAST([VALUE] AS UNIQUEIDENTIFIER) END FROM " +
                       "(SELECT CAST([Value] AS VARCHAR(MAX)) AS [Value] FROM tbSystemOption WHERE [OptionGroup] = 'OrderProcessing' AND [Option] = 'DefaultPickTicketPrintedWorkflowStatus') AS SubQ), " +
                       "(SELECT TOP 1 GUIDOrderWorkFlowStatus FROM tbOrderWorkFlowStatus WHERE WorkFlowStatus = 'I' ORDER BY Abbreviation))", "") +
                    " UPDATE [dbo].[tbOrders] SET UpdatedBy=?,UpdatedDate=?," & FieldName & "=?" +
                       If(FieldName = "PickTicketPrinted",
                          ", GUIDOrderWorkFlowStatus = @GUIDOrderWorkFlowStatus, WorkFlowStatusChangedBy = ?, WorkFlowStatusDate = ?",
                          "") +
                    " WHERE GUIDOrder IN (" & String.Join(",", GUIDOrders) & ")"
                .ActiveConnection = Session.Connections.ConnectionADODB
                ' ADODB binds parameters by position, so they must be appended in the same order
                ' as the ? marks: UpdatedBy, UpdatedDate and the flag value, then the two workflow
                ' values.
                Common.ParameterAppend(Cmd, "@UpdatedBy", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 3, Session.User.LogonID)
                Common.ParameterAppend(Cmd, "@UpdatedDate", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, Now)
                Common.ParameterAppend(Cmd, "@Value", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, FieldValue)
                If FieldName = "PickTicketPrinted" Then
                    Common.ParameterAppend(Cmd, "@WorkFlowStatusChangedBy", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 3, Session.User.LogonID)
                    Common.ParameterAppend(Cmd, "@WorkFlowStatusDate", DataTypeEnum.adDate, ParameterDirectionEnum.adParamInput, 0, Now)
                End If
                .Execute(, , CommandTypeEnum.adCmdText)
            End With
        End If
    End Sub
#End Region
    Friend Shared Sub ContactList_AddShipTo(ByVal ContactRS As ADODB.Recordset,
                                      ByVal ShipToRS As ADODB.Recordset,
                                      ByVal ShipToPK As String)
        If Not ShipToRS.HasRecords() Then Exit Sub

        ' With several ship-tos, each contact gets its LocationID; with only one, the ID ShipTo is
        ' used.
        Dim NoID As String = If(ShipToRS.RecordCount > 1, "", "ShipTo")

        ' A clone is used so the filter and cursor moves do not disturb the caller's recordset.
        ShipToRS = ShipToRS.Clone(LockTypeEnum.adLockUnspecified)
        ' When a ship-to key is given, only that location is added.
        If ShipToPK <> "" Then ShipToRS.Filter = "GUIDLocation=" & ShipToPK.DBQuote

        Do Until ShipToRS.EOF
            With ContactRS
                .AddNew()
                .Fields("GUID").Value = ShipToRS.Fields("GUIDLocation").Value
                .Fields("ContactID").Value = NoID.IfEmpty(ShipToRS.Fields("LocationID").AsString(20))
                .Fields("ContactName").Value = ShipToRS.Fields("Attn").Value
                .Fields("Phone").Value = ShipToRS.Fields("Phone").Value
                .Fields("FAX").Value = ShipToRS.Fields("FAX").Value
                .Fields("EMail").Value = ShipToRS.Fields("EMail").Value
                ' A ship-to with no name, phone, fax or email is discarded, not added as an empty
                ' contact.
                If .Fields("ContactName").AsString.IsEmpty() And
                           .Fields("Phone").AsString.IsEmpty() And
                           .Fields("FAX").AsString.IsEmpty() And
                           .Fields("EMail").AsString.IsEmpty() Then .CancelUpdate() Else .Update()
            End With
            ShipToRS.MoveNext()
        Loop
    End Sub

End Class
End Namespace
