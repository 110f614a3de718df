' Loads one invoice and its detail rows into DataTables so a tax calculator can read them as an
' ITaxableDocument, then writes the computed tax back. RecomputeTaxes drives the sequence: build
' the document, open a calculator chosen by the invoice's tax category, let it set each detail's
' TaxAmount through the wrappers from GetDetails, then call Update. The wrappers and this class
' share the same DataRow objects, so the line taxes set by the calculator are what Update sums
' into the header. Update must run on the same instance as the calculation, since a new instance
' reloads the rows from the database.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
Public Class InvoiceTaxDocument
    Implements ITaxableDocument

    Private m_Session As Session
    Private InvoiceTable As DataTable
    Private InvoiceRow As DataRow
    Private DetailTable As DataTable

    Public Sub New(Session As Session, GUIDInvoice As Guid)
        m_Session = Session
        ' The left joins keep the invoice row even when no customer or customer type matches; the
        ' two extra columns then come back null.
        Dim sql As String = "SELECT i.*, cti.TaxExemptEntityUseCode, c.StateSalesTaxId " _
        & "FROM tbInvoice i " _
        & "LEFT JOIN tbCustomer c ON c.GUIDCustomer = i.GUIDCustomer " _
        & "LEFT JOIN tbCustomerTypeInfo cti ON cti.GUIDCustomerType = c.GUIDCustomerType"
        InvoiceTable = Session.Connections.ReturnDataTable(sql & " WHERE GUIDInvoice = '" & DBGUIDToString(GUIDInvoice) & "'", "tbInvoice")
        ' The invoice is expected to exist; with no matching row, Rows(0) throws before the
        ' details are loaded.
        InvoiceRow = InvoiceTable.Rows(0)
        DetailTable = Session.Connections.ReturnDataTable("SELECT * FROM tbInvoiceDetail WHERE GUIDInvoice = '" & DBGUIDToString(GUIDInvoice) & "'", "tbInvoiceDetail")
    End Sub

    ''' <summary>
    ''' Recomputes the header totals from the in-memory detail rows, then saves the header and the
    ''' details inside one transaction.
    ''' </summary>
    Public Sub Update()
        Dim TaxAmount As Decimal = 0

        For Each row As DataRow In DetailTable.Rows
            TaxAmount += row("LineTaxAmount")
        Next

        InvoiceRow("SalesTax") = TaxAmount

        ' The percentage is taken on SubTotal less DiscountAmount: with 200 and 20 the base is
        ' 180, and 9.00 tax gives 9 * 100 / 180 = 5, passed to Common.SymArithRound with 2 digits;
        ' TotalAmount then becomes 189.
        Dim BaseAmount As Decimal = CDec(InvoiceRow("SubTotal") - InvoiceRow("DiscountAmount"))
        ' A zero base would divide by zero, so TaxPct is set to 0 instead.
        If BaseAmount <> 0 Then
            InvoiceRow("TaxPct") = Common.SymArithRound((TaxAmount * 100) / BaseAmount, 2)
        Else
            InvoiceRow("TaxPct") = 0D
        End If

        InvoiceRow("TotalAmount") = BaseAmount + InvoiceRow("SalesTax")

        ' Commit is reached only after the header and every detail row have been written without
        ' an exception.
        Using Trans As Transaction = m_Session.Connections.BeginTransaction
            Dim TaxRow As New Tables.tbInvoiceDataRow(InvoiceRow)
            TaxRow.UpdateDatabase(m_Session.Connections)

            For Each Row As DataRow In DetailTable.Rows
                Dim LineTaxRow As New Tables.tbInvoiceDetailDataRow(Row)
                LineTaxRow.UpdateDatabase(m_Session.Connections)
            Next

            Trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The calculator must run before Update, because Update only sums whatever LineTaxAmount
    ''' values the rows hold at that point.
    ''' </summary>
    Public Shared Sub RecomputeTaxes(Session As Session, GUIDInvoice As Guid)
        Dim Doc As New InvoiceTaxDocument(Session, GUIDInvoice)
        ' Passing False for NoWebserviceCalls means OpenTaxCalculator returns a calculator object
        ' here rather than Nothing.
        Dim TC As ITaxCalculator = Operations.OpenTaxCalculator(Session, GetInvoiceTaxCategory(Session, GUIDInvoice), False)
        TC.CalculateTax(Session, Doc)
        Doc.Update()
    End Sub

    ''' <summary>
    ''' Returns the TaxCatId text of the invoice's tax category, which
    ''' Operations.TaxCalculatorMethod compares against AvaTax.
    ''' </summary>
    Friend Shared Function GetInvoiceTaxCategory(Session As Session, GUIDInvoice As Guid) As String
        Dim sql As String = "SELECT c.TaxCatId FROM tbInvoice i INNER JOIN tbTaxCategory c ON c.GUIDTaxCategory = i.GUIDTaxCategory WHERE i.GUIDInvoice = @GUIDInvoice"
        Dim cmd As New SqlCommand(sql)
        cmd.Parameters.Add("@GUIDInvoice", SqlDbType.UniqueIdentifier).Value = GUIDInvoice
        Return CStr2(Session.Connections.ReturnValue(cmd, Nothing))
    End Function

    Friend ReadOnly Property TaxCategoryPK As String
        Get
            Return CStr2(InvoiceRow("GUIDTaxCategory"))
        End Get
    End Property

    Friend ReadOnly Property Session As Session
        Get
            Return m_Session
        End Get
    End Property

    Public ReadOnly Property AmountType As AmountTypeEnum Implements ITaxableDocument.AmountType
        Get
            Return AmountTypeEnum.Subtotal
        End Get
    End Property

    Public ReadOnly Property BranchAddress As IReadonlyAddress Implements ITaxableDocument.BranchAddress
        Get
            Return m_Session.Company.GetBranchAddress(InvoiceRow("GUIDBranch"))
        End Get
    End Property

    Public ReadOnly Property BranchID As String Implements ITaxableDocument.BranchID
        Get
            Return CStr(InvoiceRow("BranchID"))
        End Get
    End Property

    Public ReadOnly Property CurrencyCode As String Implements ITaxableDocument.CurrencyCode
        Get
            Return CStr(InvoiceRow("CurrencyCode"))
        End Get
    End Property

    Public ReadOnly Property CustomerID As String Implements ITaxableDocument.CustomerID
        Get
            Return CStr(InvoiceRow("CustomerID"))
        End Get
    End Property

    Public ReadOnly Property DocDate As Date Implements ITaxableDocument.DocDate
        Get
            Return CDate(InvoiceRow("InvoiceDate"))
        End Get
    End Property

    Public ReadOnly Property DocNumber As String Implements ITaxableDocument.DocNumber
        Get
            Return CStr(InvoiceRow("InvoiceNumber"))
        End Get
    End Property

    Public ReadOnly Property DocType As DocType Implements ITaxableDocument.DocType
        Get
            ' Any Type other than C is reported as a plain invoice.
            Return If(InvoiceRow("Type") <> "C", Tax.DocType.Invoice, Tax.DocType.CreditInvoice)
        End Get
    End Property

    Public ReadOnly Property ExchangeRate As Decimal Implements ITaxableDocument.ExchangeRate
        Get
            Return CDec(InvoiceTable.Rows(0).Item("ExchangeRate"))
        End Get
    End Property

    ''' <summary>
    ''' Builds new wrappers on every access. They share this document's rows, so their LineTaxAmount
    ''' writes persist, but each wrapper's per-tax-id breakdown does not carry over to the next
    ''' call.
    ''' </summary>
    Public ReadOnly Property GetDetails As List(Of ITaxableDetail) Implements ITaxableDocument.GetDetails
        Get
            Dim Doc As New List(Of ITaxableDetail)
            For Each Row As DataRow In DetailTable.Rows
                Doc.Add(New InvoiceTaxDetail(Me, Row))
            Next
            Return Doc
        End Get
    End Property

    Public ReadOnly Property PONumber As String Implements ITaxableDocument.PONumber
        Get
            Return CStr2(InvoiceRow("PO"))
        End Get
    End Property

    Public ReadOnly Property ShipTo As IReadonlyAddress Implements ITaxableDocument.ShipTo
        Get
            ' The ship-to and sold-to addresses are built fresh from the invoice's own ShipTo and
            ' BillTo columns, not from the customer record.
            Return New Address(m_Session.User, CStr2(InvoiceRow("ShipToAddress1")), CStr2(InvoiceRow("ShipToAddress2")), CStr2(InvoiceRow("ShipToAddress3")), CStr2(InvoiceRow("ShipToAddress4")), CStr2(InvoiceRow("ShipToCity")), CStr2(InvoiceRow("ShipToState")), CStr2(InvoiceRow("ShipToZip")), CStr2(InvoiceRow("ShipToCountry")))
        End Get
    End Property

    Public ReadOnly Property SoldTo As IReadonlyAddress Implements ITaxableDocument.SoldTo
        Get
            Return New Address(m_Session.User, CStr2(InvoiceRow("BillToAddress1")), CStr2(InvoiceRow("BillToAddress2")), CStr2(InvoiceRow("BillToAddress3")), CStr2(InvoiceRow("BillToAddress4")), CStr2(InvoiceRow("BillToCity")), CStr2(InvoiceRow("BillToState")), CStr2(InvoiceRow("BillToZip")), CStr2(InvoiceRow("BillToCountry")))
        End Get
    End Property

    Public ReadOnly Property TaxDate As Date Implements ITaxableDocument.TaxDate
        Get
            Return CDate(InvoiceRow("InvoiceDate"))
        End Get
    End Property

    Public ReadOnly Property TaxExemptEntityUseCode As String Implements ITaxableDocument.TaxExemptEntityUseCode
        Get
            Return CStr2(InvoiceRow("TaxExemptEntityUseCode"))
        End Get
    End Property

    Public ReadOnly Property TaxExemptionNumber As String Implements ITaxableDocument.TaxExemptionNumber
        Get
            ' The exemption number is the customer's StateSalesTaxId, joined in by the
            ' constructor's query.
            Return CStr2(InvoiceRow("StateSalesTaxId"))
        End Get
    End Property

    Public ReadOnly Property TaxIncluded As Boolean Implements ITaxableDocument.TaxIncluded
        Get
            Return CBool(InvoiceRow("TaxIncluded"))
        End Get
    End Property
End Class
End Namespace
