' Wraps one ADO.NET DataRow of the tbINVTransactionDetail table and exposes each column as a typed
' property that reads and writes that row through m__Row, a field inherited from TableRow and used
' by every accessor. A row comes from one of three places: a new in-memory table whose schema
' NewTable builds column by column, an empty table whose schema is fetched from the server, or
' rows returned by the Open and Get...Query methods. Those methods build SELECT text from a
' caller-chosen column list and one or more column filters, then hand it to Connections. After
' edits, GenerateUpdateStatement and its shared variants pass the row to SQLModifyGenerator with a
' filter on the GUIDINVTransactionDetail key and return a SqlCommand for the caller to run. A
' constructor must set m__Row before any property is touched, because every getter and setter
' indexes it directly.
Option Explicit On
Imports System.Data.SqlClient
Imports ACCTivateApp.MobileWarehouse
Namespace ACCTivateApp.ACCTivate.Tables
''' <summary>
''' Each instance holds exactly one row, and wrappers built over the same DataRow (as
''' CollectionFromTable and FromDataRow create them) see each other's edits because they share that
''' row object. SmallColumns names every column NewTable defines except Note. It can be passed as
''' the Columns argument of the lookup methods whenever Note is not needed.
''' </summary>
Public Class tbINVTransactionDetailDataRow
    Inherits TableRow
    'Begin Column Definitions
    Public Const SmallColumns As String = "[GUIDINVTransactionDetail], [PKIDINVTransactionDetail], [RegNumber], " & _
        "[TransactionNumber], [TransactionType], [PONumber], [GUIDProduct], [ProductID], [VendorProductID], " & _
        "[Description], [GUIDINVLotSerial], [QuantityOrdered], [Quantity], [ComponentQuantity], " & _
        "[AssemblyComponentQuantity], [AssemblyQuantity], [QuantityRejected], [Unit], [DisplayUnit], " & _
        "[DisplayUnitFactor], [ValueDiscrepancy], [UnitCost], [CostUnit], [Amount], [FreezeCount], " & _
        "[PhysicalCount], [CountLineNumber], [Location], [ToLocation], [GUIDWHLocation], [GUIDToWHLocation], " & _
        "[PostedToINV], [PostedToAP], [PostedToGL], [InvoiceLineNumber], [InvoiceNumber], [OrderNumber], " & _
        "[TransactionDate], [GUIDWarehouse], [CostLayer], [PostedTimestamp], [TransactionLine], [GLTransactionBatch], " & _
        "[TransactionPeriod], [TransactionYear], [GLTransactionLine], [AmountPostedToGL], [GUIDJournal], " & _
        "[GUIDDebitAccount], [GUIDCreditAccount], [GUIDInvoiceDetail], [GUIDOrderDetailLot], [GUIDPODetail], " & _
        "[PriorPeriodAdjustment], [FromCostMethod], [ToCostMethod], [DoNotSync], [GUIDTaxCode], [SalesTax], [GUIDLayerBatch], [GUIDAssociatedITD]"
    ''' <summary>
    ''' Serves as the DataTable name and as the table name handed to Connections,
    ''' SQLModifyGenerator, NumericOrEmpty and DateOrEmpty. The SQL text in the lookup methods
    ''' spells the bracketed table name out separately, so a rename has to touch both places.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbINVTransactionDetail"
    'End Column Definitions

    'Begin NewTable Function
    Public Shared Function NewTable() As DataTable
        ' Builds the schema locally without a database round trip. The column names and .NET types
        ' here must therefore match the server table, SmallColumns and the property accessors
        ' below. A property whose column is absent from the row's table throws when read or
        ' written, because the DataRow indexer rejects unknown column names.
        Dim Temp As DataTable = New DataTable(TABLE_NAME)
        Temp.Columns.Add("GUIDINVTransactionDetail", GetType(Guid))
        ' Guid.NewGuid runs once, when this line executes, so the default is a single fixed value
        ' for this table. Every row added to the same table starts with that same
        ' GUIDINVTransactionDetail until the property is set. The parameterless constructor builds
        ' a fresh table per row, so each of its rows gets its own value.
        Temp.Columns("GUIDINVTransactionDetail").DefaultValue = Guid.NewGuid
        Temp.Columns.Add("PKIDINVTransactionDetail", GetType(Integer))
        Temp.Columns.Add("RegNumber", GetType(Integer))
        Temp.Columns.Add("TransactionNumber", GetType(Integer))
        Temp.Columns.Add("TransactionType", GetType(String))
        ' Besides the key, TransactionType and the Boolean flag columns are the only columns given
        ' defaults. A new row therefore has them filled, while every other column starts as
        ' DBNull.
        Temp.Columns("TransactionType").DefaultValue = ""
        Temp.Columns.Add("PONumber", GetType(String))
        ' GUID columns are typed Guid in the table, but their properties and the lookup methods
        ' exchange them as strings, converting through ToAdodbGuid and ToAdoDotNetGuid on the way
        ' in and out.
        Temp.Columns.Add("GUIDProduct", GetType(Guid))
        Temp.Columns.Add("ProductID", GetType(String))
        Temp.Columns.Add("VendorProductID", GetType(String))
        Temp.Columns.Add("Description", GetType(String))
        Temp.Columns.Add("GUIDINVLotSerial", GetType(Guid))
        ' The quantity, cost and amount columns are Decimal in the table, but their properties
        ' expose Object. Callers therefore receive whatever NothingIfNull yields and must convert
        ' it themselves before doing arithmetic.
        Temp.Columns.Add("QuantityOrdered", GetType(Decimal))
        Temp.Columns.Add("Quantity", GetType(Decimal))
        Temp.Columns.Add("ComponentQuantity", GetType(Decimal))
        Temp.Columns.Add("AssemblyComponentQuantity", GetType(Decimal))
        Temp.Columns.Add("AssemblyQuantity", GetType(Decimal))
        Temp.Columns.Add("QuantityRejected", GetType(Decimal))
        Temp.Columns.Add("Unit", GetType(String))
        Temp.Columns.Add("DisplayUnit", GetType(String))
        Temp.Columns.Add("DisplayUnitFactor", GetType(Decimal))
        Temp.Columns.Add("ValueDiscrepancy", GetType(Decimal))
        Temp.Columns.Add("UnitCost", GetType(Decimal))
        Temp.Columns.Add("CostUnit", GetType(String))
        Temp.Columns.Add("Amount", GetType(Decimal))
        Temp.Columns.Add("FreezeCount", GetType(Decimal))
        Temp.Columns.Add("PhysicalCount", GetType(Decimal))
        ' CountLineNumber, like the other Integer columns apart from the PKID key, is exposed as
        ' Object and written through NumericOrEmpty.
        Temp.Columns.Add("CountLineNumber", GetType(Integer))
        Temp.Columns.Add("Location", GetType(String))
        Temp.Columns.Add("ToLocation", GetType(String))
        Temp.Columns.Add("GUIDWHLocation", GetType(Guid))
        Temp.Columns.Add("GUIDToWHLocation", GetType(Guid))
        ' Defaulting the posting flags to False means a row built from this table reads
        ' PostedToINV, PostedToAP and PostedToGL as False rather than DBNull. The Boolean getters
        ' below convert the stored value to Boolean on return.
        Temp.Columns.Add("PostedToINV", GetType(Boolean))
        Temp.Columns("PostedToINV").DefaultValue = False
        Temp.Columns.Add("PostedToAP", GetType(Boolean))
        Temp.Columns("PostedToAP").DefaultValue = False
        Temp.Columns.Add("PostedToGL", GetType(Boolean))
        Temp.Columns("PostedToGL").DefaultValue = False
        ' Note is the one column defined here that SmallColumns leaves out. A row loaded with
        ' SmallColumns has no Note column, so the Note property throws on that row. Rows loaded
        ' with "*" or created from this table do have the column.
        Temp.Columns.Add("Note", GetType(String))
        Temp.Columns.Add("InvoiceLineNumber", GetType(Integer))
        Temp.Columns.Add("InvoiceNumber", GetType(String))
        Temp.Columns.Add("OrderNumber", GetType(String))
        ' TransactionDate and PostedTimestamp are the two Date columns, and their setters go
        ' through DateOrEmpty instead of NumericOrEmpty.
        Temp.Columns.Add("TransactionDate", GetType(Date))
        Temp.Columns.Add("GUIDWarehouse", GetType(Guid))
        Temp.Columns.Add("CostLayer", GetType(Integer))
        Temp.Columns.Add("PostedTimestamp", GetType(Date))
        Temp.Columns.Add("TransactionLine", GetType(Integer))
        Temp.Columns.Add("GLTransactionBatch", GetType(Integer))
        Temp.Columns.Add("TransactionPeriod", GetType(Integer))
        Temp.Columns.Add("TransactionYear", GetType(Integer))
        Temp.Columns.Add("GLTransactionLine", GetType(Integer))
        Temp.Columns.Add("AmountPostedToGL", GetType(Decimal))
        Temp.Columns.Add("GUIDJournal", GetType(Guid))
        Temp.Columns.Add("GUIDDebitAccount", GetType(Guid))
        Temp.Columns.Add("GUIDCreditAccount", GetType(Guid))
        Temp.Columns.Add("GUIDInvoiceDetail", GetType(Guid))
        Temp.Columns.Add("GUIDOrderDetailLot", GetType(Guid))
        Temp.Columns.Add("GUIDPODetail", GetType(Guid))
        ' PriorPeriodAdjustment and DoNotSync get the same False default as the posting flags, so
        ' every Boolean column in this schema starts filled.
        Temp.Columns.Add("PriorPeriodAdjustment", GetType(Boolean))
        Temp.Columns("PriorPeriodAdjustment").DefaultValue = False
        Temp.Columns.Add("FromCostMethod", GetType(String))
        Temp.Columns.Add("ToCostMethod", GetType(String))
        Temp.Columns.Add("DoNotSync", GetType(Boolean))
        Temp.Columns("DoNotSync").DefaultValue = False
        Temp.Columns.Add("GUIDTaxCode", GetType(Guid))
        Temp.Columns.Add("SalesTax", GetType(Decimal))
        Temp.Columns.Add("GUIDLayerBatch", GetType(Guid))
        Temp.Columns.Add("GUIDAssociatedITD", GetType(Guid))
        ' The table comes back with no rows; the constructors add the row they wrap.
        Return Temp
    End Function
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 matches nothing, so the query yields the server's column layout with no
        ' data. Use this overload when the schema must follow the live table rather than the
        ' hand-built list in the other NewTable. The local defaults for the key, TransactionType
        ' and the flags are set only in the other overload, not by this line.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbINVTransactionDetail] WHERE 1 = 0", TABLE_NAME, False)
    End Function
    'End NewTable Function

    'Begin NewDataRow Constructor
    Public Sub New()
        ' Each parameterless instance gets its own new table. The GUID default from NewTable is
        ' therefore distinct per instance, and the row shares its table with no other instance.
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow
        ' Adding the row at once attaches it to its table, so its RowState becomes Added instead
        ' of Detached before any property is set.
        Table.Rows.Add(m__Row)
    End Sub
    Public Sub New(ByVal Table As DataTable)
        ' The caller's table must already carry this table's columns, for example from either
        ' NewTable overload, and the new row is appended to it. Several instances built on one
        ' table from NewTable() also share that table's single GUID default until each key is set.
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)
    End Sub
    Public Sub New(Row As DataRow)
        ' Wraps the given row itself, not a copy, so the setters change the caller's row and its
        ' table. A row from a query with a narrower column list supports only the properties whose
        ' columns it holds.
        m__Row = Row
    End Sub
    'End NewDataRow Constructor

    'Begin GenerateUpdateStatement
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        ' The key filter is built from the row's current GUIDINVTransactionDetail value, read
        ' through GetDataRowValue and appended to the bracketed column name via SQLIsEqualTo.
        ' Changing the key before calling this changes which database row the filter names. Me is
        ' passed to Generate here, while GenerateUpdateStatementForRow passes a bare DataRow.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDINVTransactionDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVTransactionDetail")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Shared counterpart for a plain DataRow with no wrapper around it. The parameter is named
    ''' like the instance field, but in this Shared method it is only the row that was passed in.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDINVTransactionDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDINVTransactionDetail")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Appends to the caller's ArrayList in Table.Rows order, one command per row at most. An empty
    ''' table leaves the list unchanged. Rows for which Generate returns Nothing add no entry, so
    ''' the list holds only usable commands.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each Row As DataRow In Table.Rows
            Dim Command = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Command IsNot Nothing Then Statements.Add(Command)
        Next
    End Sub
    'End GenerateUpdateStatement

    'Begin CollectionFromTable Method
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbINVTransactionDetailDataRow)
        ' Each element wraps one row of Table, in table order, and shares that row object. Edits
        ' made through the collection therefore land in Table, and an empty table gives an empty
        ' collection.
        Dim c As New System.Collections.ObjectModel.ObservableCollection(Of tbINVTransactionDetailDataRow)
        For Each Row As DataRow In Table.Rows
            c.Add(New tbINVTransactionDetailDataRow(Row))
        Next
        Return c
    End Function
    'End CollectionFromTable Method

    'Begin FromDataRow Method
    Public Shared Function FromDataRow(Row As DataRow) As tbINVTransactionDetailDataRow
        ' Lets the Open... methods return Nothing, instead of a wrapper whose m__Row is Nothing,
        ' when the row lookup yields no DataRow. A wrapper around Nothing would fail on its first
        ' property access.
        If Row Is Nothing Then Return Nothing Else Return New tbINVTransactionDetailDataRow(Row)
    End Function
    'End FromDataRow Method

    'Begin Open Method
    Public Sub New(ByVal Connections As Connections, ByVal GUIDINVTransactionDetail As String)
        ' Me.New() must run first so that m__Row exists before the key setter writes to it. The
        ' result is a new row in its own table whose key is stored through ToAdoDotNetGuid from
        ' the given string.
        Me.New()
        Me.GUIDINVTransactionDetail = GUIDINVTransactionDetail
    End Sub
    'End Open Method

    'Begin OpenByGUIDINVTransactionDetail Method
    Public Shared Function OpenByGUIDINVTransactionDetail(ByVal Connections As Connections, ByVal GUIDINVTransactionDetail As System.String) As tbINVTransactionDetailDataRow
        ' Selects every column with "*", so the wrapper also supports Note. If the lookup yields
        ' no row, the result is Nothing.
        Return FromDataRow(OpenDataRowByGUIDINVTransactionDetail(Connections, "*", GUIDINVTransactionDetail))
    End Function
    Public Shared Function OpenDataRowByGUIDINVTransactionDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVTransactionDetail As System.String) As DataRow
        ' Returns a single DataRow through ReturnDataRow. The Columns text decides which
        ' properties will work on a wrapper built around that row.
        Return Connections.ReturnDataRow(GetOpenByGUIDINVTransactionDetailQuery(Connections, Columns, GUIDINVTransactionDetail), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByGUIDINVTransactionDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVTransactionDetail As System.String) As DataTable
        ' Runs the same query as the single-row variant but returns a DataTable. That form can be
        ' handed to CollectionFromTable or GenerateUpdateStatementsForTable.
        Return Connections.ReturnDataTable(GetOpenByGUIDINVTransactionDetailQuery(Connections, Columns, GUIDINVTransactionDetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDINVTransactionDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVTransactionDetail As System.String) As String
        ' The filter is the bracketed column name followed directly by whatever SQLIsEqualTo
        ' returns, with no space inserted here. With Columns "*" the text starts "Select * From
        ' [tbINVTransactionDetail] Where [GUIDINVTransactionDetail]". Columns is inserted as
        ' given, so it must be a valid select list such as "*" or SmallColumns.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDINVTransactionDetail]" & SQLIsEqualTo(GUIDINVTransactionDetail)
    End Function
    'End OpenByGUIDINVTransactionDetail Method

    'Begin OpenByPKIDINVTransactionDetail Method
    Public Shared Function OpenByPKIDINVTransactionDetail(ByVal Connections As Connections, ByVal PKIDINVTransactionDetail As System.Int32) As tbINVTransactionDetailDataRow
        ' The integer key goes through the same path as the GUID key: FromDataRow over
        ' OpenDataRowByPKIDINVTransactionDetail with "*", so a missing row gives Nothing.
        Return FromDataRow(OpenDataRowByPKIDINVTransactionDetail(Connections, "*", PKIDINVTransactionDetail))
    End Function
    Public Shared Function OpenDataRowByPKIDINVTransactionDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVTransactionDetail As System.Int32) As DataRow
        Return Connections.ReturnDataRow(GetOpenByPKIDINVTransactionDetailQuery(Connections, Columns, PKIDINVTransactionDetail), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByPKIDINVTransactionDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVTransactionDetail As System.Int32) As DataTable
        Return Connections.ReturnDataTable(GetOpenByPKIDINVTransactionDetailQuery(Connections, Columns, PKIDINVTransactionDetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByPKIDINVTransactionDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PKIDINVTransactionDetail As System.Int32) As String
        ' Here SQLIsEqualTo receives an Int32 instead of a string, which is the only difference
        ' from the GUID key query. Passing 42 gives "Select * From [tbINVTransactionDetail] Where
        ' [PKIDINVTransactionDetail]" followed by SQLIsEqualTo's text for 42.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [PKIDINVTransactionDetail]" & SQLIsEqualTo(PKIDINVTransactionDetail)
    End Function
    'End OpenByPKIDINVTransactionDetail Method

    'Begin OpenByInvoiceNumberInvoiceLineNumber Method
    Public Shared Function OpenDataTableByInvoiceNumberInvoiceLineNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As System.String, ByVal InvoiceLineNumber As System.Object) As DataTable
        ' Table results suit this lookup because one invoice line can have several rows in this
        ' table.
        Return Connections.ReturnDataTable(GetOpenByInvoiceNumberInvoiceLineNumberQuery(Connections, Columns, InvoiceNumber, InvoiceLineNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByInvoiceNumberInvoiceLineNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As System.String, ByVal InvoiceLineNumber As System.Object) As String
        ' The two conditions are joined with " And ", so a row must match both the invoice number
        ' and the line number. InvoiceLineNumber is typed Object, matching the Object-typed
        ' property, so callers can pass the property's value straight through.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [InvoiceNumber]" & SQLIsEqualTo(InvoiceNumber) & " And [InvoiceLineNumber]" & SQLIsEqualTo(InvoiceLineNumber)
    End Function
    'End OpenByInvoiceNumberInvoiceLineNumber Method

    'Begin OpenByInvoiceNumber Method
    Public Shared Function OpenDataTableByInvoiceNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByInvoiceNumberQuery(Connections, Columns, InvoiceNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByInvoiceNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InvoiceNumber As System.String) As String
        ' Filters on InvoiceNumber alone, so every line of that invoice is returned; the pair
        ' lookup above narrows this to one line number.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [InvoiceNumber]" & SQLIsEqualTo(InvoiceNumber)
    End Function
    'End OpenByInvoiceNumber Method

    'Begin OpenByOrderNumberInvoiceLineNumber Method
    Public Shared Function OpenDataTableByOrderNumberInvoiceLineNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderNumber As System.String, ByVal InvoiceLineNumber As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByOrderNumberInvoiceLineNumberQuery(Connections, Columns, OrderNumber, InvoiceLineNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByOrderNumberInvoiceLineNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderNumber As System.String, ByVal InvoiceLineNumber As System.Object) As String
        ' Pairs OrderNumber with InvoiceLineNumber, the same line-number column the invoice lookup
        ' uses, since the schema has no separate order line column.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [OrderNumber]" & SQLIsEqualTo(OrderNumber) & " And [InvoiceLineNumber]" & SQLIsEqualTo(InvoiceLineNumber)
    End Function
    'End OpenByOrderNumberInvoiceLineNumber Method

    'Begin OpenByOrderNumber Method
    Public Shared Function OpenDataTableByOrderNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderNumber As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByOrderNumberQuery(Connections, Columns, OrderNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByOrderNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal OrderNumber As System.String) As String
        ' Matches the OrderNumber text column alone, returning rows for all line numbers of that
        ' order.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [OrderNumber]" & SQLIsEqualTo(OrderNumber)
    End Function
    'End OpenByOrderNumber Method

    'Begin OpenByPONumber Method
    Public Shared Function OpenDataTableByPONumber(ByVal Connections As Connections, ByVal Columns As String, ByVal PONumber As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByPONumberQuery(Connections, Columns, PONumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByPONumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal PONumber As System.String) As String
        ' PONumber is stored cut to 40 characters by its setter, so a longer search value would be
        ' compared against the stored, shortened text.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [PONumber]" & SQLIsEqualTo(PONumber)
    End Function
    'End OpenByPONumber Method

    'Begin OpenByRegNumber Method
    Public Shared Function OpenDataTableByRegNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal RegNumber As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByRegNumberQuery(Connections, Columns, RegNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByRegNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal RegNumber As System.Object) As String
        ' RegNumber is typed Object here, as it is in its property, and the value reaches
        ' SQLIsEqualTo unchanged.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [RegNumber]" & SQLIsEqualTo(RegNumber)
    End Function
    'End OpenByRegNumber Method

    'Begin OpenByVendorProductID Method
    Public Shared Function OpenDataTableByVendorProductID(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorProductID As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByVendorProductIDQuery(Connections, Columns, VendorProductID), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByVendorProductIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorProductID As System.String) As String
        ' VendorProductID values are stored cut to 25 characters, which a search value longer than
        ' that would have to account for.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [VendorProductID]" & SQLIsEqualTo(VendorProductID)
    End Function
    'End OpenByVendorProductID Method

    'Begin OpenByGUIDWarehouse Method
    Public Shared Function OpenDataTableByGUIDWarehouse(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWarehouse As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWarehouseQuery(Connections, Columns, GUIDWarehouse), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDWarehouseQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWarehouse As System.String) As String
        ' The warehouse GUID is passed as a string, in the form the GUID properties return, and
        ' SQLIsEqualTo receives it as a string even though the column is typed Guid in NewTable.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse)
    End Function
    'End OpenByGUIDWarehouse Method

    'Begin OpenByTransactionDate Method
    Public Shared Function OpenDataTableByTransactionDate(ByVal Connections As Connections, ByVal Columns As String, ByVal TransactionDate As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTransactionDateQuery(Connections, Columns, TransactionDate), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByTransactionDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TransactionDate As System.Object) As String
        ' TransactionDate is typed Object and goes to SQLIsEqualTo like any other filter value.
        ' This method builds no range, so the filter is a single equality on the date column.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [TransactionDate]" & SQLIsEqualTo(TransactionDate)
    End Function
    'End OpenByTransactionDate Method

    'Begin OpenByGUIDJournal Method
    Public Shared Function OpenDataTableByGUIDJournal(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDJournal As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDJournalQuery(Connections, Columns, GUIDJournal), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDJournalQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDJournal As System.String) As String
        ' Each single-GUID lookup from here to GUIDWHLocation follows the same pattern: a string
        ' GUID, one filter, a table result, and the Connections argument passed through to the
        ' query builder.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDJournal]" & SQLIsEqualTo(GUIDJournal)
    End Function
    'End OpenByGUIDJournal Method

    'Begin OpenByGUIDPODetail Method
    Public Shared Function OpenDataTableByGUIDPODetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPODetail As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDPODetailQuery(Connections, Columns, GUIDPODetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDPODetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPODetail As System.String) As String
        ' GUIDPODetail alone returns every row tied to that detail, whatever its TransactionType
        ' or posting state; the three-filter variant further down narrows both.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDPODetail]" & SQLIsEqualTo(GUIDPODetail)
    End Function
    'End OpenByGUIDPODetail Method

    'Begin OpenByGUIDINVLotSerial Method
    Public Shared Function OpenDataTableByGUIDINVLotSerial(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVLotSerial As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialQuery(Connections, Columns, GUIDINVLotSerial), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDINVLotSerialQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVLotSerial As System.String) As String
        ' Rows for one lot or serial record are selected by its GUID string.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDINVLotSerial]" & SQLIsEqualTo(GUIDINVLotSerial)
    End Function
    'End OpenByGUIDINVLotSerial Method

    'Begin OpenByGUIDProduct Method
    Public Shared Function OpenDataTableByGUIDProduct(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductQuery(Connections, Columns, GUIDProduct), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String) As String
        ' Product-only filtering returns rows across all warehouses and locations. The combined
        ' lookups below add warehouse, location, type, cost layer, posting and date filters.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct)
    End Function
    'End OpenByGUIDProduct Method

    'Begin OpenByGUIDInvoiceDetail Method
    Public Shared Function OpenDataTableByGUIDInvoiceDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoiceDetail As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceDetailQuery(Connections, Columns, GUIDInvoiceDetail), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDInvoiceDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoiceDetail As System.String) As String
        ' Returns the rows linked to one invoice detail through GUIDInvoiceDetail.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDInvoiceDetail]" & SQLIsEqualTo(GUIDInvoiceDetail)
    End Function
    'End OpenByGUIDInvoiceDetail Method

    'Begin OpenByGUIDWHLocation Method
    Public Shared Function OpenDataTableByGUIDWHLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWHLocation As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWHLocationQuery(Connections, Columns, GUIDWHLocation), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDWHLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWHLocation As System.String) As String
        ' Matches on GUIDWHLocation, the location GUID, not on the Location text column or
        ' GUIDToWHLocation.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDWHLocation]" & SQLIsEqualTo(GUIDWHLocation)
    End Function
    'End OpenByGUIDWHLocation Method

    'Begin OpenByGUIDProductGUIDWarehouseGUIDWHLocation Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouseGUIDWHLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal GUIDWHLocation As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseGUIDWHLocationQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, GUIDWHLocation), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehouseGUIDWHLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal GUIDWHLocation As System.String) As String
        ' Three conditions are joined with " And " in the order product, warehouse, location GUID,
        ' and a row must satisfy all three to be returned.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [GUIDWHLocation]" & SQLIsEqualTo(GUIDWHLocation)
    End Function
    'End OpenByGUIDProductGUIDWarehouseGUIDWHLocation Method

    'Begin OpenByGUIDWarehouseLocation Method
    Public Shared Function OpenDataTableByGUIDWarehouseLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWarehouse As System.String, ByVal Location As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWarehouseLocationQuery(Connections, Columns, GUIDWarehouse, Location), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDWarehouseLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWarehouse As System.String, ByVal Location As System.String) As String
        ' Uses the Location text column rather than GUIDWHLocation. The stored text is cut to 80
        ' characters by its setter, and the search value is compared with that stored text.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [Location]" & SQLIsEqualTo(Location)
    End Function
    'End OpenByGUIDWarehouseLocation Method

    'Begin OpenByGUIDProductGUIDWarehouseLocation Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouseLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal Location As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseLocationQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, Location), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehouseLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal Location As System.String) As String
        ' Same product and warehouse filters as the GUID-location variant, but the location is
        ' matched by its Location text instead.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [Location]" & SQLIsEqualTo(Location)
    End Function
    'End OpenByGUIDProductGUIDWarehouseLocation Method

    'Begin OpenByGUIDPODetailPostedToINVTransactionType Method
    Public Shared Function OpenDataTableByGUIDPODetailPostedToINVTransactionType(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPODetail As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionType As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDPODetailPostedToINVTransactionTypeQuery(Connections, Columns, GUIDPODetail, PostedToINV, TransactionType), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDPODetailPostedToINVTransactionTypeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPODetail As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionType As System.String) As String
        ' PostedToINV is a Boolean filter handed to SQLIsEqualTo as a Boolean. The three
        ' conditions appear in the order GUIDPODetail, PostedToINV, TransactionType, matching the
        ' parameter order.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDPODetail]" & SQLIsEqualTo(GUIDPODetail) & " And [PostedToINV]" & SQLIsEqualTo(PostedToINV) & " And [TransactionType]" & SQLIsEqualTo(TransactionType)
    End Function
    'End OpenByGUIDPODetailPostedToINVTransactionType Method

    'Begin OpenByGUIDLayerBatch Method
    Public Shared Function OpenDataTableByGUIDLayerBatch(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLayerBatch As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDLayerBatchQuery(Connections, Columns, GUIDLayerBatch), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDLayerBatchQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLayerBatch As System.String) As String
        ' Returns all rows sharing one GUIDLayerBatch value.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDLayerBatch]" & SQLIsEqualTo(GUIDLayerBatch)
    End Function
    'End OpenByGUIDLayerBatch Method

    'Begin OpenByGUIDINVTransactionDetailGUIDLayerBatch Method
    Public Shared Function OpenDataTableByGUIDINVTransactionDetailGUIDLayerBatch(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVTransactionDetail As System.String, ByVal GUIDLayerBatch As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDINVTransactionDetailGUIDLayerBatchQuery(Connections, Columns, GUIDINVTransactionDetail, GUIDLayerBatch), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDINVTransactionDetailGUIDLayerBatchQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDINVTransactionDetail As System.String, ByVal GUIDLayerBatch As System.String) As String
        ' Adding GUIDLayerBatch to the key filter narrows a key lookup: the row comes back only if
        ' it also carries the given layer batch, otherwise the table is empty.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDINVTransactionDetail]" & SQLIsEqualTo(GUIDINVTransactionDetail) & " And [GUIDLayerBatch]" & SQLIsEqualTo(GUIDLayerBatch)
    End Function
    'End OpenByGUIDINVTransactionDetailGUIDLayerBatch Method

    'Begin OpenByGUIDProductTransactionType Method
    Public Shared Function OpenDataTableByGUIDProductTransactionType(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal TransactionType As System.String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductTransactionTypeQuery(Connections, Columns, GUIDProduct, TransactionType), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductTransactionTypeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal TransactionType As System.String) As String
        ' TransactionType is stored as a single character by its setter, so the type value
        ' compared here is that one-character code.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [TransactionType]" & SQLIsEqualTo(TransactionType)
    End Function
    'End OpenByGUIDProductTransactionType Method

    'Begin OpenByGUIDProductGUIDWarehouseCostLayer Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouseCostLayer(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal CostLayer As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseCostLayerQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, CostLayer), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehouseCostLayerQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal CostLayer As System.Object) As String
        ' CostLayer is typed Object, like its property, so the value read from one row can be
        ' passed back to find other rows in the same product, warehouse and layer.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [CostLayer]" & SQLIsEqualTo(CostLayer)
    End Function
    'End OpenByGUIDProductGUIDWarehouseCostLayer Method

    'Begin OpenByGUIDProductGUIDWarehouseTransactionTypePostedToINV Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouseTransactionTypePostedToINV(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal TransactionType As System.String, ByVal PostedToINV As System.Boolean) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, TransactionType, PostedToINV), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal TransactionType As System.String, ByVal PostedToINV As System.Boolean) As String
        ' The filter order in the text is product, warehouse, transaction type, then posting flag,
        ' matching the parameter order. All four must hold for a row to be returned.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [TransactionType]" & SQLIsEqualTo(TransactionType) & " And [PostedToINV]" & SQLIsEqualTo(PostedToINV)
    End Function
    'End OpenByGUIDProductGUIDWarehouseTransactionTypePostedToINV Method

    'Begin OpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVTransactionDate Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouseTransactionTypePostedToINVTransactionDate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal TransactionType As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionDate As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVTransactionDateQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, TransactionType, PostedToINV, TransactionDate), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVTransactionDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal TransactionType As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionDate As System.Object) As String
        ' This adds the TransactionDate equality to the four-filter query above, so five
        ' conditions are joined with " And ".
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [TransactionType]" & SQLIsEqualTo(TransactionType) & " And [PostedToINV]" & SQLIsEqualTo(PostedToINV) & " And [TransactionDate]" & SQLIsEqualTo(TransactionDate)
    End Function
    'End OpenByGUIDProductGUIDWarehouseTransactionTypePostedToINVTransactionDate Method

    'Begin OpenByGUIDProductGUIDWarehousePostedToINVTransactionDate Method
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehousePostedToINVTransactionDate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionDate As System.Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehousePostedToINVTransactionDateQuery(Connections, Columns, GUIDProduct, GUIDWarehouse, PostedToINV, TransactionDate), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByGUIDProductGUIDWarehousePostedToINVTransactionDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As System.String, ByVal GUIDWarehouse As System.String, ByVal PostedToINV As System.Boolean, ByVal TransactionDate As System.Object) As String
        ' Like the five-filter query without TransactionType, so rows of every type for that
        ' product, warehouse, posting flag and date are returned.
        Return "Select " & Columns & " From [tbINVTransactionDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & " And [PostedToINV]" & SQLIsEqualTo(PostedToINV) & " And [TransactionDate]" & SQLIsEqualTo(TransactionDate)
    End Function
    'End OpenByGUIDProductGUIDWarehousePostedToINVTransactionDate Method

    'Begin RowProperty GUIDINVTransactionDetail
    Overridable Public Property GUIDINVTransactionDetail() As System.String
        Get
            ' ToAdodbGuid turns the stored Guid into the string form the class exchanges, and
            ' concatenating onto "" makes a Nothing result read as an empty string.
            Return "" & ToAdodbGuid(m__Row("GUIDINVTransactionDetail"))
        End Get
        Set(ByVal Value As System.String)
            ' ToAdoDotNetGuid turns the string back into the Guid value the column expects.
            ' Setting this key before GenerateUpdateStatement changes the filter that method
            ' builds.
            m__Row("GUIDINVTransactionDetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDINVTransactionDetail

    'Begin RowProperty PKIDINVTransactionDetail
    Overridable Public Property PKIDINVTransactionDetail() As System.Int32
        Get
            ' The value from NothingIfNull is converted to Int32 on return, so a Nothing result
            ' reaches the caller as 0.
            Return NothingIfNull(m__Row("PKIDINVTransactionDetail"))
        End Get
        Set(ByVal Value As System.Int32)
            ' The Int32 is stored directly, without the NumericOrEmpty step the Object-typed
            ' numeric properties use.
            m__Row("PKIDINVTransactionDetail") = Value
        End Set
    End Property
    'End RowProperty PKIDINVTransactionDetail

    'Begin RowProperty RegNumber
    Overridable Public Property RegNumber() As System.Object
        Get
            ' Exposed as Object, so the getter passes on whatever NothingIfNull yields for an
            ' empty column instead of forcing a number.
            Return NothingIfNull(m__Row("RegNumber"))
        End Get
        Set(ByVal Value As System.Object)
            ' NumericOrEmpty receives TABLE_NAME and the column name along with the value. Each
            ' Object-typed numeric setter below repeats this pattern, so how such values are
            ' stored is decided in that helper.
            m__Row("RegNumber") = NumericOrEmpty(Value, TABLE_NAME, "RegNumber")
        End Set
    End Property
    'End RowProperty RegNumber

    'Begin RowProperty TransactionNumber
    Overridable Public Property TransactionNumber() As System.Object
        Get
            Return NothingIfNull(m__Row("TransactionNumber"))
        End Get
        Set(ByVal Value As System.Object)
            m__Row("TransactionNumber") = NumericOrEmpty(Value, TABLE_NAME, "TransactionNumber")
        End Set
    End Property
    'End RowProperty TransactionNumber

    'Begin RowProperty TransactionType
    Overridable Public Property TransactionType() As System.String
        Get
            ' Concatenating onto "" turns the stored value into a String; a Nothing value reads as
            ' an empty string.
            Return "" & m__Row("TransactionType")
        End Get
        Set(ByVal Value As System.String)
            ' Left keeps at most one character, so setting "AB" stores "A". Passing Nothing yields
            ' an empty string from Left rather than an error.
            m__Row("TransactionType") = Left(Value, 1)
        End Set
    End Property
    'End RowProperty TransactionType

    'Begin RowProperty PONumber
    Overridable Public Property PONumber() As System.String
        Get
            Return "" & m__Row("PONumber")
        End Get
        Set(ByVal Value As System.String)
            ' Left caps the text at 40 characters, so a 45-character value keeps its first 40 and
            ' the rest is dropped without notice.
            m__Row("PONumber") = Left(Value, 40)
        End Set
    End Property
    'End RowProperty PONumber

    'Begin RowProperty GUIDProduct
    Overridable Public Property GUIDProduct() As System.String
        Get
            ' Returns the product GUID as a string in the same form the product lookups take as
            ' their GUIDProduct argument.
            Return "" & ToAdodbGuid(m__Row("GUIDProduct"))
        End Get
        Set(ByVal Value As System.String)
            m__Row("GUIDProduct") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDProduct

    'Begin RowProperty ProductID
    Overridable Public Property ProductID() As System.String
        Get
            Return "" & m__Row("ProductID")
        End Get
        Set(ByVal Value As System.String)
            ' ProductID is cut to 30 characters, so "ABCDEFGHIJKLMNOPQRSTUVWXYZ12345" (31
            ' characters) is stored without its final "5".
            m__Row("ProductID") = Left(Value, 30)
        End Set
    End Property
    'End RowProperty ProductID

    'Begin RowProperty VendorProductID
    Overridable Public Property VendorProductID() As System.String
        Get
            Return "" & m__Row("VendorProductID")
        End Get
        Set(ByVal Value As System.String)
            ' VendorProductID is limited to 25 characters by Left before it is stored.
            m__Row("VendorProductID") = Left(Value, 25)
        End Set
    End Property
    'End RowProperty VendorProductID

    'Begin RowProperty Description
    Overridable Public Property Description() As System.String
        Get
            Return "" & m__Row("Description")
        End Get
        Set(ByVal Value As System.String)
            ' Description keeps up to 4095 characters, so a 5000-character text is stored as its
            ' first 4095.
            m__Row("Description") = Left(Value, 4095)
        End Set
    End Property
    'End RowProperty Description

    'Begin RowProperty GUIDINVLotSerial
    Overridable Public Property GUIDINVLotSerial() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDINVLotSerial"))
        End Get
        Set(ByVal Value As System.String)
            ' The lot or serial reference goes in as a string and is stored as a Guid through
            ' ToAdoDotNetGuid, like every other GUID column.
            m__Row("GUIDINVLotSerial") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDINVLotSerial

    'Begin RowProperty QuantityOrdered
    Overridable Public Property QuantityOrdered() As System.Object
        Get
            Return NothingIfNull(m__Row("QuantityOrdered"))
        End Get
        Set(ByVal Value As System.Object)
            ' QuantityOrdered goes through NumericOrEmpty before it reaches the Decimal column.
            m__Row("QuantityOrdered") = NumericOrEmpty(Value, TABLE_NAME, "QuantityOrdered")
        End Set
    End Property
    'End RowProperty QuantityOrdered

    'Begin RowProperty Quantity
    Overridable Public Property Quantity() As System.Object
        Get
            Return NothingIfNull(m__Row("Quantity"))
        End Get
        Set(ByVal Value As System.Object)
            ' Quantity follows the same NumericOrEmpty path as the other Decimal columns.
            m__Row("Quantity") = NumericOrEmpty(Value, TABLE_NAME, "Quantity")
        End Set
    End Property
    'End RowProperty Quantity

    'Begin RowProperty ComponentQuantity
    Overridable Public Property ComponentQuantity() As System.Object
        Get
            Return NothingIfNull(m__Row("ComponentQuantity"))
        End Get
        Set(ByVal Value As System.Object)
            ' ComponentQuantity follows the same NumericOrEmpty path, and the same applies to the
            ' assembly quantities below.
            m__Row("ComponentQuantity") = NumericOrEmpty(Value, TABLE_NAME, "ComponentQuantity")
        End Set
    End Property
    'End RowProperty ComponentQuantity

    'Begin RowProperty AssemblyComponentQuantity
    Overridable Public Property AssemblyComponentQuantity() As System.Object
        Get
            Return NothingIfNull(m__Row("AssemblyComponentQuantity"))
        End Get
        Set(ByVal Value As System.Object)
            m__Row("AssemblyComponentQuantity") = NumericOrEmpty(Value, TABLE_NAME, "AssemblyComponentQuantity")
        End Set
    End Property
    'End RowProperty AssemblyComponentQuantity

    'Begin RowProperty AssemblyQuantity
    Overridable Public Property AssemblyQuantity() As System.Object
        Get
            Return NothingIfNull(m__Row("AssemblyQuantity"))
        End Get
        Set(ByVal Value As System.Object)
            m__Row("AssemblyQuantity") = NumericOrEmpty(Value, TABLE_NAME, "AssemblyQuantity")
        End Set
    End Property
    'End RowProperty AssemblyQuantity

    'Begin RowProperty QuantityRejected
    Overridable Public Property QuantityRejected() As System.Object
        Get
            Return NothingIfNull(m__Row("QuantityRejected"))
        End Get
        Set(ByVal Value As System.Object)
            ' QuantityRejected follows the same NumericOrEmpty path into its Decimal column.
            m__Row("QuantityRejected") = NumericOrEmpty(Value, TABLE_NAME, "QuantityRejected")
        End Set
    End Property
    'End RowProperty QuantityRejected

    'Begin RowProperty Unit
    Overridable Public Property Unit() As System.String
        Get
            Return "" & m__Row("Unit")
        End Get
        Set(ByVal Value As System.String)
            ' Unit, DisplayUnit and CostUnit are each cut to 5 characters, so "PALLET" is stored
            ' as "PALLE".
            m__Row("Unit") = Left(Value, 5)
        End Set
    End Property
    'End RowProperty Unit

    'Begin RowProperty DisplayUnit
    Overridable Public Property DisplayUnit() As System.String
        Get
            Return "" & m__Row("DisplayUnit")
        End Get
        Set(ByVal Value As System.String)
            m__Row("DisplayUnit") = Left(Value, 5)
        End Set
    End Property
    'End RowProperty DisplayUnit

    'Begin RowProperty DisplayUnitFactor
    Overridable Public Property DisplayUnitFactor() As System.Object
        Get
            Return NothingIfNull(m__Row("DisplayUnitFactor"))
        End Get
        Set(ByVal Value As System.Object)
            ' DisplayUnitFactor is stored as a Decimal after NumericOrEmpty, and the getter
            ' returns it as Object.
            m__Row("DisplayUnitFactor") = NumericOrEmpty(Value, TABLE_NAME, "DisplayUnitFactor")
        End Set
    End Property
    'End RowProperty DisplayUnitFactor

    'Begin RowProperty ValueDiscrepancy
    Overridable Public Property ValueDiscrepancy() As System.Object
        Get
            Return NothingIfNull(m__Row("ValueDiscrepancy"))
        End Get
        Set(ByVal Value As System.Object)
            ' ValueDiscrepancy is handled like the quantity columns: Object on the property,
            ' Decimal in the table.
            m__Row("ValueDiscrepancy") = NumericOrEmpty(Value, TABLE_NAME, "ValueDiscrepancy")
        End Set
    End Property
    'End RowProperty ValueDiscrepancy

    'Begin RowProperty UnitCost
    Overridable Public Property UnitCost() As System.Object
        Get
            Return NothingIfNull(m__Row("UnitCost"))
        End Get
        Set(ByVal Value As System.Object)
            ' UnitCost is stored through NumericOrEmpty and read back through NothingIfNull, like
            ' the other numeric columns.
            m__Row("UnitCost") = NumericOrEmpty(Value, TABLE_NAME, "UnitCost")
        End Set
    End Property
    'End RowProperty UnitCost

    'Begin RowProperty CostUnit
    Overridable Public Property CostUnit() As System.String
        Get
            Return "" & m__Row("CostUnit")
        End Get
        Set(ByVal Value As System.String)
            m__Row("CostUnit") = Left(Value, 5)
        End Set
    End Property
    'End RowProperty CostUnit

    'Begin RowProperty Amount
    Overridable Public Property Amount() As System.Object
        Get
            Return NothingIfNull(m__Row("Amount"))
        End Get
        Set(ByVal Value As System.Object)
            ' Amount is stored through NumericOrEmpty, and the getter gives the value from
            ' NothingIfNull as Object.
            m__Row("Amount") = NumericOrEmpty(Value, TABLE_NAME, "Amount")
        End Set
    End Property
    'End RowProperty Amount

    'Begin RowProperty FreezeCount
    Overridable Public Property FreezeCount() As System.Object
        Get
            Return NothingIfNull(m__Row("FreezeCount"))
        End Get
        Set(ByVal Value As System.Object)
            ' FreezeCount and PhysicalCount are both Decimal columns written through
            ' NumericOrEmpty.
            m__Row("FreezeCount") = NumericOrEmpty(Value, TABLE_NAME, "FreezeCount")
        End Set
    End Property
    'End RowProperty FreezeCount

    'Begin RowProperty PhysicalCount
    Overridable Public Property PhysicalCount() As System.Object
        Get
            Return NothingIfNull(m__Row("PhysicalCount"))
        End Get
        Set(ByVal Value As System.Object)
            m__Row("PhysicalCount") = NumericOrEmpty(Value, TABLE_NAME, "PhysicalCount")
        End Set
    End Property
    'End RowProperty PhysicalCount

    'Begin RowProperty CountLineNumber
    Overridable Public Property CountLineNumber() As System.Object
        Get
            Return NothingIfNull(m__Row("CountLineNumber"))
        End Get
        Set(ByVal Value As System.Object)
            ' CountLineNumber is an Integer column, yet it uses the same Object and NumericOrEmpty
            ' path as the Decimal columns.
            m__Row("CountLineNumber") = NumericOrEmpty(Value, TABLE_NAME, "CountLineNumber")
        End Set
    End Property
    'End RowProperty CountLineNumber

    'Begin RowProperty Location
    Overridable Public Property Location() As System.String
        Get
            Return "" & m__Row("Location")
        End Get
        Set(ByVal Value As System.String)
            ' Location and ToLocation are each capped at 80 characters, and the location text
            ' lookups compare against this stored text.
            m__Row("Location") = Left(Value, 80)
        End Set
    End Property
    'End RowProperty Location

    'Begin RowProperty ToLocation
    Overridable Public Property ToLocation() As System.String
        Get
            Return "" & m__Row("ToLocation")
        End Get
        Set(ByVal Value As System.String)
            m__Row("ToLocation") = Left(Value, 80)
        End Set
    End Property
    'End RowProperty ToLocation

    'Begin RowProperty GUIDWHLocation
    Overridable Public Property GUIDWHLocation() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDWHLocation"))
        End Get
        Set(ByVal Value As System.String)
            ' The location GUID is kept apart from the Location text; setting one does not update
            ' the other.
            m__Row("GUIDWHLocation") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDWHLocation

    'Begin RowProperty GUIDToWHLocation
    Overridable Public Property GUIDToWHLocation() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDToWHLocation"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDToWHLocation is the GUID counterpart of ToLocation and is likewise stored
            ' independently of it.
            m__Row("GUIDToWHLocation") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDToWHLocation

    'Begin RowProperty PostedToINV
    Overridable Public Property PostedToINV() As System.Boolean
        Get
            ' The value from NothingIfNull is converted to Boolean on return, so a Nothing result
            ' reads as False. Rows from NewTable() start with False through the column default.
            Return NothingIfNull(m__Row("PostedToINV"))
        End Get
        Set(ByVal Value As System.Boolean)
            ' Boolean flags are stored directly, without a helper.
            m__Row("PostedToINV") = Value
        End Set
    End Property
    'End RowProperty PostedToINV

    'Begin RowProperty PostedToAP
    Overridable Public Property PostedToAP() As System.Boolean
        Get
            Return NothingIfNull(m__Row("PostedToAP"))
        End Get
        Set(ByVal Value As System.Boolean)
            ' PostedToAP has no helper either and defaults to False on rows from NewTable().
            m__Row("PostedToAP") = Value
        End Set
    End Property
    'End RowProperty PostedToAP

    'Begin RowProperty PostedToGL
    Overridable Public Property PostedToGL() As System.Boolean
        Get
            Return NothingIfNull(m__Row("PostedToGL"))
        End Get
        Set(ByVal Value As System.Boolean)
            ' PostedToGL is stored the same way as the other posting flags.
            m__Row("PostedToGL") = Value
        End Set
    End Property
    'End RowProperty PostedToGL

    'Begin RowProperty Note
    Overridable Public Property Note() As System.String
        Get
            ' This throws on rows loaded with SmallColumns, because those rows carry no Note
            ' column.
            Return "" & m__Row("Note")
        End Get
        Set(ByVal Value As System.String)
            ' Unlike the other text setters, Note applies no Left cap, so the value goes in at
            ' full length.
            m__Row("Note") = Value
        End Set
    End Property
    'End RowProperty Note

    'Begin RowProperty InvoiceLineNumber
    Overridable Public Property InvoiceLineNumber() As System.Object
        Get
            Return NothingIfNull(m__Row("InvoiceLineNumber"))
        End Get
        Set(ByVal Value As System.Object)
            ' The line number is stored as an Integer through NumericOrEmpty, and the invoice and
            ' order lookups take this same Object value as their InvoiceLineNumber argument.
            m__Row("InvoiceLineNumber") = NumericOrEmpty(Value, TABLE_NAME, "InvoiceLineNumber")
        End Set
    End Property
    'End RowProperty InvoiceLineNumber

    'Begin RowProperty InvoiceNumber
    Overridable Public Property InvoiceNumber() As System.String
        Get
            Return "" & m__Row("InvoiceNumber")
        End Get
        Set(ByVal Value As System.String)
            ' InvoiceNumber shares the 40-character cap with PONumber and OrderNumber.
            m__Row("InvoiceNumber") = Left(Value, 40)
        End Set
    End Property
    'End RowProperty InvoiceNumber

    'Begin RowProperty OrderNumber
    Overridable Public Property OrderNumber() As System.String
        Get
            Return "" & m__Row("OrderNumber")
        End Get
        Set(ByVal Value As System.String)
            ' OrderNumber is cut to 40 characters, the same cap as InvoiceNumber.
            m__Row("OrderNumber") = Left(Value, 40)
        End Set
    End Property
    'End RowProperty OrderNumber

    'Begin RowProperty TransactionDate
    Overridable Public Property TransactionDate() As System.Object
        Get
            Return NothingIfNull(m__Row("TransactionDate"))
        End Get
        Set(ByVal Value As System.Object)
            ' DateOrEmpty receives the table and column name with the value, the date counterpart
            ' of NumericOrEmpty.
            m__Row("TransactionDate") = DateOrEmpty(Value, TABLE_NAME, "TransactionDate")
        End Set
    End Property
    'End RowProperty TransactionDate

    'Begin RowProperty GUIDWarehouse
    Overridable Public Property GUIDWarehouse() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDWarehouse"))
        End Get
        Set(ByVal Value As System.String)
            ' The warehouse GUID string is converted by ToAdoDotNetGuid before it is stored.
            m__Row("GUIDWarehouse") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDWarehouse

    'Begin RowProperty CostLayer
    Overridable Public Property CostLayer() As System.Object
        Get
            Return NothingIfNull(m__Row("CostLayer"))
        End Get
        Set(ByVal Value As System.Object)
            ' CostLayer is an Integer column written through NumericOrEmpty; its Object type
            ' matches the CostLayer lookup parameter.
            m__Row("CostLayer") = NumericOrEmpty(Value, TABLE_NAME, "CostLayer")
        End Set
    End Property
    'End RowProperty CostLayer

    'Begin RowProperty PostedTimestamp
    Overridable Public Property PostedTimestamp() As System.Object
        Get
            Return NothingIfNull(m__Row("PostedTimestamp"))
        End Get
        Set(ByVal Value As System.Object)
            ' PostedTimestamp goes through DateOrEmpty, just as TransactionDate does.
            m__Row("PostedTimestamp") = DateOrEmpty(Value, TABLE_NAME, "PostedTimestamp")
        End Set
    End Property
    'End RowProperty PostedTimestamp

    'Begin RowProperty TransactionLine
    Overridable Public Property TransactionLine() As System.Object
        Get
            Return NothingIfNull(m__Row("TransactionLine"))
        End Get
        Set(ByVal Value As System.Object)
            ' TransactionLine is an Integer column written through NumericOrEmpty.
            m__Row("TransactionLine") = NumericOrEmpty(Value, TABLE_NAME, "TransactionLine")
        End Set
    End Property
    'End RowProperty TransactionLine

    'Begin RowProperty GLTransactionBatch
    Overridable Public Property GLTransactionBatch() As System.Object
        Get
            Return NothingIfNull(m__Row("GLTransactionBatch"))
        End Get
        Set(ByVal Value As System.Object)
            ' GLTransactionBatch uses the Integer path through NumericOrEmpty.
            m__Row("GLTransactionBatch") = NumericOrEmpty(Value, TABLE_NAME, "GLTransactionBatch")
        End Set
    End Property
    'End RowProperty GLTransactionBatch

    'Begin RowProperty TransactionPeriod
    Overridable Public Property TransactionPeriod() As System.Object
        Get
            Return NothingIfNull(m__Row("TransactionPeriod"))
        End Get
        Set(ByVal Value As System.Object)
            ' TransactionPeriod and TransactionYear are separate Integer columns, each written
            ' through NumericOrEmpty.
            m__Row("TransactionPeriod") = NumericOrEmpty(Value, TABLE_NAME, "TransactionPeriod")
        End Set
    End Property
    'End RowProperty TransactionPeriod

    'Begin RowProperty TransactionYear
    Overridable Public Property TransactionYear() As System.Object
        Get
            Return NothingIfNull(m__Row("TransactionYear"))
        End Get
        Set(ByVal Value As System.Object)
            m__Row("TransactionYear") = NumericOrEmpty(Value, TABLE_NAME, "TransactionYear")
        End Set
    End Property
    'End RowProperty TransactionYear

    'Begin RowProperty GLTransactionLine
    Overridable Public Property GLTransactionLine() As System.Object
        Get
            Return NothingIfNull(m__Row("GLTransactionLine"))
        End Get
        Set(ByVal Value As System.Object)
            ' GLTransactionLine is an Integer column, handled like the other line numbers.
            m__Row("GLTransactionLine") = NumericOrEmpty(Value, TABLE_NAME, "GLTransactionLine")
        End Set
    End Property
    'End RowProperty GLTransactionLine

    'Begin RowProperty AmountPostedToGL
    Overridable Public Property AmountPostedToGL() As System.Object
        Get
            Return NothingIfNull(m__Row("AmountPostedToGL"))
        End Get
        Set(ByVal Value As System.Object)
            ' AmountPostedToGL is a Decimal column and follows the same NumericOrEmpty path as
            ' Amount.
            m__Row("AmountPostedToGL") = NumericOrEmpty(Value, TABLE_NAME, "AmountPostedToGL")
        End Set
    End Property
    'End RowProperty AmountPostedToGL

    'Begin RowProperty GUIDJournal
    Overridable Public Property GUIDJournal() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDJournal"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDJournal is stored through ToAdoDotNetGuid, and its string form is what
            ' OpenDataTableByGUIDJournal expects.
            m__Row("GUIDJournal") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDJournal

    'Begin RowProperty GUIDDebitAccount
    Overridable Public Property GUIDDebitAccount() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDDebitAccount"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDDebitAccount and GUIDCreditAccount are independent columns; setting one leaves
            ' the other as it was.
            m__Row("GUIDDebitAccount") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDDebitAccount

    'Begin RowProperty GUIDCreditAccount
    Overridable Public Property GUIDCreditAccount() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDCreditAccount"))
        End Get
        Set(ByVal Value As System.String)
            m__Row("GUIDCreditAccount") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDCreditAccount

    'Begin RowProperty GUIDInvoiceDetail
    Overridable Public Property GUIDInvoiceDetail() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDInvoiceDetail"))
        End Get
        Set(ByVal Value As System.String)
            ' The invoice detail link is stored as a Guid and read back as a string through
            ' ToAdodbGuid.
            m__Row("GUIDInvoiceDetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDInvoiceDetail

    'Begin RowProperty GUIDOrderDetailLot
    Overridable Public Property GUIDOrderDetailLot() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDOrderDetailLot"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDOrderDetailLot follows the same GUID string conversion as the other links.
            m__Row("GUIDOrderDetailLot") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDOrderDetailLot

    'Begin RowProperty GUIDPODetail
    Overridable Public Property GUIDPODetail() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDPODetail"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDPODetail holds the PO detail link that the PO detail lookups filter on.
            m__Row("GUIDPODetail") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDPODetail

    'Begin RowProperty PriorPeriodAdjustment
    Overridable Public Property PriorPeriodAdjustment() As System.Boolean
        Get
            ' Converted to Boolean on return like the posting flags, so a Nothing result reads as
            ' False.
            Return NothingIfNull(m__Row("PriorPeriodAdjustment"))
        End Get
        Set(ByVal Value As System.Boolean)
            m__Row("PriorPeriodAdjustment") = Value
        End Set
    End Property
    'End RowProperty PriorPeriodAdjustment

    'Begin RowProperty FromCostMethod
    Overridable Public Property FromCostMethod() As System.String
        Get
            Return "" & m__Row("FromCostMethod")
        End Get
        Set(ByVal Value As System.String)
            ' FromCostMethod and ToCostMethod keep a single character each, so setting "FIFO"
            ' stores only "F".
            m__Row("FromCostMethod") = Left(Value, 1)
        End Set
    End Property
    'End RowProperty FromCostMethod

    'Begin RowProperty ToCostMethod
    Overridable Public Property ToCostMethod() As System.String
        Get
            Return "" & m__Row("ToCostMethod")
        End Get
        Set(ByVal Value As System.String)
            ' ToCostMethod applies the same one-character cap as FromCostMethod.
            m__Row("ToCostMethod") = Left(Value, 1)
        End Set
    End Property
    'End RowProperty ToCostMethod

    'Begin RowProperty DoNotSync
    Overridable Public Property DoNotSync() As System.Boolean
        Get
            ' DoNotSync reads as False on rows from NewTable() through its column default.
            Return NothingIfNull(m__Row("DoNotSync"))
        End Get
        Set(ByVal Value As System.Boolean)
            m__Row("DoNotSync") = Value
        End Set
    End Property
    'End RowProperty DoNotSync

    'Begin RowProperty GUIDTaxCode
    Overridable Public Property GUIDTaxCode() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDTaxCode"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDTaxCode is stored as a Guid through ToAdoDotNetGuid.
            m__Row("GUIDTaxCode") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDTaxCode

    'Begin RowProperty SalesTax
    Overridable Public Property SalesTax() As System.Object
        Get
            Return NothingIfNull(m__Row("SalesTax"))
        End Get
        Set(ByVal Value As System.Object)
            ' SalesTax is a Decimal column written through NumericOrEmpty, like Amount.
            m__Row("SalesTax") = NumericOrEmpty(Value, TABLE_NAME, "SalesTax")
        End Set
    End Property
    'End RowProperty SalesTax

    'Begin RowProperty GUIDLayerBatch
    Overridable Public Property GUIDLayerBatch() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDLayerBatch"))
        End Get
        Set(ByVal Value As System.String)
            ' The layer batch GUID set here is the value the GUIDLayerBatch lookups filter on.
            m__Row("GUIDLayerBatch") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDLayerBatch

    'Begin RowProperty GUIDAssociatedITD
    Overridable Public Property GUIDAssociatedITD() As System.String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDAssociatedITD"))
        End Get
        Set(ByVal Value As System.String)
            ' GUIDAssociatedITD is stored through ToAdoDotNetGuid and returned as a string by
            ' ToAdodbGuid, like every other GUID column in this class.
            m__Row("GUIDAssociatedITD") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    'End RowProperty GUIDAssociatedITD

End Class
End Namespace
