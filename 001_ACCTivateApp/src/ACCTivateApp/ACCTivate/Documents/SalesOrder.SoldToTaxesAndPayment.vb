' Keeps the sales order's sold-to address, contact and instruction fields, tax settings, discount,
' shipping and payment data in the underlying order row m_Row, partly to serve the ISalesOrder
' interface. Any sold-to field edit raises SoldToOverride, and clearing that flag re-derives the
' address from the ship-to record. Tax code changes flow through the GUIDTaxCode setter, which
' validates the code, marks ordered amounts for recalculation and pushes the code onto open detail
' lines through ResetLineTax. Payment methods given by name or GUID resolve to GUIDPaymentMethod,
' whose setter also recomputes the numeric MethodOfPayment from the method's name.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged
        Implements IBusinessLogicObject
        Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder

#Region "Sold-To Address properties"
        ''' <summary>
        ''' The setter acts only when the value really changes; turning the flag off hands the
        ''' address back to SetDefaultsFromShipToRecord, while turning it on only records the flag.
        ''' </summary>
        Public Property SoldToOverride As Boolean Implements ISalesOrder.SoldToOverride   'Specifies that the Sold-To Address has a customized value
            Set(value As Boolean)
                ' Comparing first means that setting True when already True, or False when already
                ' False, leaves the address untouched.
                If value <> m_Row.SoldToOverride Then
                    m_Row.SoldToOverride = value
                    'Forget the overridden address when the Sold-To override is cleared
                    If (Not m_Row.SoldToOverride) Then SetDefaultsFromShipToRecord(False, False)
                End If
            End Set
            Get
                Return m_Row.SoldToOverride
            End Get
        End Property

        ''' <summary>
        ''' Every sold-to setter below follows this pattern: an unchanged value is ignored, and a
        ''' changed one first raises SoldToOverride so that the edit is not lost when defaults are
        ''' reapplied.
        ''' </summary>
        Public Property SoldToName() As String
            Get
                Return m_Row.SoldToName
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToName Then
                    ' Raising the override here cannot trigger SetDefaultsFromShipToRecord,
                    ' because that call runs only when the flag goes to False.
                    Me.SoldToOverride = True
                    m_Row.SoldToName = Value
                End If
            End Set
        End Property

        Public ReadOnly Property SoldToAddress As SalesOrderSoldToAddress
            Get
                ' A new wrapper around this order is built on each read, so two reads give two
                ' distinct objects over the same row.
                Return New SalesOrderSoldToAddress(Me)
            End Get
        End Property
        ''' <summary>
        ''' Explicit interface member that exposes the same wrapper typed as IAddressBase.
        ''' </summary>
        Private ReadOnly Property ISalesOrder_SoldToAddress As ACCTivateApp.ACCTivateAppInterfaces.IAddressBase Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.SoldToAddress
            Get
                Return Me.SoldToAddress
            End Get
        End Property

        Public Property SoldToAddress1() As String
            Get
                Return m_Row.SoldToAddress1
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToAddress1 Then
                    Me.SoldToOverride = True
                    m_Row.SoldToAddress1 = Value
                End If
            End Set
        End Property
        Public Property SoldToAddress2() As String
            Get
                Return m_Row.SoldToAddress2
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToAddress2 Then
                    Me.SoldToOverride = True
                    m_Row.SoldToAddress2 = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' SoldToAddress3 is actually 3rd Line of Address if you are going to approach it on the client side via DataRows, but here as an object
        ''' the line "City, State ZIP" is broken up into three properties that will appear here in USA format
        ''' </summary>
        ''' <value>string</value>
        ''' <returns>string</returns>
        Public Property SoldToAddress3() As String
            Get
                Return m_Row.SoldToAddress3
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToAddress3 Then
                    Me.SoldToOverride = True
                    m_Row.SoldToAddress3 = Value
                End If
            End Set
        End Property
        Public Property SoldToAddress4() As String
            Get
                Return m_Row.SoldToAddress4
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToAddress4 Then
                    Me.SoldToOverride = True
                    m_Row.SoldToAddress4 = Value
                End If
            End Set
        End Property
        Public Property SoldToCity() As String
            Get
                Return m_Row.SoldToCity
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToCity Then
                    Me.SoldToOverride = True
                    m_Row.SoldToCity = Value
                End If
            End Set
        End Property
        Public Property SoldToState() As String
            Get
                Return m_Row.SoldToState
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToState Then
                    Me.SoldToOverride = True
                    m_Row.SoldToState = Value
                End If
            End Set
        End Property
        Public Property SoldToZip() As String
            Get
                Return m_Row.SoldToZip
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToZip Then
                    Me.SoldToOverride = True
                    m_Row.SoldToZip = Value
                End If
            End Set
        End Property
        Public Property SoldToCountry() As String
            Get
                Return m_Row.SoldToCountry
            End Get
            Set(ByVal Value As String)
                If Value <> m_Row.SoldToCountry Then
                    Me.SoldToOverride = True
                    m_Row.SoldToCountry = Value
                End If
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Contact, comment and instruction fields write straight to the row with no change check
        ''' and, unlike the sold-to fields, do not touch SoldToOverride.
        ''' </summary>
        Public Property ContactName() As String
            Get
                Return m_Row.ContactName
            End Get
            Set(ByVal Value As String)
                m_Row.ContactName = Value
            End Set
        End Property
        Public Property ContactEMailAddress() As String
            Get
                Return m_Row.ContactEMailAddress
            End Get
            Set(ByVal Value As String)
                m_Row.ContactEMailAddress = Value
            End Set
        End Property
        Public Property ContactFax() As String
            Get
                Return m_Row.ContactFax
            End Get
            Set(ByVal Value As String)
                m_Row.ContactFax = Value
            End Set
        End Property
        Public Property ContactPhoneNumber() As String
            Get
                Return m_Row.ContactPhoneNumber
            End Get
            Set(ByVal Value As String)
                m_Row.ContactPhoneNumber = Value
            End Set
        End Property
        Public Property Comment() As String
            Get
                Return m_Row.Comment
            End Get
            Set(ByVal Value As String)
                m_Row.Comment = Value
            End Set
        End Property
        Public Property ShippingInstructions() As String
            Get
                Return m_Row.ShippingInstructions
            End Get
            Set(ByVal Value As String)
                m_Row.ShippingInstructions = Value
            End Set
        End Property
        Public Property SpecialInstructions() As String
            Get
                Return m_Row.SpecialInstructions
            End Get
            Set(ByVal Value As String)
                m_Row.SpecialInstructions = Value
            End Set
        End Property

