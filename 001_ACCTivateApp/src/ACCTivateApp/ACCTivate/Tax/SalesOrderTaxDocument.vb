' Presents a sales order to a tax calculator as an ITaxableDocument. It stands either for the
' order itself or, when an invoice number is given, for the invoice raised from it. The
' constructor's Fields value is kept in m_Fields and read by every SalesOrderDetailTaxDocument
' that GetDetails creates, so the detail wrappers report ordered, scheduled or unit-price figures
' to match. The customer's currency and exemption number are fetched from the database on each
' access, while the other values come from the order object.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
Partial Public Class SalesOrderTaxDocument
    Implements ITaxableDocument

    Friend m_Order As Documents.SalesOrder
    ''' <summary>
    ''' The detail wrappers read this field through their parent reference on every access, so
    ''' changing it alters what existing wrappers report.
    ''' </summary>
    Friend m_Fields As FieldEnum
    ''' <summary>
    ''' An empty invoice number keeps the document in order mode for DocType, DocNumber and DocDate.
    ''' </summary>
    Friend m_InvoiceNumber As String
    Friend m_InvoiceDate As Date

    Public Sub New(Order As Documents.SalesOrder, Fields As FieldEnum, Optional InvoiceNumber As String = "", Optional InvoiceDate As Date = #1/1/1900#)
        m_Order = Order
        m_Fields = Fields
        m_InvoiceNumber = InvoiceNumber
        m_InvoiceDate = InvoiceDate
    End Sub

    Public ReadOnly Property BranchID As String Implements ITaxableDocument.BranchID
        Get
            Return m_Order.BranchID
        End Get
    End Property

    Public ReadOnly Property BranchAddress As IReadonlyAddress Implements ITaxableDocument.BranchAddress
        Get
            Return m_Order.Session.Company.GetBranchAddress(m_Order.GUIDBranch)
        End Get
    End Property

    Public ReadOnly Property CustomerID As String Implements ITaxableDocument.CustomerID
        Get
            Return m_Order.CustomerID
        End Get
    End Property

    Public ReadOnly Property CurrencyCode As String Implements ITaxableDocument.CurrencyCode
        Get
            ' With no customer GUID, the query is skipped and the currency code is empty.
            If m_Order.GUIDCustomer = "" Then Return ""

            Dim sql As String = "SELECT cur.CurrencyCode " _
            & "FROM tbCustomer c " _
            & "INNER JOIN tbCurrency cur ON cur.GUIDCurrency = c.GUIDCurrency " _
            & "WHERE c.GUIDCustomer = " & DBQuote(m_Order.GUIDCustomer, False)
            Return CStr2(m_Order.Session.Connections.ReturnValue(sql, Nothing))
        End Get
    End Property

    Public ReadOnly Property ExchangeRate As Decimal Implements ITaxableDocument.ExchangeRate
        Get
            Return CDec(m_Order.ExchangeRate)
        End Get
    End Property

    Public ReadOnly Property DocDate As Date Implements ITaxableDocument.DocDate
        Get
            ' Invoice types take the date given to the constructor, while TaxDate below always
            ' uses the order date.
            If Common.IsIn(Me.DocType, Tax.DocType.Invoice, Tax.DocType.CreditInvoice) Then
                Return m_InvoiceDate
            Else
                Return m_Order.OrderDate
            End If
        End Get
    End Property

    Public ReadOnly Property TaxDate As Date Implements ITaxableDocument.TaxDate
        Get
            Return m_Order.OrderDate
        End Get
    End Property

    Public ReadOnly Property PONumber As String Implements ITaxableDocument.PONumber
        Get
            Return m_Order.PONumber
        End Get
    End Property

    Public ReadOnly Property DocNumber As String Implements ITaxableDocument.DocNumber
        Get
            If m_InvoiceNumber <> "" Then
                Return m_InvoiceNumber
            Else
                Return m_Order.OrderNumber
            End If
        End Get
    End Property

    Public ReadOnly Property DocType As DocType Implements ITaxableDocument.DocType
        Get
            ' Order type C with an invoice number is a CreditInvoice, and without one a
            ' CreditMemo; any other type maps to Invoice or Order in the same way.
            Select Case m_Order.OrderType
                Case "C"
                    If m_InvoiceNumber <> "" Then
                        Return Tax.DocType.CreditInvoice
                    Else
                        Return Tax.DocType.CreditMemo
                    End If
                Case Else
                    If m_InvoiceNumber <> "" Then
                        Return Tax.DocType.Invoice
                    Else
                        Return Tax.DocType.Order
                    End If
            End Select
        End Get
    End Property

    Public ReadOnly Property GetDetails As List(Of ITaxableDetail) Implements ITaxableDocument.GetDetails
        Get
            Dim Result As New List(Of ITaxableDetail)

            ' Each access creates fresh wrappers, so the per-tax-id breakdowns held by wrappers
            ' from an earlier call are not seen again, though their totals remain on the order
            ' details.
            For Each TempVar As Documents.SalesOrderDetail In m_Order.SalesOrderDetails
                Dim Val As Documents.SalesOrderDetail = TempVar
                Result.Add(New SalesOrderDetailTaxDocument(Me, Val))
            Next

            Return Result
        End Get
    End Property

    Public ReadOnly Property ShipTo As IReadonlyAddress Implements ITaxableDocument.ShipTo
        Get
            Return m_Order.ShipToAddress
        End Get
    End Property

    Public ReadOnly Property AmountType As AmountTypeEnum Implements ITaxableDocument.AmountType
        Get
            ' Price mode reports unit prices, while Ordered and Scheduled both report subtotals.
            Return If(m_Fields = FieldEnum.Price, AmountTypeEnum.Price, AmountTypeEnum.Subtotal)
        End Get
    End Property

    Public ReadOnly Property TaxExemptionNumber As String Implements ITaxableDocument.TaxExemptionNumber
        Get
            ' NULLIF and COALESCE turn both a null and an empty StateSalesTaxId into an empty
            ' string.
            Dim sql As String = "SELECT COALESCE(NULLIF(StateSalesTaxId, ''), '') AS TaxExemptionNumber " _
            & "FROM tbCustomer " _
            & "WHERE GUIDCustomer = " & DBQuote(m_Order.GUIDCustomer, True)
            Return CStr(m_Order.Session.Connections.ReturnValue(sql, Nothing))
        End Get
    End Property

    Public ReadOnly Property TaxExemptEntityUseCode As String Implements ITaxableDocument.TaxExemptEntityUseCode
        Get
            Return m_Order.TaxExemptEntityUseCode
        End Get
    End Property

    Public ReadOnly Property TaxIncluded As Boolean Implements ITaxableDocument.TaxIncluded
        Get
            Return m_Order.TaxIncluded
        End Get
    End Property

    Public ReadOnly Property SoldTo As IReadonlyAddress Implements ITaxableDocument.SoldTo
        Get
            Return m_Order.SoldToAddress
        End Get
    End Property
End Class
End Namespace
