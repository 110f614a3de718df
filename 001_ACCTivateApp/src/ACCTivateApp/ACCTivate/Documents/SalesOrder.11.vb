' Exposes a sales order's ship-to, sold-to, contact, tax, discount, shipping and payment fields as
' properties that read and write the matching members of dl. Address setters only act when the
' value changes, and then turn on the ShipToOverride or SoldToOverride flag. Turning either flag
' off reapplies defaults through SetDefaultsFromShipToRecord(False). Tax and payment setters look
' up related rows and derive dependent fields from them: Taxable feeds GUIDTaxCode, which sets
' dl.Taxable, and GUIDPaymentMethod sets the MethodOfPayment code. The private Implements members
' adapt these properties to ISalesOrder, which exposes several values as a read-only property plus
' a separate Set method.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ADODB

Namespace ACCTivateApp.ACCTivate.Documents
#Region "SalesOrder class"

    ''' <summary>
    ''' Defines a Sales Order.
    ''' </summary>
    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged, IBusinessLogicObject, ACCTivateAppInterfaces.ISalesOrder


#Region " Datalayer interface "
        ''' <summary>
        ''' The getter converts the stored customer and location GUID strings to database GUIDs and
        ''' resolves the location ID. The setter does the reverse using the current GUIDCustomer, so
        ''' the customer must be assigned before a ship-to ID. Concatenating with "" turns a Nothing
        ''' result into an empty string.
        ''' </summary>
        Public Property ShipToID As String
            Get
                Return Customer.GetLocationIDFromGUIDCustomerAndGUIDLocation(Session, StringToDBGUID(dl.GUIDCustomer), StringToDBGUID(dl.GUIDLocation))
            End Get
            Set(value As String)
                ShipToPK = DBGUIDToString(Customer.GetGUIDLocationFromGUIDCustomerAndLocationID(Session, GUIDCustomer, value)) & ""
            End Set
        End Property
        ''' <summary>
        ''' Nothing happens when the flag already has the requested value. Only turning the flag off
        ''' has a side effect: SetDefaultsFromShipToRecord(False) rewrites the ship-to fields from
        ''' the customer's ship-to record. Turning it on only stores True.
        ''' </summary>
        Public Property ShipToOverride As Boolean
            Get
                Return dl.ShipToOverride
            End Get
            Set(value As Boolean)
                If value <> dl.ShipToOverride Then
                    dl.ShipToOverride = value
                    If Not dl.ShipToOverride Then SetDefaultsFromShipToRecord(False)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Editing the description marks the ship-to block as overridden. Assigning the same text
        ''' again leaves both the field and the flag untouched.
        ''' </summary>
        Public Property ShipToDescription As String
            Get
                Return dl.ShipToDescription
            End Get
            Set(value As String)
                If value <> dl.ShipToDescription Then
                    ShipToOverride = True
                    dl.ShipToDescription = value
                End If
            End Set
        End Property
        Public Property ShipToAttention As String
            Get
                Return dl.ShipToAttn
            End Get
            Set(value As String)
                If value <> dl.ShipToAttn Then
                    ShipToOverride = True
                    dl.ShipToAttn = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Each read builds a new wrapper bound to this order instead of returning a cached one, so
        ''' two reads yield distinct objects over the same data.
        ''' </summary>
        Public ReadOnly Property ShipToAddress As SalesOrderShipToAddress
            Get
                Return New SalesOrderShipToAddress(Me)
            End Get
        End Property
        ''' <summary>
        ''' Hands the same wrapper to ISalesOrder callers, typed as IAddressBase.
        ''' </summary>
        Private ReadOnly Property OFSAddress As ACCTivateAppInterfaces.IAddressBase Implements ACCTivateAppInterfaces.ISalesOrder.ShipToAddress
            Get
                Return ShipToAddress
            End Get
        End Property

        ''' <summary>
        ''' Through ShipToCountry, every address-line setter follows the same pattern when the value
        ''' differs. It marks ordered amounts invalid, sets ShipToOverride, then stores the value.
        ''' Description and attention edits set only the override, not the invalidation.
        ''' </summary>
        Public Property ShipToAddress1 As String
            Get
                Return dl.ShipToAddress1
            End Get
            Set(value As String)
                If value <> dl.ShipToAddress1 Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToAddress1 = value
                End If
            End Set
        End Property
        Public Property ShipToAddress2 As String
            Get
                Return dl.ShipToAddress2
            End Get
            Set(value As String)
                If value <> dl.ShipToAddress2 Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToAddress2 = value
                End If
            End Set
        End Property
        Public Property ShipToAddress3 As String
            Get
                Return dl.ShipToAddress3
            End Get
            Set(value As String)
                If value <> dl.ShipToAddress3 Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToAddress3 = value
                End If
            End Set
        End Property
        Public Property ShipToAddress4 As String
            Get
                Return dl.ShipToAddress4
            End Get
            Set(value As String)
                If value <> dl.ShipToAddress4 Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToAddress4 = value
                End If
            End Set
        End Property
        Public Property ShipToCity As String
            Get
                Return dl.ShipToCity
            End Get
            Set(value As String)
                If value <> dl.ShipToCity Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToCity = value
                End If
            End Set
        End Property
        Public Property ShipToState As String
            Get
                Return dl.ShipToState
            End Get
            Set(value As String)
                If value <> dl.ShipToState Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToState = value
                End If
            End Set
        End Property
        Public Property ShipToZip As String
            Get
                Return dl.ShipToZip
            End Get
            Set(value As String)
                If value <> dl.ShipToZip Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToZip = value
                End If
            End Set
        End Property
        Public Property ShipToCountry As String
            Get
                Return dl.ShipToCountry
            End Get
            Set(value As String)
                If value <> dl.ShipToCountry Then
                    OrderedAmountsInvalidated = True
                    ShipToOverride = True
                    dl.ShipToCountry = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Clearing the sold-to override calls the same SetDefaultsFromShipToRecord(False) routine
        ''' that the ship-to override uses. Setting it to True only stores the flag.
        ''' </summary>
        Public Property SoldToOverride As Boolean
            Get
                Return dl.SoldToOverride
            End Get
            Set(value As Boolean)
                If value <> dl.SoldToOverride Then
                    dl.SoldToOverride = value
                    If Not dl.SoldToOverride Then SetDefaultsFromShipToRecord(False)
                End If
            End Set
        End Property
        ''' <summary>
        ''' A changed name switches the sold-to block to overridden before storing the value.
        ''' </summary>
        Public Property SoldToName As String
            Get
                Return dl.SoldToName
            End Get
            Set(value As String)
                If value <> dl.SoldToName Then
                    SoldToOverride = True
                    dl.SoldToName = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Like ShipToAddress, this builds a new wrapper over this order on every read.
        ''' </summary>
        Public ReadOnly Property SoldToAddress As SalesOrderSoldToAddress
            Get
                Return New SalesOrderSoldToAddress(Me)
            End Get
        End Property
        ''' <summary>
        ''' Exposes the sold-to wrapper to ISalesOrder as IAddressBase.
        ''' </summary>
        Private ReadOnly Property OFSAddressS As ACCTivateAppInterfaces.IAddressBase Implements ACCTivateAppInterfaces.ISalesOrder.SoldToAddress
            Get
                Return SoldToAddress
            End Get
        End Property

        ''' <summary>
        ''' Sold-to line setters, through SoldToCountry, set SoldToOverride on change. Unlike the
        ''' ship-to lines, they never set OrderedAmountsInvalidated.
        ''' </summary>
        Public Property SoldToAddress1 As String
            Get
                Return dl.SoldToAddress1
            End Get
            Set(value As String)
                If value <> dl.SoldToAddress1 Then
                    SoldToOverride = True
                    dl.SoldToAddress1 = value
                End If
            End Set
        End Property
        Public Property SoldToAddress2 As String
            Get
                Return dl.SoldToAddress2
            End Get
            Set(value As String)
                If value <> dl.SoldToAddress2 Then
                    SoldToOverride = True
                    dl.SoldToAddress2 = value
                End If
            End Set
        End Property
        Public Property SoldToAddress3 As String
            Get
                Return dl.SoldToAddress3
            End Get
            Set(value As String)
                If value <> dl.SoldToAddress3 Then
                    SoldToOverride = True
                    dl.SoldToAddress3 = value
                End If
            End Set
        End Property
        Public Property SoldToAddress4 As String
            Get
                Return dl.SoldToAddress4
            End Get
            Set(value As String)
                If value <> dl.SoldToAddress4 Then
                    SoldToOverride = True
                    dl.SoldToAddress4 = value
                End If
            End Set
        End Property
        Public Property SoldToCity As String
            Get
                Return dl.SoldToCity
            End Get
            Set(value As String)
                If value <> dl.SoldToCity Then
                    SoldToOverride = True
                    dl.SoldToCity = value
                End If
            End Set
        End Property
        Public Property SoldToState As String
            Get
                Return dl.SoldToState
            End Get
            Set(value As String)
                If value <> dl.SoldToState Then
                    SoldToOverride = True
                    dl.SoldToState = value
                End If
            End Set
        End Property
        Public Property SoldToZip As String
            Get
                Return dl.SoldToZip
            End Get
            Set(value As String)
                If value <> dl.SoldToZip Then
                    SoldToOverride = True
                    dl.SoldToZip = value
                End If
            End Set
        End Property
        Public Property SoldToCountry As String
            Get
                Return dl.SoldToCountry
            End Get
            Set(value As String)
                If value <> dl.SoldToCountry Then
                    SoldToOverride = True
                    dl.SoldToCountry = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The contact, comment and instruction properties below store values directly, with no
        ''' change check and no override or invalidation flags.
        ''' </summary>
        Public Property ContactName As String
            Get
                Return dl.ContactName
            End Get
            Set(ByVal value As String)
                dl.ContactName = value
            End Set
        End Property
        Public Property ContactEMailAddress As String
            Get
                Return dl.ContactEMailAddress
            End Get
            Set(ByVal value As String)
                dl.ContactEMailAddress = value
            End Set
        End Property
        Public Property ContactFax As String
            Get
                Return dl.ContactFax
            End Get
            Set(ByVal value As String)
                dl.ContactFax = value
            End Set
        End Property
        Public Property ContactPhoneNumber As String
            Get
                Return dl.ContactPhoneNumber
            End Get
            Set(ByVal value As String)
                dl.ContactPhoneNumber = value
            End Set
        End Property
        Public Property Comment As String
            Get
                Return dl.Comment
            End Get
            Set(ByVal value As String)
                dl.Comment = value
            End Set
        End Property
        Public Property ShippingInstructions As String
            Get
                Return dl.ShippingInstructions
            End Get
            Set(ByVal value As String)
                dl.ShippingInstructions = value
            End Set
        End Property
        ''' <summary>
        ''' Special instructions
        ''' </summary>
        Public Property SpecialInstructions As String
            Get
                Return dl.SpecialInstructions
            End Get
            Set(ByVal value As String)
                dl.SpecialInstructions = value
            End Set
        End Property
        ''' <summary>
        ''' Indicates whether tax is included in income amounts or not.
        ''' </summary>
        Public Property TaxIncluded As Boolean
            Get
                Return dl.TaxIncluded
            End Get
            Set(ByVal value As Boolean)
                ' Stores only on change and, unlike the tax code and category setters, does not
                ' mark ordered amounts invalid.
                If value <> dl.TaxIncluded Then
                    dl.TaxIncluded = value
                End If
            End Set
        End Property
        Public ReadOnly Property HasInvoices As Boolean
            Get
                ' An empty GUIDOrder short-circuits to False without querying.
                If ObjectExtensions.IsEmpty(GUIDOrder) Then Return False
                ' Checks tbInvoice for any row of this order whose Type is not 'R'. The order GUID
                ' is quoted into the WHERE text with DBQuote rather than passed as a parameter.
                Return TableHasRecords(m_Session, "tbInvoice", ObjectExtensions.FormatWith("WHERE [GUIDOrder]={0} AND [Type]<>'R'", ObjectExtensions.DBQuote(GUIDOrder, False)))
            End Get
        End Property
        ''' <summary>
        ''' The setter never writes dl.Taxable itself. It selects the company's default taxable or
        ''' non-taxable tax code, and the GUIDTaxCode setter then copies that code's Taxable column.
        ''' Reading Taxable back therefore reflects the chosen code. If the DefaultTaxableTaxCode
        ''' option is empty, GUIDTaxCode becomes "" and Taxable ends up False. If the option names a
        ''' missing code, a warning exception is thrown.
        ''' </summary>
        Public Property Taxable As Boolean
            Get
                Return dl.Taxable
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    GUIDTaxCode = Session.Company.GetOptionStr("Inventory", "DefaultTaxableTaxCode")
                Else
                    GUIDTaxCode = Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")
                End If
            End Set
        End Property
        ''' <summary>Sets the tax attributes of the order based on tax code and tax category defaults, but doesn't reset any existing tax codes on the order's details. This is used during conversion only.</summary>
        Friend Sub SetTaxableWithoutResettingTaxCodesOnDetails()
            ' The shown body only assigns Taxable, which changes the order-level tax code; it
            ' makes no reference to detail lines.
            Taxable = True
        End Sub
        ''' <summary>
        ''' Setting a category loads its CategoryData and stores percentages scaled by 100. For
        ''' example, a SalesTaxPercent of 0.0825 becomes a TaxPct of 8.25. There is no change check,
        ''' so every assignment reloads the percents, invalidates ordered amounts and rebuilds
        ''' TaxPercentText after both percents are in place.
        ''' </summary>
        Public Property TaxCategoryPK As String
            Get
                Return dl.GUIDTaxCategory
            End Get
            Set(value As String)
                Dim tc As New ACCTivate.Tax.CategoryData(Session, value, Nothing, Nothing)
                dl.GUIDTaxCategory = value
                dl.TaxPct = tc.SalesTaxPercent * 100
                dl.FrtTaxPct = tc.FrtSalesTaxPercent * 100
                OrderedAmountsInvalidated = True
                UpdateTaxPercentText()
            End Set
        End Property
        ''' <summary>
        ''' Converts between the category ID and its GUID. Assignments are routed through
        ''' TaxCategoryPK so that the percents and display text are reloaded.
        ''' </summary>
        Public Property TaxCategoryID As String
            Get
                Return GetTaxCategoryIDFromGUIDTaxCategory(Session, dl.GUIDTaxCategory)
            End Get
            Set(value As String)
                TaxCategoryPK = GetGUIDTaxCategoryFromTaxCategoryID(Session, value)
            End Set
        End Property
        ''' <summary>
        ''' Alias for TaxCategoryPK; setting it runs the same reload.
        ''' </summary>
        Public Property GUIDTaxCategory As String
            Get
                Return dl.GUIDTaxCategory
            End Get
            Set(value As String)
                TaxCategoryPK = value
            End Set
        End Property
        ''' <summary>
        ''' OrderedAmountsInvalidated is set before validation, so it stays set even when an unknown
        ''' code throws and dl is left unchanged.
        ''' </summary>
        Public Property GUIDTaxCode As String
            Get
                Return dl.GUIDTaxCode
            End Get
            Set(value As String)
                OrderedAmountsInvalidated = True
                ' A non-empty GUID must match a company tax code, whose Taxable column then drives
                ' dl.Taxable. An empty GUID clears the code and forces the order to non-taxable.
                If value <> "" Then
                    Dim tc As DataRow = Session.Company.GetTaxCodeFromGUIDTaxCode(value)
                    If Not tc Is Nothing Then
                        dl.GUIDTaxCode = value
                        dl.Taxable = CBool(tc("Taxable"))
                    Else
                        Throw New ACCTivateWarningException("Tax code not found")
                    End If
                Else
                    dl.GUIDTaxCode = value
                    dl.Taxable = False
                End If
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the code's Name, or "" when the stored GUID matches no row. The
        ''' setter resolves a name to its GUID and throws on an unknown name. It then assigns
        ''' through GUIDTaxCode so that Taxable and invalidation follow.
        ''' </summary>
        Public Property TaxCode As String
            Get
                Dim tc As DataRow = Session.Company.GetTaxCodeFromGUIDTaxCode(dl.GUIDTaxCode)
                If Not tc Is Nothing Then Return CStr(tc("Name"))
                Return ""
            End Get
            Set(value As String)
                Dim tc As DataRow = Session.Company.GetTaxCodeFromName(value)
                If tc Is Nothing Then Throw New ACCTivateWarningException("Unknown tax code '" & value & "'")
                GUIDTaxCode = DBGUIDToString(tc("GUIDTaxCode")) & ""
            End Set
        End Property
        ''' <summary>
        ''' Alias for GUIDTaxCode using the primary-key naming.
        ''' </summary>
        Public Property TaxCodePK As String
            Get
                Return dl.GUIDTaxCode
            End Get
            Set(value As String)
                GUIDTaxCode = value
            End Set
        End Property
        ''' <summary>
        ''' Invoiced Discount Amount
        ''' </summary>
        Public Property DiscountAmount As Decimal
            Get
                ' The setter records the amount and switches DiscountType to "$".
                ' InvoiceDiscountPercent switches it to "%", so whichever of the two was assigned
                ' last determines the discount type.
                Return CDec(dl.DiscountAmount)
            End Get
            Set(ByVal value As Decimal)
                OrderedAmountsInvalidated = True
                dl.DiscountAmount = value
                dl.DiscountType = "$"
            End Set
        End Property
        ''' <summary>
        ''' Presents DiscountAmount to ISalesOrder callers, marshalled as COM Currency.
        ''' </summary>
        Private Property DiscountAmountNC As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.DiscountAmount
            Get
                Return DiscountAmount
            End Get
            Set(ByVal value As Decimal)
                DiscountAmount = value
            End Set
        End Property
        Public Property InvoiceDiscountPercent As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.InvoiceDiscountPct)
            End Get
            Set(ByVal value As Decimal)
                ' Besides the stored percent, the value is kept as a Double in
                ' OrderDiscountPctUnrounded, and DiscountType becomes "%".
                OrderedAmountsInvalidated = True
                dl.InvoiceDiscountPct = value
                OrderDiscountPctUnrounded = CDbl(value)
                dl.DiscountType = "%"
            End Set
        End Property
        ''' <summary>Dollar value of shipping charges waiting to be added to a new invoice (you can read this via PendingShippingCharges and set it via SetPendingShippingCharges())</summary>
        Public Property PendingShippingCharges As Object
            Get
                ' Typed as Object, so whatever is stored, including Nothing or DBNull, is passed
                ' through unchanged.
                Return dl.PendingShippingCharges
            End Get
            Set(value As Object)
                dl.PendingShippingCharges = value
            End Set
        End Property
        ''' <summary>
        ''' ISalesOrder sees this value as read-only and changes it only through
        ''' SetPendingShippingCharges.
        ''' </summary>
        Private ReadOnly Property PendingShippingChargesNC As Object Implements ACCTivateAppInterfaces.ISalesOrder.PendingShippingCharges
            Get
                Return PendingShippingCharges
            End Get
        End Property
        Private Sub SetPendingShippingCharges(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetPendingShippingCharges
            PendingShippingCharges = Value
        End Sub

        ''' <summary>
        ''' Shadows hides any inherited ShipVia. A recognized ship-via stores the row's own ShipVia
        ''' text and overwrites Carrier and CarrierService with that row's defaults. An unrecognized
        ''' value is stored as given and clears both. Assign ShipVia before Carrier or
        ''' CarrierService, or they will be replaced.
        ''' </summary>
        Public Shadows Property ShipVia As String
            Get
                Return dl.ShipVia
            End Get
            Set(ByVal value As String)

                ' Looks up the ship-via row through the user's company.
                Dim shiprow As DataRow : shiprow = Session.User.Company.GetShipViaRowFromShipVia(value)
                If Not shiprow Is Nothing Then

                    dl.ShipVia = shiprow("ShipVia") & ""

                    'set carrier and service from ship via defaults
                    Me.Carrier = shiprow("DefaultCarrier") & ""
                    Me.CarrierService = shiprow("DefaultCarrierService") & ""

                Else
                    dl.ShipVia = value
                    Me.Carrier = ""
                    Me.CarrierService = ""
                End If

            End Set
        End Property
        ''' <summary>
        ''' Carrier and CarrierService are plain stores, but the ShipVia setter overwrites them.
        ''' </summary>
        Public Shadows Property Carrier As String
            Get
                Return dl.Carrier
            End Get
            Set(ByVal value As String)
                dl.Carrier = value
            End Set
        End Property
        Public Shadows Property CarrierService As String
            Get
                Return dl.CarrierService
            End Get
            Set(ByVal value As String)
                dl.CarrierService = value
            End Set
        End Property
        Public Shadows Property FOB As String
            Get
                Return dl.FOB
            End Get
            Set(ByVal value As String)
                dl.FOB = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as Object. The setter refreshes TaxPercentText but, unlike TaxCategoryPK, does
        ''' not set OrderedAmountsInvalidated.
        ''' </summary>
        Public Property TaxPercent As Object
            Get
                Return dl.TaxPct
            End Get
            Set(value As Object)
                dl.TaxPct = value
                UpdateTaxPercentText()
            End Set
        End Property
        Private ReadOnly Property TaxPercentNC As Object Implements ACCTivateAppInterfaces.ISalesOrder.TaxPercent
            Get
                Return TaxPercent
            End Get
        End Property
        ''' <summary>
        ''' Interface write path for TaxPercent; it goes through the property so the display text is
        ''' rebuilt.
        ''' </summary>
        Private Sub SetTaxPercent(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetTaxPercent
            TaxPercent = Value
        End Sub
        ''' <summary>
        ''' The text is built from dl.Taxable and the two stored percents, using the "0.00##" format
        ''' (two to four decimals).
        ''' </summary>
        Private Sub UpdateTaxPercentText()
            ' A non-taxable order shows no text. When the freight rate is zero or matches the
            ' sales rate, only one rate is shown: 8.25 with 0 gives "8.25%". Different rates are
            ' joined: 8.25 with 5 gives "8.25% / 5.00%", and 8.125 keeps three decimals as
            ' "8.125%".
            If Not dl.Taxable Then
                dl.TaxPercentText = ""
            ElseIf dl.TaxPct = dl.FrtTaxPct OrElse dl.FrtTaxPct = 0 Then
                dl.TaxPercentText = Format(dl.TaxPct, "0.00##") & "%"
            Else
                dl.TaxPercentText = Format(dl.TaxPct, "0.00##") & "% / " & Format(dl.FrtTaxPct, "0.00##") & "%"
            End If
        End Sub
        ''' <summary>Displayable text indicating state of taxes</summary>
        Public ReadOnly Property TaxPercentText As String
            Get
                Return dl.TaxPercentText
            End Get
        End Property
        ''' <summary>
        ''' Discount Available
        ''' </summary>
        Public ReadOnly Property SchedTermsDiscountAvailable As Object
            Get
                Return dl.SchedTermsDiscountAvailable
            End Get
        End Property
        ''' <summary>
        ''' Text that drives displayable text describing Terms.
        ''' </summary>
        Public ReadOnly Property TermsDescription As String
            Get
                Return dl.TermsDescription
            End Get
        End Property
        ''' <summary>
        ''' Freight rate stored as Object; each change rebuilds TaxPercentText, which may switch
        ''' between the one-rate and two-rate forms.
        ''' </summary>
        Public Property FreightTaxPercent As Object
            Get
                Return dl.FrtTaxPct
            End Get
            Set(value As Object)
                dl.FrtTaxPct = value
                UpdateTaxPercentText()
            End Set
        End Property
        Private ReadOnly Property FreightTaxPercentNC As Object Implements ACCTivateAppInterfaces.ISalesOrder.FreightTaxPercent
            Get
                Return FreightTaxPercent
            End Get
        End Property
        ''' <summary>
        ''' Interface write path that goes through FreightTaxPercent so the display text stays in
        ''' step.
        ''' </summary>
        Private Sub SetFreightTaxPercent(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetFreightTaxPercent
            FreightTaxPercent = Value
        End Sub

        ''' <summary>
        ''' The value before tax and freight is added.
        ''' </summary>
        Public ReadOnly Property SchedSubTotal As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.SchedSubTotal)
            End Get
        End Property
        ''' <summary>
        ''' Scheduled Discount Amount
        ''' </summary>
        Public ReadOnly Property SchedDiscountAmount As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.SchedDiscountAmount)
            End Get
        End Property
        ''' <summary>
        ''' Scheduled Sales Tax
        ''' </summary>
        Public ReadOnly Property SchedSalesTax As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.SchedSalesTax)
            End Get
        End Property
        ''' <summary>
        ''' Scheduled Shipping Charge
        ''' </summary>
        Public Property SchedShippingCharge As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.SchedShippingCharge)
            End Get
            Set(ByVal Value As Decimal)
                dl.SchedShippingCharge = Value
            End Set
        End Property
        ''' <summary>
        '''  Scheduled Total Amount Invoiced (Dollars).
        ''' </summary>
        Public ReadOnly Property SchedTotalAmount As <MarshalAs(UnmanagedType.Currency)> Decimal
            Get
                Return CDec(dl.SchedTotalAmount)
            End Get
        End Property
        ''' <summary>
        ''' Read-only here. The numeric code is derived by the GUIDPaymentMethod setter, never
        ''' assigned directly.
        ''' </summary>
        Public ReadOnly Property MethodOfPayment As Object
            Get
                Return dl.MethodOfPayment
            End Get
        End Property
        Private ReadOnly Property MethodOfPaymentNC As Object Implements ACCTivateAppInterfaces.ISalesOrder.MethodOfPayment
            Get
                Return MethodOfPayment
            End Get
        End Property
        Private Sub SetMethodOfPayment(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetMethodOfPayment
            ' ISalesOrder callers cannot set this value; the interface setter always throws.
            Throw New NotImplementedException("MethodOfPayment is read-only")
        End Sub
        ''' <summary>
        ''' The GUID is stored before any lookup, so it is kept even when no payment method matches.
        ''' The recordset is closed in Finally, even if reading the name fails.
        ''' </summary>
        Public Property GUIDPaymentMethod As String
            Get
                Return dl.GUIDPaymentMethod
            End Get
            Set(ByVal value As String)
                Dim pm As String = ""
                dl.GUIDPaymentMethod = value
                Dim r As ADODB.Recordset = FindPaymentMethod(Session.User, dl.GUIDPaymentMethod & "")
                Try
                    If Not r.EOF Then pm = CStr(r.Fields("Name").Value)
                Finally
                    r.Close()
                End Try
                ' The name is compared case-insensitively through LCase. "Check" maps to 0 and
                ' "cash" to 2. Any other name, including "" for an empty or unmatched GUID, maps
                ' to 1.
                Select Case LCase(pm)
                    Case "check" : dl.MethodOfPayment = 0
                    Case "cash" : dl.MethodOfPayment = 2
                    Case Else : dl.MethodOfPayment = 1
                End Select
            End Set
        End Property
        ''' <summary>
        ''' The getter reads the method's Name with a parameterized query and returns "" when no
        ''' GUID is stored.
        ''' </summary>
        Public Property PaymentMethod As String
            Get
                If dl.GUIDPaymentMethod <> "" Then
                    Dim cmd As New SqlClient.SqlCommand("SELECT Name FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                    cmd.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(dl.GUIDPaymentMethod)
                    Return CStr(Session.Connections.ReturnValue(cmd, "Name"))
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' A GUID-shaped value is checked against GUIDPaymentMethod, and anything else is
                ' matched by Name. An empty result throws a warning. A match is assigned through
                ' GUIDPaymentMethod so that MethodOfPayment is recomputed. Assigning "" clears the
                ' method, which sets MethodOfPayment to 1.
                If value <> "" Then
                    Dim cmd As SqlClient.SqlCommand
                    If IsGUID(value) Then
                        cmd = New SqlClient.SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                        cmd.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = value
                    Else
                        cmd = New SqlClient.SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE Name = @Name")
                        cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = value
                    End If
                    Dim g As String : g = DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDPaymentMethod")) & ""
                    If g = "" Then Throw New ACCTivateWarningException("Unknown payment method '" & value & "'")
                    GUIDPaymentMethod = g
                Else
                    GUIDPaymentMethod = ""
                End If
            End Set
        End Property
        ''' <summary>
        ''' Plain pass-through of the check number, with no validation against the payment method.
        ''' </summary>
        Public Property CheckNumber As String
            Get
                Return dl.CheckNo
            End Get
            Set(ByVal value As String)
                dl.CheckNo = value
            End Set
        End Property

#End Region

    End Class
#End Region

End Namespace
