Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables

''' <summary>
''' Typed wrapper around one DataRow of tbInvoice: each property reads or writes a single column of
''' m__Row, converting between the column's storage type and the type the property exposes. Shared
''' members build empty tables (from a fixed schema or from the database), compose SELECT text
''' filtered by one or more columns, load rows through Connections, and produce update commands
''' keyed on GUIDInvoice. Several wrappers can share one DataTable, because the constructors either
''' create a private table, append to a supplied one, or adopt an existing row.
''' </summary>
Public Class tbInvoiceDataRow
    Inherits TableRow

    ''' <summary>
    ''' Bracketed, comma-separated select list in the column order of NewTable, with no trailing
    ''' comma, so it can be passed as the Columns argument of any Get...Query or OpenDataTableBy...
    ''' method. It leaves out ShippingInstructions, SpecialInstructions, InvoiceText, Note and
    ''' CCStatusMessage, the five text columns whose setters store the value with no Left cut. A
    ''' wrapper over a row loaded with this list throws from the DataRow indexer as soon as one of
    ''' those five properties is read or written.
    ''' </summary>
    Public Const SmallColumns As String =
    "[GUIDInvoice], " +
    "[TxnID], " +
    "[InvoiceNumber], " +
    "[GUIDOrder], " +
    "[InvoiceDate], " +
    "[Type], " +
    "[PostedToAR], " +
    "[DatePosted], " +
    "[InvoiceFormat], " +
    "[Printed], " +
    "[DatePrinted], " +
    "[ReadyToPrint], " +
    "[GUIDBranch], " +
    "[BranchID], " +
    "[OrderDate], " +
    "[EntryDate], " +
    "[EnteredBy], " +
    "[CreditApprovedBy], " +
    "[CreditApprovalDate], " +
    "[ShipVia], " +
    "[FOB], " +
    "[RequestedShipDate], " +
    "[ShipmentPromisedDate], " +
    "[BackorderCriteria], " +
    "[ManualHold], " +
    "[HoldReleasedBy], " +
    "[HoldReleasedDate], " +
    "[NumberShipments], " +
    "[LastShipmentDate], " +
    "[Completed], " +
    "[DateCompleted], " +
    "[GUIDCustomer], " +
    "[BillToName], " +
    "[BillToAddress1], " +
    "[BillToAddress2], " +
    "[BillToAddress3], " +
    "[BillToAddress4], " +
    "[BillToCity], " +
    "[BillToState], " +
    "[BillToZip], " +
    "[BillToCountry], " +
    "[GUIDLocation], " +
    "[ShipToOverride], " +
    "[ShipToAttn], " +
    "[ShipToAddress1], " +
    "[ShipToAddress2], " +
    "[ShipToAddress3], " +
    "[ShipToAddress4], " +
    "[ShipToCity], " +
    "[ShipToState], " +
    "[ShipToZip], " +
    "[ShipToCountry], " +
    "[PO], " +
    "[SalespersonID], " +
    "[TaxID], " +
    "[SubTotal], " +
    "[DiscountType], " +
    "[InvoiceDiscountPct], " +
    "[DiscountAmount], " +
    "[TaxPct], " +
    "[FrtTaxPct], " +
    "[SalesTax], " +
    "[ShippingCharge], " +
    "[TotalAmount], " +
    "[Reference], " +
    "[GUIDTerms], " +
    "[TermsCode], " +
    "[TermsDescription], " +
    "[DiscountDate], " +
    "[DiscountAvailable], " +
    "[DueDate], " +
    "[ContractID], " +
    "[DeliveredTo], " +
    "[DeliveredBy], " +
    "[DeliveryDate], " +
    "[DeliveryMiles], " +
    "[NumberOfPackages], " +
    "[PackageWeight], " +
    "[Comment], " +
    "[GUIDARAccount], " +
    "[GUIDInvoiceDiscountAccount], " +
    "[GUIDShippingChargeAccount], " +
    "[AmtPaid], " +
    "[BankId], " +
    "[CCExpDate], " +
    "[CheckNo], " +
    "[MethodOfPayment], " +
    "[GUIDPaymentMethod], " +
    "[ShipToPhoneNumber], " +
    "[TrackingNumber], " +
    "[ContactName], " +
    "[ContactPhoneNumber], " +
    "[ContactFAX], " +
    "[ContactEMailAddress], " +
    "[TransactionPeriod], " +
    "[TransactionYear], " +
    "[Carrier], " +
    "[CarrierService], " +
    "[Routing], " +
    "[JobNumber], " +
    "[Reference2], " +
    "[ExportDate], " +
    "[Exported], " +
    "[RetainageAmount], " +
    "[RetainageBilled], " +
    "[GUIDRetainageGLAccount], " +
    "[ContractDate], " +
    "[ScheduleOfValuesType], " +
    "[InvoiceReportID], " +
    "[InvoiceDetailReportID], " +
    "[InvoiceStyle], " +
    "[PreviousAmount], " +
    "[PreviousRetainage], " +
    "[UpdatedDate], " +
    "[GUIDSalesperson], " +
    "[GUIDTaxCode], " +
    "[TaxCode], " +
    "[TaxCodeDescription], " +
    "[OrderNumber], " +
    "[JobID], " +
    "[CustomerID], " +
    "[LocationID], " +
    "[SalespersonName], " +
    "[GUIDTaxCategory], " +
    "[MarketingCode], " +
    "[GUIDClass], " +
    "[CCNumber], " +
    "[CCTransID], " +
    "[CCAuthorizationCode], " +
    "[CCMerchAcctNumber], " +
    "[CCReconBatchID], " +
    "[CCPaymentGroupingCode], " +
    "[CCTxnAuthTime], " +
    "[CCTxnAuthStamp], " +
    "[CCAVSStreet], " +
    "[CCAVSZip], " +
    "[CCStatusCode], " +
    "[CreatedDate], " +
    "[CreatedBy], " +
    "[UpdatedBy], " +
    "[DoNotSync], " +
    "[FromOther], " +
    "[GUIDRoute], " +
    "[StopNumber], " +
    "[InDispute], " +
    "[TaxIncluded], " +
    "[CustomerTaxID], " +
    "[CompanyTaxID], " +
    "[ExchangeRate], " +
    "[GUIDOrderWorkFlowStatus]"


    ''' <summary>
    ''' Used as the DataTable name for every table created or loaded here and as the table argument
    ''' given to SQLModifyGenerator; the query strings below spell [tbInvoice] out literally, so
    ''' renaming the table means changing both this constant and those strings.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbInvoice"

    ''' <summary>
    ''' Builds the schema purely in memory with no database call, in the order of SmallColumns with
    ''' the five extra text columns interleaved. Types follow a fixed pattern: System.Guid for GUID
    ''' references, Decimal for money, percentages and measures, Integer for counts and codes,
    ''' DateTime for dates, String for the rest. Only the key, every Boolean column and ExchangeRate
    ''' get a DefaultValue; all other columns start as DBNull in each new row.
    ''' </summary>
    Public Shared Function NewTable() As DataTable

        Dim T As New DataTable(TABLE_NAME)
        T.Columns.Add("GUIDInvoice", GetType(System.Guid))
        ' The key starts with a value instead of DBNull, so a row made by New() already carries
        ' something for GenerateUpdateStatement to read into its WHERE condition; assigning
        ' GUIDInvoice replaces it.
        T.Columns("GUIDInvoice").DefaultValue = Guid.Empty
        T.Columns.Add("TxnID", GetType(Integer))
        T.Columns.Add("InvoiceNumber", GetType(String))
        T.Columns.Add("GUIDOrder", GetType(System.Guid))
        T.Columns.Add("InvoiceDate", GetType(DateTime))
        T.Columns.Add("Type", GetType(String))
        T.Columns.Add("PostedToAR", GetType(Boolean))
        ' Every Boolean column in this table gets a False default, so the Boolean properties,
        ' which pass the stored value through CBool, read False on a fresh row before any
        ' assignment.
        T.Columns("PostedToAR").DefaultValue = False
        T.Columns.Add("DatePosted", GetType(DateTime))
        T.Columns.Add("InvoiceFormat", GetType(String))
        T.Columns.Add("Printed", GetType(Boolean))
        T.Columns("Printed").DefaultValue = False
        T.Columns.Add("DatePrinted", GetType(DateTime))
        T.Columns.Add("ReadyToPrint", GetType(Boolean))
        T.Columns("ReadyToPrint").DefaultValue = False
        T.Columns.Add("GUIDBranch", GetType(System.Guid))
        T.Columns.Add("BranchID", GetType(String))
        T.Columns.Add("OrderDate", GetType(DateTime))
        T.Columns.Add("EntryDate", GetType(DateTime))
        T.Columns.Add("EnteredBy", GetType(String))
        T.Columns.Add("CreditApprovedBy", GetType(String))
        T.Columns.Add("CreditApprovalDate", GetType(DateTime))
        T.Columns.Add("ShipVia", GetType(String))
        T.Columns.Add("FOB", GetType(String))
        T.Columns.Add("RequestedShipDate", GetType(DateTime))
        T.Columns.Add("ShipmentPromisedDate", GetType(DateTime))
        T.Columns.Add("BackorderCriteria", GetType(String))
        T.Columns.Add("ManualHold", GetType(Boolean))
        T.Columns("ManualHold").DefaultValue = False
        T.Columns.Add("HoldReleasedBy", GetType(String))
        T.Columns.Add("HoldReleasedDate", GetType(DateTime))
        T.Columns.Add("NumberShipments", GetType(Integer))
        T.Columns.Add("LastShipmentDate", GetType(DateTime))
        T.Columns.Add("Completed", GetType(Boolean))
        T.Columns("Completed").DefaultValue = False
        T.Columns.Add("DateCompleted", GetType(DateTime))
        T.Columns.Add("GUIDCustomer", GetType(System.Guid))
        T.Columns.Add("BillToName", GetType(String))
        T.Columns.Add("BillToAddress1", GetType(String))
        T.Columns.Add("BillToAddress2", GetType(String))
        T.Columns.Add("BillToAddress3", GetType(String))
        T.Columns.Add("BillToAddress4", GetType(String))
        T.Columns.Add("BillToCity", GetType(String))
        T.Columns.Add("BillToState", GetType(String))
        T.Columns.Add("BillToZip", GetType(String))
        T.Columns.Add("BillToCountry", GetType(String))
        T.Columns.Add("GUIDLocation", GetType(System.Guid))
        T.Columns.Add("ShipToOverride", GetType(Boolean))
        T.Columns("ShipToOverride").DefaultValue = False
        T.Columns.Add("ShipToAttn", GetType(String))
        T.Columns.Add("ShipToAddress1", GetType(String))
        T.Columns.Add("ShipToAddress2", GetType(String))
        T.Columns.Add("ShipToAddress3", GetType(String))
        T.Columns.Add("ShipToAddress4", GetType(String))
        T.Columns.Add("ShipToCity", GetType(String))
        T.Columns.Add("ShipToState", GetType(String))
        T.Columns.Add("ShipToZip", GetType(String))
        T.Columns.Add("ShipToCountry", GetType(String))
        T.Columns.Add("PO", GetType(String))
        T.Columns.Add("SalespersonID", GetType(String))
        T.Columns.Add("TaxID", GetType(String))
        ' Money columns such as SubTotal, DiscountAmount, SalesTax and TotalAmount are Decimal,
        ' which keeps cent values exact; their properties are typed Object and write through
        ' NumericOrEmpty.
        T.Columns.Add("SubTotal", GetType(Decimal))
        T.Columns.Add("DiscountType", GetType(String))
        T.Columns.Add("InvoiceDiscountPct", GetType(Decimal))
        T.Columns.Add("DiscountAmount", GetType(Decimal))
        T.Columns.Add("TaxPct", GetType(Decimal))
        T.Columns.Add("FrtTaxPct", GetType(Decimal))
        T.Columns.Add("SalesTax", GetType(Decimal))
        T.Columns.Add("ShippingCharge", GetType(Decimal))
        T.Columns.Add("TotalAmount", GetType(Decimal))
        T.Columns.Add("Reference", GetType(String))
        T.Columns.Add("GUIDTerms", GetType(System.Guid))
        T.Columns.Add("TermsCode", GetType(String))
        T.Columns.Add("TermsDescription", GetType(String))
        T.Columns.Add("DiscountDate", GetType(DateTime))
        T.Columns.Add("DiscountAvailable", GetType(Decimal))
        T.Columns.Add("DueDate", GetType(DateTime))
        T.Columns.Add("ContractID", GetType(String))
        T.Columns.Add("DeliveredTo", GetType(String))
        T.Columns.Add("DeliveredBy", GetType(String))
        T.Columns.Add("DeliveryDate", GetType(DateTime))
        T.Columns.Add("DeliveryMiles", GetType(Decimal))
        T.Columns.Add("NumberOfPackages", GetType(Integer))
        T.Columns.Add("PackageWeight", GetType(Decimal))
        ' ShippingInstructions and SpecialInstructions, like InvoiceText, Note and CCStatusMessage
        ' further down, are in this schema but not in SmallColumns, and their setters store text
        ' of any length.
        T.Columns.Add("ShippingInstructions", GetType(String))
        T.Columns.Add("SpecialInstructions", GetType(String))
        T.Columns.Add("Comment", GetType(String))
        T.Columns.Add("GUIDARAccount", GetType(System.Guid))
        T.Columns.Add("GUIDInvoiceDiscountAccount", GetType(System.Guid))
        T.Columns.Add("InvoiceText", GetType(String))
        T.Columns.Add("Note", GetType(String))
        T.Columns.Add("GUIDShippingChargeAccount", GetType(System.Guid))
        T.Columns.Add("AmtPaid", GetType(Decimal))
        T.Columns.Add("BankId", GetType(String))
        ' CCExpDate is a text column rather than DateTime, so its property truncates with Left
        ' instead of going through DateOrEmpty.
        T.Columns.Add("CCExpDate", GetType(String))
        T.Columns.Add("CheckNo", GetType(String))
        ' MethodOfPayment is an Integer code while GUIDPaymentMethod below is a Guid reference;
        ' this class writes each independently.
        T.Columns.Add("MethodOfPayment", GetType(Integer))
        T.Columns.Add("GUIDPaymentMethod", GetType(System.Guid))
        T.Columns.Add("ShipToPhoneNumber", GetType(String))
        T.Columns.Add("TrackingNumber", GetType(String))
        T.Columns.Add("ContactName", GetType(String))
        T.Columns.Add("ContactPhoneNumber", GetType(String))
        T.Columns.Add("ContactFAX", GetType(String))
        T.Columns.Add("ContactEMailAddress", GetType(String))
        T.Columns.Add("TransactionPeriod", GetType(Integer))
        T.Columns.Add("TransactionYear", GetType(Integer))
        T.Columns.Add("Carrier", GetType(String))
        T.Columns.Add("CarrierService", GetType(String))
        T.Columns.Add("Routing", GetType(String))
        T.Columns.Add("JobNumber", GetType(String))
        T.Columns.Add("Reference2", GetType(String))
        T.Columns.Add("ExportDate", GetType(DateTime))
        T.Columns.Add("Exported", GetType(Boolean))
        T.Columns("Exported").DefaultValue = False
        T.Columns.Add("RetainageAmount", GetType(Decimal))
        T.Columns.Add("RetainageBilled", GetType(Boolean))
        T.Columns("RetainageBilled").DefaultValue = False
        T.Columns.Add("GUIDRetainageGLAccount", GetType(System.Guid))
        T.Columns.Add("ContractDate", GetType(DateTime))
        T.Columns.Add("ScheduleOfValuesType", GetType(String))
        T.Columns.Add("InvoiceReportID", GetType(String))
        T.Columns.Add("InvoiceDetailReportID", GetType(String))
        T.Columns.Add("InvoiceStyle", GetType(String))
        T.Columns.Add("PreviousAmount", GetType(Decimal))
        T.Columns.Add("PreviousRetainage", GetType(Decimal))
        T.Columns.Add("UpdatedDate", GetType(DateTime))
        T.Columns.Add("GUIDSalesperson", GetType(System.Guid))
        T.Columns.Add("GUIDTaxCode", GetType(System.Guid))
        T.Columns.Add("TaxCode", GetType(String))
        T.Columns.Add("TaxCodeDescription", GetType(String))
        T.Columns.Add("OrderNumber", GetType(String))
        T.Columns.Add("JobID", GetType(String))
        T.Columns.Add("CustomerID", GetType(String))
        T.Columns.Add("LocationID", GetType(String))
        T.Columns.Add("SalespersonName", GetType(String))
        T.Columns.Add("GUIDTaxCategory", GetType(System.Guid))
        T.Columns.Add("MarketingCode", GetType(String))
        T.Columns.Add("GUIDClass", GetType(System.Guid))
        T.Columns.Add("CCNumber", GetType(String))
        T.Columns.Add("CCTransID", GetType(String))
        T.Columns.Add("CCAuthorizationCode", GetType(String))
        T.Columns.Add("CCMerchAcctNumber", GetType(String))
        T.Columns.Add("CCReconBatchID", GetType(String))
        T.Columns.Add("CCPaymentGroupingCode", GetType(Integer))
        T.Columns.Add("CCTxnAuthTime", GetType(DateTime))
        T.Columns.Add("CCTxnAuthStamp", GetType(Integer))
        T.Columns.Add("CCAVSStreet", GetType(Integer))
        T.Columns.Add("CCAVSZip", GetType(Integer))
        T.Columns.Add("CCStatusCode", GetType(Integer))
        T.Columns.Add("CCStatusMessage", GetType(String))
        T.Columns.Add("CreatedDate", GetType(DateTime))
        T.Columns.Add("CreatedBy", GetType(String))
        T.Columns.Add("UpdatedBy", GetType(String))
        T.Columns.Add("DoNotSync", GetType(Boolean))
        T.Columns("DoNotSync").DefaultValue = False
        T.Columns.Add("FromOther", GetType(Boolean))
        T.Columns("FromOther").DefaultValue = False
        T.Columns.Add("GUIDRoute", GetType(System.Guid))
        ' StopNumber is Decimal rather than Integer, so a fractional stop value can be stored in
        ' it.
        T.Columns.Add("StopNumber", GetType(Decimal))
        T.Columns.Add("InDispute", GetType(Boolean))
        T.Columns("InDispute").DefaultValue = False
        T.Columns.Add("TaxIncluded", GetType(Boolean))
        T.Columns("TaxIncluded").DefaultValue = False
        T.Columns.Add("CustomerTaxID", GetType(String))
        T.Columns.Add("CompanyTaxID", GetType(String))
        T.Columns.Add("ExchangeRate", GetType(Decimal))
        ' ExchangeRate is the one numeric column exposed as a plain Decimal property; this default
        ' gives a new row a rate of 1 without any assignment.
        T.Columns("ExchangeRate").DefaultValue = 1
        T.Columns.Add("GUIDOrderWorkFlowStatus", GetType(System.Guid))
        ' The table has columns but no rows; the constructors add rows to it.
        Return T

    End Function

    ''' <summary>
    ''' Gets the schema from the database instead of the fixed list above, so the column set, order
    ''' and any server-side defaults follow the live table; the result holds zero rows.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 is false for every row, so only column metadata comes back; the trailing
        ' False is the same third argument every ReturnDataTable call in this class passes.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbInvoice] WHERE 1 = 0", TABLE_NAME, False)

    End Function


    ''' <summary>
    ''' Creates a private one-row table per instance; nothing else shares it unless the caller
    ''' reaches it through the row.
    ''' </summary>
    Public Sub New()

        Dim T = NewTable()
        ' NewRow fills each column with its DefaultValue; Rows.Add then attaches the row so it
        ' reports RowState Added, and the local table stays reachable only through m__Row.Table.
        m__Row = T.NewRow()
        T.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Appends a new row to a caller-supplied table, letting many wrappers share one table, for
    ''' example one built by either NewTable overload; the table needs every column any used
    ''' property names, or that property throws.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)

        ' Table.NewRow uses that table's own defaults, so a table from NewTable(Session) gives
        ' whatever defaults it carries, not the ones set in NewTable().
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Adopts an existing row without copying: every setter writes straight into it, and its table
    ''' and RowState are left as they are.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)

        m__Row = Row

    End Sub

    ''' <summary>
    ''' Hands this wrapper, the table name and a condition on [GUIDInvoice] to SQLModifyGenerator,
    ''' forwarding AcceptChanges unchanged. The key is read from the row at call time, so changing
    ''' GUIDInvoice before this call changes which database row the command targets.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        ' The WHERE argument is the text [GUIDInvoice] followed by SQLIsEqualTo applied to the key
        ' as read by SQLModifyGenerator.GetDataRowValue; which columns end up in the command is
        ' decided by SQLModifyGenerator.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, ("[GUIDInvoice]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDInvoice"))), AcceptChanges)

    End Function

    ''' <summary>
    ''' Same command generation for a bare DataRow with no wrapper; because the method is Shared,
    ''' the parameter named m__Row is simply the argument, not the instance field.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return (SQLModifyGenerator.Generate(m__Row, TABLE_NAME, ("[GUIDInvoice]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDInvoice"))), AcceptChanges))

    End Function

    ''' <summary>
    ''' Walks Table.Rows in order and appends one command per row to the caller's Statements list,
    ''' so the caller can run them together; an empty table appends nothing.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each R As DataRow In Table.Rows
            Dim St As SqlCommand = GenerateUpdateStatementForRow(R, AcceptChanges)
            ' Rows for which the generator returns Nothing are skipped, so Statements can end up
            ' with fewer new entries than the table has rows.
            If Not St Is Nothing Then Statements.Add(St)
        Next

    End Sub

    ''' <summary>
    ''' Wraps every row of Table, in table order, in its own tbInvoiceDataRow; wrappers share the
    ''' rows, so edits through the collection land in Table. The ObservableCollection raises events
    ''' only when wrappers are added, removed or moved, not when a wrapper's property changes.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbInvoiceDataRow)
        Dim Result As New ObservableCollection(Of tbInvoiceDataRow)
        For Each Row As DataRow In Table.Rows
            Result.Add(New tbInvoiceDataRow(Row))
        Next

        Return Result
    End Function


    ''' <summary>
    ''' The only factory here that accepts a null row: it returns Nothing rather than a wrapper that
    ''' would fail on the first property access, and OpenByGUIDInvoice depends on this to pass a
    ''' missing row through.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbInvoiceDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbInvoiceDataRow(Row)
    End Function

    ''' <summary>
    ''' Builds a new row in its own table and sets only the key; no columns are read from the
    ''' database by this constructor.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDInvoice As String)
        ' VB requires the chained Me.New() as the first statement, so defaults from NewTable are
        ' in place before the key overwrites Guid.Empty.
        Me.New()
        Me.GUIDInvoice = GUIDInvoice
    End Sub

    ''' <summary>
    ''' Loads every column ("*") of the invoice with this key and wraps it; when ReturnDataRow
    ''' yields Nothing the result is Nothing, so callers must check before use.
    ''' </summary>
    Public Shared Function OpenByGUIDInvoice(ByVal Connections As Connections, ByVal GUIDInvoice As String) As tbInvoiceDataRow
        Return FromDataRow(OpenDataRowByGUIDInvoice(Connections, "*", GUIDInvoice))
    End Function

    ''' <summary>
    ''' Columns narrows the select list, and the returned row holds only those columns; a wrapper
    ''' over it can use only the matching properties.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As DataRow
        Return (Connections.ReturnDataRow(GetOpenByGUIDInvoiceQuery(Connections, Columns, GUIDInvoice), TABLE_NAME))
    End Function

    ''' <summary>
    ''' Same query text as OpenDataRowByGUIDInvoice but returns every matching row as a table named
    ''' tbInvoice.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDInvoiceQuery(Connections, Columns, GUIDInvoice), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Columns is pasted verbatim between Select and From, so it must be a valid select list such
    ''' as "*" or SmallColumns. Example: Columns "[InvoiceNumber], [TotalAmount]" gives "Select
    ''' [InvoiceNumber], [TotalAmount] From [tbInvoice] Where [GUIDInvoice]" followed by the text
    ''' SQLIsEqualTo makes from the key.
    ''' </summary>
    Public Shared Function GetOpenByGUIDInvoiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDInvoice]" + SQLIsEqualTo(GUIDInvoice) + ""
    End Function

    ''' <summary>
    ''' GUIDARAccount is passed as String, the same type the GUIDARAccount property returns, so a
    ''' value read from one invoice can be used to find others on that account.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDARAccount(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDARAccount As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDARAccountQuery(Connections, Columns, GUIDARAccount), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Builds the single-condition text the same way as the GUIDInvoice query, only naming
    ''' [GUIDARAccount].
    ''' </summary>
    Public Shared Function GetOpenByGUIDARAccountQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDARAccount As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDARAccount]" + SQLIsEqualTo(GUIDARAccount) + ""
    End Function

    ''' <summary>
    ''' BankId is a text column that the property cuts to six characters; the filter value passed
    ''' here is not cut.
    ''' </summary>
    Public Shared Function OpenDataTableByBankId(ByVal Connections As Connections, ByVal Columns As String, ByVal BankId As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByBankIdQuery(Connections, Columns, BankId), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByBankIdQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal BankId As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [BankId]" + SQLIsEqualTo(BankId) + ""
    End Function

    ''' <summary>
    ''' Filters on the text BranchID column, not on the GUIDBranch reference column.
    ''' </summary>
    Public Shared Function OpenDataTableByBranchID(ByVal Connections As Connections, ByVal Columns As String, ByVal BranchID As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByBranchIDQuery(Connections, Columns, BranchID), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByBranchIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal BranchID As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [BranchID]" + SQLIsEqualTo(BranchID) + ""
    End Function

    ''' <summary>
    ''' Carrier and CarrierService have separate lookups; to filter on both, the caller has to
    ''' combine results itself, as no composite query here covers them.
    ''' </summary>
    Public Shared Function OpenDataTableByCarrier(ByVal Connections As Connections, ByVal Columns As String, ByVal Carrier As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByCarrierQuery(Connections, Columns, Carrier), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByCarrierQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Carrier As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [Carrier]" + SQLIsEqualTo(Carrier) + ""
    End Function

    Public Shared Function OpenDataTableByCarrierService(ByVal Connections As Connections, ByVal Columns As String, ByVal CarrierService As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByCarrierServiceQuery(Connections, Columns, CarrierService), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByCarrierServiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal CarrierService As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [CarrierService]" + SQLIsEqualTo(CarrierService) + ""
    End Function

    ''' <summary>
    ''' ContractID is a 25-character text column; the value is handed to SQLIsEqualTo unchanged.
    ''' </summary>
    Public Shared Function OpenDataTableByContractID(ByVal Connections As Connections, ByVal Columns As String, ByVal ContractID As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByContractIDQuery(Connections, Columns, ContractID), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByContractIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ContractID As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [ContractID]" + SQLIsEqualTo(ContractID) + ""
    End Function

    ''' <summary>
    ''' Single-condition lookup on GUIDCustomer; the composite methods further down add this column
    ''' to other conditions with And.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomer(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDCustomerQuery(Connections, Columns, GUIDCustomer), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDCustomerQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) + ""
    End Function

    ''' <summary>
    ''' The DateCompleted filter is typed Object, matching the DateCompleted property, so a value
    ''' read there can be passed straight back.
    ''' </summary>
    Public Shared Function OpenDataTableByDateCompleted(ByVal Connections As Connections, ByVal Columns As String, ByVal DateCompleted As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByDateCompletedQuery(Connections, Columns, DateCompleted), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Whatever object the caller supplies is formatted by SQLIsEqualTo; this method adds nothing
    ''' but the column name.
    ''' </summary>
    Public Shared Function GetOpenByDateCompletedQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal DateCompleted As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [DateCompleted]" + SQLIsEqualTo(DateCompleted) + ""
    End Function

    ''' <summary>
    ''' DeliveredBy is text up to 50 characters, matched as given.
    ''' </summary>
    Public Shared Function OpenDataTableByDeliveredBy(ByVal Connections As Connections, ByVal Columns As String, ByVal DeliveredBy As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByDeliveredByQuery(Connections, Columns, DeliveredBy), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByDeliveredByQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal DeliveredBy As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [DeliveredBy]" + SQLIsEqualTo(DeliveredBy) + ""
    End Function

    ''' <summary>
    ''' InvoiceDate is Object here as in the property; the same column also appears in two composite
    ''' queries below.
    ''' </summary>
    Public Shared Function OpenDataTableByInvoiceDate(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByInvoiceDateQuery(Connections, Columns, InvoiceDate), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByInvoiceDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [InvoiceDate]" + SQLIsEqualTo(InvoiceDate) + ""
    End Function

    ''' <summary>
    ''' InvoiceNumber lookup; the number is a 40-character text column and may return more than one
    ''' row if numbers repeat, since the result is a table.
    ''' </summary>
    Public Shared Function OpenDataTableByInvoiceNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByInvoiceNumberQuery(Connections, Columns, InvoiceNumber), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByInvoiceNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [InvoiceNumber]" + SQLIsEqualTo(InvoiceNumber) + ""
    End Function

    ''' <summary>
    ''' GUIDLocation is the Guid reference; the text LocationID column has no lookup of its own in
    ''' this class.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLocation As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLocation As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDLocation]" + SQLIsEqualTo(GUIDLocation) + ""
    End Function

    ''' <summary>
    ''' OrderDate filter typed Object, like the OrderDate property.
    ''' </summary>
    Public Shared Function OpenDataTableByOrderDate(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByOrderDateQuery(Connections, Columns, OrderDate), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByOrderDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [OrderDate]" + SQLIsEqualTo(OrderDate) + ""
    End Function

    ''' <summary>
    ''' PO is text up to 25 characters.
    ''' </summary>
    Public Shared Function OpenDataTableByPO(ByVal Connections As Connections, ByVal Columns As String, ByVal PO As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByPOQuery(Connections, Columns, PO), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByPOQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PO As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [PO]" + SQLIsEqualTo(PO) + ""
    End Function

    ''' <summary>
    ''' Reference is text up to 100 characters; Reference2 has no lookup here.
    ''' </summary>
    Public Shared Function OpenDataTableByReference(ByVal Connections As Connections, ByVal Columns As String, ByVal Reference As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByReferenceQuery(Connections, Columns, Reference), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByReferenceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Reference As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [Reference]" + SQLIsEqualTo(Reference) + ""
    End Function

    ''' <summary>
    ''' GUIDSalesperson lookup; SalespersonID and SalespersonName are separate text columns.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDSalesperson(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDSalesperson As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDSalespersonQuery(Connections, Columns, GUIDSalesperson), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDSalespersonQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDSalesperson As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDSalesperson]" + SQLIsEqualTo(GUIDSalesperson) + ""
    End Function

    ''' <summary>
    ''' ShipmentPromisedDate filter typed Object.
    ''' </summary>
    Public Shared Function OpenDataTableByShipmentPromisedDate(ByVal Connections As Connections, ByVal Columns As String, ByVal ShipmentPromisedDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByShipmentPromisedDateQuery(Connections, Columns, ShipmentPromisedDate), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByShipmentPromisedDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ShipmentPromisedDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [ShipmentPromisedDate]" + SQLIsEqualTo(ShipmentPromisedDate) + ""
    End Function

    ''' <summary>
    ''' TaxID is text up to 31 characters.
    ''' </summary>
    Public Shared Function OpenDataTableByTaxID(ByVal Connections As Connections, ByVal Columns As String, ByVal TaxID As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByTaxIDQuery(Connections, Columns, TaxID), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByTaxIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TaxID As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [TaxID]" + SQLIsEqualTo(TaxID) + ""
    End Function

    ''' <summary>
    ''' GUIDTerms lookup; TermsCode and TermsDescription are separate text columns.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDTerms(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTerms As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDTermsQuery(Connections, Columns, GUIDTerms), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDTermsQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTerms As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDTerms]" + SQLIsEqualTo(GUIDTerms) + ""
    End Function

    ''' <summary>
    ''' TrackingNumber is text up to 50 characters.
    ''' </summary>
    Public Shared Function OpenDataTableByTrackingNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal TrackingNumber As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByTrackingNumberQuery(Connections, Columns, TrackingNumber), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByTrackingNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TrackingNumber As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [TrackingNumber]" + SQLIsEqualTo(TrackingNumber) + ""
    End Function

    ''' <summary>
    ''' ExportDate filter typed Object; the Exported flag has its own lookup further down.
    ''' </summary>
    Public Shared Function OpenDataTableByExportDate(ByVal Connections As Connections, ByVal Columns As String, ByVal ExportDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByExportDateQuery(Connections, Columns, ExportDate), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByExportDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ExportDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [ExportDate]" + SQLIsEqualTo(ExportDate) + ""
    End Function

    ''' <summary>
    ''' Type is a one-character column; a longer filter value is passed through as given.
    ''' </summary>
    Public Shared Function OpenDataTableByType(ByVal Connections As Connections, ByVal Columns As String, ByVal Type As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByTypeQuery(Connections, Columns, Type), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByTypeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Type As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [Type]" + SQLIsEqualTo(Type) + ""
    End Function

    ''' <summary>
    ''' The only single-column lookup with a Boolean filter besides OpenDataTableByExported;
    ''' SQLIsEqualTo receives a VB Boolean.
    ''' </summary>
    Public Shared Function OpenDataTableByPostedToAR(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToAR As Boolean) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByPostedToARQuery(Connections, Columns, PostedToAR), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByPostedToARQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PostedToAR As Boolean) As String
        Return "Select " + Columns + " From [tbInvoice] Where [PostedToAR]" + SQLIsEqualTo(PostedToAR) + ""
    End Function

    ''' <summary>
    ''' GUIDOrder lookup; also the first condition of
    ''' OpenDataTableByGUIDOrderTypeSubTotalExchangeRate.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDOrder]" + SQLIsEqualTo(GUIDOrder) + ""
    End Function

    ''' <summary>
    ''' Three conditions on key, PostedToAR and Type, all of which must match; since the key alone
    ''' picks at most one invoice, the extra two act as a check on that invoice's state.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoicePostedToARType(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String, ByVal PostedToAR As Boolean, ByVal Type As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDInvoicePostedToARTypeQuery(Connections, Columns, GUIDInvoice, PostedToAR, Type), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Conditions are joined with " And " in parameter order: [GUIDInvoice], then [PostedToAR],
    ''' then [Type], each followed by its SQLIsEqualTo text.
    ''' </summary>
    Public Shared Function GetOpenByGUIDInvoicePostedToARTypeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String, ByVal PostedToAR As Boolean, ByVal Type As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDInvoice]" + SQLIsEqualTo(GUIDInvoice) + " And [PostedToAR]" + SQLIsEqualTo(PostedToAR) + " And [Type]" + SQLIsEqualTo(Type) + ""
    End Function

    ''' <summary>
    ''' InvoiceFormat is text up to 15 characters.
    ''' </summary>
    Public Shared Function OpenDataTableByInvoiceFormat(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceFormat As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByInvoiceFormatQuery(Connections, Columns, InvoiceFormat), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByInvoiceFormatQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceFormat As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [InvoiceFormat]" + SQLIsEqualTo(InvoiceFormat) + ""
    End Function

    ''' <summary>
    ''' Requires both the customer and the invoice key to match, so an invoice key belonging to
    ''' another customer returns an empty table.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomerGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal GUIDInvoice As String) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDCustomerGUIDInvoiceQuery(Connections, Columns, GUIDCustomer, GUIDInvoice), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDCustomerGUIDInvoiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal GUIDInvoice As String) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) + " And [GUIDInvoice]" + SQLIsEqualTo(GUIDInvoice) + ""
    End Function

    ''' <summary>
    ''' Six conditions, all of which must match: Type, Exported, TotalAmount, GUIDCustomer,
    ''' GUIDOrder and InvoiceDate. TotalAmount and InvoiceDate are Object, matching their
    ''' properties, so values read from one row can be used to look for rows with the same values.
    ''' </summary>
    Public Shared Function OpenDataTableByTypeExportedTotalAmountGUIDCustomerGUIDOrderInvoiceDate(ByVal Connections As Connections, ByVal Columns As String, ByVal Type As String, ByVal Exported As Boolean, ByVal TotalAmount As Object, ByVal GUIDCustomer As String, ByVal GUIDOrder As String, ByVal InvoiceDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByTypeExportedTotalAmountGUIDCustomerGUIDOrderInvoiceDateQuery(Connections, Columns, Type, Exported, TotalAmount, GUIDCustomer, GUIDOrder, InvoiceDate), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Joined with " And " in exactly the parameter order; every value goes through SQLIsEqualTo.
    ''' </summary>
    Public Shared Function GetOpenByTypeExportedTotalAmountGUIDCustomerGUIDOrderInvoiceDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Type As String, ByVal Exported As Boolean, ByVal TotalAmount As Object, ByVal GUIDCustomer As String, ByVal GUIDOrder As String, ByVal InvoiceDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [Type]" + SQLIsEqualTo(Type) + " And [Exported]" + SQLIsEqualTo(Exported) + " And [TotalAmount]" + SQLIsEqualTo(TotalAmount) + " And [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) + " And [GUIDOrder]" + SQLIsEqualTo(GUIDOrder) + " And [InvoiceDate]" + SQLIsEqualTo(InvoiceDate) + ""
    End Function

    ''' <summary>
    ''' Boolean lookup on the Exported flag.
    ''' </summary>
    Public Shared Function OpenDataTableByExported(ByVal Connections As Connections, ByVal Columns As String, ByVal Exported As Boolean) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByExportedQuery(Connections, Columns, Exported), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByExportedQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Exported As Boolean) As String
        Return "Select " + Columns + " From [tbInvoice] Where [Exported]" + SQLIsEqualTo(Exported) + ""
    End Function

    ''' <summary>
    ''' Four conditions: GUIDCustomer, Type, GUIDInvoice and DueDate, all required; DueDate is
    ''' Object like the property.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomerTypeGUIDInvoiceDueDate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal Type As String, ByVal GUIDInvoice As String, ByVal DueDate As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDCustomerTypeGUIDInvoiceDueDateQuery(Connections, Columns, GUIDCustomer, Type, GUIDInvoice, DueDate), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDCustomerTypeGUIDInvoiceDueDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal Type As String, ByVal GUIDInvoice As String, ByVal DueDate As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) + " And [Type]" + SQLIsEqualTo(Type) + " And [GUIDInvoice]" + SQLIsEqualTo(GUIDInvoice) + " And [DueDate]" + SQLIsEqualTo(DueDate) + ""
    End Function

    ''' <summary>
    ''' Seven conditions: customer, key, Type, InvoiceNumber, InvoiceDate, DueDate and TotalAmount
    ''' must all match, so the result is empty unless the stored row agrees on every one of them.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomerGUIDInvoiceTypeInvoiceNumberInvoiceDateDueDateTotalAmount(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal GUIDInvoice As String, ByVal Type As String, ByVal InvoiceNumber As String, ByVal InvoiceDate As Object, ByVal DueDate As Object, ByVal TotalAmount As Object) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDCustomerGUIDInvoiceTypeInvoiceNumberInvoiceDateDueDateTotalAmountQuery(Connections, Columns, GUIDCustomer, GUIDInvoice, Type, InvoiceNumber, InvoiceDate, DueDate, TotalAmount), TABLE_NAME, False))
    End Function

    Public Shared Function GetOpenByGUIDCustomerGUIDInvoiceTypeInvoiceNumberInvoiceDateDueDateTotalAmountQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal GUIDInvoice As String, ByVal Type As String, ByVal InvoiceNumber As String, ByVal InvoiceDate As Object, ByVal DueDate As Object, ByVal TotalAmount As Object) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) + " And [GUIDInvoice]" + SQLIsEqualTo(GUIDInvoice) + " And [Type]" + SQLIsEqualTo(Type) + " And [InvoiceNumber]" + SQLIsEqualTo(InvoiceNumber) + " And [InvoiceDate]" + SQLIsEqualTo(InvoiceDate) + " And [DueDate]" + SQLIsEqualTo(DueDate) + " And [TotalAmount]" + SQLIsEqualTo(TotalAmount) + ""
    End Function

    ''' <summary>
    ''' The only query taking a Decimal filter, for ExchangeRate, the same type the ExchangeRate
    ''' property returns; SubTotal is Object like its property.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderTypeSubTotalExchangeRate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String, ByVal Type As String, ByVal SubTotal As Object, ByVal ExchangeRate As Decimal) As DataTable
        Return (Connections.ReturnDataTable(GetOpenByGUIDOrderTypeSubTotalExchangeRateQuery(Connections, Columns, GUIDOrder, Type, SubTotal, ExchangeRate), TABLE_NAME, False))
    End Function

    ''' <summary>
    ''' Four conditions joined with And: GUIDOrder, Type, SubTotal, ExchangeRate.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderTypeSubTotalExchangeRateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String, ByVal Type As String, ByVal SubTotal As Object, ByVal ExchangeRate As Decimal) As String
        Return "Select " + Columns + " From [tbInvoice] Where [GUIDOrder]" + SQLIsEqualTo(GUIDOrder) + " And [Type]" + SQLIsEqualTo(Type) + " And [SubTotal]" + SQLIsEqualTo(SubTotal) + " And [ExchangeRate]" + SQLIsEqualTo(ExchangeRate) + ""
    End Function

    ''' <summary>
    ''' Key property: the setter converts text into the System.Guid column, the getter converts
    ''' back, and GenerateUpdateStatement reads this column for its WHERE condition, so reassigning
    ''' it redirects the update to another database row.
    ''' </summary>
    Public Overridable Property GUIDInvoice As String
        Get

            ' The "" & prefix yields "" rather than Nothing when ToAdodbGuid returns Nothing, so
            ' GUID properties always return a String object.
            Return CStr("" & ToAdodbGuid(m__Row("GUIDInvoice")))

        End Get
        Set(ByVal Value As String)

            ' The text passes through ToAdoDotNetGuid before storage because NewTable types this
            ' column as System.Guid; the text read back afterwards is produced by ToAdodbGuid, not
            ' echoed from the assignment.
            m__Row("GUIDInvoice") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' TxnID is an Integer column exposed as Object, so no numeric conversion happens in the
    ''' getter; writes go through NumericOrEmpty with the table and column names.
    ''' </summary>
    Public Overridable Property TxnID As Object
        Get

            ' Object numeric and date getters return NothingIfNull's result for the raw cell, so
            ' callers cast it themselves and must allow for a missing value.
            Return NothingIfNull(m__Row("TxnID"))

        End Get
        Set(ByVal Value As Object)

            m__Row("TxnID") = NumericOrEmpty(Value, TABLE_NAME, "TxnID")

        End Set
    End Property


    ''' <summary>
    ''' InvoiceNumber keeps at most 40 characters: a 45-character string is stored as its first 40,
    ''' a shorter one unchanged, with no error raised.
    ''' </summary>
    Public Overridable Property InvoiceNumber As String
        Get

            ' VB's & treats a DBNull cell as an empty string, so a null text column reads as ""
            ' instead of throwing; CStr then only fixes the static type.
            Return CStr("" & m__Row("InvoiceNumber"))

        End Get
        Set(ByVal Value As String)

            ' Left also returns "" for a Nothing input, so this setter stores "" rather than
            ' DBNull when handed Nothing.
            m__Row("InvoiceNumber") = Left(Value, 40)

        End Set
    End Property


    ''' <summary>
    ''' Same text-to-Guid pair of helpers as the key; the String it returns is the type
    ''' OpenDataTableByGUIDOrder takes.
    ''' </summary>
    Public Overridable Property GUIDOrder As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDOrder")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDOrder") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' DateTime in the schema but Object here, matching the Object parameter of
    ''' OpenDataTableByInvoiceDate so a value read here can be passed back as a filter.
    ''' </summary>
    Public Overridable Property InvoiceDate As Object
        Get

            Return NothingIfNull(m__Row("InvoiceDate"))

        End Get
        Set(ByVal Value As Object)

            ' DateOrEmpty receives the value with the table and column names, the same calling
            ' shape NumericOrEmpty uses for numeric columns.
            m__Row("InvoiceDate") = DateOrEmpty(Value, TABLE_NAME, "InvoiceDate")

        End Set
    End Property


    ''' <summary>
    ''' Type holds one character: assigning "XY" stores "X". The same column is filtered by
    ''' GetOpenByTypeQuery and by four of the composite queries.
    ''' </summary>
    Public Overridable Property Type As String
        Get

            Return CStr("" & m__Row("Type"))

        End Get
        Set(ByVal Value As String)

            m__Row("Type") = Left(Value, 1)

        End Set
    End Property


    ''' <summary>
    ''' Read through CBool and False on fresh rows from NewTable(); also the Boolean filter of
    ''' OpenDataTableByPostedToAR.
    ''' </summary>
    Public Overridable Property PostedToAR As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("PostedToAR")))

        End Get
        Set(ByVal Value As Boolean)

            ' Boolean setters store the value directly; a VB Boolean cannot be Nothing, so this
            ' property can never put DBNull back into the column.
            m__Row("PostedToAR") = Value

        End Set
    End Property


    ''' <summary>
    ''' DatePosted is set independently of PostedToAR; this class never changes one when the other
    ''' is assigned.
    ''' </summary>
    Public Overridable Property DatePosted As Object
        Get

            Return NothingIfNull(m__Row("DatePosted"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DatePosted") = DateOrEmpty(Value, TABLE_NAME, "DatePosted")

        End Set
    End Property


    ''' <summary>
    ''' Cut to 15 characters, so a 20-character format name keeps only its first 15.
    ''' </summary>
    Public Overridable Property InvoiceFormat As String
        Get

            Return CStr("" & m__Row("InvoiceFormat"))

        End Get
        Set(ByVal Value As String)

            m__Row("InvoiceFormat") = Left(Value, 15)

        End Set
    End Property


    ''' <summary>
    ''' Printed and DatePrinted are separate columns; setting one leaves the other as it was.
    ''' </summary>
    Public Overridable Property Printed As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("Printed")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("Printed") = Value

        End Set
    End Property


    ''' <summary>
    ''' Date columns such as DatePrinted are written only through DateOrEmpty and read back through
    ''' NothingIfNull.
    ''' </summary>
    Public Overridable Property DatePrinted As Object
        Get

            Return NothingIfNull(m__Row("DatePrinted"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DatePrinted") = DateOrEmpty(Value, TABLE_NAME, "DatePrinted")

        End Set
    End Property


    ''' <summary>
    ''' ReadyToPrint starts False on rows from NewTable() like every other flag.
    ''' </summary>
    Public Overridable Property ReadyToPrint As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("ReadyToPrint")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("ReadyToPrint") = Value

        End Set
    End Property


    ''' <summary>
    ''' GUIDBranch and the text BranchID are written independently; nothing here keeps the two in
    ''' step.
    ''' </summary>
    Public Overridable Property GUIDBranch As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDBranch")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDBranch") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' Cut to 15 characters; OpenDataTableByBranchID filters on this text column.
    ''' </summary>
    Public Overridable Property BranchID As String
        Get

            Return CStr("" & m__Row("BranchID"))

        End Get
        Set(ByVal Value As String)

            m__Row("BranchID") = Left(Value, 15)

        End Set
    End Property


    ''' <summary>
    ''' Object-typed date that can be passed directly as the OpenDataTableByOrderDate filter.
    ''' </summary>
    Public Overridable Property OrderDate As Object
        Get

            Return NothingIfNull(m__Row("OrderDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("OrderDate") = DateOrEmpty(Value, TABLE_NAME, "OrderDate")

        End Set
    End Property


    ''' <summary>
    ''' EntryDate is a plain date column with no lookup of its own.
    ''' </summary>
    Public Overridable Property EntryDate As Object
        Get

            Return NothingIfNull(m__Row("EntryDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("EntryDate") = DateOrEmpty(Value, TABLE_NAME, "EntryDate")

        End Set
    End Property


    ''' <summary>
    ''' Keeps five characters: "ABCDEFG" is stored as "ABCDE". CreditApprovedBy, HoldReleasedBy,
    ''' CreatedBy and UpdatedBy apply the same five-character cut.
    ''' </summary>
    Public Overridable Property EnteredBy As String
        Get

            Return CStr("" & m__Row("EnteredBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("EnteredBy") = Left(Value, 5)

        End Set
    End Property


    ''' <summary>
    ''' Five-character limit, as for EnteredBy.
    ''' </summary>
    Public Overridable Property CreditApprovedBy As String
        Get

            Return CStr("" & m__Row("CreditApprovedBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("CreditApprovedBy") = Left(Value, 5)

        End Set
    End Property


    ''' <summary>
    ''' CreditApprovalDate is not set when CreditApprovedBy changes; callers set both.
    ''' </summary>
    Public Overridable Property CreditApprovalDate As Object
        Get

            Return NothingIfNull(m__Row("CreditApprovalDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CreditApprovalDate") = DateOrEmpty(Value, TABLE_NAME, "CreditApprovalDate")

        End Set
    End Property


    ''' <summary>
    ''' ShipVia and FOB below both keep 25 characters.
    ''' </summary>
    Public Overridable Property ShipVia As String
        Get

            Return CStr("" & m__Row("ShipVia"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipVia") = Left(Value, 25)

        End Set
    End Property


    Public Overridable Property FOB As String
        Get

            Return CStr("" & m__Row("FOB"))

        End Get
        Set(ByVal Value As String)

            m__Row("FOB") = Left(Value, 25)

        End Set
    End Property


    ''' <summary>
    ''' RequestedShipDate has no lookup; ShipmentPromisedDate below does.
    ''' </summary>
    Public Overridable Property RequestedShipDate As Object
        Get

            Return NothingIfNull(m__Row("RequestedShipDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("RequestedShipDate") = DateOrEmpty(Value, TABLE_NAME, "RequestedShipDate")

        End Set
    End Property


    ''' <summary>
    ''' Object-typed, matching OpenDataTableByShipmentPromisedDate's filter parameter.
    ''' </summary>
    Public Overridable Property ShipmentPromisedDate As Object
        Get

            Return NothingIfNull(m__Row("ShipmentPromisedDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("ShipmentPromisedDate") = DateOrEmpty(Value, TABLE_NAME, "ShipmentPromisedDate")

        End Set
    End Property


    ''' <summary>
    ''' One character, like Type and DiscountType: a longer value keeps only its first character.
    ''' </summary>
    Public Overridable Property BackorderCriteria As String
        Get

            Return CStr("" & m__Row("BackorderCriteria"))

        End Get
        Set(ByVal Value As String)

            m__Row("BackorderCriteria") = Left(Value, 1)

        End Set
    End Property


    ''' <summary>
    ''' ManualHold is a flag; HoldReleasedBy and HoldReleasedDate are separate columns this setter
    ''' does not touch.
    ''' </summary>
    Public Overridable Property ManualHold As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("ManualHold")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("ManualHold") = Value

        End Set
    End Property


    ''' <summary>
    ''' Five-character limit, like EnteredBy.
    ''' </summary>
    Public Overridable Property HoldReleasedBy As String
        Get

            Return CStr("" & m__Row("HoldReleasedBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("HoldReleasedBy") = Left(Value, 5)

        End Set
    End Property


    Public Overridable Property HoldReleasedDate As Object
        Get

            Return NothingIfNull(m__Row("HoldReleasedDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("HoldReleasedDate") = DateOrEmpty(Value, TABLE_NAME, "HoldReleasedDate")

        End Set
    End Property


    ''' <summary>
    ''' Integer column exposed as Object and written through NumericOrEmpty.
    ''' </summary>
    Public Overridable Property NumberShipments As Object
        Get

            Return NothingIfNull(m__Row("NumberShipments"))

        End Get
        Set(ByVal Value As Object)

            m__Row("NumberShipments") = NumericOrEmpty(Value, TABLE_NAME, "NumberShipments")

        End Set
    End Property


    Public Overridable Property LastShipmentDate As Object
        Get

            Return NothingIfNull(m__Row("LastShipmentDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("LastShipmentDate") = DateOrEmpty(Value, TABLE_NAME, "LastShipmentDate")

        End Set
    End Property


    ''' <summary>
    ''' Completed and DateCompleted are written independently.
    ''' </summary>
    Public Overridable Property Completed As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("Completed")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("Completed") = Value

        End Set
    End Property


    ''' <summary>
    ''' Object-typed, matching the filter of OpenDataTableByDateCompleted.
    ''' </summary>
    Public Overridable Property DateCompleted As Object
        Get

            Return NothingIfNull(m__Row("DateCompleted"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DateCompleted") = DateOrEmpty(Value, TABLE_NAME, "DateCompleted")

        End Set
    End Property


    ''' <summary>
    ''' GUIDCustomer is a condition in four of the queries above, each taking it as the String this
    ''' property returns.
    ''' </summary>
    Public Overridable Property GUIDCustomer As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDCustomer")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDCustomer") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' Bill-to name keeps 50 characters.
    ''' </summary>
    Public Overridable Property BillToName As String
        Get

            Return CStr("" & m__Row("BillToName"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToName") = Left(Value, 50)

        End Set
    End Property


    ''' <summary>
    ''' Each bill-to address line keeps 80 characters; an 85-character line loses its last five.
    ''' </summary>
    Public Overridable Property BillToAddress1 As String
        Get

            Return CStr("" & m__Row("BillToAddress1"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToAddress1") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property BillToAddress2 As String
        Get

            Return CStr("" & m__Row("BillToAddress2"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToAddress2") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property BillToAddress3 As String
        Get

            Return CStr("" & m__Row("BillToAddress3"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToAddress3") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property BillToAddress4 As String
        Get

            Return CStr("" & m__Row("BillToAddress4"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToAddress4") = Left(Value, 80)

        End Set
    End Property


    ''' <summary>
    ''' City keeps 80 characters, the same width as the address lines.
    ''' </summary>
    Public Overridable Property BillToCity As String
        Get

            Return CStr("" & m__Row("BillToCity"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToCity") = Left(Value, 80)

        End Set
    End Property


    ''' <summary>
    ''' State keeps 40 characters.
    ''' </summary>
    Public Overridable Property BillToState As String
        Get

            Return CStr("" & m__Row("BillToState"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToState") = Left(Value, 40)

        End Set
    End Property


    ''' <summary>
    ''' Postal code keeps 30 characters.
    ''' </summary>
    Public Overridable Property BillToZip As String
        Get

            Return CStr("" & m__Row("BillToZip"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToZip") = Left(Value, 30)

        End Set
    End Property


    ''' <summary>
    ''' Country keeps 60 characters.
    ''' </summary>
    Public Overridable Property BillToCountry As String
        Get

            Return CStr("" & m__Row("BillToCountry"))

        End Get
        Set(ByVal Value As String)

            m__Row("BillToCountry") = Left(Value, 60)

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; the text LocationID column is a separate property near the end.
    ''' </summary>
    Public Overridable Property GUIDLocation As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDLocation")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDLocation") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' ShipToOverride is a flag; this class does not copy or clear the ship-to fields when it
    ''' changes.
    ''' </summary>
    Public Overridable Property ShipToOverride As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("ShipToOverride")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("ShipToOverride") = Value

        End Set
    End Property


    ''' <summary>
    ''' Attention line keeps 50 characters.
    ''' </summary>
    Public Overridable Property ShipToAttn As String
        Get

            Return CStr("" & m__Row("ShipToAttn"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToAttn") = Left(Value, 50)

        End Set
    End Property


    ''' <summary>
    ''' Ship-to address lines use the same 80-character width as the bill-to lines.
    ''' </summary>
    Public Overridable Property ShipToAddress1 As String
        Get

            Return CStr("" & m__Row("ShipToAddress1"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToAddress1") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property ShipToAddress2 As String
        Get

            Return CStr("" & m__Row("ShipToAddress2"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToAddress2") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property ShipToAddress3 As String
        Get

            Return CStr("" & m__Row("ShipToAddress3"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToAddress3") = Left(Value, 80)

        End Set
    End Property


    Public Overridable Property ShipToAddress4 As String
        Get

            Return CStr("" & m__Row("ShipToAddress4"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToAddress4") = Left(Value, 80)

        End Set
    End Property


    ''' <summary>
    ''' Ship-to city, 80 characters.
    ''' </summary>
    Public Overridable Property ShipToCity As String
        Get

            Return CStr("" & m__Row("ShipToCity"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToCity") = Left(Value, 80)

        End Set
    End Property


    ''' <summary>
    ''' Ship-to state, 40 characters.
    ''' </summary>
    Public Overridable Property ShipToState As String
        Get

            Return CStr("" & m__Row("ShipToState"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToState") = Left(Value, 40)

        End Set
    End Property


    ''' <summary>
    ''' Ship-to postal code, 30 characters.
    ''' </summary>
    Public Overridable Property ShipToZip As String
        Get

            Return CStr("" & m__Row("ShipToZip"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToZip") = Left(Value, 30)

        End Set
    End Property


    ''' <summary>
    ''' Ship-to country, 60 characters.
    ''' </summary>
    Public Overridable Property ShipToCountry As String
        Get

            Return CStr("" & m__Row("ShipToCountry"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToCountry") = Left(Value, 60)

        End Set
    End Property


    ''' <summary>
    ''' PO keeps 25 characters and has its own lookup, OpenDataTableByPO.
    ''' </summary>
    Public Overridable Property PO As String
        Get

            Return CStr("" & m__Row("PO"))

        End Get
        Set(ByVal Value As String)

            m__Row("PO") = Left(Value, 25)

        End Set
    End Property


    ''' <summary>
    ''' SalespersonID keeps 20 characters; GUIDSalesperson and SalespersonName are stored
    ''' separately.
    ''' </summary>
    Public Overridable Property SalespersonID As String
        Get

            Return CStr("" & m__Row("SalespersonID"))

        End Get
        Set(ByVal Value As String)

            m__Row("SalespersonID") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' TaxID keeps 31 characters and has its own lookup.
    ''' </summary>
    Public Overridable Property TaxID As String
        Get

            Return CStr("" & m__Row("TaxID"))

        End Get
        Set(ByVal Value As String)

            m__Row("TaxID") = Left(Value, 31)

        End Set
    End Property


    ''' <summary>
    ''' SubTotal is a Decimal column exposed as Object; it is one of the four conditions of the
    ''' GUIDOrder/Type/SubTotal/ExchangeRate query.
    ''' </summary>
    Public Overridable Property SubTotal As Object
        Get

            Return NothingIfNull(m__Row("SubTotal"))

        End Get
        Set(ByVal Value As Object)

            m__Row("SubTotal") = NumericOrEmpty(Value, TABLE_NAME, "SubTotal")

        End Set
    End Property


    ''' <summary>
    ''' DiscountType is one character.
    ''' </summary>
    Public Overridable Property DiscountType As String
        Get

            Return CStr("" & m__Row("DiscountType"))

        End Get
        Set(ByVal Value As String)

            m__Row("DiscountType") = Left(Value, 1)

        End Set
    End Property


    ''' <summary>
    ''' Percentages are Decimal columns written through NumericOrEmpty; this class does not compute
    ''' DiscountAmount from the percentage.
    ''' </summary>
    Public Overridable Property InvoiceDiscountPct As Object
        Get

            Return NothingIfNull(m__Row("InvoiceDiscountPct"))

        End Get
        Set(ByVal Value As Object)

            m__Row("InvoiceDiscountPct") = NumericOrEmpty(Value, TABLE_NAME, "InvoiceDiscountPct")

        End Set
    End Property


    ''' <summary>
    ''' Stored separately from InvoiceDiscountPct; setting one leaves the other unchanged.
    ''' </summary>
    Public Overridable Property DiscountAmount As Object
        Get

            Return NothingIfNull(m__Row("DiscountAmount"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DiscountAmount") = NumericOrEmpty(Value, TABLE_NAME, "DiscountAmount")

        End Set
    End Property


    ''' <summary>
    ''' TaxPct and FrtTaxPct are independent Decimal columns.
    ''' </summary>
    Public Overridable Property TaxPct As Object
        Get

            Return NothingIfNull(m__Row("TaxPct"))

        End Get
        Set(ByVal Value As Object)

            m__Row("TaxPct") = NumericOrEmpty(Value, TABLE_NAME, "TaxPct")

        End Set
    End Property


    Public Overridable Property FrtTaxPct As Object
        Get

            Return NothingIfNull(m__Row("FrtTaxPct"))

        End Get
        Set(ByVal Value As Object)

            m__Row("FrtTaxPct") = NumericOrEmpty(Value, TABLE_NAME, "FrtTaxPct")

        End Set
    End Property


    ''' <summary>
    ''' SalesTax is stored as given; nothing here derives it from TaxPct.
    ''' </summary>
    Public Overridable Property SalesTax As Object
        Get

            Return NothingIfNull(m__Row("SalesTax"))

        End Get
        Set(ByVal Value As Object)

            m__Row("SalesTax") = NumericOrEmpty(Value, TABLE_NAME, "SalesTax")

        End Set
    End Property


    ''' <summary>
    ''' ShippingCharge is a Decimal column, stored as given.
    ''' </summary>
    Public Overridable Property ShippingCharge As Object
        Get

            Return NothingIfNull(m__Row("ShippingCharge"))

        End Get
        Set(ByVal Value As Object)

            m__Row("ShippingCharge") = NumericOrEmpty(Value, TABLE_NAME, "ShippingCharge")

        End Set
    End Property


    ''' <summary>
    ''' TotalAmount is Object like the TotalAmount filter parameters of the composite queries; this
    ''' class does not recompute it from SubTotal, tax or shipping.
    ''' </summary>
    Public Overridable Property TotalAmount As Object
        Get

            Return NothingIfNull(m__Row("TotalAmount"))

        End Get
        Set(ByVal Value As Object)

            m__Row("TotalAmount") = NumericOrEmpty(Value, TABLE_NAME, "TotalAmount")

        End Set
    End Property


    ''' <summary>
    ''' Reference keeps 100 characters.
    ''' </summary>
    Public Overridable Property Reference As String
        Get

            Return CStr("" & m__Row("Reference"))

        End Get
        Set(ByVal Value As String)

            m__Row("Reference") = Left(Value, 100)

        End Set
    End Property


    ''' <summary>
    ''' GUIDTerms is the Guid reference; TermsCode and TermsDescription are copies kept as text.
    ''' </summary>
    Public Overridable Property GUIDTerms As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDTerms")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDTerms") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' TermsCode keeps 31 characters.
    ''' </summary>
    Public Overridable Property TermsCode As String
        Get

            Return CStr("" & m__Row("TermsCode"))

        End Get
        Set(ByVal Value As String)

            m__Row("TermsCode") = Left(Value, 31)

        End Set
    End Property


    ''' <summary>
    ''' TermsDescription keeps 80 characters.
    ''' </summary>
    Public Overridable Property TermsDescription As String
        Get

            Return CStr("" & m__Row("TermsDescription"))

        End Get
        Set(ByVal Value As String)

            m__Row("TermsDescription") = Left(Value, 80)

        End Set
    End Property


    ''' <summary>
    ''' DiscountDate is not derived from GUIDTerms here.
    ''' </summary>
    Public Overridable Property DiscountDate As Object
        Get

            Return NothingIfNull(m__Row("DiscountDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DiscountDate") = DateOrEmpty(Value, TABLE_NAME, "DiscountDate")

        End Set
    End Property


    ''' <summary>
    ''' DiscountAvailable is a Decimal amount written through NumericOrEmpty.
    ''' </summary>
    Public Overridable Property DiscountAvailable As Object
        Get

            Return NothingIfNull(m__Row("DiscountAvailable"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DiscountAvailable") = NumericOrEmpty(Value, TABLE_NAME, "DiscountAvailable")

        End Set
    End Property


    ''' <summary>
    ''' DueDate is Object, matching the DueDate filter of two composite queries.
    ''' </summary>
    Public Overridable Property DueDate As Object
        Get

            Return NothingIfNull(m__Row("DueDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DueDate") = DateOrEmpty(Value, TABLE_NAME, "DueDate")

        End Set
    End Property


    ''' <summary>
    ''' ContractID keeps 25 characters.
    ''' </summary>
    Public Overridable Property ContractID As String
        Get

            Return CStr("" & m__Row("ContractID"))

        End Get
        Set(ByVal Value As String)

            m__Row("ContractID") = Left(Value, 25)

        End Set
    End Property


    ''' <summary>
    ''' DeliveredTo keeps 50 characters.
    ''' </summary>
    Public Overridable Property DeliveredTo As String
        Get

            Return CStr("" & m__Row("DeliveredTo"))

        End Get
        Set(ByVal Value As String)

            m__Row("DeliveredTo") = Left(Value, 50)

        End Set
    End Property


    ''' <summary>
    ''' DeliveredBy keeps 50 characters and has its own lookup.
    ''' </summary>
    Public Overridable Property DeliveredBy As String
        Get

            Return CStr("" & m__Row("DeliveredBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("DeliveredBy") = Left(Value, 50)

        End Set
    End Property


    Public Overridable Property DeliveryDate As Object
        Get

            Return NothingIfNull(m__Row("DeliveryDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DeliveryDate") = DateOrEmpty(Value, TABLE_NAME, "DeliveryDate")

        End Set
    End Property


    ''' <summary>
    ''' DeliveryMiles is Decimal, so fractional distances are stored as given.
    ''' </summary>
    Public Overridable Property DeliveryMiles As Object
        Get

            Return NothingIfNull(m__Row("DeliveryMiles"))

        End Get
        Set(ByVal Value As Object)

            m__Row("DeliveryMiles") = NumericOrEmpty(Value, TABLE_NAME, "DeliveryMiles")

        End Set
    End Property


    ''' <summary>
    ''' NumberOfPackages is an Integer column.
    ''' </summary>
    Public Overridable Property NumberOfPackages As Object
        Get

            Return NothingIfNull(m__Row("NumberOfPackages"))

        End Get
        Set(ByVal Value As Object)

            m__Row("NumberOfPackages") = NumericOrEmpty(Value, TABLE_NAME, "NumberOfPackages")

        End Set
    End Property


    ''' <summary>
    ''' PackageWeight is Decimal.
    ''' </summary>
    Public Overridable Property PackageWeight As Object
        Get

            Return NothingIfNull(m__Row("PackageWeight"))

        End Get
        Set(ByVal Value As Object)

            m__Row("PackageWeight") = NumericOrEmpty(Value, TABLE_NAME, "PackageWeight")

        End Set
    End Property


    ''' <summary>
    ''' No length cut: any string is stored whole, and the column is absent from SmallColumns.
    ''' </summary>
    Public Overridable Property ShippingInstructions As String
        Get

            Return CStr("" & m__Row("ShippingInstructions"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShippingInstructions") = Value

        End Set
    End Property


    ''' <summary>
    ''' Stored whole like ShippingInstructions.
    ''' </summary>
    Public Overridable Property SpecialInstructions As String
        Get

            Return CStr("" & m__Row("SpecialInstructions"))

        End Get
        Set(ByVal Value As String)

            m__Row("SpecialInstructions") = Value

        End Set
    End Property


    ''' <summary>
    ''' Comment keeps 101 characters.
    ''' </summary>
    Public Overridable Property Comment As String
        Get

            Return CStr("" & m__Row("Comment"))

        End Get
        Set(ByVal Value As String)

            m__Row("Comment") = Left(Value, 101)

        End Set
    End Property


    ''' <summary>
    ''' Guid reference filtered by OpenDataTableByGUIDARAccount.
    ''' </summary>
    Public Overridable Property GUIDARAccount As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDARAccount")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDARAccount") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDInvoiceDiscountAccount As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDInvoiceDiscountAccount")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDInvoiceDiscountAccount") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' InvoiceText and Note below are stored whole and are absent from SmallColumns.
    ''' </summary>
    Public Overridable Property InvoiceText As String
        Get

            Return CStr("" & m__Row("InvoiceText"))

        End Get
        Set(ByVal Value As String)

            m__Row("InvoiceText") = Value

        End Set
    End Property


    Public Overridable Property Note As String
        Get

            Return CStr("" & m__Row("Note"))

        End Get
        Set(ByVal Value As String)

            m__Row("Note") = Value

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDShippingChargeAccount As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDShippingChargeAccount")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDShippingChargeAccount") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' AmtPaid is a Decimal column; this class does not compare it with TotalAmount.
    ''' </summary>
    Public Overridable Property AmtPaid As Object
        Get

            Return NothingIfNull(m__Row("AmtPaid"))

        End Get
        Set(ByVal Value As Object)

            m__Row("AmtPaid") = NumericOrEmpty(Value, TABLE_NAME, "AmtPaid")

        End Set
    End Property


    ''' <summary>
    ''' BankId keeps six characters: "ABCDEFGH" is stored as "ABCDEF".
    ''' </summary>
    Public Overridable Property BankId As String
        Get

            Return CStr("" & m__Row("BankId"))

        End Get
        Set(ByVal Value As String)

            m__Row("BankId") = Left(Value, 6)

        End Set
    End Property


    ''' <summary>
    ''' Five characters: "123456" is stored as "12345".
    ''' </summary>
    Public Overridable Property CCExpDate As String
        Get

            Return CStr("" & m__Row("CCExpDate"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCExpDate") = Left(Value, 5)

        End Set
    End Property


    ''' <summary>
    ''' CheckNo keeps 19 characters.
    ''' </summary>
    Public Overridable Property CheckNo As String
        Get

            Return CStr("" & m__Row("CheckNo"))

        End Get
        Set(ByVal Value As String)

            m__Row("CheckNo") = Left(Value, 19)

        End Set
    End Property


    ''' <summary>
    ''' Integer code exposed as Object.
    ''' </summary>
    Public Overridable Property MethodOfPayment As Object
        Get

            Return NothingIfNull(m__Row("MethodOfPayment"))

        End Get
        Set(ByVal Value As Object)

            m__Row("MethodOfPayment") = NumericOrEmpty(Value, TABLE_NAME, "MethodOfPayment")

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDPaymentMethod As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDPaymentMethod")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDPaymentMethod") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' ShipToPhoneNumber keeps 30 characters.
    ''' </summary>
    Public Overridable Property ShipToPhoneNumber As String
        Get

            Return CStr("" & m__Row("ShipToPhoneNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("ShipToPhoneNumber") = Left(Value, 30)

        End Set
    End Property


    ''' <summary>
    ''' TrackingNumber keeps 50 characters and has its own lookup.
    ''' </summary>
    Public Overridable Property TrackingNumber As String
        Get

            Return CStr("" & m__Row("TrackingNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("TrackingNumber") = Left(Value, 50)

        End Set
    End Property


    ''' <summary>
    ''' ContactName keeps 50 characters.
    ''' </summary>
    Public Overridable Property ContactName As String
        Get

            Return CStr("" & m__Row("ContactName"))

        End Get
        Set(ByVal Value As String)

            m__Row("ContactName") = Left(Value, 50)

        End Set
    End Property


    ''' <summary>
    ''' Contact phone and fax each keep 30 characters.
    ''' </summary>
    Public Overridable Property ContactPhoneNumber As String
        Get

            Return CStr("" & m__Row("ContactPhoneNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("ContactPhoneNumber") = Left(Value, 30)

        End Set
    End Property


    Public Overridable Property ContactFAX As String
        Get

            Return CStr("" & m__Row("ContactFAX"))

        End Get
        Set(ByVal Value As String)

            m__Row("ContactFAX") = Left(Value, 30)

        End Set
    End Property


    ''' <summary>
    ''' ContactEMailAddress keeps 200 characters, the widest cut in this class.
    ''' </summary>
    Public Overridable Property ContactEMailAddress As String
        Get

            Return CStr("" & m__Row("ContactEMailAddress"))

        End Get
        Set(ByVal Value As String)

            m__Row("ContactEMailAddress") = Left(Value, 200)

        End Set
    End Property


    ''' <summary>
    ''' TransactionPeriod and TransactionYear are Integer columns, each written through
    ''' NumericOrEmpty.
    ''' </summary>
    Public Overridable Property TransactionPeriod As Object
        Get

            Return NothingIfNull(m__Row("TransactionPeriod"))

        End Get
        Set(ByVal Value As Object)

            m__Row("TransactionPeriod") = NumericOrEmpty(Value, TABLE_NAME, "TransactionPeriod")

        End Set
    End Property


    Public Overridable Property TransactionYear As Object
        Get

            Return NothingIfNull(m__Row("TransactionYear"))

        End Get
        Set(ByVal Value As Object)

            m__Row("TransactionYear") = NumericOrEmpty(Value, TABLE_NAME, "TransactionYear")

        End Set
    End Property


    ''' <summary>
    ''' Carrier keeps 25 characters.
    ''' </summary>
    Public Overridable Property Carrier As String
        Get

            Return CStr("" & m__Row("Carrier"))

        End Get
        Set(ByVal Value As String)

            m__Row("Carrier") = Left(Value, 25)

        End Set
    End Property


    ''' <summary>
    ''' CarrierService keeps 25 characters.
    ''' </summary>
    Public Overridable Property CarrierService As String
        Get

            Return CStr("" & m__Row("CarrierService"))

        End Get
        Set(ByVal Value As String)

            m__Row("CarrierService") = Left(Value, 25)

        End Set
    End Property


    ''' <summary>
    ''' Routing keeps 35 characters.
    ''' </summary>
    Public Overridable Property Routing As String
        Get

            Return CStr("" & m__Row("Routing"))

        End Get
        Set(ByVal Value As String)

            m__Row("Routing") = Left(Value, 35)

        End Set
    End Property


    ''' <summary>
    ''' JobNumber keeps 20 characters; JobID below is a separate 20-character column.
    ''' </summary>
    Public Overridable Property JobNumber As String
        Get

            Return CStr("" & m__Row("JobNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("JobNumber") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' Reference2 keeps 30 characters.
    ''' </summary>
    Public Overridable Property Reference2 As String
        Get

            Return CStr("" & m__Row("Reference2"))

        End Get
        Set(ByVal Value As String)

            m__Row("Reference2") = Left(Value, 30)

        End Set
    End Property


    ''' <summary>
    ''' ExportDate is not set when Exported changes.
    ''' </summary>
    Public Overridable Property ExportDate As Object
        Get

            Return NothingIfNull(m__Row("ExportDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("ExportDate") = DateOrEmpty(Value, TABLE_NAME, "ExportDate")

        End Set
    End Property


    ''' <summary>
    ''' Exported is a condition of OpenDataTableByExported and of the six-condition composite query.
    ''' </summary>
    Public Overridable Property Exported As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("Exported")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("Exported") = Value

        End Set
    End Property


    ''' <summary>
    ''' RetainageAmount is Decimal.
    ''' </summary>
    Public Overridable Property RetainageAmount As Object
        Get

            Return NothingIfNull(m__Row("RetainageAmount"))

        End Get
        Set(ByVal Value As Object)

            m__Row("RetainageAmount") = NumericOrEmpty(Value, TABLE_NAME, "RetainageAmount")

        End Set
    End Property


    ''' <summary>
    ''' RetainageBilled starts False on new rows.
    ''' </summary>
    Public Overridable Property RetainageBilled As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("RetainageBilled")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("RetainageBilled") = Value

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDRetainageGLAccount As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDRetainageGLAccount")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDRetainageGLAccount") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' ContractDate is a plain date column.
    ''' </summary>
    Public Overridable Property ContractDate As Object
        Get

            Return NothingIfNull(m__Row("ContractDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("ContractDate") = DateOrEmpty(Value, TABLE_NAME, "ContractDate")

        End Set
    End Property


    ''' <summary>
    ''' Keeps 15 characters.
    ''' </summary>
    Public Overridable Property ScheduleOfValuesType As String
        Get

            Return CStr("" & m__Row("ScheduleOfValuesType"))

        End Get
        Set(ByVal Value As String)

            m__Row("ScheduleOfValuesType") = Left(Value, 15)

        End Set
    End Property


    ''' <summary>
    ''' The two report ID columns each keep 15 characters.
    ''' </summary>
    Public Overridable Property InvoiceReportID As String
        Get

            Return CStr("" & m__Row("InvoiceReportID"))

        End Get
        Set(ByVal Value As String)

            m__Row("InvoiceReportID") = Left(Value, 15)

        End Set
    End Property


    Public Overridable Property InvoiceDetailReportID As String
        Get

            Return CStr("" & m__Row("InvoiceDetailReportID"))

        End Get
        Set(ByVal Value As String)

            m__Row("InvoiceDetailReportID") = Left(Value, 15)

        End Set
    End Property


    ''' <summary>
    ''' InvoiceStyle is one character.
    ''' </summary>
    Public Overridable Property InvoiceStyle As String
        Get

            Return CStr("" & m__Row("InvoiceStyle"))

        End Get
        Set(ByVal Value As String)

            m__Row("InvoiceStyle") = Left(Value, 1)

        End Set
    End Property


    ''' <summary>
    ''' PreviousAmount and PreviousRetainage are Decimal columns, stored as given.
    ''' </summary>
    Public Overridable Property PreviousAmount As Object
        Get

            Return NothingIfNull(m__Row("PreviousAmount"))

        End Get
        Set(ByVal Value As Object)

            m__Row("PreviousAmount") = NumericOrEmpty(Value, TABLE_NAME, "PreviousAmount")

        End Set
    End Property


    Public Overridable Property PreviousRetainage As Object
        Get

            Return NothingIfNull(m__Row("PreviousRetainage"))

        End Get
        Set(ByVal Value As Object)

            m__Row("PreviousRetainage") = NumericOrEmpty(Value, TABLE_NAME, "PreviousRetainage")

        End Set
    End Property


    ''' <summary>
    ''' UpdatedDate changes only when assigned; neither this setter nor the update generators here
    ''' fill it in.
    ''' </summary>
    Public Overridable Property UpdatedDate As Object
        Get

            Return NothingIfNull(m__Row("UpdatedDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("UpdatedDate") = DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")

        End Set
    End Property


    ''' <summary>
    ''' Guid reference filtered by OpenDataTableByGUIDSalesperson.
    ''' </summary>
    Public Overridable Property GUIDSalesperson As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDSalesperson")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDSalesperson") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' GUIDTaxCode is the reference; TaxCode and TaxCodeDescription are text copies.
    ''' </summary>
    Public Overridable Property GUIDTaxCode As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDTaxCode")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDTaxCode") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' TaxCode keeps three characters: "ABCD" is stored as "ABC".
    ''' </summary>
    Public Overridable Property TaxCode As String
        Get

            Return CStr("" & m__Row("TaxCode"))

        End Get
        Set(ByVal Value As String)

            m__Row("TaxCode") = Left(Value, 3)

        End Set
    End Property


    ''' <summary>
    ''' TaxCodeDescription keeps 31 characters.
    ''' </summary>
    Public Overridable Property TaxCodeDescription As String
        Get

            Return CStr("" & m__Row("TaxCodeDescription"))

        End Get
        Set(ByVal Value As String)

            m__Row("TaxCodeDescription") = Left(Value, 31)

        End Set
    End Property


    ''' <summary>
    ''' OrderNumber keeps 40 characters, the same width as InvoiceNumber.
    ''' </summary>
    Public Overridable Property OrderNumber As String
        Get

            Return CStr("" & m__Row("OrderNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("OrderNumber") = Left(Value, 40)

        End Set
    End Property


    ''' <summary>
    ''' JobID keeps 20 characters.
    ''' </summary>
    Public Overridable Property JobID As String
        Get

            Return CStr("" & m__Row("JobID"))

        End Get
        Set(ByVal Value As String)

            m__Row("JobID") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' CustomerID keeps 20 characters and is stored independently of GUIDCustomer.
    ''' </summary>
    Public Overridable Property CustomerID As String
        Get

            Return CStr("" & m__Row("CustomerID"))

        End Get
        Set(ByVal Value As String)

            m__Row("CustomerID") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' LocationID keeps 41 characters.
    ''' </summary>
    Public Overridable Property LocationID As String
        Get

            Return CStr("" & m__Row("LocationID"))

        End Get
        Set(ByVal Value As String)

            m__Row("LocationID") = Left(Value, 41)

        End Set
    End Property


    ''' <summary>
    ''' SalespersonName keeps 41 characters.
    ''' </summary>
    Public Overridable Property SalespersonName As String
        Get

            Return CStr("" & m__Row("SalespersonName"))

        End Get
        Set(ByVal Value As String)

            m__Row("SalespersonName") = Left(Value, 41)

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDTaxCategory As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDTaxCategory")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDTaxCategory") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' MarketingCode keeps 15 characters.
    ''' </summary>
    Public Overridable Property MarketingCode As String
        Get

            Return CStr("" & m__Row("MarketingCode"))

        End Get
        Set(ByVal Value As String)

            m__Row("MarketingCode") = Left(Value, 15)

        End Set
    End Property


    ''' <summary>
    ''' Guid reference; same conversion pair as the key.
    ''' </summary>
    Public Overridable Property GUIDClass As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDClass")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDClass") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    ''' <summary>
    ''' CCNumber keeps 64 characters.
    ''' </summary>
    Public Overridable Property CCNumber As String
        Get

            Return CStr("" & m__Row("CCNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCNumber") = Left(Value, 64)

        End Set
    End Property


    ''' <summary>
    ''' CCTransID keeps 20 characters.
    ''' </summary>
    Public Overridable Property CCTransID As String
        Get

            Return CStr("" & m__Row("CCTransID"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCTransID") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' CCAuthorizationCode keeps six characters.
    ''' </summary>
    Public Overridable Property CCAuthorizationCode As String
        Get

            Return CStr("" & m__Row("CCAuthorizationCode"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCAuthorizationCode") = Left(Value, 6)

        End Set
    End Property


    ''' <summary>
    ''' CCMerchAcctNumber keeps 16 characters.
    ''' </summary>
    Public Overridable Property CCMerchAcctNumber As String
        Get

            Return CStr("" & m__Row("CCMerchAcctNumber"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCMerchAcctNumber") = Left(Value, 16)

        End Set
    End Property


    ''' <summary>
    ''' CCReconBatchID keeps 84 characters.
    ''' </summary>
    Public Overridable Property CCReconBatchID As String
        Get

            Return CStr("" & m__Row("CCReconBatchID"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCReconBatchID") = Left(Value, 84)

        End Set
    End Property


    ''' <summary>
    ''' Integer column exposed as Object.
    ''' </summary>
    Public Overridable Property CCPaymentGroupingCode As Object
        Get

            Return NothingIfNull(m__Row("CCPaymentGroupingCode"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCPaymentGroupingCode") = NumericOrEmpty(Value, TABLE_NAME, "CCPaymentGroupingCode")

        End Set
    End Property


    ''' <summary>
    ''' CCTxnAuthTime is a DateTime column handled through DateOrEmpty, unlike the text CCExpDate.
    ''' </summary>
    Public Overridable Property CCTxnAuthTime As Object
        Get

            Return NothingIfNull(m__Row("CCTxnAuthTime"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCTxnAuthTime") = DateOrEmpty(Value, TABLE_NAME, "CCTxnAuthTime")

        End Set
    End Property


    ''' <summary>
    ''' CCTxnAuthStamp is an Integer column, separate from the CCTxnAuthTime date.
    ''' </summary>
    Public Overridable Property CCTxnAuthStamp As Object
        Get

            Return NothingIfNull(m__Row("CCTxnAuthStamp"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCTxnAuthStamp") = NumericOrEmpty(Value, TABLE_NAME, "CCTxnAuthStamp")

        End Set
    End Property


    ''' <summary>
    ''' CCAVSStreet and CCAVSZip are Integer columns.
    ''' </summary>
    Public Overridable Property CCAVSStreet As Object
        Get

            Return NothingIfNull(m__Row("CCAVSStreet"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCAVSStreet") = NumericOrEmpty(Value, TABLE_NAME, "CCAVSStreet")

        End Set
    End Property


    Public Overridable Property CCAVSZip As Object
        Get

            Return NothingIfNull(m__Row("CCAVSZip"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCAVSZip") = NumericOrEmpty(Value, TABLE_NAME, "CCAVSZip")

        End Set
    End Property


    ''' <summary>
    ''' CCStatusCode is Integer; the matching message below is free text.
    ''' </summary>
    Public Overridable Property CCStatusCode As Object
        Get

            Return NothingIfNull(m__Row("CCStatusCode"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CCStatusCode") = NumericOrEmpty(Value, TABLE_NAME, "CCStatusCode")

        End Set
    End Property


    ''' <summary>
    ''' Stored whole with no cut and absent from SmallColumns.
    ''' </summary>
    Public Overridable Property CCStatusMessage As String
        Get

            Return CStr("" & m__Row("CCStatusMessage"))

        End Get
        Set(ByVal Value As String)

            m__Row("CCStatusMessage") = Value

        End Set
    End Property


    ''' <summary>
    ''' CreatedDate is not filled in by the constructors; it stays DBNull until assigned.
    ''' </summary>
    Public Overridable Property CreatedDate As Object
        Get

            Return NothingIfNull(m__Row("CreatedDate"))

        End Get
        Set(ByVal Value As Object)

            m__Row("CreatedDate") = DateOrEmpty(Value, TABLE_NAME, "CreatedDate")

        End Set
    End Property


    Public Overridable Property CreatedBy As String
        Get

            Return CStr("" & m__Row("CreatedBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("CreatedBy") = Left(Value, 5)

        End Set
    End Property


    Public Overridable Property UpdatedBy As String
        Get

            Return CStr("" & m__Row("UpdatedBy"))

        End Get
        Set(ByVal Value As String)

            m__Row("UpdatedBy") = Left(Value, 5)

        End Set
    End Property


    ''' <summary>
    ''' DoNotSync and FromOther are flags that start False on new rows.
    ''' </summary>
    Public Overridable Property DoNotSync As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("DoNotSync")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("DoNotSync") = Value

        End Set
    End Property


    Public Overridable Property FromOther As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("FromOther")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("FromOther") = Value

        End Set
    End Property


    ''' <summary>
    ''' GUIDRoute and the Decimal StopNumber are written independently.
    ''' </summary>
    Public Overridable Property GUIDRoute As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDRoute")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDRoute") = ToAdoDotNetGuid(Value)

        End Set
    End Property


    Public Overridable Property StopNumber As Object
        Get

            Return NothingIfNull(m__Row("StopNumber"))

        End Get
        Set(ByVal Value As Object)

            m__Row("StopNumber") = NumericOrEmpty(Value, TABLE_NAME, "StopNumber")

        End Set
    End Property


    ''' <summary>
    ''' InDispute and TaxIncluded start False on new rows.
    ''' </summary>
    Public Overridable Property InDispute As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("InDispute")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("InDispute") = Value

        End Set
    End Property


    Public Overridable Property TaxIncluded As Boolean
        Get

            Return CBool(NothingIfNull(m__Row("TaxIncluded")))

        End Get
        Set(ByVal Value As Boolean)

            m__Row("TaxIncluded") = Value

        End Set
    End Property


    ''' <summary>
    ''' CustomerTaxID and CompanyTaxID each keep 20 characters.
    ''' </summary>
    Public Overridable Property CustomerTaxID As String
        Get

            Return CStr("" & m__Row("CustomerTaxID"))

        End Get
        Set(ByVal Value As String)

            m__Row("CustomerTaxID") = Left(Value, 20)

        End Set
    End Property


    Public Overridable Property CompanyTaxID As String
        Get

            Return CStr("" & m__Row("CompanyTaxID"))

        End Get
        Set(ByVal Value As String)

            m__Row("CompanyTaxID") = Left(Value, 20)

        End Set
    End Property


    ''' <summary>
    ''' Exposed as Decimal rather than Object: the setter stores the Decimal directly without
    ''' NumericOrEmpty, so this property cannot clear the column to DBNull, and new rows from
    ''' NewTable() read 1.
    ''' </summary>
    Public Overridable Property ExchangeRate As Decimal
        Get

            ' CDec converts what NothingIfNull returns into the Decimal this property exposes.
            Return CDec(NothingIfNull(m__Row("ExchangeRate")))

        End Get
        Set(ByVal Value As Decimal)

            m__Row("ExchangeRate") = Value

        End Set
    End Property


    ''' <summary>
    ''' Guid reference and the last column of the schema and of SmallColumns.
    ''' </summary>
    Public Overridable Property GUIDOrderWorkFlowStatus As String
        Get

            Return CStr("" & ToAdodbGuid(m__Row("GUIDOrderWorkFlowStatus")))

        End Get
        Set(ByVal Value As String)

            m__Row("GUIDOrderWorkFlowStatus") = ToAdoDotNetGuid(Value)

        End Set
    End Property

End Class
End Namespace