#Region "Taxes."
        ''' <summary>
        ''' Read from the company's Inventory options on each access and used as a tax code GUID by
        ''' Taxable and ResetLineTax.
        ''' </summary>
        Friend ReadOnly Property DefaultTaxableTaxCode() As String
            Get
                Return Me.Session.Company.GetOptionStr("Inventory", "DefaultTaxableTaxCode")
            End Get
        End Property
        Friend ReadOnly Property DefaultNonTaxableTaxCode() As String
            Get
                Return Me.Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")
            End Get
        End Property
        Public Property TaxIncluded() As Boolean
            Get
                Return m_Row.TaxIncluded
            End Get
            Set(ByVal Value As Boolean)
                ' Leaving early on an unchanged value avoids rewriting the row field.
                If Value = m_Row.TaxIncluded Then Exit Property
                m_Row.TaxIncluded = Value
            End Set
        End Property
        ''' <summary>
        ''' True only when some invoice for this order exists whose Type is not 'R'.
        ''' </summary>
        Public ReadOnly Property HasInvoices() As Boolean
            Get
                ' An order without a GUID cannot have invoices, so the database is not queried.
                If IsEmpty(GUIDOrder) Then
                    Return False
                Else
                    Return TableHasRecords(m_Session, "tbInvoice", "WHERE [GUIDOrder]={0} AND [Type]<>'R'".FormatWith(DBQuote(GUIDOrder, False)))
                End If
            End Get
        End Property


        ''' <summary>
        ''' Sets the order's tax code to the default taxable or non-taxable tax code
        ''' </summary>
        ''' <value>True for the default taxable tax code, False for the default non-taxable tax code</value>
        ''' <returns>True if taxable False if not taxable nor if not tax code specified</returns>
        Public Property Taxable() As Boolean
            Get
                ' An empty tax code counts as not taxable; otherwise the Taxable flag of the
                ' looked-up tax code decides, and an unknown code throws the warning from
                ' TaxCodeItem_FromGUIDTaxCode.
                Dim taxableGuidTaxCode As String

                taxableGuidTaxCode = Me.m_Row.GUIDTaxCode
                Return If(IsEmpty(taxableGuidTaxCode), False, TaxCodeItem_FromGUIDTaxCode(taxableGuidTaxCode).Taxable)
            End Get
            Set(ByVal value As Boolean)
                ' Both branches go through the GUIDTaxCode setter, so the amounts are invalidated
                ' and the detail lines are retaxed.
                If value Then
                    GUIDTaxCode = DefaultTaxableTaxCode
                Else
                    GUIDTaxCode = DefaultNonTaxableTaxCode
                End If
            End Set
        End Property
        ''' <summary>
        ''' Writes the header tax code directly instead of through GUIDTaxCode, so ResetLineTax is
        ''' not run and detail lines keep their codes.
        ''' </summary>
        Friend Sub SetTaxableWithoutResettingTaxCodesOnDetails()
            OrderedAmountsInvalidated = True
            ' An empty default is stored as it is; a non-empty one is looked up and stored in the
            ' form held by the tax code row, and throws if no such code exists.
            m_Row.GUIDTaxCode = If(IsEmpty(DefaultTaxableTaxCode), DefaultTaxableTaxCode, TaxCodeItem_FromGUIDTaxCode(DefaultTaxableTaxCode).GUIDTaxCode)
        End Sub

        ''' <summary>
        ''' Shared lookup for tax code GUIDs; it throws ACCTivateWarningException instead of
        ''' returning Nothing, so callers can use the result without a null check.
        ''' </summary>
        Friend Function TaxCodeItem_FromGUIDTaxCode(ByVal GUIDTaxCode As String) As Tables.tbTaxCodeDataRow
            Dim taxCodeDataRow As DataRow

            taxCodeDataRow = Me.Session.Company.GetTaxCodeFromGUIDTaxCode(GUIDTaxCode)
            If taxCodeDataRow Is Nothing Then Throw New ACCTivateWarningException("Tax code not found")
            Return ACCTivate.Tables.tbTaxCodeDataRow.FromDataRow(taxCodeDataRow)
        End Function

        ''' <summary>
        ''' Same as TaxCodeItem_FromGUIDTaxCode but keyed by tax code name; the quoted name appears
        ''' in the warning text.
        ''' </summary>
        Friend Function TaxCodeItem_FromName(ByVal Name As String) As Tables.tbTaxCodeDataRow
            Dim taxCodeDataRow As DataRow

            taxCodeDataRow = Me.Session.Company.GetTaxCodeFromName(Name)
            If taxCodeDataRow Is Nothing Then Throw New ACCTivateWarningException("Unknown tax code " & DBQuote(Name, False))
            Return ACCTivate.Tables.tbTaxCodeDataRow.FromDataRow(taxCodeDataRow)
        End Function

        ''' <summary>
        ''' Primary key of the tax category code.
        ''' </summary>
        ''' <returns>the primary key of the sales tax category</returns>
        Public Property TaxCategoryPK() As String
            Get
                Return m_Row.GUIDTaxCategory
            End Get
            Set(ByVal Value As String)
                ' The category data is loaded before the row is changed, so its rates can be
                ' copied in right after the category is stored.
                Dim categoryData As New Tax.CategoryData(Me.Session, Value, Nothing, Nothing)

                m_Row.GUIDTaxCategory = Value  'note: the tax category must be set before setting the tax code
                ' The category rates are fractions and the row holds percentages, e.g. 0.0725
                ' becomes 7.25.
                m_Row.TaxPct = categoryData.SalesTaxPercent * 100
                m_Row.FrtTaxPct = categoryData.FrtSalesTaxPercent * 100
                OrderedAmountsInvalidated = True
                ' The display text is rebuilt from the new percentages; the header tax code and
                ' line codes are left unchanged.
                UpdateTaxPercentText()
            End Set
        End Property
        Public Property TaxCategoryID() As String
            Get
                Return Common.GetTaxCategoryIDFromGUIDTaxCategory(Me.Session, m_Row.GUIDTaxCategory)
            End Get
            Set(ByVal Value As String)
                ' The ID is translated to a GUID and routed through TaxCategoryPK, so the tax
                ' percentages and text are refreshed as well.
                TaxCategoryPK = Common.GetGUIDTaxCategoryFromTaxCategoryID(Me.Session, Value)
            End Set
        End Property

        ''' <summary>
        ''' Primary key of the tax category code.
        ''' </summary>
        ''' <returns>the primary key of the sales tax category</returns>
        Public Property GUIDTaxCategory() As String
            Get
                Return m_Row.GUIDTaxCategory
            End Get
            Set(ByVal Value As String)
                ' Alias of TaxCategoryPK, with the same side effects.
                TaxCategoryPK = Value
            End Set
        End Property
        ''' <summary>
        ''' Primary key of the tax code for this sales order.
        ''' </summary>
        ''' <returns>the primary key of the sales tax code or an empty string if not set</returns>
        Public Property GUIDTaxCode() As String
            Get
                Return m_Row.GUIDTaxCode
            End Get
            Set(ByVal Value As String)
                ' Amounts are marked for recalculation before validation, so this flag is set even
                ' when the lookup below throws.
                OrderedAmountsInvalidated = True
                ' An empty value clears the code without a lookup and without retaxing the detail
                ' lines.
                If IsEmpty(Value) Then
                    m_Row.GUIDTaxCode = Value
                Else
                    ' The stored value is the GUID read back from the tax code row; an unknown
                    ' GUID throws before the row is changed, and only a valid code is pushed to
                    ' the detail lines.
                    m_Row.GUIDTaxCode = TaxCodeItem_FromGUIDTaxCode(Value).GUIDTaxCode
                    ResetLineTax()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Hide the value of the field tbOrder.GUIDTaxCode
        ''' </summary>
        ''' <returns>the name of the tax code</returns>
        Public Property TaxCode() As String
            Get
                ' Any failure of the lookup, such as a code that no longer exists, is turned into
                ' an empty name.
                Try
                    Return If(m_Row.GUIDTaxCode = "", "", TaxCodeItem_FromGUIDTaxCode(m_Row.GUIDTaxCode).Name)
                Catch ex As Exception
                    Return ""
                End Try
            End Get
            Set(ByVal Value As String)
                ' The name is resolved to a GUID first, so an unknown name throws and the current
                ' code is kept.
                GUIDTaxCode = TaxCodeItem_FromName(Value).GUIDTaxCode
            End Set
        End Property
        ''' <summary>
        ''' Primary key of the tax code; the mutator resets the tax code on the detail lines (if necessary)
        ''' </summary>
        ''' <returns>the primary key of the sales tax code or an empty string if not set</returns>
        Public Property TaxCodePK() As String
            Get
                Return m_Row.GUIDTaxCode
            End Get
            Set(ByVal Value As String)
                ' Alias of GUIDTaxCode, with the same validation and line retaxing.
                GUIDTaxCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Copies the header tax code onto every detail line that is not completed, keeping
        ''' not-for-resale lines, shipping lines and per-item taxability consistent with the header.
        ''' </summary>
        Private Sub ResetLineTax()
            ' Nothing to do without a header code or without detail lines.
            If GUIDTaxCode = "" OrElse Me.SalesOrderDetails Is Nothing Then Return
            Dim taxableOrderFreight As Boolean
            ' Freight counts as taxable when the order has no category, when the category row is
            ' not found, or when its ExemptForFreight value is false or null.
            If GUIDTaxCategory = "" Then
                taxableOrderFreight = True
            Else
                Dim taxCategoryDataRow As DataRow
                taxCategoryDataRow = Session.Company.GetTaxCategoryFromTaxCategoryPK(TaxCategoryPK)
                If taxCategoryDataRow Is Nothing Then
                    taxableOrderFreight = True
                Else
                    taxableOrderFreight = Not FalseIfNull(taxCategoryDataRow("ExemptForFreight"))
                End If
            End If

            'now here is the dirty work... go thru the detail lines assuring that the tax code is set right
            For Each soDetail As SalesOrderDetail In Me.SalesOrderDetails
                ' Completed lines are skipped and keep whatever code they had.
                If Not soDetail.Completed Then
                    Select Case (soDetail.LineType)
                        Case "P", "S", "C"
                            Dim lineItemNotForResale As Boolean = False
                            Dim lineItemMaintainInventoryType As Integer = 0
                            Dim newGuidTaxCode As String

                            ' Item attributes are used only when the line has a product and that
                            ' product has a sales tax code; otherwise the line is treated as
                            ' resale with inventory type 0.
                            If soDetail.GUIDProduct <> "" AndAlso soDetail.SalesGUIDTaxCode <> "" Then
                                lineItemNotForResale = soDetail.NotForResale
                                lineItemMaintainInventoryType = soDetail.MaintainInventoryType
                            End If
                            newGuidTaxCode = Nothing
                            ' Taxable is re-evaluated for each line and looks up the header tax
                            ' code every time.
                            If Taxable Then
                                ' On a taxable order every P, S or C line gets the header code,
                                ' unless freight is exempt for the category and the line's
                                ' inventory type is shipping (102). In that case newGuidTaxCode
                                ' stays Nothing and the line keeps its current code.
                                If taxableOrderFreight Or
                                    Not lineItemMaintainInventoryType = Inventory.ItemType.itShipping Then
                                    newGuidTaxCode = GUIDTaxCode
                                End If
                            Else
                                ' With VAT the header code always applies when the header is not
                                ' taxable.
                                If Session.Company.IsVAT Then
                                    newGuidTaxCode = GUIDTaxCode
                                Else
                                    If Not lineItemNotForResale Then
                                        newGuidTaxCode = GUIDTaxCode
                                    Else
                                        ' A not-for-resale line on a non-taxable, non-VAT order
                                        ' takes its item's own sales tax code, and newGuidTaxCode
                                        ' stays Nothing, so the block below is skipped.
                                        soDetail.m_Row.GUIDTaxCode = soDetail.SalesGUIDTaxCode
                                    End If
                                End If
                            End If
                            ' A line reaches this block only when a rule above chose the header
                            ' code.
                            If Not newGuidTaxCode Is Nothing Then
                                If Session.Company.IsVAT Then
                                    soDetail.m_Row.GUIDTaxCode = GUIDTaxCode
                                Else
                                    'take the default taxable tax code if using the lineitem's specific tax code would contradict the header's taxable setting
                                    Dim temp As String = If(IsGUIDTaxCodeTaxable(soDetail.SalesGUIDTaxCode), GUIDTaxCode, If(soDetail.SalesGUIDTaxCode = "", DefaultNonTaxableTaxCode, soDetail.SalesGUIDTaxCode))
                                    ' A missing default non-taxable code comes through as Nothing
                                    ' and is normalised here.
                                    If temp Is Nothing Then
                                        temp = ""
                                    End If
                                    ' An empty result leaves the line's current code untouched.
                                    If temp <> "" Then
                                        soDetail.m_Row.GUIDTaxCode = temp
                                    End If
                                End If
                            End If
                        ' Any other line type always takes the header code.
                        Case Else
                            soDetail.m_Row.GUIDTaxCode = GUIDTaxCode
                    End Select
                End If
            Next
        End Sub
