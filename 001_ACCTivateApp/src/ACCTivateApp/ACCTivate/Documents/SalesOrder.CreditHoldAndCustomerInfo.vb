' Exposes a sales order's payment, totals, credit approval, hold, print, EDI and customer-derived
' values, mostly by reading or writing fields of the backing row m_Row. Customer-side values come
' from a CustomerRecords bundle of ADODB recordsets that OpenCustomerRecords opens and
' GetCurrentCustomerRecords caches on first use, so customer notes, currency, stored card data and
' contacts all read from one lazily loaded set. Many interface members are private shims that
' forward to the public properties or take Object arguments for the typed fields. Setters for
' sales tax and hold release run Recompute or RecheckHoldStatus, so derived totals and hold state
' follow each change.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged
        Implements IBusinessLogicObject
        Implements ACCTivateAppInterfaces.ISalesOrder

#Region "Public Properties"

#Region "Fields from Cust Credit Card Info"
        ' ************************************************************************
        ' Sets a customer's credit card number in Credit Card Security
        ' ************************************************************************
        Public Property CreditCardNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditCardNumber
            Get
                ' The card number is kept encrypted in the record and decrypted on each read. Any
                ' other payment category keeps its number (a check number) in CheckNo.
                If PaymentCategory = PayCategory.tbiCreditCard Then
                    ' PaymentCategory is checked on every read, not when the value was stored, so
                    ' the getter follows the current category. For example, if a card number is
                    ' set while the category is credit card and the category is then changed, this
                    ' getter returns CheckNo, which holds the masked card rather than the full
                    ' number.
                    Return Session.Company.DecryptCreditCardNumber(m_Row.CCNumber)
                End If
                Return m_Row.CheckNo
            End Get
            Set(ByVal Value As String)
                ' Appending an empty string turns Nothing into an empty string before it is
                ' encrypted, masked or stored.
                Value = Value & ""
                If PaymentCategory = PayCategory.tbiCreditCard Then
                    ' The full number is kept only in encrypted form in CCNumber, while CheckNo
                    ' receives a masked copy that can be displayed without decryption.
                    m_Row.CCNumber = Session.Company.EncryptCreditCardNumber(Value)
                    m_Row.CheckNo = ACCTivate.Common.MaskCCNumber(Value)
                Else
                    ' For other categories any earlier encrypted card number is cleared, so a card
                    ' entered before the category changed does not stay in the row, and the value
                    ' goes to CheckNo unmasked.
                    m_Row.CCNumber = ""
                    m_Row.CheckNo = Value
                End If
            End Set
        End Property

        ' ************************************************************************
        ' Return or sets a customer's credit card expiration date in Credit Card Security
        ' ************************************************************************
        Public Property CreditCardExpirationDate() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditCardExpirationDate
            Get
                Return m_Row.CCExpDate
            End Get
            Set(ByVal Value As String)
                m_Row.CCExpDate = Value
            End Set
        End Property

        ' ************************************************************************
        ' Return or sets a customer's credit card name in Credit Card Security
        ' ************************************************************************
        Public Property CreditCardName() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditCardName
            Get
                Return m_Row.CCName
            End Get
            Set(ByVal Value As String)
                m_Row.CCName = Value
            End Set
        End Property

        ' ************************************************************************
        ' Returns or sets the Credit Address from the Credit Card Security screen.
        ' ************************************************************************
        Public Property CreditCardAddress() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditCardAddress
            Get
                Return m_Row.CCAddress
            End Get
            Set(ByVal Value As String)
                m_Row.CCAddress = Value
            End Set
        End Property

        ' ************************************************************************
        ' Returns or Sets the Credit Postal Code from the Credit Card Security screen.
        ' ************************************************************************
        Public Property CreditCardPostalCode() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditCardPostalCode
            Get
                Return m_Row.CCPostalCode
            End Get
            Set(ByVal Value As String)
                m_Row.CCPostalCode = Value
            End Set
        End Property

        ' ************************************************************************
        ' Returns the total amount paid for the order.
        ' ************************************************************************
        Public Property AmtPaid() As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.AmtPaid
            Get
                Return m_Row.AmtPaid
            End Get
            Set(ByVal Value As Decimal)
                ' Rounding to two places keeps the stored amount at cent precision, so 12.3456 is
                ' stored as 12.35.
                m_Row.AmtPaid = SymArithRound(Value, 2)
            End Set
        End Property

        ''' <summary>
        ''' Interface entry that takes an Object: DBNull or Nothing store Nothing in the row, and
        ''' any other value is rounded to two places as in the AmtPaid setter.
        ''' </summary>
        Private Sub Interface_SetAmtPaid(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetAmtPaid
            m_Row.AmtPaid = If(Not IsDBNull(Value) AndAlso Value IsNot Nothing, SymArithRound(Value, 2), Nothing)
        End Sub
#End Region ' Fields from Cust Credit Card Info

#Region "Sales Order Totals from Invoice screen"

        ' ************************************************************************
        ' Returns the total amount of the sales order
        ' ************************************************************************
        Public ReadOnly Property TotalAmount() As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.TotalAmount
            Get
                Return m_Row.TotalAmount
            End Get
        End Property

        ' ************************************************************************
        ' Returns or sets the sub total amount of the sales order
        ' ************************************************************************
        Public Property SubTotal() As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.SubTotal
            Get
                Return m_Row.SubTotal
            End Get
            Set(ByVal Value As Decimal)
                ' Unlike SalesTax, the subtotal is stored as given, with no rounding and no
                ' recompute.
                m_Row.SubTotal = Value
            End Set
        End Property

        Public Property SalesTax() As <MarshalAs(UnmanagedType.Currency)> Decimal Implements ACCTivateAppInterfaces.ISalesOrder.SalesTax
            Get
                Return m_Row.SalesTax
            End Get
            Set(ByVal Value As Decimal)
                ' The incoming tax is rounded before it is compared. For example, if the computed
                ' tax is 7.50 and 7.504 is assigned, it rounds to 7.50, matches, and nothing
                ' changes. Assigning 8 differs, so it is stored, scheduled amounts are flagged as
                ' invalid, and the order is recomputed again so the totals include the new tax.
                Value = SymArithRound(Value, 2)
                ' Recompute first so m_Row.SalesTax holds the currently computed tax. Without this
                ' the comparison could run against a stale figure.
                Recompute(False)
                If m_Row.SalesTax <> Value Then
                    m_Row.SalesTax = Value
                    ScheduledAmountsInvalidated = True
                    Recompute(False)
                End If
            End Set
        End Property

#End Region

#Region "Credit Approval Info"
        Public Property CreditApprovedBy() As String Implements ACCTivateAppInterfaces.ISalesOrder.CreditApprovedBy
            Get
                Return m_Row.CreditApprovedBy
            End Get
            Set(ByVal Value As String)
                m_Row.CreditApprovedBy = Value
            End Set
        End Property

        ''' <summary>
        ''' Typed Object and passed to and from the row with no conversion, so a missing approval
        ''' date reaches callers in whatever form the row holds it.
        ''' </summary>
        Public Property CreditApprovalDate() As Object
            Get
                Return m_Row.CreditApprovalDate
            End Get
            Set(ByVal Value As Object)
                m_Row.CreditApprovalDate = Value
            End Set
        End Property

        ''' <summary>
        ''' The interface exposes a read-only property plus a separate setter method, and both go
        ''' through the public CreditApprovalDate property.
        ''' </summary>
        Private ReadOnly Property Interface_CreditApprovalDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.CreditApprovalDate
            Get
                Return CreditApprovalDate
            End Get
        End Property

        Private Sub Interface_SetCreditApprovalDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetCreditApprovalDate
            CreditApprovalDate = Value
        End Sub
#End Region

#Region "Hold Info"

        Public Property ManualHold() As Boolean Implements ISalesOrder.ManualHold
            Get
                Return m_Row.ManualHold
            End Get
            Set(ByVal Value As Boolean)
                ' ManualHold is stored directly. Unlike the two release fields below, setting it
                ' does not call RecheckHoldStatus.
                m_Row.ManualHold = Value
            End Set
        End Property

        Public Property HoldReleasedBy() As String Implements ISalesOrder.HoldReleasedBy
            Get
                Return m_Row.HoldReleasedBy
            End Get
            Set(ByVal Value As String)
                ' Hold status is rechecked right after each release field is stored. Setting both
                ' the releaser and the date runs two rechecks, and the first one sees the new name
                ' alongside the old date.
                m_Row.HoldReleasedBy = Value
                RecheckHoldStatus()
            End Set
        End Property

        ''' <summary>
        ''' Shadows hides any inherited member with this name, so code that holds the object typed
        ''' as SalesOrder gets this row-backed version.
        ''' </summary>
        Public Shadows Property HoldReleasedDate() As Object
            Get
                Return m_Row.HoldReleasedDate
            End Get
            Set(ByVal Value As Object)
                m_Row.HoldReleasedDate = Value
                RecheckHoldStatus()
            End Set
        End Property

        Private ReadOnly Property Interface_HoldReleasedDate() As Object Implements ACCTivateAppInterfaces.ISalesOrder.HoldReleasedDate
            Get
                Return HoldReleasedDate
            End Get
        End Property

        Private Sub Interface_SetHoldReleasedDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetHoldReleasedDate
            HoldReleasedDate = Value
        End Sub

#End Region

#Region "Print IO Info"

        Public Property PickTicketPrinted() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.PickTicketPrinted
            Get
                Return m_Row.PickTicketPrinted
            End Get
            Set(value As Boolean)
                ' The print flags are stored straight in the row with no side effects.
                m_Row.PickTicketPrinted = value
            End Set
        End Property

        Public Property ShippingDocumentPrinted() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.ShippingDocumentPrinted
            Get
                Return m_Row.ShippingDocumentPrinted
            End Get
            Set(value As Boolean)
                m_Row.ShippingDocumentPrinted = value
            End Set
        End Property

#End Region

#Region "Customer Information"

        Public ReadOnly Property GUIDCurrency() As String Implements ACCTivateAppInterfaces.ISalesOrder.GUIDCurrency
            Get
                ' Each read goes through GetCurrentCustomerRecords, which opens the customer
                ' records on first use. The company's home currency GUID is the fallback value,
                ' and appending an empty string turns a Nothing result into an empty string.
                Return ACCTivate.Common.ValueOrDefault(GetCurrentCustomerRecords.rsCustomer, "GUIDCurrency", ACCTivate.Common.ToStringGuid(Session.User.Company.GUIDHomeCurrency)) & ""
            End Get
        End Property

        Public ReadOnly Property CurrencyCode As String
            Get
                ' The currency row is looked up again on every read. A GUID with no matching
                ' currency row yields an empty code instead of an error.
                Dim CurrencyRow As System.Data.DataRow = m_Session.Company.GetCurrencyFromGUIDCurrency(GUIDCurrency)
                Return If(CurrencyRow Is Nothing, "", CurrencyRow("CurrencyCode") & "")
            End Get
        End Property

        Private ReadOnly Property CustomerCurrency As ACCTivateAppInterfaces.ICurrencyType Implements ACCTivateAppInterfaces.ISalesOrder.CustomerCurrency
            Get
                Dim CurrencyRow As System.Data.DataRow = m_Session.Company.GetCurrencyFromGUIDCurrency(GUIDCurrency)
                ' Returns Nothing rather than an empty wrapper when no currency row matches.
                If CurrencyRow Is Nothing Then Return Nothing Else Return New CurrencyType(CurrencyRow)
            End Get
        End Property

        Public ReadOnly Property CustomerComment() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustomerComment
            Get
                ' rsCustomerNotes holds only the Comment and PopupNotes columns of the customer
                ' row, which OpenCustomerRecords selects by the order's GUIDCustomer.
                Return ACCTivate.Common.ValueOrDefault(GetCurrentCustomerRecords.rsCustomerNotes, "Comment", "") & ""
            End Get
        End Property

        Public ReadOnly Property CustomerPopUpNotes() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.CustomerPopUpNotes
            Get
                Return ACCTivate.Common.ValueOrDefault(GetCurrentCustomerRecords.rsCustomerNotes, "PopUpNotes", False)
            End Get
        End Property

        Public ReadOnly Property ShipToComment() As String Implements ACCTivateAppInterfaces.ISalesOrder.ShipToComment
            Get
                ' rsShipToNotes comes from the resolved ship-to location, which is the explicit
                ' ship-to if one is given and otherwise the customer's default.
                Return ACCTivate.Common.ValueOrDefault(GetCurrentCustomerRecords.rsShipToNotes, "Comment", "") & ""
            End Get
        End Property

        Public ReadOnly Property ShipToPopUpNotes() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.ShipToPopUpNotes
            Get
                Return ACCTivate.Common.ValueOrDefault(GetCurrentCustomerRecords.rsShipToNotes, "PopUpNotes", False)
            End Get
        End Property

        ''' <summary>
        ''' Alias for the customer recordset. The stored card fields below are columns of that
        ''' SELECT * row.
        ''' </summary>
        Private ReadOnly Property CustomerCreditCardRS As ADODB.Recordset
            Get
                Return GetCurrentCustomerRecords.rsCustomer
            End Get
        End Property

        Public ReadOnly Property CustCCNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustCCNumber
            Get
                ' The stored card number is read encrypted and decrypted on every access.
                ' CustDisplayCCNumber masks the decrypted result instead of keeping its own copy.
                Dim CCNumber As String = ACCTivate.Common.CStr2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCNumber", ""))
                Return m_Session.Company.DecryptCreditCardNumber(CCNumber)
            End Get
        End Property

        Public ReadOnly Property CustDisplayCCNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustDisplayCCNumber
            Get
                Return ACCTivate.Common.MaskCCNumber(CustCCNumber)
            End Get
        End Property

        Public ReadOnly Property CustCCExpDate() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustCCExpDate
            Get

                ' CDec2 with a -1 fallback marks a month or year that is missing or not numeric. A
                ' date is produced only when both are present. Month 3 is formatted as 03, and Mod
                ' 100 cuts a four-digit year to its last two digits, giving MM/YY.
                Dim Month As Decimal = ACCTivate.Common.CDec2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCExpMonth", ""), -1)
                Dim Year As Decimal = ACCTivate.Common.CDec2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCExpYear", ""), -1)
                If Month <> -1 AndAlso Year <> -1 Then
                    Return Format(Month, "00") & "/" & Format(Year Mod 100, "00")
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property CustCCName() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustCCName
            Get

                Return ACCTivate.Common.CStr2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCName", ""))
            End Get
        End Property

        Public ReadOnly Property CustCCAddress() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustCCAddress
            Get

                Return ACCTivate.Common.CStr2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCAddress", ""))
            End Get
        End Property

        Public ReadOnly Property CustCCZIP() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustCCZIP
            Get

                ' The stored postal code is cut to its first 18 characters.
                Return Left(ACCTivate.Common.CStr2(ACCTivate.Common.ValueOrDefault(CustomerCreditCardRS, "CCPostalCode", "")), 18)
            End Get
        End Property

#End Region

#Region "Invoicing/Shipping Info"

        Public Property InvoiceFormat() As String Implements ACCTivateAppInterfaces.ISalesOrder.InvoiceFormat
            Get
                Return m_Row.InvoiceFormat
            End Get
            Set(ByVal Value As String)
                m_Row.InvoiceFormat = Value
            End Set
        End Property

#End Region

#Region "Number of Packages"

        Public Shadows Property NumberOfPackages() As Object
            Get
                Return m_Row.NumberOfPackages
            End Get
            Set(ByVal Value As Object)
                m_Row.NumberOfPackages = Value
            End Set
        End Property

        Private ReadOnly Property Interface_NumberOfPackages() As Object Implements ACCTivateAppInterfaces.ISalesOrder.NumberOfPackages
            Get
                Return m_Row.NumberOfPackages
            End Get
        End Property

        Private Sub Interface_SetNumberOfPackages(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetNumberOfPackages
            m_Row.NumberOfPackages = Value
        End Sub
#End Region

#Region "EDI Specific Fields"
        ''' <summary>
        ''' Reads only the first row. The default is returned when the table is Nothing or empty, or
        ''' when its first row is marked deleted, because reading a deleted DataRow's current values
        ''' throws. A DBNull column also yields the default, so callers never receive DBNull.
        ''' </summary>
        Private Shared Function GetValueFromTable(Table As DataTable, ColumnName As String, DefaultValue As Object) As Object
            If Table Is Nothing OrElse Table.Rows.Count = 0 OrElse Table.Rows(0).RowState = DataRowState.Deleted Then
                Return DefaultValue
            End If
            If IsDBNull(Table.Rows(0)(ColumnName)) Then
                Return DefaultValue
            End If
            Return Table.Rows(0)(ColumnName)
        End Function

        Public ReadOnly Property EDIStoreNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.EDIStoreNumber
            Get
                ' Appending an empty string keeps the result a String, even for a non-string
                ' column value.
                Return GetValueFromTable(EDIOrdersExTable, "StoreLocation", "") & ""
            End Get
        End Property

        Public ReadOnly Property GUIDPartner() As String Implements ACCTivateAppInterfaces.ISalesOrder.GUIDPartner
            Get
                Return GetValueFromTable(EDIOrdersExTable, "GUIDPartner", "") & ""
            End Get
        End Property

        Public ReadOnly Property Exported940() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.Exported940
            Get
                ' FalseIfNull guards the Boolean conversion on top of the False default from
                ' GetValueFromTable.
                Return FalseIfNull(GetValueFromTable(EDIOrdersExTable, "Exported940", False))
            End Get
        End Property

        Public ReadOnly Property Exported940Date() As Object
            Get
                ' Nothing is the default, so callers can tell an order with no export date from
                ' one that has a date.
                Return GetValueFromTable(EDIOrdersExTable, "Exported940Date", Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Resets the 940 export flags only on the detail lines and their subcomponents. The
        ''' order-level values that Exported940 reads from EDIOrdersExTable are not changed here.
        ''' </summary>
        Public Sub ClearExported940() Implements ACCTivateAppInterfaces.ISalesOrder.ClearExported940
            ClearExported940(SalesOrderDetails)
        End Sub

        ''' <summary>
        ''' The recursion descends through each level of Subcomponents, so nested components at any
        ''' depth are cleared along with their parent line.
        ''' </summary>
        Private Shared Sub ClearExported940(Details As SalesOrderDetails)
            For Each D In Details
                D.Exported940 = False
                D.Exported940Date = Nothing
                ClearExported940(D.Subcomponents)
            Next
        End Sub

        ''' <summary>
        ''' Returns an empty string when there is no additional-information view. Otherwise it finds
        ''' the row keyed by Name and returns its Value column, and appending an empty string turns
        ''' a null value into an empty string.
        ''' </summary>
        Public Function GetEDIValue(Name As String) As String

            Dim MatchedRow As DataRow

            If EDIAdditionalInformationView Is Nothing Then Return ""

            MatchedRow = EDIAdditionalInformationView.FindRow(Name)
            Return MatchedRow.Value(Of String)("Value") & ""

        End Function

        ''' <summary>
        ''' Prefers the fixed amount and falls back to the percentage. For example, Value 0 with
        ''' Percentage 5 returns CStr(5) followed by a percent sign, and Value 12 returns CStr(12)
        ''' no matter what the percentage is. A null or zero amount together with a null or zero
        ''' percentage returns an empty string.
        ''' </summary>
        Public Function GetEDIAllowance(Name As String) As String

            Dim MatchedRow As DataRow
            Dim RawValue As Decimal

            If EDIDiscountsAndChargesView Is Nothing Then Return ""

            MatchedRow = EDIDiscountsAndChargesView.FindRow(Name)
            RawValue = ZeroIfNull(MatchedRow.Value(Of Decimal?)("Value"))
            If RawValue = 0 Then
                RawValue = ZeroIfNull(MatchedRow.Value(Of Decimal?)("Percentage"))
                If RawValue = 0 Then
                    Return ""
                Else
                    Return CStr(RawValue) & "%"
                End If
            End If
            Return CStr(RawValue)


        End Function

#End Region

#Region "CCAuthAmount"
        ''' <summary>
        ''' The authorisation amount lives in this object field, not in m_Row, so nothing in this
        ''' file writes it to the order row.
        ''' </summary>
        Private m_CCAuthAmount As Decimal
        Public Property CCAuthAmount() As Decimal
            Get
                Return m_CCAuthAmount
            End Get
            Set(ByVal Value As Decimal)
                m_CCAuthAmount = Value
            End Set
        End Property
        Private Sub Interface_SetCCAuthAmount(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrder.SetCCAuthAmount
            ' CDec follows Visual Basic conversion rules, so Nothing becomes 0.
            CCAuthAmount = CDec(Value)
        End Sub
        Private Property Interface_CCAuthAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrder.CCAuthAmount
            Get
                Return CCAuthAmount
            End Get
            Set(value As Object)
                CCAuthAmount = CDec(value)
            End Set
        End Property
#End Region

#Region "MailOrder Fields"
        'CC Authorization Time
        Private m_CCAuthTime As Date
        ''' <summary>
        ''' Like the auth amount, the authorisation time and transaction ID are held in object
        ''' fields outside m_Row. The time holds the default Date value until it is assigned.
        ''' </summary>
        Public Property CCAuthTime() As Date
            Get
                Return m_CCAuthTime
            End Get
            Set(ByVal Value As Date)
                m_CCAuthTime = Value
            End Set
        End Property
        'CC Authorization numbers
        Private m_CCAuthTransID As String
        Public Property CCAuthTransID() As String
            Get
                Return m_CCAuthTransID
            End Get
            Set(ByVal Value As String)
                m_CCAuthTransID = Value
            End Set
        End Property
#End Region

#Region "GUIDAgent"

        Public Property CustomerType() As String Implements ACCTivateAppInterfaces.ISalesOrder.CustomerType
            Get
                ' The customer type is resolved on every read from GUIDCustomerType through the
                ' company lookup.
                Return m_Session.Company.GetCustomerTypeFromGUIDCustomer(GUIDCustomerType)
            End Get
            Set(Value As String)
            End Set
        End Property

#End Region

#Region "GUIDRelatedOrder"
        Public Property GUIDRelatedOrder() As String Implements ACCTivateAppInterfaces.ISalesOrder.GUIDRelatedOrder
            Get
                Return m_Row.GUIDRelatedOrder
            End Get
            Set(ByVal Value As String)
                m_Row.GUIDRelatedOrder = Value
            End Set
        End Property

        ''' <summary>
        ''' m_LastGUIDRelatedOrder records the GUID that m_RelatedOrderNumber was looked up for, so
        ''' the database query runs only when the GUID changes.
        ''' </summary>
        Private m_LastGUIDRelatedOrder As String
        Private m_RelatedOrderNumber As String

        Public ReadOnly Property RelatedOrderNumber() As String Implements ACCTivateAppInterfaces.ISalesOrder.RelatedOrderNumber
            Get
                ' Visual Basic's string comparison treats Nothing as equal to an empty string, so
                ' while both the GUID and the cache key are blank no lookup runs and the cached
                ' number is returned unchanged.
                If GUIDRelatedOrder <> m_LastGUIDRelatedOrder Then
                    m_LastGUIDRelatedOrder = GUIDRelatedOrder
                    If GUIDRelatedOrder = "" Then
                        m_RelatedOrderNumber = ""
                    Else
                        ' The order number is fetched with a single-value query against tbOrders,
                        ' with Nothing as the fallback value.
                        m_RelatedOrderNumber = m_Session.Connections.ReturnValue("SELECT OrderNumber FROM tbOrders WHERE GUIDOrder = " & DBQuote(GUIDRelatedOrder, False), Nothing)
                    End If
                End If
                Return m_RelatedOrderNumber
            End Get

        End Property

#End Region

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Uses the order's current CustomerPK and ShipToPK.
        ''' </summary>
        Private Function OpenCustomerRecords() As CustomerRecords
            Return OpenCustomerRecords(CustomerPK, ShipToPK)
        End Function

        Friend Function OpenShipInfoRS() As ADODB.Recordset
            Return OpenShipInfoRS(CustomerPK, ShipToPK)

        End Function

        ''' <summary>
        ''' With no customer the WHERE clause is 1=0, which returns an empty recordset that still
        ''' has the table's columns. With a customer but a blank ship-to, a fixed GUID literal is
        ''' quoted in place of the key. The recordset uses a static client-side cursor with
        ''' optimistic locking, so it can be edited.
        ''' </summary>
        Friend Function OpenShipInfoRS(CustID As String, ShipToPK As String) As ADODB.Recordset
            Dim sql As String
            Dim whereClause As String
            ' this conditional used to be in the form load.  It determines, based on the number of records, to either open
            ' the associated ship info or to open it with a special timer link.
            Dim rs As ADODB.Recordset

            If CustID <> "" Then
                whereClause = "GUIDLocation = " & DBQuote(If(ShipToPK <> "", ShipToPK, "{00000000-0000-0000-0000-000000000000}"), False)
            Else
                whereClause = "1=0"
            End If

            sql = "SELECT * FROM tbCustomerShipToInfo Where " + whereClause
            rs = Session.Connections.ReturnRS(sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)
            Return rs
        End Function

        ''' <summary>
        ''' Opens the recordsets in dependency order: customer, ship-to, customer info, then ship
        ''' info and ship-to notes, which both use the ship-to row found. The contact list is built
        ''' last from four of these. If any step fails, the partly filled bundle is closed and the
        ''' exception rethrown, so callers never hold half-opened records.
        ''' </summary>
        Private Function OpenCustomerRecords(CustPK As String, ShipToPK As String) As CustomerRecords
            Dim sqlCust As String
            Dim sqlInfo As String
            Dim sqlShip As String
            Dim rs As New CustomerRecords
            Dim whereClause As String

            Try
                If CustPK <> "" Then
                    whereClause = "GUIDCustomer = '" & PrepLIKEString(CustPK) & "'"
                Else
                    whereClause = "1=0"
                End If
                sqlCust = "SELECT *, dbo.fnCustomerFullName(GUIDCustomer) AS FullName FROM tbCustomer WHERE " + whereClause

                rs.rsCustomer = Session.Connections.ReturnRS(sqlCust, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)

                ' Resolves to the explicit location, the customer's default location, or an empty
                ' set. The GUIDLocation found then drives the ship info and ship-to notes below.
                If CustPK <> "" And ShipToPK <> "" Then
                    ' Only open the customer records if the customer is valid and the ship-to is valid
                    whereClause = "GUIDCustomer = '" & PrepLIKEString(CustPK) & "' AND GUIDLocation=" & DBQuote(ShipToPK, False)
                ElseIf CustPK <> "" And ShipToPK = "" Then
                    'Open the customer's default ship-to.
                    whereClause = "GUIDCustomer = '" & PrepLIKEString(CustPK) & "' AND [Default]=1"
                Else
                    whereClause = "1=0"
                End If

                sqlShip = "SELECT * FROM tbCustomerShip Where " + whereClause

                rs.rsShip = Session.Connections.ReturnRS(sqlShip, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)

                If CustPK <> "" Then
                    whereClause = "GUIDCustomer = '" & PrepLIKEString(CustPK) & "'"
                Else
                    whereClause = "1=0"
                End If
                sqlInfo = "SELECT * FROM tbCustomerInfo Where " + whereClause

                rs.rsCustomerInfo = Session.Connections.ReturnRS(sqlInfo, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)

                ' If no ship-to row matched, ship info is opened in its empty 1=0 form. Otherwise
                ' the location actually found is used, which covers the case where ShipToPK was
                ' blank and the default ship-to was chosen.
                If rs.rsShip.EOF Then
                    rs.rsShipInfo = OpenShipInfoRS("", "")
                Else
                    rs.rsShipInfo = OpenShipInfoRS(CustPK, rs.rsShip.Fields("GUIDLocation").Value)
                End If

                ' Customer notes are selected by the order's GUIDCustomer, and a fixed GUID
                ' literal is quoted when it is blank.
                sqlShip = "SELECT Comment, PopupNotes FROM tbCustomer WHERE GUIDCustomer = " &
                    DBQuote(If(GUIDCustomer = "", "{00000000-0000-0000-0000-000000000000}", GUIDCustomer), False)

                rs.rsCustomerNotes = Session.Connections.ReturnRS(sqlShip, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)

                ' The ship-to notes key is the location found in rsShip first, then ShipToPK, and
                ' otherwise the fixed GUID literal.
                sqlShip = "SELECT Comment, PopupNotes FROM tbCustomerShip WHERE GUIDLocation = " &
                    DBQuote(If(Not rs.rsShip.EOF, CStr2(rs.rsShip.Fields("GUIDLocation").Value), If(ShipToPK = "", "{00000000-0000-0000-0000-000000000000}", ShipToPK)), False)

                rs.rsShipToNotes = Session.Connections.ReturnRS(sqlShip, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText, True)

                ' The customer contacts are sorted by ContactID before they are passed to
                ' ContactList_CreateAndInitialize.
                sqlShip = "SELECT * FROM " &
                    If(IsVELVATRA(), "{{Ar_CustContact}}", "tbCustomerContact") &
                    " WHERE " & If(CustomerPK = "", "1=0", "GUIDCustomer=" & DBQuote(CustomerPK, True)) &
                          " ORDER BY ContactID"

                ' IsVELVATRA selects both the contact table name and the connection method. Both forms
                ' open the contacts read-only.
                If IsVELVATRA() Then
                    rs.rsCustomerContact = Session.Connections.ReturnCYMARS(sqlShip,
                                                                         ADODB.CursorTypeEnum.adOpenStatic,
                                                                         ADODB.CursorLocationEnum.adUseClient,
                                                                         ADODB.LockTypeEnum.adLockReadOnly,
                                                                         ADODB.CommandTypeEnum.adCmdText,
                                                                         True)
                Else
                    rs.rsCustomerContact = Session.Connections.ReturnRS(sqlShip,
                                                                         ADODB.CursorTypeEnum.adOpenStatic,
                                                                         ADODB.CursorLocationEnum.adUseClient,
                                                                         ADODB.LockTypeEnum.adLockReadOnly,
                                                                         ADODB.CommandTypeEnum.adCmdText,
                                                                         True)
                End If

                ' rsContact merges the customer, customer info, ship-to and contact recordsets.
                ' ContactRS, ContactPK and ContactIsDefault all read this merged list.
                rs.rsContact = ContactList_CreateAndInitialize(rs.rsCustomer, rs.rsCustomerInfo, rs.rsShip, rs.rsCustomerContact)

            Catch e As Exception
                ' A bare Throw rethrows the original exception with its stack trace intact.
                rs.Close()
                Throw
            End Try

            Return rs

        End Function

        ''' <summary>
        ''' Cache shared by every customer-derived property in this class.
        ''' </summary>
        Private m_CurrentCustomerRecords As CustomerRecords

        ' **************************************************************
        '   Opens all the Ship To Customer Records and stores them in
        '   theCurrentCustomer Record Buffer.  This buffer is never
        '   cleared
        ' **************************************************************
        Friend Function GetCurrentCustomerRecords() As CustomerRecords
            ' The records are opened only on first request. Nothing in this method compares keys,
            ' so a later change to CustomerPK or ShipToPK does not reload the cached set here.
            If m_CurrentCustomerRecords Is Nothing Then
                m_CurrentCustomerRecords = OpenCustomerRecords()
            End If
            Return m_CurrentCustomerRecords
        End Function

        ' *************************************************************
        ' Returns the recordset of contacts for this customer
        ' *************************************************************
        Public ReadOnly Property ContactRS() As ADODB.Recordset Implements ACCTivateAppInterfaces.ISalesOrder.ContactRS
            Get
                Return GetCurrentCustomerRecords.rsContact
            End Get
        End Property

        ' *************************************************************
        ' Returns the currently selected contact Pk
        ' *************************************************************
        Public ReadOnly Property ContactPK() As String Implements ACCTivateAppInterfaces.ISalesOrder.ContactPK
            Get

                Dim ContactCopy As ADODB.Recordset
                ' Searching a clone moves a separate cursor, so the position of the shared contact
                ' list is left alone. The Finally block closes the clone on every path, including
                ' the early Return.
                ContactCopy = ContactRS.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                Try
                    If HasRecords(ContactCopy, True, True) Then
                        ' Find searches forward for the first contact whose name equals
                        ' ContactName. No match leaves the clone at EOF, and an empty string is
                        ' returned.
                        ContactCopy.Find("ContactName = " & DBQuote(ContactName, True), , ADODB.SearchDirectionEnum.adSearchForward)
                        If Not ContactCopy.EOF Then
                            Return CStr2(ContactCopy.Fields("GUID").Value)
                        End If
                    End If
                    Return ""
                Finally
                    ContactCopy.Close()
                End Try
            End Get
        End Property

        ' *************************************************************
        '   Returns true if the Contact(Name), ContactPhone#, ContactFax#, ContactEmail are an
        '   exact match to the default(FirstRecord) contact in the list.
        '   If the 'ListOfContacts' is empty returns true also indicating
        '   that the information does not need to be saved in the contacts list
        ' *************************************************************
        Public ReadOnly Property ContactIsDefault() As Boolean Implements ACCTivateAppInterfaces.ISalesOrder.ContactIsDefault
            Get

                ' An empty contact list counts as default, which means there is nothing to save.
                If Not HasRecords(ContactRS, False, False) Then Return True

                Dim FirstRecord As ADODB.Recordset
                FirstRecord = ContactRS.Clone(ADODB.LockTypeEnum.adLockUnspecified)
                Try
                    If FirstRecord.HasRecords(True, False) Then
                        ' All four fields must match exactly, and String.Equals on two strings
                        ' compares them ordinally and case-sensitively. For example, a matching
                        ' name whose phone differs by one digit returns False.
                        Return _
                            String.Equals(CStr2(FirstRecord.Fields("ContactName").Value), ContactName) AndAlso
                            String.Equals(CStr2(FirstRecord.Fields("Phone").Value), ContactPhoneNumber) AndAlso
                            String.Equals(CStr2(FirstRecord.Fields("FAX").Value), ContactFax) AndAlso
                            String.Equals(CStr2(FirstRecord.Fields("EMail").Value), ContactEMailAddress)
                    End If
                Finally
                    FirstRecord.Close()
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when multicurrency is off. When it is on, the customer's stored currency
        ''' is used if a customer is set and its row exists, and otherwise the company's home
        ''' currency.
        ''' </summary>
        Private Function GetCustomerGUIDCurrency() As Guid?
            If Session.Company.IsMulticurrencyEnabled Then
                If GUIDCustomer <> "" Then
                    Dim customerRecords = GetCurrentCustomerRecords()
                    If customerRecords.rsCustomer.RecordCount > 0 Then
                        Return ToNullableGuid(customerRecords.rsCustomer.Fields("GUIDCurrency").Value)
                    End If
                End If
                Return Session.Company.GUIDHomeCurrency
            Else
                Return Nothing
            End If
        End Function

        Private Function FindPaymentMethod(ACCTivateUser As User, GUIDPaymentMethod As String) As ADODB.Recordset

            Dim Command As ADODB.Command
            ' A blank key is replaced with a fixed GUID literal because the parameter is typed
            ' adGUID and needs GUID text.
            If (GUIDPaymentMethod & "") = "" Then GUIDPaymentMethod = "{00000000-0000-0000-0000-000000000000}"

            Command = New ADODB.Command
            ' The key is bound to the ? placeholder as a typed adGUID parameter instead of being
            ' concatenated into the SQL. The result is a disconnected read-only recordset.
            Command.CommandText = "Select * from tbPaymentMethod Where GUIDPaymentMethod = ?"
            Command.Parameters.Append(Command.CreateParameter("GUIDPaymentMethod", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, , GUIDPaymentMethod))
            Return Session.Connections.ReturnDisconnectedReadonlyRS(Command)

        End Function

#End Region


        ' **************************************************************
        '   If true, then we no longer watch for changes made in ADODB
        '   and apply in to the ADODotNetTables.  Likewise, if they
        '   make changes in the ADODot Net tables we no longer apply
        '   them to ADODB.
        ' **************************************************************
        Public Sub SetSyncDirection(ByVal AdodbToAdoDotNet As Boolean, ByVal AdoDotNetToAdodb As Boolean)

            ' The same two flags go to the order, detail and lot bridges, so all three sync in the
            ' same direction. The Nothing checks let this be called before any bridge exists.
            If Me.OrderBridge IsNot Nothing Then Me.OrderBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)
            If Me.DetailBridge IsNot Nothing Then Me.DetailBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)
            If Me.LotBridge IsNot Nothing Then Me.LotBridge.SetSyncDirection(AdodbToAdoDotNet, AdoDotNetToAdodb)

        End Sub

        Public Sub SetDefaults() Implements ACCTivateAppInterfaces.ISalesOrder.SetDefaults
            ' Defaulting is simply a recompute of the order.
            Recompute(False)
        End Sub

    End Class
End Namespace
