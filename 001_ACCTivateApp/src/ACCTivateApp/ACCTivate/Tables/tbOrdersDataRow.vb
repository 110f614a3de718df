' Wraps one row of the tbOrders order table in typed properties and adds shared helpers that build
' the table's schema, fetch rows by various columns, and turn edited rows into update commands. A
' typical path runs like this: a Get...Query function composes the SELECT text, the matching
' Open... function runs it through Connections, and FromDataRow or CollectionFromTable wraps the
' result. Properties then read and change the wrapped row, and GenerateUpdateStatement... hands
' that row to SQLModifyGenerator with a WHERE clause keyed on GUIDOrder. The only instance state
' is the inherited m__Row reference, which points at the row inside its DataTable rather than at a
' copy, so edits appear in the table at once. Setters cut strings to fixed widths and pass GUID,
' date and numeric values through conversion helpers before storing them.
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
  ''' <summary>
  ''' Each instance is a thin view over one DataRow, and no property caches anything. Two wrappers
  ''' built over the same row therefore see each other's edits, and discarding a wrapper leaves the
  ''' row and its changes in the table. The shared members work on tables, rows and SQL text and
  ''' never touch an instance.
  ''' </summary>
  Public Class tbOrdersDataRow
    Inherits TableRow

    ''' <summary>
    ''' Column list meant to be passed as the Columns argument of the Open... and Get...Query
    ''' functions in place of "*". It names every column NewTable defines except
    ''' ShippingInstructions, SpecialInstructions, LostBusinessComment, Note and
    ''' InvoicingErrorMessage, which are also the only string properties whose setters store the
    ''' value without truncating it. A row fetched with this list has none of those five columns, so
    ''' reading or writing their properties on it throws an ArgumentException from the DataRow
    ''' indexer.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDOrder], [OrderNumber], [Type], [GUIDBranch], [GUIDCustomerType], [OrderDate], [EntryDate], [EnteredBy], [OrderStatus], [StatusDate], [StatusChangedBy], [Completed], [InvoiceFormat], [Printed], [ReadyToPrint], [PickTicketPrinted], [PickTicketReadyToPrint], [ShippingDocumentPrinted], [ShippingDocumentReadyToPrint], [CreditApprovedBy], [CreditApprovalDate], [ShipVia], [FOB], [RequestedShipDate], [ShipmentPromisedDate], [DontShipBefore], [DontShipAfter], [QuotedDaysToShip], [BackorderCriteria], [ManualHold], [HoldReleasedBy], [HoldReleasedDate], [LastShipmentDate], [GUIDCustomer], [SoldToOverride], [SoldToName], [SoldToAddress1], [SoldToAddress2], [SoldToAddress3], [SoldToAddress4], [SoldToCity], [SoldToState], [SoldToZip], [SoldToCountry], [GUIDLocation], [ShipToOverride], [ShipToAttn], [ShipToDescription], [ShipToAddress1], [ShipToAddress2], [ShipToAddress3], [ShipToAddress4], [ShipToCity], [ShipToState], [ShipToZip], [ShipToCountry], [PO], [GUIDTaxCode], [TaxPct], [FrtTaxPct], [TaxPercentText], [SchedSubTotal], [SchedDiscountAmount], [SchedSalesTax], [SchedShippingCharge], [SchedTotalAmount], [SubTotal], [DiscountType], [InvoiceDiscountPct], [DiscountAmount], [SalesTax], [TotalAmount], [Reference], [GUIDTerms], [TermsDescription], [SchedTermsDiscountAvailable], [NextInvoiceNumber], [ContractID], [JobNumber], [DeliveredTo], [DeliveredBy], [DeliveryDate], [DeliveryMiles], [NumberOfPackages], [PackageWeight], [Comment], [LostBusinessCode], [TrackingNumber], [Reference2], [ContactName], [ContactPhoneNumber], [ContactFax], [ContactEMailAddress], [PendingShippingCharges], [AmtPaid], [BankId], [CCNumber], [CCExpDate], [CCName], [CCAddress], [CCPostalCode], [CheckNo], [DiscAmt], [MethodOfPayment], [GUIDPaymentMethod], [ReadyToInvoice], [InvoicingError], [Carrier], [CarrierService], [NextShipmentNumber], [MarketingCode], [GUIDSalesperson], [GUIDTaxCategory], [GUIDClass], [GUIDOrderWorkFlowStatus], [BeingPickedBy], [WorkFlowStatusChangedBy], [WorkFlowStatusDate], [OriginType], [OriginID], [GUIDRoute], [StopNumber], [TaxIncluded], [GUIDTemplate], [WebOrderNumber], [WebOrderID], [UpdatedBy], [UpdatedDate], [ExchangeRate], [GUIDRelatedOrder], [ShipWorkstationExportDate]"
    ''' <summary>
    ''' Used as the DataTable name, as the update target given to SQLModifyGenerator, and as the
    ''' table argument of DateOrEmpty and NumericOrEmpty. The SELECT builders below spell out
    ''' [tbOrders] literally instead of using this constant, so a rename has to touch both.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbOrders"
  
    ''' <summary>
    ''' Builds the schema in memory with no database round trip, so rows can be created without a
    ''' connection. Every property indexes m__Row by column name, so each name and type here must
    ''' match its accessor: a column absent from this list makes its property throw, and a type
    ''' change alters what the getters hand back. Only the key, OrderNumber, the Boolean flags and
    ''' ExchangeRate receive a DefaultValue; every other column starts as DBNull in a new row.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
      Dim t As New DataTable(TABLE_NAME)
    
      ' The key column gets a non-null default, so a freshly created row never carries DBNull in
      ' the column that the update methods use for their WHERE clause. The real key is set
      ' afterwards through the GUIDOrder property, as the Connections constructor does.
      t.Columns.Add("GUIDOrder", GetType(Guid))
        t.Columns("GUIDOrder").DefaultValue = Guid.Empty
        t.Columns.Add("OrderNumber", GetType(String))
        ' OrderNumber defaults to an empty string rather than DBNull. The string getters return ""
        ' in both cases, because VB string concatenation treats DBNull as an empty string, but the
        ' stored values differ and reach the update generator as they are.
        t.Columns("OrderNumber").DefaultValue = ""
        t.Columns.Add("Type", GetType(String))
        ' From here on, a column without a DefaultValue line starts as DBNull in every new row.
        ' That is why the getters below go through null-handling helpers or string concatenation
        ' instead of casting the cell directly.
        t.Columns.Add("GUIDBranch", GetType(Guid))
        t.Columns.Add("GUIDCustomerType", GetType(Guid))
        t.Columns.Add("OrderDate", GetType(DateTime))
        t.Columns.Add("EntryDate", GetType(DateTime))
        t.Columns.Add("EnteredBy", GetType(String))
        t.Columns.Add("OrderStatus", GetType(String))
        t.Columns.Add("StatusDate", GetType(DateTime))
      t.Columns.Add("StatusChangedBy", GetType(String))
      t.Columns.Add("Completed", GetType(Boolean))
        ' All thirteen Boolean columns get False as their default, so a new row built from this
        ' schema reads False in each flag without having to be set first.
        t.Columns("Completed").DefaultValue = False
        t.Columns.Add("InvoiceFormat", GetType(String))
        t.Columns.Add("Printed", GetType(Boolean))
        t.Columns("Printed").DefaultValue = False
        t.Columns.Add("ReadyToPrint", GetType(Boolean))
        t.Columns("ReadyToPrint").DefaultValue = False
        t.Columns.Add("PickTicketPrinted", GetType(Boolean))
        t.Columns("PickTicketPrinted").DefaultValue = False
        t.Columns.Add("PickTicketReadyToPrint", GetType(Boolean))
        t.Columns("PickTicketReadyToPrint").DefaultValue = False
        t.Columns.Add("ShippingDocumentPrinted", GetType(Boolean))
        t.Columns("ShippingDocumentPrinted").DefaultValue = False
        t.Columns.Add("ShippingDocumentReadyToPrint", GetType(Boolean))
        t.Columns("ShippingDocumentReadyToPrint").DefaultValue = False
        t.Columns.Add("CreditApprovedBy", GetType(String))
        t.Columns.Add("CreditApprovalDate", GetType(DateTime))
        t.Columns.Add("ShipVia", GetType(String))
        t.Columns.Add("FOB", GetType(String))
        t.Columns.Add("RequestedShipDate", GetType(DateTime))
        t.Columns.Add("ShipmentPromisedDate", GetType(DateTime))
        t.Columns.Add("DontShipBefore", GetType(DateTime))
        t.Columns.Add("DontShipAfter", GetType(DateTime))
        ' QuotedDaysToShip is one of only four Integer columns, together with NumberOfPackages,
        ' MethodOfPayment and NextShipmentNumber; every other numeric column is Decimal. Whatever
        ' NumericOrEmpty returns for these four must convert to Int32, or the DataRow assignment
        ' throws an ArgumentException.
        t.Columns.Add("QuotedDaysToShip", GetType(Integer))
        t.Columns.Add("BackorderCriteria", GetType(String))
        t.Columns.Add("ManualHold", GetType(Boolean))
        t.Columns("ManualHold").DefaultValue = False
        t.Columns.Add("HoldReleasedBy", GetType(String))
        t.Columns.Add("HoldReleasedDate", GetType(DateTime))
        t.Columns.Add("LastShipmentDate", GetType(DateTime))
        t.Columns.Add("GUIDCustomer", GetType(Guid))
        t.Columns.Add("SoldToOverride", GetType(Boolean))
        t.Columns("SoldToOverride").DefaultValue = False
        t.Columns.Add("SoldToName", GetType(String))
        t.Columns.Add("SoldToAddress1", GetType(String))
        t.Columns.Add("SoldToAddress2", GetType(String))
        t.Columns.Add("SoldToAddress3", GetType(String))
        t.Columns.Add("SoldToAddress4", GetType(String))
        t.Columns.Add("SoldToCity", GetType(String))
        t.Columns.Add("SoldToState", GetType(String))
        t.Columns.Add("SoldToZip", GetType(String))
        t.Columns.Add("SoldToCountry", GetType(String))
        t.Columns.Add("GUIDLocation", GetType(Guid))
        t.Columns.Add("ShipToOverride", GetType(Boolean))
        t.Columns("ShipToOverride").DefaultValue = False
        t.Columns.Add("ShipToAttn", GetType(String))
        t.Columns.Add("ShipToDescription", GetType(String))
        t.Columns.Add("ShipToAddress1", GetType(String))
        t.Columns.Add("ShipToAddress2", GetType(String))
        t.Columns.Add("ShipToAddress3", GetType(String))
        t.Columns.Add("ShipToAddress4", GetType(String))
        t.Columns.Add("ShipToCity", GetType(String))
        t.Columns.Add("ShipToState", GetType(String))
        t.Columns.Add("ShipToZip", GetType(String))
        t.Columns.Add("ShipToCountry", GetType(String))
        t.Columns.Add("PO", GetType(String))
        t.Columns.Add("GUIDTaxCode", GetType(Guid))
        ' TaxPct and FrtTaxPct are Decimal columns, while TaxPercentText beside them is a string
        ' that its setter limits to 15 characters.
        t.Columns.Add("TaxPct", GetType(Decimal))
        t.Columns.Add("FrtTaxPct", GetType(Decimal))
        t.Columns.Add("TaxPercentText", GetType(String))
        t.Columns.Add("SchedSubTotal", GetType(Decimal))
        t.Columns.Add("SchedDiscountAmount", GetType(Decimal))
        t.Columns.Add("SchedSalesTax", GetType(Decimal))
        t.Columns.Add("SchedShippingCharge", GetType(Decimal))
        t.Columns.Add("SchedTotalAmount", GetType(Decimal))
      t.Columns.Add("SubTotal", GetType(Decimal))
      t.Columns.Add("DiscountType", GetType(String))
      t.Columns.Add("InvoiceDiscountPct", GetType(Decimal))
      t.Columns.Add("DiscountAmount", GetType(Decimal))
      t.Columns.Add("SalesTax", GetType(Decimal))
      t.Columns.Add("TotalAmount", GetType(Decimal))
      t.Columns.Add("Reference", GetType(String))
      t.Columns.Add("GUIDTerms", GetType(Guid))
      t.Columns.Add("TermsDescription", GetType(String))
      t.Columns.Add("SchedTermsDiscountAvailable", GetType(Decimal))
      t.Columns.Add("NextInvoiceNumber", GetType(String))
      t.Columns.Add("ContractID", GetType(String))
      t.Columns.Add("JobNumber", GetType(String))
      t.Columns.Add("DeliveredTo", GetType(String))
      t.Columns.Add("DeliveredBy", GetType(String))
      t.Columns.Add("DeliveryDate", GetType(DateTime))
      t.Columns.Add("DeliveryMiles", GetType(Decimal))
      t.Columns.Add("NumberOfPackages", GetType(Integer))
      t.Columns.Add("PackageWeight", GetType(Decimal))
        ' ShippingInstructions and SpecialInstructions are defined here but left out of
        ' SmallColumns, and their setters apply no length limit.
        t.Columns.Add("ShippingInstructions", GetType(String))
        t.Columns.Add("SpecialInstructions", GetType(String))
      t.Columns.Add("Comment", GetType(String))
      t.Columns.Add("LostBusinessCode", GetType(String))
      ' LostBusinessComment and Note are likewise left out of SmallColumns and are stored
      ' untruncated.
      t.Columns.Add("LostBusinessComment", GetType(String))
      t.Columns.Add("Note", GetType(String))
      t.Columns.Add("TrackingNumber", GetType(String))
      t.Columns.Add("Reference2", GetType(String))
      t.Columns.Add("ContactName", GetType(String))
      t.Columns.Add("ContactPhoneNumber", GetType(String))
      t.Columns.Add("ContactFax", GetType(String))
      t.Columns.Add("ContactEMailAddress", GetType(String))
      t.Columns.Add("PendingShippingCharges", GetType(Decimal))
      t.Columns.Add("AmtPaid", GetType(Decimal))
      t.Columns.Add("BankId", GetType(String))
      t.Columns.Add("CCNumber", GetType(String))
      t.Columns.Add("CCExpDate", GetType(String))
      t.Columns.Add("CCName", GetType(String))
      t.Columns.Add("CCAddress", GetType(String))
      t.Columns.Add("CCPostalCode", GetType(String))
      t.Columns.Add("CheckNo", GetType(String))
      t.Columns.Add("DiscAmt", GetType(Decimal))
      t.Columns.Add("MethodOfPayment", GetType(Integer))
      t.Columns.Add("GUIDPaymentMethod", GetType(Guid))
      t.Columns.Add("ReadyToInvoice", GetType(Boolean))
      t.Columns("ReadyToInvoice").DefaultValue = False
      t.Columns.Add("InvoicingError", GetType(Boolean))
      t.Columns("InvoicingError").DefaultValue = False
        ' InvoicingErrorMessage is the fifth column left out of SmallColumns, which names
        ' InvoicingError and Carrier next to each other.
        t.Columns.Add("InvoicingErrorMessage", GetType(String))
        t.Columns.Add("Carrier", GetType(String))
        t.Columns.Add("CarrierService", GetType(String))
        t.Columns.Add("NextShipmentNumber", GetType(Integer))
        t.Columns.Add("MarketingCode", GetType(String))
        t.Columns.Add("GUIDSalesperson", GetType(Guid))
        t.Columns.Add("GUIDTaxCategory", GetType(Guid))
        t.Columns.Add("GUIDClass", GetType(Guid))
        t.Columns.Add("GUIDOrderWorkFlowStatus", GetType(Guid))
        t.Columns.Add("BeingPickedBy", GetType(String))
        t.Columns.Add("WorkFlowStatusChangedBy", GetType(String))
        t.Columns.Add("WorkFlowStatusDate", GetType(DateTime))
        t.Columns.Add("OriginType", GetType(String))
        t.Columns.Add("OriginID", GetType(String))
        t.Columns.Add("GUIDRoute", GetType(Guid))
        t.Columns.Add("StopNumber", GetType(Decimal))
        t.Columns.Add("TaxIncluded", GetType(Boolean))
        t.Columns("TaxIncluded").DefaultValue = False
        t.Columns.Add("GUIDTemplate", GetType(Guid))
        t.Columns.Add("WebOrderNumber", GetType(String))
        t.Columns.Add("WebOrderID", GetType(String))
        t.Columns.Add("UpdatedBy", GetType(String))
        t.Columns.Add("UpdatedDate", GetType(DateTime))
        t.Columns.Add("ExchangeRate", GetType(Decimal))
        ' ExchangeRate is the only numeric column with a default. A new row holds 1, so the
        ' ExchangeRate property reads 1D until something else is stored, while every other numeric
        ' column starts as DBNull.
        t.Columns("ExchangeRate").DefaultValue = 1
        t.Columns.Add("GUIDRelatedOrder", GetType(Guid))
        t.Columns.Add("ShipWorkstationExportDate", GetType(DateTime))
      ' The table is returned with no rows; the constructors are what add rows to it.
      Return t
    End Function

    ''' <summary>
    ''' Takes the schema from the database instead. WHERE 1 = 0 is false for every row, so the
    ''' result carries column definitions and no data. This overload sets no DefaultValue itself, so
    ''' the defaults the parameterless overload assigns (the False flags, ExchangeRate 1 and the
    ''' others) are not applied by this code. A row created from this table may therefore start with
    ''' DBNull where the offline schema would hold a value.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
      Return Session.Connections.ReturnDataTable( _
        "SELECT * FROM [tbOrders] WHERE 1 = 0", _
        TABLE_NAME, _
        False)
    End Function

    ''' <summary>
    ''' Creates a private one-row table from the offline schema. Because the row is added with
    ''' Rows.Add, its RowState is Added rather than Detached, and it already holds the column
    ''' defaults from NewTable.
    ''' </summary>
    Public Sub New()
      Dim t As DataTable = NewTable()
      ' NewRow fills each column with its DefaultValue, or with DBNull where none was set.
      m__Row = t.NewRow
      ' Adding the row attaches it to the table; without this step it would stay Detached and the
      ' table would not list it.
      t.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Appends a new row to a caller's table, so several wrappers can share one table, for example
    ''' one built by NewTable(Session) or returned by a query. The table must contain every column
    ''' whose property is used later, or that property throws.
    ''' </summary>
    Public Sub New(Table As DataTable)
      m__Row = Table.NewRow
      Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Wraps an existing row without copying it and without adding it to any table. Row is not
    ''' checked for Nothing here; FromDataRow does that check before calling this.
    ''' </summary>
    Public Sub New(Row As DataRow)
      m__Row = Row
    End Sub
  
    ''' <summary>
    ''' Produces the update command for this instance's row. The WHERE clause is "[GUIDOrder]"
    ''' followed by SQLIsEqualTo applied to the row's GUIDOrder as read by GetDataRowValue, so the
    ''' key has to be in the row before this is called. AcceptChanges is forwarded unchanged, and
    ''' the result is whatever Generate returns.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand
      Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")), AcceptChanges)
    End Function
  
    ''' <summary>
    ''' Shared form for rows that have no wrapper, such as rows of a table filled by a query. The
    ''' parameter shares its name with the instance field, but because the method is Shared only the
    ''' parameter is used. The WHERE clause and the AcceptChanges flag are passed on exactly as in
    ''' GenerateUpdateStatement.
    ''' </summary>
    Public Overloads Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand
      Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Collects one command per row of Table, in the table's row order, and appends them to the
    ''' caller's list, which must already exist. Entries already in Statements are kept, so several
    ''' tables can be gathered into one list before the commands are run.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
      For Each m__Row As DataRow In Table.Rows
        Dim Statement = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
        ' A row for which the generator returns Nothing adds nothing. For example, a three-row
        ' table where one row yields Nothing appends two commands.
        If Statement IsNot Nothing Then Statements.Add(Statement)
      Next
    End Sub

    ''' <summary>
    ''' Wraps every row of Table in table order; an empty table yields an empty collection. The
    ''' wrappers share their rows with the table, so edits made through them change the table, but
    ''' adding to or removing from the returned collection does not add or remove table rows.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbOrdersDataRow)
      Dim c As New ObservableCollection(Of tbOrdersDataRow)
      For Each m__Row As DataRow In Table.Rows
        c.Add(New tbOrdersDataRow(m__Row))
      Next
      Return c
    End Function
    ''' <summary>
    ''' A Nothing row gives Nothing instead of a wrapper around Nothing, so callers of the Open...
    ''' lookups can test the result directly.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbOrdersDataRow
      If Row Is Nothing Then Return Nothing
      Return New tbOrdersDataRow(Row)
    End Function

  
    ''' <summary>
    ''' Builds a new, unsaved row in its own one-row table through the parameterless constructor and
    ''' sets only its key. No query is run, so every other column keeps the NewTable defaults;
    ''' OpenByGUIDOrder is the path that loads an existing order.
    ''' </summary>
    Public Sub New(Connections As Connections, GUIDOrder As String)
      Me.New()
      Me.GUIDOrder = GUIDOrder
    End Sub

    ''' <summary>
    ''' Loads the order with all columns ("*") and wraps it. When the lookup yields Nothing,
    ''' FromDataRow passes Nothing through, so the result must be checked before any property is
    ''' read.
    ''' </summary>
    Public Shared Function OpenByGUIDOrder(Connections As Connections, GUIDOrder As String) As tbOrdersDataRow
      Return FromDataRow(OpenDataRowByGUIDOrder(Connections, "*", GUIDOrder))
    End Function

    ''' <summary>
    ''' Single-row lookup: the query text comes from GetOpenByGUIDOrderQuery, and the row comes back
    ''' from Connections.ReturnDataRow under TABLE_NAME.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDOrder(Connections As Connections, Columns As String, GUIDOrder As String) As DataRow
      Return Connections.ReturnDataRow(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME)
    End Function

    ''' <summary>
    ''' Runs the same query as OpenDataRowByGUIDOrder but returns the whole DataTable, which can be
    ''' fed to CollectionFromTable or GenerateUpdateStatementsForTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrder(Connections As Connections, Columns As String, GUIDOrder As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Every Get...Query function has this shape: "Select ", the Columns text inserted verbatim,
    ''' the table, and then one bracketed column name per key followed by SQLIsEqualTo of the value.
    ''' With Columns "*" the text starts "Select * From [tbOrders] Where [GUIDOrder]". Columns is
    ''' not checked, so it must be a well-formed list such as "*" or SmallColumns. The trailing
    ''' &amp; "" adds nothing.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderQuery(Connections As Connections, Columns As String, GUIDOrder As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function
  
    ''' <summary>
    ''' Returns every order row whose GUIDBranch matches, as a table; the rows can be wrapped with
    ''' CollectionFromTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDBranch(Connections As Connections, Columns As String, GUIDBranch As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDBranchQuery(Connections, Columns, GUIDBranch), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDBranchQuery(Connections As Connections, Columns As String, GUIDBranch As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDBranch]" & SQLIsEqualTo(GUIDBranch) & ""
    End Function
  
    ''' <summary>
    ''' ContractID is matched as the caller passes it; the ContractID setter stores at most 25
    ''' characters, so a longer search value is compared untruncated.
    ''' </summary>
    Public Shared Function OpenDataTableByContractID(Connections As Connections, Columns As String, ContractID As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByContractIDQuery(Connections, Columns, ContractID), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByContractIDQuery(Connections As Connections, Columns As String, ContractID As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [ContractID]" & SQLIsEqualTo(ContractID) & ""
    End Function
  
    ''' <summary>
    ''' JobNumber values are stored at most 20 characters long by the JobNumber setter; the search
    ''' value here is not cut to that width.
    ''' </summary>
    Public Shared Function OpenDataTableByJobNumber(Connections As Connections, Columns As String, JobNumber As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByJobNumberQuery(Connections, Columns, JobNumber), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByJobNumberQuery(Connections As Connections, Columns As String, JobNumber As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [JobNumber]" & SQLIsEqualTo(JobNumber) & ""
    End Function
  
    ''' <summary>
    ''' Filters on the location key; like the other GUID filters, the value arrives as a string and
    ''' its formatting is left to SQLIsEqualTo.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDLocation(Connections As Connections, Columns As String, GUIDLocation As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDLocationQuery(Connections As Connections, Columns As String, GUIDLocation As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDLocation]" & SQLIsEqualTo(GUIDLocation) & ""
    End Function
  
    ''' <summary>
    ''' OrderDate is taken as Object rather than String, so a DateTime or any other value goes to
    ''' SQLIsEqualTo unconverted.
    ''' </summary>
    Public Shared Function OpenDataTableByOrderDate(Connections As Connections, Columns As String, OrderDate As Object) As DataTable
      Return Connections.ReturnDataTable(GetOpenByOrderDateQuery(Connections, Columns, OrderDate), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' The comparison is against the stored OrderDate column as is, so whether a time part takes
    ''' part in the match depends on what was stored.
    ''' </summary>
    Public Shared Function GetOpenByOrderDateQuery(Connections As Connections, Columns As String, OrderDate As Object) As String
      Return "Select " + Columns + " From [tbOrders] Where [OrderDate]" & SQLIsEqualTo(OrderDate) & ""
    End Function
  
    ''' <summary>
    ''' Single-row lookup by order number with all columns. This code does not require order numbers
    ''' to be unique; if several rows match, the choice of row is left to ReturnDataRow.
    ''' </summary>
    Public Shared Function OpenByOrderNumber(Connections As Connections, OrderNumber As String) As tbOrdersDataRow
      Return FromDataRow(OpenDataRowByOrderNumber(Connections, "*", OrderNumber))
    End Function

    ''' <summary>
    ''' Same composition as OpenDataRowByGUIDOrder, but the query keys on OrderNumber.
    ''' </summary>
    Public Shared Function OpenDataRowByOrderNumber(Connections As Connections, Columns As String, OrderNumber As String) As DataRow
      Return Connections.ReturnDataRow(GetOpenByOrderNumberQuery(Connections, Columns, OrderNumber), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByOrderNumber(Connections As Connections, Columns As String, OrderNumber As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByOrderNumberQuery(Connections, Columns, OrderNumber), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByOrderNumberQuery(Connections As Connections, Columns As String, OrderNumber As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [OrderNumber]" & SQLIsEqualTo(OrderNumber) & ""
    End Function
  
    ''' <summary>
    ''' The PO setter keeps at most 25 characters, which bounds what rows can hold in this column.
    ''' </summary>
    Public Shared Function OpenDataTableByPO(Connections As Connections, Columns As String, PO As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByPOQuery(Connections, Columns, PO), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByPOQuery(Connections As Connections, Columns As String, PO As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [PO]" & SQLIsEqualTo(PO) & ""
    End Function
  
    Public Shared Function OpenDataTableByGUIDSalesperson(Connections As Connections, Columns As String, GUIDSalesperson As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDSalespersonQuery(Connections, Columns, GUIDSalesperson), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDSalespersonQuery(Connections As Connections, Columns As String, GUIDSalesperson As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDSalesperson]" & SQLIsEqualTo(GUIDSalesperson) & ""
    End Function
  
    Public Shared Function OpenDataTableByGUIDTaxCategory(Connections As Connections, Columns As String, GUIDTaxCategory As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDTaxCategoryQuery(Connections, Columns, GUIDTaxCategory), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDTaxCategoryQuery(Connections As Connections, Columns As String, GUIDTaxCategory As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDTaxCategory]" & SQLIsEqualTo(GUIDTaxCategory) & ""
    End Function
  
    ''' <summary>
    ''' OrderStatus is kept to one character by its setter, so a status value longer than that
    ''' cannot appear in rows written through this class.
    ''' </summary>
    Public Shared Function OpenDataTableByOrderStatus(Connections As Connections, Columns As String, OrderStatus As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByOrderStatusQuery(Connections, Columns, OrderStatus), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByOrderStatusQuery(Connections As Connections, Columns As String, OrderStatus As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [OrderStatus]" & SQLIsEqualTo(OrderStatus) & ""
    End Function
  
    ''' <summary>
    ''' Type is also a one-character column, so the same width applies to the filter value.
    ''' </summary>
    Public Shared Function OpenDataTableByType(Connections As Connections, Columns As String, Type As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByTypeQuery(Connections, Columns, Type), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByTypeQuery(Connections As Connections, Columns As String, Type As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [Type]" & SQLIsEqualTo(Type) & ""
    End Function
  
    ''' <summary>
    ''' Returns every order of one customer as a table, keyed on the GUIDCustomer column.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomer(Connections As Connections, Columns As String, GUIDCustomer As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDCustomerQuery(Connections, Columns, GUIDCustomer), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDCustomerQuery(Connections As Connections, Columns As String, GUIDCustomer As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDCustomer]" & SQLIsEqualTo(GUIDCustomer) & ""
    End Function
  
    ''' <summary>
    ''' Two-key lookup: both conditions are joined with And, so a row must match GUIDTemplate and
    ''' WebOrderNumber at once.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDTemplateWebOrderNumber(Connections As Connections, Columns As String, GUIDTemplate As String, WebOrderNumber As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDTemplateWebOrderNumberQuery(Connections, Columns, GUIDTemplate, WebOrderNumber), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Shape: "Select &lt;Columns&gt; From [tbOrders] Where [GUIDTemplate]" +
    ''' SQLIsEqualTo(template) + " And [WebOrderNumber]" + SQLIsEqualTo(number).
    ''' </summary>
    Public Shared Function GetOpenByGUIDTemplateWebOrderNumberQuery(Connections As Connections, Columns As String, GUIDTemplate As String, WebOrderNumber As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDTemplate]" & SQLIsEqualTo(GUIDTemplate) & " And [WebOrderNumber]" & SQLIsEqualTo(WebOrderNumber) & ""
    End Function
  
    ''' <summary>
    ''' Seven-key lookup whose conditions are all joined with And, GUIDOrder among them, so only
    ''' rows that also match the given order key come back. SchedSubTotal and SubTotal are taken as
    ''' Object, while ExchangeRate is a Decimal, so a value of 1 is passed as 1D.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderWorkFlowStatusOrderStatusTypeSchedSubTotalSubTotalExchangeRateGUIDOrder(Connections As Connections, Columns As String, GUIDOrderWorkFlowStatus As String, OrderStatus As String, Type As String, SchedSubTotal As Object, SubTotal As Object, ExchangeRate As Decimal, GUIDOrder As String) As DataTable
      Return Connections.ReturnDataTable(GetOpenByGUIDOrderWorkFlowStatusOrderStatusTypeSchedSubTotalSubTotalExchangeRateGUIDOrderQuery(Connections, Columns, GUIDOrderWorkFlowStatus, OrderStatus, Type, SchedSubTotal, SubTotal, ExchangeRate, GUIDOrder), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' The conditions appear in the order of the parameters: GUIDOrderWorkFlowStatus, OrderStatus,
    ''' Type, SchedSubTotal, SubTotal, ExchangeRate, GUIDOrder, each built as bracketed name plus
    ''' SQLIsEqualTo of the value.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderWorkFlowStatusOrderStatusTypeSchedSubTotalSubTotalExchangeRateGUIDOrderQuery(Connections As Connections, Columns As String, GUIDOrderWorkFlowStatus As String, OrderStatus As String, Type As String, SchedSubTotal As Object, SubTotal As Object, ExchangeRate As Decimal, GUIDOrder As String) As String
      Return "Select " + Columns + " From [tbOrders] Where [GUIDOrderWorkFlowStatus]" & SQLIsEqualTo(GUIDOrderWorkFlowStatus) & " And [OrderStatus]" & SQLIsEqualTo(OrderStatus) & " And [Type]" & SQLIsEqualTo(Type) & " And [SchedSubTotal]" & SQLIsEqualTo(SchedSubTotal) & " And [SubTotal]" & SQLIsEqualTo(SubTotal) & " And [ExchangeRate]" & SQLIsEqualTo(ExchangeRate) & " And [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function
  
    ''' <summary>
    ''' String view over a Guid column, and the pattern every GUID... property below follows. The
    ''' getter converts the cell with Common.ToAdodbGuid and prefixes "" so the result is always a
    ''' String; the setter converts the incoming string with Common.ToAdoDotNetGuid before storing
    ''' it.
    ''' </summary>
    Public Overridable Property GUIDOrder As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDOrder"))
      End Get
      Set(ByVal Value As String)
        ' The column is typed Guid, so the value ToAdoDotNetGuid returns must be acceptable to a
        ' Guid column, or the DataRow assignment throws an ArgumentException.
        m__Row("GUIDOrder") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property OrderNumber As String
      Get
        Return "" & m__Row("OrderNumber")
      End Get
      Set(ByVal Value As String)
        ' Left keeps the first 40 characters. A 45-character value is stored as its first 40, and
        ' a shorter one is stored unchanged. The widths in these setters are the only length
        ' limits this class applies.
        m__Row("OrderNumber") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property Type As String
      Get
        Return "" & m__Row("Type")
      End Get
      Set(ByVal Value As String)
        ' One-character column: a value "abc" is stored as "a".
        m__Row("Type") = Left(Value, 1)
      End Set
    End Property

    Public Overridable Property GUIDBranch As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDBranch"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDBranch") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property GUIDCustomerType As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDCustomerType"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDCustomerType") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    ''' <summary>
    ''' No As clause, so the property is typed Object, as are all date and most numeric properties
    ''' below. The getter returns whatever Common.NothingIfNull makes of the cell.
    ''' </summary>
    Public Overridable Property OrderDate
      Get
        Return Common.NothingIfNull(m__Row("OrderDate"))
      End Get
      Set(Value)
        ' Pattern for every date setter: the value, together with TABLE_NAME and the column name,
        ' goes to DateOrEmpty, and its result lands in a DateTime column. That result must be a
        ' DateTime or DBNull, or the DataRow assignment throws.
        m__Row("OrderDate") = DateOrEmpty(Value, TABLE_NAME, "OrderDate")
      End Set
    End Property

    Public Overridable Property EntryDate
      Get
        Return Common.NothingIfNull(m__Row("EntryDate"))
      End Get
      Set(Value)
        m__Row("EntryDate") = DateOrEmpty(Value, TABLE_NAME, "EntryDate")
      End Set
    End Property

    Public Overridable Property EnteredBy As String
      Get
        Return "" & m__Row("EnteredBy")
      End Get
      Set(ByVal Value As String)
        ' Five-character limit shared with StatusChangedBy, CreditApprovedBy, HoldReleasedBy,
        ' LostBusinessCode, CCExpDate and WorkFlowStatusChangedBy: "ABCDEFG" is stored as "ABCDE".
        m__Row("EnteredBy") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property OrderStatus As String
      Get
        Return "" & m__Row("OrderStatus")
      End Get
      Set(ByVal Value As String)
        m__Row("OrderStatus") = Left(Value, 1)
      End Set
    End Property

    Public Overridable Property StatusDate
      Get
        Return Common.NothingIfNull(m__Row("StatusDate"))
      End Get
      Set(Value)
        m__Row("StatusDate") = DateOrEmpty(Value, TABLE_NAME, "StatusDate")
      End Set
    End Property

    Public Overridable Property StatusChangedBy As String
      Get
        Return "" & m__Row("StatusChangedBy")
      End Get
      Set(ByVal Value As String)
        m__Row("StatusChangedBy") = Left(Value, 5)
      End Set
    End Property

    ''' <summary>
    ''' Pattern for every Boolean property: the getter's Object result is converted to Boolean, and
    ''' under late binding a Nothing becomes False. The setter takes a Boolean, so these properties
    ''' can never put DBNull back into the column.
    ''' </summary>
    Public Overridable Property Completed As Boolean
      Get
        Return Common.NothingIfNull(m__Row("Completed"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("Completed") = Value
      End Set
    End Property

    Public Overridable Property InvoiceFormat As String
      Get
        Return "" & m__Row("InvoiceFormat")
      End Get
      Set(ByVal Value As String)
        ' InvoiceFormat keeps 15 characters, the same width used for TaxPercentText, BankId,
        ' MarketingCode and OriginID.
        m__Row("InvoiceFormat") = Left(Value, 15)
      End Set
    End Property

    Public Overridable Property Printed As Boolean
      Get
        Return Common.NothingIfNull(m__Row("Printed"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("Printed") = Value
      End Set
    End Property

    Public Overridable Property ReadyToPrint As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ReadyToPrint"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ReadyToPrint") = Value
      End Set
    End Property

    Public Overridable Property PickTicketPrinted As Boolean
      Get
        Return Common.NothingIfNull(m__Row("PickTicketPrinted"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("PickTicketPrinted") = Value
      End Set
    End Property

    Public Overridable Property PickTicketReadyToPrint As Boolean
      Get
        Return Common.NothingIfNull(m__Row("PickTicketReadyToPrint"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("PickTicketReadyToPrint") = Value
      End Set
    End Property

    Public Overridable Property ShippingDocumentPrinted As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ShippingDocumentPrinted"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ShippingDocumentPrinted") = Value
      End Set
    End Property

    Public Overridable Property ShippingDocumentReadyToPrint As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ShippingDocumentReadyToPrint"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ShippingDocumentReadyToPrint") = Value
      End Set
    End Property

    Public Overridable Property CreditApprovedBy As String
      Get
        Return "" & m__Row("CreditApprovedBy")
      End Get
      Set(ByVal Value As String)
        m__Row("CreditApprovedBy") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property CreditApprovalDate
      Get
        Return Common.NothingIfNull(m__Row("CreditApprovalDate"))
      End Get
      Set(Value)
        m__Row("CreditApprovalDate") = DateOrEmpty(Value, TABLE_NAME, "CreditApprovalDate")
      End Set
    End Property

    Public Overridable Property ShipVia As String
      Get
        Return "" & m__Row("ShipVia")
      End Get
      Set(ByVal Value As String)
        ' ShipVia and FOB both keep 25 characters, like PO, ContractID, Carrier and
        ' CarrierService.
        m__Row("ShipVia") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property FOB As String
      Get
        Return "" & m__Row("FOB")
      End Get
      Set(ByVal Value As String)
        m__Row("FOB") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property RequestedShipDate
      Get
        Return Common.NothingIfNull(m__Row("RequestedShipDate"))
      End Get
      Set(Value)
        m__Row("RequestedShipDate") = DateOrEmpty(Value, TABLE_NAME, "RequestedShipDate")
      End Set
    End Property

    Public Overridable Property ShipmentPromisedDate
      Get
        Return Common.NothingIfNull(m__Row("ShipmentPromisedDate"))
      End Get
      Set(Value)
        m__Row("ShipmentPromisedDate") = DateOrEmpty(Value, TABLE_NAME, "ShipmentPromisedDate")
      End Set
    End Property

    Public Overridable Property DontShipBefore
      Get
        Return Common.NothingIfNull(m__Row("DontShipBefore"))
      End Get
      Set(Value)
        m__Row("DontShipBefore") = DateOrEmpty(Value, TABLE_NAME, "DontShipBefore")
      End Set
    End Property

    Public Overridable Property DontShipAfter
      Get
        Return Common.NothingIfNull(m__Row("DontShipAfter"))
      End Get
      Set(Value)
        m__Row("DontShipAfter") = DateOrEmpty(Value, TABLE_NAME, "DontShipAfter")
      End Set
    End Property

    ''' <summary>
    ''' Numeric properties are Object-typed and store the result of NumericOrEmpty. This column is
    ''' Integer, so that result must convert to Int32, or the DataRow assignment throws.
    ''' </summary>
    Public Overridable Property QuotedDaysToShip
      Get
        Return Common.NothingIfNull(m__Row("QuotedDaysToShip"))
      End Get
      Set(Value)
        m__Row("QuotedDaysToShip") = NumericOrEmpty(Value, TABLE_NAME, "QuotedDaysToShip")
      End Set
    End Property

    Public Overridable Property BackorderCriteria As String
      Get
        Return "" & m__Row("BackorderCriteria")
      End Get
      Set(ByVal Value As String)
        m__Row("BackorderCriteria") = Left(Value, 1)
      End Set
    End Property

    Public Overridable Property ManualHold As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ManualHold"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ManualHold") = Value
      End Set
    End Property

    Public Overridable Property HoldReleasedBy As String
      Get
        Return "" & m__Row("HoldReleasedBy")
      End Get
      Set(ByVal Value As String)
        m__Row("HoldReleasedBy") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property HoldReleasedDate
      Get
        Return Common.NothingIfNull(m__Row("HoldReleasedDate"))
      End Get
      Set(Value)
        m__Row("HoldReleasedDate") = DateOrEmpty(Value, TABLE_NAME, "HoldReleasedDate")
      End Set
    End Property

    Public Overridable Property LastShipmentDate
      Get
        Return Common.NothingIfNull(m__Row("LastShipmentDate"))
      End Get
      Set(Value)
        m__Row("LastShipmentDate") = DateOrEmpty(Value, TABLE_NAME, "LastShipmentDate")
      End Set
    End Property

    Public Overridable Property GUIDCustomer As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDCustomer"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDCustomer") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property SoldToOverride As Boolean
      Get
        Return Common.NothingIfNull(m__Row("SoldToOverride"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("SoldToOverride") = Value
      End Set
    End Property

    Public Overridable Property SoldToName As String
      Get
        Return "" & m__Row("SoldToName")
      End Get
      Set(ByVal Value As String)
        ' SoldToName keeps 50 characters, the width also used for ShipToAttn, DeliveredTo,
        ' DeliveredBy, TrackingNumber and ContactName.
        m__Row("SoldToName") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property SoldToAddress1 As String
      Get
        Return "" & m__Row("SoldToAddress1")
      End Get
      Set(ByVal Value As String)
        ' Address lines and city keep 80 characters, state 40, zip 30 and country 60; the ship-to
        ' properties below use the same widths.
        m__Row("SoldToAddress1") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SoldToAddress2 As String
      Get
        Return "" & m__Row("SoldToAddress2")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToAddress2") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SoldToAddress3 As String
      Get
        Return "" & m__Row("SoldToAddress3")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToAddress3") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SoldToAddress4 As String
      Get
        Return "" & m__Row("SoldToAddress4")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToAddress4") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SoldToCity As String
      Get
        Return "" & m__Row("SoldToCity")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToCity") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SoldToState As String
      Get
        Return "" & m__Row("SoldToState")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToState") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property SoldToZip As String
      Get
        Return "" & m__Row("SoldToZip")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToZip") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property SoldToCountry As String
      Get
        Return "" & m__Row("SoldToCountry")
      End Get
      Set(ByVal Value As String)
        m__Row("SoldToCountry") = Left(Value, 60)
      End Set
    End Property

    Public Overridable Property GUIDLocation As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDLocation"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDLocation") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property ShipToOverride As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ShipToOverride"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ShipToOverride") = Value
      End Set
    End Property

    Public Overridable Property ShipToAttn As String
      Get
        Return "" & m__Row("ShipToAttn")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToAttn") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property ShipToDescription As String
      Get
        Return "" & m__Row("ShipToDescription")
      End Get
      Set(ByVal Value As String)
        ' ShipToDescription is narrower than the sold-to fields around it: a 35-character value is
        ' stored as its first 30.
        m__Row("ShipToDescription") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property ShipToAddress1 As String
      Get
        Return "" & m__Row("ShipToAddress1")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToAddress1") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property ShipToAddress2 As String
      Get
        Return "" & m__Row("ShipToAddress2")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToAddress2") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property ShipToAddress3 As String
      Get
        Return "" & m__Row("ShipToAddress3")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToAddress3") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property ShipToAddress4 As String
      Get
        Return "" & m__Row("ShipToAddress4")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToAddress4") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property ShipToCity As String
      Get
        Return "" & m__Row("ShipToCity")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToCity") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property ShipToState As String
      Get
        Return "" & m__Row("ShipToState")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToState") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property ShipToZip As String
      Get
        Return "" & m__Row("ShipToZip")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToZip") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property ShipToCountry As String
      Get
        Return "" & m__Row("ShipToCountry")
      End Get
      Set(ByVal Value As String)
        m__Row("ShipToCountry") = Left(Value, 60)
      End Set
    End Property

    Public Overridable Property PO As String
      Get
        Return "" & m__Row("PO")
      End Get
      Set(ByVal Value As String)
        m__Row("PO") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property GUIDTaxCode As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDTaxCode"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDTaxCode") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    ''' <summary>
    ''' Decimal column behind an Object property: the value is converted by NumericOrEmpty before
    ''' storing, and the getter can hand back whatever NothingIfNull yields for an empty cell.
    ''' </summary>
    Public Overridable Property TaxPct
      Get
        Return Common.NothingIfNull(m__Row("TaxPct"))
      End Get
      Set(Value)
        m__Row("TaxPct") = NumericOrEmpty(Value, TABLE_NAME, "TaxPct")
      End Set
    End Property

    Public Overridable Property FrtTaxPct
      Get
        Return Common.NothingIfNull(m__Row("FrtTaxPct"))
      End Get
      Set(Value)
        m__Row("FrtTaxPct") = NumericOrEmpty(Value, TABLE_NAME, "FrtTaxPct")
      End Set
    End Property

    Public Overridable Property TaxPercentText As String
      Get
        Return "" & m__Row("TaxPercentText")
      End Get
      Set(ByVal Value As String)
        m__Row("TaxPercentText") = Left(Value, 15)
      End Set
    End Property

    ''' <summary>
    ''' The Sched... amounts and the plain SubTotal, DiscountAmount, SalesTax and TotalAmount are
    ''' separate columns, each set independently; nothing in this class recomputes one from another.
    ''' </summary>
    Public Overridable Property SchedSubTotal
      Get
        Return Common.NothingIfNull(m__Row("SchedSubTotal"))
      End Get
      Set(Value)
        m__Row("SchedSubTotal") = NumericOrEmpty(Value, TABLE_NAME, "SchedSubTotal")
      End Set
    End Property

    Public Overridable Property SchedDiscountAmount
      Get
        Return Common.NothingIfNull(m__Row("SchedDiscountAmount"))
      End Get
      Set(Value)
        m__Row("SchedDiscountAmount") = NumericOrEmpty(Value, TABLE_NAME, "SchedDiscountAmount")
      End Set
    End Property

    Public Overridable Property SchedSalesTax
      Get
        Return Common.NothingIfNull(m__Row("SchedSalesTax"))
      End Get
      Set(Value)
        m__Row("SchedSalesTax") = NumericOrEmpty(Value, TABLE_NAME, "SchedSalesTax")
      End Set
    End Property

    Public Overridable Property SchedShippingCharge
      Get
        Return Common.NothingIfNull(m__Row("SchedShippingCharge"))
      End Get
      Set(Value)
        m__Row("SchedShippingCharge") = NumericOrEmpty(Value, TABLE_NAME, "SchedShippingCharge")
      End Set
    End Property

    Public Overridable Property SchedTotalAmount
      Get
        Return Common.NothingIfNull(m__Row("SchedTotalAmount"))
      End Get
      Set(Value)
        m__Row("SchedTotalAmount") = NumericOrEmpty(Value, TABLE_NAME, "SchedTotalAmount")
      End Set
    End Property

    Public Overridable Property SubTotal
      Get
        Return Common.NothingIfNull(m__Row("SubTotal"))
      End Get
      Set(Value)
        m__Row("SubTotal") = NumericOrEmpty(Value, TABLE_NAME, "SubTotal")
      End Set
    End Property

    Public Overridable Property DiscountType As String
      Get
        Return "" & m__Row("DiscountType")
      End Get
      Set(ByVal Value As String)
        m__Row("DiscountType") = Left(Value, 1)
      End Set
    End Property

    Public Overridable Property InvoiceDiscountPct
      Get
        Return Common.NothingIfNull(m__Row("InvoiceDiscountPct"))
      End Get
      Set(Value)
        m__Row("InvoiceDiscountPct") = NumericOrEmpty(Value, TABLE_NAME, "InvoiceDiscountPct")
      End Set
    End Property

    Public Overridable Property DiscountAmount
      Get
        Return Common.NothingIfNull(m__Row("DiscountAmount"))
      End Get
      Set(Value)
        m__Row("DiscountAmount") = NumericOrEmpty(Value, TABLE_NAME, "DiscountAmount")
      End Set
    End Property

    Public Overridable Property SalesTax
      Get
        Return Common.NothingIfNull(m__Row("SalesTax"))
      End Get
      Set(Value)
        m__Row("SalesTax") = NumericOrEmpty(Value, TABLE_NAME, "SalesTax")
      End Set
    End Property

    Public Overridable Property TotalAmount
      Get
        Return Common.NothingIfNull(m__Row("TotalAmount"))
      End Get
      Set(Value)
        m__Row("TotalAmount") = NumericOrEmpty(Value, TABLE_NAME, "TotalAmount")
      End Set
    End Property

    Public Overridable Property Reference As String
      Get
        Return "" & m__Row("Reference")
      End Get
      Set(ByVal Value As String)
        m__Row("Reference") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property GUIDTerms As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDTerms"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDTerms") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property TermsDescription As String
      Get
        Return "" & m__Row("TermsDescription")
      End Get
      Set(ByVal Value As String)
        ' TermsDescription keeps 80 characters, like the address lines.
        m__Row("TermsDescription") = Left(Value, 80)
      End Set
    End Property

    Public Overridable Property SchedTermsDiscountAvailable
      Get
        Return Common.NothingIfNull(m__Row("SchedTermsDiscountAvailable"))
      End Get
      Set(Value)
        m__Row("SchedTermsDiscountAvailable") = NumericOrEmpty(Value, TABLE_NAME, "SchedTermsDiscountAvailable")
      End Set
    End Property

    Public Overridable Property NextInvoiceNumber As String
      Get
        Return "" & m__Row("NextInvoiceNumber")
      End Get
      Set(ByVal Value As String)
        ' NextInvoiceNumber keeps 40 characters, the width of OrderNumber, WebOrderNumber and
        ' WebOrderID.
        m__Row("NextInvoiceNumber") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property ContractID As String
      Get
        Return "" & m__Row("ContractID")
      End Get
      Set(ByVal Value As String)
        m__Row("ContractID") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property JobNumber As String
      Get
        Return "" & m__Row("JobNumber")
      End Get
      Set(ByVal Value As String)
        ' JobNumber is the only 20-character column here.
        m__Row("JobNumber") = Left(Value, 20)
      End Set
    End Property

    Public Overridable Property DeliveredTo As String
      Get
        Return "" & m__Row("DeliveredTo")
      End Get
      Set(ByVal Value As String)
        m__Row("DeliveredTo") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property DeliveredBy As String
      Get
        Return "" & m__Row("DeliveredBy")
      End Get
      Set(ByVal Value As String)
        m__Row("DeliveredBy") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property DeliveryDate
      Get
        Return Common.NothingIfNull(m__Row("DeliveryDate"))
      End Get
      Set(Value)
        m__Row("DeliveryDate") = DateOrEmpty(Value, TABLE_NAME, "DeliveryDate")
      End Set
    End Property

    Public Overridable Property DeliveryMiles
      Get
        Return Common.NothingIfNull(m__Row("DeliveryMiles"))
      End Get
      Set(Value)
        m__Row("DeliveryMiles") = NumericOrEmpty(Value, TABLE_NAME, "DeliveryMiles")
      End Set
    End Property

    Public Overridable Property NumberOfPackages
      Get
        Return Common.NothingIfNull(m__Row("NumberOfPackages"))
      End Get
      Set(Value)
        ' NumberOfPackages is an Integer column, unlike DeliveryMiles and PackageWeight beside it,
        ' which are Decimal.
        m__Row("NumberOfPackages") = NumericOrEmpty(Value, TABLE_NAME, "NumberOfPackages")
      End Set
    End Property

    Public Overridable Property PackageWeight
      Get
        Return Common.NothingIfNull(m__Row("PackageWeight"))
      End Get
      Set(Value)
        m__Row("PackageWeight") = NumericOrEmpty(Value, TABLE_NAME, "PackageWeight")
      End Set
    End Property
    Public Overridable Property ShippingInstructions As String
        Get
            Return "" & m__Row("ShippingInstructions")
        End Get
        Set(ByVal Value As String)
            ' Stored without truncation; this column is not in SmallColumns, so on a row fetched
            ' with that list this setter throws.
            m__Row("ShippingInstructions") = Value
        End Set
    End Property
    Public Overridable Property SpecialInstructions As String
        Get
            Return "" & m__Row("SpecialInstructions")
        End Get
        Set(ByVal Value As String)
            ' Also untruncated and absent from SmallColumns, like ShippingInstructions.
            m__Row("SpecialInstructions") = Value
        End Set
    End Property
    Public Overridable Property Comment As String
      Get
        Return "" & m__Row("Comment")
      End Get
      Set(ByVal Value As String)
        ' Comment keeps 101 characters, the only width of that size in this class.
        m__Row("Comment") = Left(Value, 101)
      End Set
    End Property

    Public Overridable Property LostBusinessCode As String
      Get
        Return "" & m__Row("LostBusinessCode")
      End Get
      Set(ByVal Value As String)
        m__Row("LostBusinessCode") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property LostBusinessComment As String
      Get
        Return "" & m__Row("LostBusinessComment")
      End Get
      Set(ByVal Value As String)
        ' Untruncated, and absent from SmallColumns.
        m__Row("LostBusinessComment") = Value
      End Set
    End Property

    Public Overridable Property Note As String
      Get
        Return "" & m__Row("Note")
      End Get
      Set(ByVal Value As String)
        ' Untruncated, and absent from SmallColumns, so a row loaded with that list cannot expose
        ' Note.
        m__Row("Note") = Value
      End Set
    End Property

    Public Overridable Property TrackingNumber As String
      Get
        Return "" & m__Row("TrackingNumber")
      End Get
      Set(ByVal Value As String)
        m__Row("TrackingNumber") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property Reference2 As String
      Get
        Return "" & m__Row("Reference2")
      End Get
      Set(ByVal Value As String)
        m__Row("Reference2") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property ContactName As String
      Get
        Return "" & m__Row("ContactName")
      End Get
      Set(ByVal Value As String)
        m__Row("ContactName") = Left(Value, 50)
      End Set
    End Property

    Public Overridable Property ContactPhoneNumber As String
      Get
        Return "" & m__Row("ContactPhoneNumber")
      End Get
      Set(ByVal Value As String)
        m__Row("ContactPhoneNumber") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property ContactFax As String
      Get
        Return "" & m__Row("ContactFax")
      End Get
      Set(ByVal Value As String)
        m__Row("ContactFax") = Left(Value, 30)
      End Set
    End Property

    Public Overridable Property ContactEMailAddress As String
      Get
        Return "" & m__Row("ContactEMailAddress")
      End Get
      Set(ByVal Value As String)
        ' The widest limit in this class: 200 characters.
        m__Row("ContactEMailAddress") = Left(Value, 200)
      End Set
    End Property

    Public Overridable Property PendingShippingCharges
      Get
        Return Common.NothingIfNull(m__Row("PendingShippingCharges"))
      End Get
      Set(Value)
        m__Row("PendingShippingCharges") = NumericOrEmpty(Value, TABLE_NAME, "PendingShippingCharges")
      End Set
    End Property

    Public Overridable Property AmtPaid
      Get
        Return Common.NothingIfNull(m__Row("AmtPaid"))
      End Get
      Set(Value)
        m__Row("AmtPaid") = NumericOrEmpty(Value, TABLE_NAME, "AmtPaid")
      End Set
    End Property

    Public Overridable Property BankId As String
      Get
        Return "" & m__Row("BankId")
      End Get
      Set(ByVal Value As String)
        m__Row("BankId") = Left(Value, 15)
      End Set
    End Property

    Public Overridable Property CCNumber As String
      Get
        Return "" & m__Row("CCNumber")
      End Get
      Set(ByVal Value As String)
        ' CCNumber keeps 64 characters.
        m__Row("CCNumber") = Left(Value, 64)
      End Set
    End Property

    Public Overridable Property CCExpDate As String
      Get
        Return "" & m__Row("CCExpDate")
      End Get
      Set(ByVal Value As String)
        ' CCExpDate keeps 5 characters: "ABCDEFG" is stored as "ABCDE".
        m__Row("CCExpDate") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property CCName As String
      Get
        Return "" & m__Row("CCName")
      End Get
      Set(ByVal Value As String)
        ' CCName and CCAddress both keep 41 characters, CCPostalCode 18 and CheckNo 19.
        m__Row("CCName") = Left(Value, 41)
      End Set
    End Property

    Public Overridable Property CCAddress As String
      Get
        Return "" & m__Row("CCAddress")
      End Get
      Set(ByVal Value As String)
        m__Row("CCAddress") = Left(Value, 41)
      End Set
    End Property

    Public Overridable Property CCPostalCode As String
      Get
        Return "" & m__Row("CCPostalCode")
      End Get
      Set(ByVal Value As String)
        m__Row("CCPostalCode") = Left(Value, 18)
      End Set
    End Property

    Public Overridable Property CheckNo As String
      Get
        Return "" & m__Row("CheckNo")
      End Get
      Set(ByVal Value As String)
        m__Row("CheckNo") = Left(Value, 19)
      End Set
    End Property

    Public Overridable Property DiscAmt
      Get
        Return Common.NothingIfNull(m__Row("DiscAmt"))
      End Get
      Set(Value)
        m__Row("DiscAmt") = NumericOrEmpty(Value, TABLE_NAME, "DiscAmt")
      End Set
    End Property

    Public Overridable Property MethodOfPayment
      Get
        Return Common.NothingIfNull(m__Row("MethodOfPayment"))
      End Get
      Set(Value)
        ' Integer column behind an Object property; NumericOrEmpty must produce a value that
        ' converts to Int32.
        m__Row("MethodOfPayment") = NumericOrEmpty(Value, TABLE_NAME, "MethodOfPayment")
      End Set
    End Property

    Public Overridable Property GUIDPaymentMethod As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDPaymentMethod"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDPaymentMethod") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property ReadyToInvoice As Boolean
      Get
        Return Common.NothingIfNull(m__Row("ReadyToInvoice"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("ReadyToInvoice") = Value
      End Set
    End Property

    Public Overridable Property InvoicingError As Boolean
      Get
        Return Common.NothingIfNull(m__Row("InvoicingError"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("InvoicingError") = Value
      End Set
    End Property
    Public Overridable Property InvoicingErrorMessage As String
        Get
            Return "" & m__Row("InvoicingErrorMessage")
        End Get
        Set(ByVal Value As String)
            ' Untruncated, and the fifth column not named in SmallColumns.
            m__Row("InvoicingErrorMessage") = Value
        End Set
    End Property
    Public Overridable Property Carrier As String
      Get
        Return "" & m__Row("Carrier")
      End Get
      Set(ByVal Value As String)
        m__Row("Carrier") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property CarrierService As String
      Get
        Return "" & m__Row("CarrierService")
      End Get
      Set(ByVal Value As String)
        m__Row("CarrierService") = Left(Value, 25)
      End Set
    End Property

    Public Overridable Property NextShipmentNumber
      Get
        Return Common.NothingIfNull(m__Row("NextShipmentNumber"))
      End Get
      Set(Value)
        ' NextShipmentNumber is the fourth Integer column.
        m__Row("NextShipmentNumber") = NumericOrEmpty(Value, TABLE_NAME, "NextShipmentNumber")
      End Set
    End Property

    Public Overridable Property MarketingCode As String
      Get
        Return "" & m__Row("MarketingCode")
      End Get
      Set(ByVal Value As String)
        m__Row("MarketingCode") = Left(Value, 15)
      End Set
    End Property

    Public Overridable Property GUIDSalesperson As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDSalesperson"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDSalesperson") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property GUIDTaxCategory As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDTaxCategory"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDTaxCategory") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property GUIDClass As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row("GUIDClass"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDClass") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property GUIDOrderWorkFlowStatus As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDOrderWorkFlowStatus"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDOrderWorkFlowStatus") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property BeingPickedBy As String
      Get
        Return "" & m__Row("BeingPickedBy")
      End Get
      Set(ByVal Value As String)
        ' Three-character column, narrower than WorkFlowStatusChangedBy below: "ABCDE" is stored
        ' as "ABC".
        m__Row("BeingPickedBy") = Left(Value, 3)
      End Set
    End Property

    Public Overridable Property WorkFlowStatusChangedBy As String
      Get
        Return "" & m__Row("WorkFlowStatusChangedBy")
      End Get
      Set(ByVal Value As String)
        m__Row("WorkFlowStatusChangedBy") = Left(Value, 5)
      End Set
    End Property

    Public Overridable Property WorkFlowStatusDate
      Get
        Return Common.NothingIfNull(m__Row("WorkFlowStatusDate"))
      End Get
      Set(Value)
        m__Row("WorkFlowStatusDate") = DateOrEmpty(Value, TABLE_NAME, "WorkFlowStatusDate")
      End Set
    End Property

    Public Overridable Property OriginType As String
      Get
        Return "" & m__Row("OriginType")
      End Get
      Set(ByVal Value As String)
        ' OriginType is a one-character column, like Type, OrderStatus, BackorderCriteria and
        ' DiscountType.
        m__Row("OriginType") = Left(Value, 1)
      End Set
    End Property

    Public Overridable Property OriginID As String
      Get
        Return "" & m__Row("OriginID")
      End Get
      Set(ByVal Value As String)
        m__Row("OriginID") = Left(Value, 15)
      End Set
    End Property

    Public Overridable Property GUIDRoute As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDRoute"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDRoute") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property StopNumber
      Get
        Return Common.NothingIfNull(m__Row("StopNumber"))
      End Get
      Set(Value)
        ' StopNumber is a Decimal column, so fractional values are kept rather than rounded.
        m__Row("StopNumber") = NumericOrEmpty(Value, TABLE_NAME, "StopNumber")
      End Set
    End Property

    Public Overridable Property TaxIncluded As Boolean
      Get
        Return Common.NothingIfNull(m__Row("TaxIncluded"))
      End Get
      Set(ByVal Value As Boolean)
        m__Row("TaxIncluded") = Value
      End Set
    End Property

    Public Overridable Property GUIDTemplate As String
      Get
        Return "" & Common.ToAdodbGuid(m__Row("GUIDTemplate"))
      End Get
      Set(ByVal Value As String)
        m__Row("GUIDTemplate") = Common.ToAdoDotNetGuid(Value)
      End Set
    End Property

    Public Overridable Property WebOrderNumber As String
      Get
        Return "" & m__Row("WebOrderNumber")
      End Get
      Set(ByVal Value As String)
        m__Row("WebOrderNumber") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property WebOrderID As String
      Get
        Return "" & m__Row("WebOrderID")
      End Get
      Set(ByVal Value As String)
        m__Row("WebOrderID") = Left(Value, 40)
      End Set
    End Property

    Public Overridable Property UpdatedBy As String
      Get
        Return "" & m__Row("UpdatedBy")
      End Get
      Set(ByVal Value As String)
        ' UpdatedBy keeps only 3 characters, unlike the 5-character ...By columns: "ABCDE" is
        ' stored as "ABC".
        m__Row("UpdatedBy") = Left(Value, 3)
      End Set
    End Property

    Public Overridable Property UpdatedDate
      Get
        Return Common.NothingIfNull(m__Row("UpdatedDate"))
      End Get
      Set(Value)
        m__Row("UpdatedDate") = DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")
      End Set
    End Property

    ''' <summary>
    ''' The only numeric property with a Decimal type instead of Object. The getter's result is
    ''' converted to Decimal, so a Nothing from NothingIfNull reads as 0D, while a row built by
    ''' NewTable() reads 1D through the column default.
    ''' </summary>
    Public Overridable Property ExchangeRate As Decimal
      Get
        Return Common.NothingIfNull(m__Row("ExchangeRate"))
      End Get
      Set(ByVal Value As Decimal)
        ' Stored directly without NumericOrEmpty, so this property cannot put DBNull into the
        ' column.
        m__Row("ExchangeRate") = Value
      End Set
    End Property

    Public Overridable Property GUIDRelatedOrder As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row("GUIDRelatedOrder"))
        End Get
        Set(ByVal Value As String)
            ' Same GUID pattern as GUIDOrder; the related order's key is stored as a plain Guid,
            ' and no lookup of that order takes place here.
            m__Row("GUIDRelatedOrder") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property ShipWorkstationExportDate
        Get
            Return Common.NothingIfNull(m__Row("ShipWorkstationExportDate"))
        End Get
        Set(Value)
            ' Last date column, handled like the others: DateOrEmpty's result must be a DateTime
            ' or DBNull for the DateTime column.
            m__Row("ShipWorkstationExportDate") = DateOrEmpty(Value, TABLE_NAME, "ShipWorkstationExportDate")
        End Set
    End Property
  
  End Class
End Namespace