#End Region


        ''' <summary>
        ''' Amount of discount.  If amount discount, then the percent will be determined dynamically.
        ''' </summary>
        Public Property DiscountAmount() As Decimal
            Get
                ' Reading this does not convert between percent and amount; it returns the stored
                ' amount as it is.
                Return CType(m_Row.DiscountAmount, Decimal)
            End Get
            Set(ByVal Value As Decimal)
                ' Setting an amount switches the discount type to "$", so whichever discount
                ' setter ran last decides how the discount applies.
                OrderedAmountsInvalidated = True

                m_Row.DiscountAmount = Value
                m_Row.DiscountType = "$"
            End Set
        End Property
        ''' <summary>
        ''' Explicit interface member marshalled as a COM currency value; it forwards to
        ''' DiscountAmount, so the type is set to "$" here as well.
        ''' </summary>
        Private Property ISalesOrder_DiscountAmount() As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.DiscountAmount
            Get
                Return DiscountAmount
            End Get
            Set(ByVal Value As Decimal)
                DiscountAmount = Value
            End Set
        End Property

        ''' <summary>
        ''' Order discount as a percent.
        ''' </summary>
        ''' <value>decimal number 0 to 100 </value>
        ''' <returns>decimal number 0 to 100</returns>
        ''' <remarks>again recall numbers for comparison purposes are 0 <= number <= 100</remarks>
        Public Property InvoiceDiscountPercent() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CType(m_Row.InvoiceDiscountPct, Decimal)
            End Get
            Set(ByVal Value As Decimal)
                ' Setting a percent switches the discount type to "%" and also keeps an unrounded
                ' copy in OrderedDiscountPctUnrounded.
                OrderedAmountsInvalidated = True

                m_Row.InvoiceDiscountPct = Value
                OrderDiscountPctUnrounded = Value
                m_Row.DiscountType = "%"
            End Set
        End Property


        ''' <summary>
        ''' Typed as Object so the row value can be passed through unchanged, null included.
        ''' </summary>
        Public Property PendingShippingCharges() As Object
            Get
                Return m_Row.PendingShippingCharges
            End Get
            Set(ByVal Value As Object)
                m_Row.PendingShippingCharges = Value
            End Set
        End Property
        Private ReadOnly Property ISalesOrder_PendingShippingCharges() As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.PendingShippingCharges
            Get
                Return PendingShippingCharges
            End Get
        End Property
        ''' <summary>
        ''' Interface setter that forwards to PendingShippingCharges.
        ''' </summary>
        Private Sub SetPendingShippingCharges(Value As Object) Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.SetPendingShippingCharges
            PendingShippingCharges = Value
        End Sub

        Public Property ShipVia() As String
            Set(ByVal Value As String)
                Dim shipToRow As DataRow

                ' A known ship-via supplies its own ShipVia text and its default carrier and
                ' service; an unknown value is stored as given and clears both.
                shipToRow = Session.User.Company.GetShipViaRowFromShipVia(Value)
                If shipToRow IsNot Nothing Then
                    ' Concatenating with an empty string turns a null column into "".
                    m_Row.ShipVia = shipToRow("ShipVia") & ""
                    ' Because the carrier and service are overwritten here, set them after ShipVia
                    ' to keep custom values.
                    Me.Carrier = shipToRow("DefaultCarrier") & ""
                    Me.CarrierService = shipToRow("DefaultCarrierService") & ""
                Else
                    m_Row.ShipVia = Value
                    Me.Carrier = ""
                    Me.CarrierService = ""
                End If
            End Set
            Get
                Return m_Row.ShipVia
            End Get
        End Property
        Public Property Carrier() As String
            Get
                Return m_Row.Carrier
            End Get
            Set(ByVal Value As String)
                m_Row.Carrier = Value
            End Set
        End Property

        Public Property CarrierService() As String
            Get
                Return m_Row.CarrierService
            End Get
            Set(ByVal Value As String)
                m_Row.CarrierService = Value
            End Set
        End Property

        Public Property FOB() As String
            Get
                Return m_Row.FOB
            End Get
            Set(ByVal Value As String)
                m_Row.FOB = Value
            End Set
        End Property

        Public Property TaxPercent() As Object
            Get
                Return m_Row.TaxPct
            End Get
            Set(ByVal Value As Object)
                ' Each rate change rebuilds TaxPercentText so that it matches the row.
                m_Row.TaxPct = Value
                UpdateTaxPercentText()
            End Set
        End Property
        Private ReadOnly Property ISalesOrder_TaxPercent() As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.TaxPercent
            Get
                Return TaxPercent
            End Get
        End Property
        Private Sub SetTaxPercent(Value As Object) Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.SetTaxPercent
            TaxPercent = Value
        End Sub

        ''' <summary>
        ''' Builds the display text from the row percentages: empty when the order is not taxable,
        ''' one rate when the freight rate equals the sales rate or is zero, otherwise both rates.
        ''' </summary>
        Private Sub UpdateTaxPercentText()
            If Not Taxable Then
                m_Row.TaxPercentText = ""
            ElseIf m_Row.TaxPct = m_Row.FrtTaxPct OrElse m_Row.FrtTaxPct = 0 Then
                ' The format keeps 2 to 4 decimals, e.g. 7.25 with freight 0 gives "7.25%" and
                ' 7.125 gives "7.125%".
                m_Row.TaxPercentText = Format(m_Row.TaxPct, "0.00##") & "%"
            Else
                ' e.g. TaxPct 7.25 and FrtTaxPct 5 give "7.25% / 5.00%".
                m_Row.TaxPercentText = Format(m_Row.TaxPct, "0.00##") & "% / " & Format(m_Row.FrtTaxPct, "0.00##") & "%"
            End If
        End Sub

        Public ReadOnly Property TaxPercentText() As String
            Get
                Return m_Row.TaxPercentText
            End Get
        End Property

        ''' <summary>
        ''' Declared without a type, so it returns Object.
        ''' </summary>
        Public ReadOnly Property SchedTermsDiscountAvailable()
            Get
                Return m_Row.SchedTermsDiscountAvailable
            End Get
        End Property
        Public ReadOnly Property TermsDescription() As String
            Get
                Return m_Row.TermsDescription
            End Get
        End Property

        Public Property FreightTaxPercent() As Object
            Get
                Return m_Row.FrtTaxPct
            End Get
            Set(ByVal Value As Object)
                ' Same text refresh as TaxPercent, since the freight rate is part of the text.
                m_Row.FrtTaxPct = Value
                UpdateTaxPercentText()
            End Set
        End Property
        Private ReadOnly Property ISalesOrder_FreightTaxPercent() As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.FreightTaxPercent
            Get
                Return FreightTaxPercent
            End Get
        End Property
        Private Sub SetFreightTaxPercent(Value As Object) Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.SetFreightTaxPercent
            FreightTaxPercent = Value
        End Sub

        Public ReadOnly Property SchedSubTotal() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return m_Row.SchedSubTotal
            End Get
        End Property
        Public ReadOnly Property SchedDiscountAmount() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return m_Row.SchedDiscountAmount
            End Get
        End Property
        Public ReadOnly Property SchedSalesTax() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return m_Row.SchedSalesTax
            End Get
        End Property

        ''' <summary>
        ''' Scheduled shipping charge of the order.
        ''' </summary>
        Public Property SchedShippingCharge() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return m_Row.SchedShippingCharge
            End Get
            Set(ByVal Value As Decimal)
                m_Row.SchedShippingCharge = Value
            End Set
        End Property

        Public ReadOnly Property SchedTotalAmount() As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return m_Row.SchedTotalAmount
            End Get
        End Property
        '''<summary>
        ''' Read-only method of payment
        '''</summary>
        Public ReadOnly Property MethodOfPayment() As Object
            Get
                Return m_Row.MethodOfPayment
            End Get
        End Property
        Public Property PymtTypeId() As String 'a "name" associated with MethodOfPayment integer
            Get
                Return ""
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        Private ReadOnly Property ISalesOrder_MethodOfPayment() As Object Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.MethodOfPayment
            Get
                Return MethodOfPayment
            End Get
        End Property
        ''' <summary>
        ''' Interface writes are rejected, so callers must choose a payment method through
        ''' GUIDPaymentMethod or PaymentMethod.
        ''' </summary>
        Private Sub SetMethodOfPayment(Value As Object) Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.SetMethodOfPayment
            Throw New NotImplementedException("MethodOfPayment is read-only")
        End Sub


        ''' <summary>
        ''' Unique identifier for the tbPaymentMethod PK
        ''' </summary>
        ''' <value>-- must be a valid tbPaymentMethod PK --</value>
        ''' <returns>valid tbPaymentMethod PK</returns>
        ''' <remarks>can be "", for the present a paycode need not be supplied</remarks>
        Public Property GUIDPaymentMethod() As String
            Set(ByVal Value As String)
                Dim rs As ADODB.Recordset
                Dim paymentMethodName As String = ""

                ' The GUID is stored before the lookup, so a GUID with no matching row is still
                ' kept and gets MethodOfPayment 1.
                m_Row.GUIDPaymentMethod = Value
                ' A null GUID is passed as "", and the recordset is closed in the Finally block
                ' even when reading the name throws.
                rs = FindPaymentMethod(Session.User, If(m_Row.GUIDPaymentMethod, ""))
                Try
                    If Not rs.EOF Then paymentMethodName = rs.Fields("Name").Value
                Finally
                    rs.Close()
                End Try
                ' The name must match exactly, ignoring case: "check" gives 0 and "cash" gives 2,
                ' the same values as PayVELVATRACheck and PayVELVATRACash; every other name, or
                ' none, gives 1 (PayCYMACC).
                Select Case LCase(paymentMethodName)
                    Case "check"
                        m_Row.MethodOfPayment = 0
                    Case "cash"
                        m_Row.MethodOfPayment = 2
                    Case Else
                        m_Row.MethodOfPayment = 1
                End Select
            End Set
            Get
                Return m_Row.GUIDPaymentMethod
            End Get
        End Property

        ''' <summary>
        ''' update GUIDPaymentMethod to identify the payment method found in column Name of tbPaymentMethod
        ''' </summary>
        ''' <value>-- valid entries in the column Name of row tbPaymentMethod --</value>
        ''' <remarks>returns the Name of the found tbPaymentMethod</remarks>
        Public Property PaymentMethod() As String
            Set(ByVal Value As String)
                Dim guidPaymentMethod As String
                Dim findPaymentMethodInTablePaymentMethod As SqlCommand

                ' An empty value clears the payment method through the GUIDPaymentMethod setter,
                ' which sets MethodOfPayment to 1.
                If Value = "" Then
                    Me.GUIDPaymentMethod = ""
                Else
                    ' A GUID-shaped value is checked by primary key; anything else is treated as a
                    ' method name.
                    If IsGUID(Value) Then
                        findPaymentMethodInTablePaymentMethod = New SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                        findPaymentMethodInTablePaymentMethod.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(Value)
                    Else
                        findPaymentMethodInTablePaymentMethod = New SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE Name = @Name")
                        findPaymentMethodInTablePaymentMethod.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    End If
                    'Check for null GUID string as well as GUID to improve accuracy
                    guidPaymentMethod = DBGUIDToString(Session.Connections.ReturnValue(findPaymentMethodInTablePaymentMethod, "GUIDPaymentMethod")) & ""
                    If guidPaymentMethod = "" Then Throw New ACCTivateWarningException("Unknown payment method '" & Value & "'")
                    ' Going through the GUIDPaymentMethod setter recomputes MethodOfPayment from
                    ' the stored name.
                    Me.GUIDPaymentMethod = guidPaymentMethod
                End If
            End Set
            Get
                ' The name is queried from the database on every read; an empty GUID gives ""
                ' without a query.
                If m_Row.GUIDPaymentMethod <> "" Then
                    Dim paymentMethodCommand As New SqlCommand("SELECT Name FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                    paymentMethodCommand.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_Row.GUIDPaymentMethod)
                    Return Session.Connections.ReturnValue(paymentMethodCommand, "Name")
                Else
                    Return ""
                End If
            End Get
        End Property
        ''' <summary>
        ''' you can set CashAmount or CheckNumber but m_Row.MethodOfPayment determines what the other things are
        ''' </summary>
        Public Property CheckNumber() As String
            Get
                Return m_Row.CheckNo
            End Get
            Set(ByVal Value As String)
                m_Row.CheckNo = Value
            End Set
        End Property
        Public ReadOnly Property PaymentCategory() As PayCategory Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder.PaymentCategory
            Get
                Dim sPmtMeth As String = ""
                Dim oRow As System.Data.DataRow = Nothing
                Dim bIsCreditCard As Boolean
                ' The payment method row comes from the company's data; if none is found, the name
                ' stays empty and the result is Unknown.
                oRow = m_Session.Company.GetPaymentMethodByGUIDPaymentMethod(GUIDPaymentMethod)
                If Not oRow Is Nothing Then
                    sPmtMeth = Common.CStr2(oRow.Item("Name"))
                    bIsCreditCard = Common.CBoolean(oRow.Item("IsCreditCard"), False, False)
                End If
                Return PaymentCategory_FromString(sPmtMeth, bIsCreditCard)
            End Get
        End Property
        ''' <summary>
        ''' A credit card flag wins first, then an empty name gives Unknown, then a name containing
        ''' "cash" gives Cash, and every other name gives Check; e.g. "Cashier's check" is Cash
        ''' because "cash" is tested first, and "Wire" is Check.
        ''' </summary>
        Private Shared Function PaymentCategory_FromString(ByVal PmtMethod As String, ByVal IsCreditCard As Boolean) As PayCategory
            If IsCreditCard Then
                Return PayCategory.CreditCard
            End If
            If Trim(PmtMethod) = "" Then
                Return PayCategory.Unknown
            End If
            If PmtMethod.ContainsThis("cash", True) Then
                Return PayCategory.Cash
            End If
            If PmtMethod.ContainsThis("check", True) Then
                Return PayCategory.Check
            End If
            Return PayCategory.Check
        End Function

        ''' <summary>
        ''' Values match the MethodOfPayment numbers written by the GUIDPaymentMethod setter: 0, 1
        ''' and 2.
        ''' </summary>
        Private Enum PayMethodsVELVATRA
            PayCYMACC = 1
            PayVELVATRACash = 2
            PayVELVATRACheck = 0
        End Enum

        ''' <summary>
        ''' Maps each of the three enum values to its category; any other number matches no case.
        ''' </summary>
        Private Shared Function PaymentCategory_FromVELVATRA(ByVal PmtMethod As PayMethodsVELVATRA) As PayCategory
            Select Case PmtMethod
                Case PayMethodsVELVATRA.PayVELVATRACheck
                    Return PayCategory.Check
                Case PayMethodsVELVATRA.PayVELVATRACash
                    Return PayCategory.Cash
                Case PayMethodsVELVATRA.PayCYMACC
                    Return PayCategory.CreditCard
            End Select
        End Function

        ''' <summary>
        ''' Because the credit card flag is passed as False, only Check and Cash are mapped
        ''' directly; Unknown, e.g. for an empty or blank name, falls through to PayCYMACC.
        ''' </summary>
        Private Shared Function PaymentMethod_FromString(ByVal PmtMethod As String) As PayMethodsVELVATRA
            Select Case PaymentCategory_FromString(PmtMethod, False)
                Case PayCategory.Check
                    Return PayMethodsVELVATRA.PayVELVATRACheck
                Case PayCategory.Cash
                    Return PayMethodsVELVATRA.PayVELVATRACash
            End Select
            Return PayMethodsVELVATRA.PayCYMACC
        End Function

    End Class

End Namespace
