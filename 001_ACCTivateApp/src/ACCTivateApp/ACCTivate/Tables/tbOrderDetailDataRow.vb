' Wraps one row of the tbOrderDetail table in a typed object whose properties read and write the
' columns of an underlying DataRow. GUID columns are exposed as strings and converted on each
' access, text is clipped to fixed lengths on write, and numbers and dates pass through shared
' converters. Shared factories build an empty table, either from a hard-coded schema or from the
' database, and the constructors either add a fresh row to such a table or adopt a row that
' already exists. Many pairs of shared methods pair a Get...Query builder, which assembles a
' SELECT from caller-chosen columns and equality filters, with an Open... method that hands that
' text to Connections. Edits stay in the row until GenerateUpdateStatement or its shared variants
' turn it into a SqlCommand keyed on GUIDOrderDetail.
Namespace ACCTivateApp.ACCTivate.Tables
''' <summary>
''' Data lives only in the inherited m__Row field and no column value is cached here, so every read
''' reflects the row's current contents, and two wrappers over the same DataRow see each other's
''' edits.
''' </summary>
Public Class tbOrderDetailDataRow
    Inherits TableRow

    ''' <summary>
    ''' Ready-made argument for the Columns parameter of the Open... methods. It leaves out
    ''' SpecialInstructions, InvoiceComment and Note, which NewTable() defines, so a row loaded with
    ''' this list lacks them, and reading one of them through its property makes DataRow.Item throw
    ''' ArgumentException for the missing column.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDOrderDetail], [GUIDOrder], [LineNumber], [SubLineNumber], [ComponentLevel], " & _
        "[LineType], [GUIDProduct], [ProductID], [GUIDWarehouse], [Description], [GUIDSubstituteForProduct], [QtyOrdered], " & _
        "[QtyShipped], [QtyPicked], [QtyScheduled], [QtyInvoiced], [QtyBackordered], [Completed], " & _
        "[LineCancelled], [Unit], [DisplayUnit], [DisplayUnitFactor], [PriceCode], [Price], [DisplayPrice], " & _
        "[LineTaxPrice], [PriceUnit], [PriceUnitFactor], [PriceUnitFactorType], [ProductTaxID], " & _
        "[MiscChargeType], [Freight], [ProductTaxPct], [LineDiscountPct], [Amount], [DisplayAmount], [InvoiceDiscountAmount], " & _
        "[LineTaxAmount], [SchedAmount], [SchedInvoiceDiscountAmount], [SchedLineTaxAmount], [Discountable], [GUIDTaxCode], " & _
        "[GUIDProductClass], [Length], [Weight], [VariableLength], [VariableWeight], [Specification], [InventoryControlType], " & _
        "[QtyLotSerial], [SalesCategory], [POPrice], [CreatePO], [ComponentQuantity], [GUIDParentOrderDetail], " & _
        "[GUIDVendor], [GUIDPODetail], [GUIDClass], [GUIDIssue], [Reference], [ActivityDate], [GUIDEmployee], " & _
        "[BillingType], [ToBeBilled], [GUIDWHLocation], [Exported940], [Exported940Date], [WebOrderLineID]"

    ''' <summary>
    ''' Used as the DataTable name and passed to the converters and the update generator; the FROM
    ''' clauses below write [tbOrderDetail] out separately, so a rename must touch both places.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbOrderDetail"

    ''' <summary>
    ''' Builds the schema in memory with no database round trip, so it is usable offline. The order
    ''' of the Add calls sets the column ordinals. Only the key, SubLineNumber, ComponentLevel and
    ''' the Boolean columns get a DefaultValue; every other column in a new row starts as DBNull.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim NewDataTable As New DataTable(TABLE_NAME)
        NewDataTable.Columns.Add("GUIDOrderDetail", GetType(Guid))
        ' Unlike the other GUID columns, the key gets a default, so a row made by NewRow never
        ' holds DBNull here even before the key is assigned.
        NewDataTable.Columns("GUIDOrderDetail").DefaultValue = Guid.Empty
        NewDataTable.Columns.Add("GUIDOrder", GetType(Guid))
        NewDataTable.Columns.Add("LineNumber", GetType(Integer))
        NewDataTable.Columns.Add("SubLineNumber", GetType(Integer))
        ' SubLineNumber and ComponentLevel start at 0, which their Integer-typed properties can
        ' return directly without relying on a conversion from a missing value.
        NewDataTable.Columns("SubLineNumber").DefaultValue = 0
        NewDataTable.Columns.Add("ComponentLevel", GetType(Integer))
        NewDataTable.Columns("ComponentLevel").DefaultValue = 0
        NewDataTable.Columns.Add("LineType", GetType(String))
        NewDataTable.Columns.Add("GUIDProduct", GetType(Guid))
        NewDataTable.Columns.Add("ProductID", GetType(String))
        NewDataTable.Columns.Add("GUIDWarehouse", GetType(Guid))
        NewDataTable.Columns.Add("Description", GetType(String))
        NewDataTable.Columns.Add("GUIDSubstituteForProduct", GetType(Guid))
        NewDataTable.Columns.Add("QtyOrdered", GetType(Decimal))
        NewDataTable.Columns.Add("QtyShipped", GetType(Decimal))
        NewDataTable.Columns.Add("QtyPicked", GetType(Decimal))
        NewDataTable.Columns.Add("QtyScheduled", GetType(Decimal))
        NewDataTable.Columns.Add("QtyInvoiced", GetType(Decimal))
        NewDataTable.Columns.Add("QtyBackordered", GetType(Decimal))
        NewDataTable.Columns.Add("Completed", GetType(Boolean))
        ' Each Boolean flag column begins False, so the Boolean properties read a real value on a
        ' fresh row rather than depending on how an empty value converts.
        NewDataTable.Columns("Completed").DefaultValue = False
        NewDataTable.Columns.Add("LineCancelled", GetType(Boolean))
        NewDataTable.Columns("LineCancelled").DefaultValue = False
        NewDataTable.Columns.Add("Unit", GetType(String))
        NewDataTable.Columns.Add("DisplayUnit", GetType(String))
        NewDataTable.Columns.Add("DisplayUnitFactor", GetType(Decimal))
        NewDataTable.Columns.Add("PriceCode", GetType(String))
        NewDataTable.Columns.Add("Price", GetType(Decimal))
        NewDataTable.Columns.Add("DisplayPrice", GetType(Decimal))
        NewDataTable.Columns.Add("LineTaxPrice", GetType(Decimal))
        NewDataTable.Columns.Add("PriceUnit", GetType(String))
        NewDataTable.Columns.Add("PriceUnitFactor", GetType(Decimal))
        NewDataTable.Columns.Add("PriceUnitFactorType", GetType(String))
        NewDataTable.Columns.Add("ProductTaxID", GetType(String))
        NewDataTable.Columns.Add("MiscChargeType", GetType(String))
        NewDataTable.Columns.Add("Freight", GetType(Boolean))
        NewDataTable.Columns("Freight").DefaultValue = False
        NewDataTable.Columns.Add("ProductTaxPct", GetType(Decimal))
        NewDataTable.Columns.Add("LineDiscountPct", GetType(Decimal))
        NewDataTable.Columns.Add("Amount", GetType(Decimal))
        NewDataTable.Columns.Add("DisplayAmount", GetType(Decimal))
        NewDataTable.Columns.Add("InvoiceDiscountAmount", GetType(Decimal))
        NewDataTable.Columns.Add("LineTaxAmount", GetType(Decimal))
        NewDataTable.Columns.Add("SchedAmount", GetType(Decimal))
        NewDataTable.Columns.Add("SchedInvoiceDiscountAmount", GetType(Decimal))
        NewDataTable.Columns.Add("SchedLineTaxAmount", GetType(Decimal))
        NewDataTable.Columns.Add("Discountable", GetType(Boolean))
        NewDataTable.Columns("Discountable").DefaultValue = False
        NewDataTable.Columns.Add("GUIDTaxCode", GetType(Guid))
        NewDataTable.Columns.Add("GUIDProductClass", GetType(Guid))
        NewDataTable.Columns.Add("Length", GetType(Decimal))
        NewDataTable.Columns.Add("Weight", GetType(Decimal))
        NewDataTable.Columns.Add("VariableLength", GetType(Boolean))
        NewDataTable.Columns("VariableLength").DefaultValue = False
        NewDataTable.Columns.Add("VariableWeight", GetType(Boolean))
        NewDataTable.Columns("VariableWeight").DefaultValue = False
        NewDataTable.Columns.Add("Specification", GetType(String))
        ' These three text columns are absent from SmallColumns, and their setters impose no
        ' length limit, unlike the clipped text columns around them.
        NewDataTable.Columns.Add("SpecialInstructions", GetType(String))
        NewDataTable.Columns.Add("InvoiceComment", GetType(String))
        NewDataTable.Columns.Add("Note", GetType(String))
        NewDataTable.Columns.Add("InventoryControlType", GetType(String))
        NewDataTable.Columns.Add("QtyLotSerial", GetType(Decimal))
        NewDataTable.Columns.Add("SalesCategory", GetType(String))
        NewDataTable.Columns.Add("POPrice", GetType(Decimal))
        NewDataTable.Columns.Add("CreatePO", GetType(Boolean))
        NewDataTable.Columns("CreatePO").DefaultValue = False
        NewDataTable.Columns.Add("ComponentQuantity", GetType(Decimal))
        NewDataTable.Columns.Add("GUIDParentOrderDetail", GetType(Guid))
        NewDataTable.Columns.Add("GUIDVendor", GetType(Guid))
        NewDataTable.Columns.Add("GUIDPODetail", GetType(Guid))
        NewDataTable.Columns.Add("GUIDClass", GetType(Guid))
        NewDataTable.Columns.Add("GUIDIssue", GetType(Guid))
        NewDataTable.Columns.Add("Reference", GetType(String))
        ' The DateTime columns ActivityDate and Exported940Date have no default and stay DBNull
        ' until a value is set through DateOrEmpty.
        NewDataTable.Columns.Add("ActivityDate", GetType(DateTime))
        NewDataTable.Columns.Add("GUIDEmployee", GetType(Guid))
        NewDataTable.Columns.Add("BillingType", GetType(String))
        NewDataTable.Columns.Add("ToBeBilled", GetType(Boolean))
        NewDataTable.Columns("ToBeBilled").DefaultValue = False
        NewDataTable.Columns.Add("GUIDWHLocation", GetType(Guid))
        NewDataTable.Columns.Add("Exported940", GetType(Boolean))
        NewDataTable.Columns("Exported940").DefaultValue = False
        NewDataTable.Columns.Add("Exported940Date", GetType(DateTime))
        NewDataTable.Columns.Add("WebOrderLineID", GetType(String))
        ' The returned table is not attached to any DataSet or connection; the caller owns it and
        ' decides whether rows are added.
        Return NewDataTable
    End Function
    ''' <summary>
    ''' The WHERE 1 = 0 filter matches no row, so only the column schema comes back. The table
    ''' therefore mirrors the database's real column set, which can differ from the hard-coded list
    ''' in NewTable() if the two drift apart.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbOrderDetail] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Each call makes its own one-row table, so wrappers created this way never share a table with
    ''' each other.
    ''' </summary>
    Public Sub New()
        Dim NewDataTable As DataTable = NewTable()
        ' NewRow applies the column defaults but leaves the row Detached; adding it to Rows gives
        ' it a table and the row state Added.
        m__Row = NewDataTable.NewRow
        NewDataTable.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Appends a new row to the caller's table, so its columns and defaults come from that table. A
    ''' table fetched with SmallColumns lacks three columns whose properties would then fail.
    ''' </summary>
    Public Sub New(Table As DataTable)
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Adopts the row as is, without adding it anywhere and without changing its row state, so a
    ''' row loaded from the database stays Unchanged until edited. Passing Nothing is not checked
    ''' here; the first property access then throws NullReferenceException, which is why FromDataRow
    ''' guards first.
    ''' </summary>
    Public Sub New(Row As DataRow)
        m__Row = Row
    End Sub
    ''' <summary>
    ''' Passes this wrapper, the table name and a key condition to SQLModifyGenerator. The key is
    ''' read straight from the row with GetDataRowValue at call time, not through the
    ''' GUIDOrderDetail property, so the condition uses the raw stored value. AcceptChanges is
    ''' forwarded unchanged and defaults to False.
    ''' </summary>
    Public Overloads Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        ' The condition text is "[GUIDOrderDetail]" followed directly by SQLIsEqualTo's result, so
        ' that helper must supply both the comparison and the literal.
        Return SQLModifyGenerator.Generate(Me, _
                                           TABLE_NAME, _
                                           "[GUIDOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetail")), _
                                           AcceptChanges)
    End Function
    ''' <summary>
    ''' Same as the instance version but works on a bare DataRow, so a table's rows can be turned
    ''' into commands without wrapping each one. The parameter only shares the instance field's
    ''' name; inside this Shared method it refers solely to the row passed in.
    ''' </summary>
    Public Shared Overloads Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, _
                                           TABLE_NAME, _
                                           "[GUIDOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetail")), _
                                           AcceptChanges)
    End Function
    ''' <summary>
    ''' Appends to a caller-owned list in table row order. Rows for which no command is produced are
    ''' skipped, so three rows with one Nothing result add two commands. An empty table leaves the
    ''' list untouched.
    ''' </summary>
    Public Shared Overloads Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
        For Each LocalRow As DataRow In Table.Rows
            Dim NewUpdate As SqlClient.SqlCommand = GenerateUpdateStatementForRow(LocalRow, AcceptChanges)
            ' Generate can hand back Nothing, and only real commands are kept, so the caller can
            ' run every entry in Statements without checking for Nothing.
            If NewUpdate IsNot Nothing Then Statements.Add(NewUpdate)
        Next
    End Sub

    ''' <summary>
    ''' Wraps each row by reference through New(Row), with no copy, so edits made through an item
    ''' change the source table. Items keep table order. An empty table yields an empty collection.
    ''' The collection raises change events when items are added or removed, not when a column value
    ''' changes.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbOrderDetailDataRow)
        Dim NewCollection As New ObjectModel.ObservableCollection(Of tbOrderDetailDataRow)
        For Each LocalRow As DataRow In Table.Rows
            NewCollection.Add(New tbOrderDetailDataRow(LocalRow))
        Next
        Return NewCollection
    End Function

    ''' <summary>
    ''' Turns a missing row into a Nothing result instead of a wrapper whose first property access
    ''' would throw, so callers can test the return value for Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbOrderDetailDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbOrderDetailDataRow(Row)
    End Function

    ''' <summary>
    ''' Creates a brand-new one-row table through the parameterless constructor and stores the key
    ''' in it. No query is run, so the row is Added and holds only defaults apart from the key.
    ''' </summary>
    Public Sub New(Connections As Connections, _
                   GUIDOrderDetail As String)
        ' VB requires a call to another constructor to be the first statement. MyClass binds to
        ' this class's own parameterless constructor even when a derived class is being built.
        MyClass.New()
        Me.GUIDOrderDetail = GUIDOrderDetail
    End Sub
    ''' <summary>
    ''' Selects every column with "*" and passes the single row through FromDataRow, so if
    ''' ReturnDataRow yields Nothing the caller gets Nothing rather than a wrapper.
    ''' </summary>
    Public Shared Function OpenByGUIDOrderDetail(Connections As Connections, _
                                                GUIDOrderDetail As String) As tbOrderDetailDataRow
        Return FromDataRow(OpenDataRowByGUIDOrderDetail(Connections, "*", GUIDOrderDetail))
    End Function
    ''' <summary>
    ''' Returns the raw DataRow instead of a wrapper; Columns decides which columns exist in it, so
    ''' later property reads need those columns present.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDOrderDetail(Connections As Connections, Columns As String, _
                                                        GUIDOrderDetail As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME)
    End Function
    ''' <summary>
    ''' Table form of the key lookup, for callers that want DataTable handling even though at most
    ''' the keyed rows come back.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderDetail(Connections As Connections, Columns As String, _
                                                          GUIDOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Columns is inserted verbatim between Select and From, so it must be valid SQL column text
    ''' such as "*" or SmallColumns. Example: Columns "*" gives "Select * From [tbOrderDetail] Where
    ''' [GUIDOrderDetail]" followed by SQLIsEqualTo's text.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderDetailQuery(Connections As Connections, Columns As String, _
                                                        GUIDOrderDetail As String) As String
        ' The trailing & "" appends nothing; the result ends with SQLIsEqualTo's output.
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
    End Function
    ''' <summary>
    ''' Fetches all lines that belong to one order, including component sub-lines, since only
    ''' GUIDOrder is filtered.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrder(Connections As Connections, Columns As String, _
                                                     GUIDOrder As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Same shape as the key query, with GUIDOrder as the only filter.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderQuery(Connections As Connections, Columns As String, _
                                                        GUIDOrder As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function
    ''' <summary>
    ''' LineNumber is typed Object, so SQLIsEqualTo receives whatever the caller passes. The filter
    ''' is not limited to one order, so it matches that line number on every order in the table.
    ''' </summary>
    Public Shared Function OpenDataTableByLineNumber(Connections As Connections, Columns As String, _
                                         LineNumber As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByLineNumberQuery(Connections, Columns, LineNumber), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByLineNumberQuery(Connections As Connections, Columns As String, _
                                                    LineNumber As Object) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [LineNumber]" & SQLIsEqualTo(LineNumber) & ""
    End Function
    ''' <summary>
    ''' Narrows one order's lines by type, component level and scheduled quantity at once; all four
    ''' conditions must hold.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderLineTypeComponentLevelQtyScheduled(Connections As Connections, Columns As String, _
                                                                                      GUIDOrder As String, LineType As String, _
                                                                                      ComponentLevel As Integer, QtyScheduled As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderLineTypeComponentLevelQtyScheduledQuery(Connections, Columns, GUIDOrder, _
                                                                                                     LineType, ComponentLevel, QtyScheduled), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' ComponentLevel arrives as Integer, while QtyScheduled stays Object, so each is rendered by
    ''' SQLIsEqualTo from a different runtime type.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderLineTypeComponentLevelQtyScheduledQuery(Connections As Connections, Columns As String, _
                                                                                     GUIDOrder As String, LineType As String, _
                                                                                     ComponentLevel As Integer, QtyScheduled As Object) As String
        ' The four conditions are joined with And in a fixed order, each column name immediately
        ' followed by its SQLIsEqualTo text.
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & " And [LineType]" & _
            SQLIsEqualTo(LineType) & " And [ComponentLevel]" & SQLIsEqualTo(ComponentLevel) & " And [QtyScheduled]" & _
            SQLIsEqualTo(QtyScheduled) & ""
    End Function
    ''' <summary>
    ''' Matches LineType across all orders. Stored values are at most one character because the
    ''' LineType setter clips them, so a longer argument finds only rows whose stored value equals
    ''' that full text.
    ''' </summary>
    Public Shared Function OpenDataTableByLineType(Connections As Connections, Columns As String, _
                                         LineType As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByLineTypeQuery(Connections, Columns, LineType), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByLineTypeQuery(Connections As Connections, Columns As String, _
                                                    LineType As String) As String
        ' Single-condition query on LineType, built the same way as the others.
        Return "Select " & Columns & " From [tbOrderDetail] Where [LineType]" & SQLIsEqualTo(LineType) & ""
    End Function
    ''' <summary>
    ''' Finds a product's lines in a given completed, cancelled and line-type state across all
    ''' orders; the two Boolean flags are compared exactly, so False does not match DBNull rows
    ''' unless SQLIsEqualTo makes it so.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDProductCompletedLineCancelledLineType(Connections As Connections, Columns As String, _
                                                                                    GUIDProduct As String, Completed As Boolean, _
                                                                                    LineCancelled As Boolean, LineType As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductCompletedLineCancelledLineTypeQuery(Connections, Columns, GUIDProduct, _
                                                                                                   Completed, LineCancelled, LineType), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' The Boolean arguments go to SQLIsEqualTo as Boolean, so their SQL rendering is whatever that
    ''' helper produces for True and False.
    ''' </summary>
    Public Shared Function GetOpenByGUIDProductCompletedLineCancelledLineTypeQuery(Connections As Connections, Columns As String, _
                                                                                   GUIDProduct As String, Completed As Boolean, _
                                                                                   LineCancelled As Boolean, LineType As String) As String
        ' All four conditions are And-ed on one line; changing the argument order here changes
        ' nothing in the SQL, but the method signature order must still match the callers.
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [Completed]" & SQLIsEqualTo(Completed) & " And [LineCancelled]" & SQLIsEqualTo(LineCancelled) & " And [LineType]" & SQLIsEqualTo(LineType) & ""
    End Function
    ''' <summary>
    ''' Filters on the ProductID text column, not the GUIDProduct key. Stored IDs are clipped to 30
    ''' characters by the setter, so a longer argument finds nothing written through it.
    ''' </summary>
    Public Shared Function OpenDataTableByProductID(Connections As Connections, Columns As String, _
                                         ProductID As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByProductIDQuery(Connections, Columns, ProductID), TABLE_NAME, False)
    End Function
    Public Shared Function GetOpenByProductIDQuery(Connections As Connections, Columns As String, _
                                                    ProductID As String) As String
        ' Built like the other single-column queries, with ProductID as the filter.
        Return "Select " & Columns & " From [tbOrderDetail] Where [ProductID]" & SQLIsEqualTo(ProductID) & ""
    End Function
    ''' <summary>
    ''' Returns every line placed against one warehouse, across all orders.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDWarehouse(Connections As Connections, Columns As String, _
                                                        GUIDWarehouse As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWarehouseQuery(Connections, Columns, GUIDWarehouse), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' The GUID string is handed to SQLIsEqualTo without any conversion here.
    ''' </summary>
    Public Shared Function GetOpenByGUIDWarehouseQuery(Connections As Connections, Columns As String, _
                                                       GUIDWarehouse As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & ""
    End Function
    ''' <summary>
    ''' Lists the order lines linked to one purchase-order detail.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDPODetail(Connections As Connections, Columns As String, _
                                                       GUIDPODetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDPODetailQuery(Connections, Columns, GUIDPODetail), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDPODetail.
    ''' </summary>
    Public Shared Function GetOpenByGUIDPODetailQuery(Connections As Connections, Columns As String, _
                                                      GUIDPODetail As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDPODetail]" & SQLIsEqualTo(GUIDPODetail) & ""
    End Function
    ''' <summary>
    ''' Lists lines tied to one vendor across all orders.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDVendor(Connections As Connections, Columns As String, _
                                                       GUIDVendor As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDVendorQuery(Connections, Columns, GUIDVendor), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDVendor.
    ''' </summary>
    Public Shared Function GetOpenByGUIDVendorQuery(Connections As Connections, Columns As String, _
                                                      GUIDVendor As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDVendor]" & SQLIsEqualTo(GUIDVendor) & ""
    End Function
    ''' <summary>
    ''' Lists lines tied to one issue.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDIssue(Connections As Connections, Columns As String, _
                                                       GUIDIssue As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDIssueQuery(Connections, Columns, GUIDIssue), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDIssue.
    ''' </summary>
    Public Shared Function GetOpenByGUIDIssueQuery(Connections As Connections, Columns As String, _
                                                      GUIDIssue As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDIssue]" & SQLIsEqualTo(GUIDIssue) & ""
    End Function
    ''' <summary>
    ''' ActivityDate is Object, so the caller decides the runtime type, and SQLIsEqualTo alone
    ''' decides how it becomes SQL. The match is a plain equality, not a date range.
    ''' </summary>
    Public Shared Function OpenDataTableByActivityDate(Connections As Connections, Columns As String, _
                                                       ActivityDate As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByActivityDateQuery(Connections, Columns, ActivityDate), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single equality on ActivityDate, built like the other single-column queries.
    ''' </summary>
    Public Shared Function GetOpenByActivityDateQuery(Connections As Connections, Columns As String, _
                                                      ActivityDate As Object) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [ActivityDate]" & SQLIsEqualTo(ActivityDate) & ""
    End Function
    ''' <summary>
    ''' Combines the issue and activity-date filters; both must match.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDIssueActivityDate(Connections As Connections, Columns As String, GUIDIssue As String, _
                                                                ActivityDate As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDIssueActivityDateQuery(Connections, Columns, GUIDIssue, ActivityDate), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Issue condition first, then And with the date condition.
    ''' </summary>
    Public Shared Function GetOpenByGUIDIssueActivityDateQuery(Connections As Connections, Columns As String, GUIDIssue As String, _
                                                               ActivityDate As Object) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDIssue]" & SQLIsEqualTo(GUIDIssue) & " And [ActivityDate]" & SQLIsEqualTo(ActivityDate) & ""
    End Function
    ''' <summary>
    ''' Lists lines tied to one employee.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDEmployee(Connections As Connections, Columns As String, _
                                                       GUIDEmployee As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDEmployeeQuery(Connections, Columns, GUIDEmployee), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDEmployee.
    ''' </summary>
    Public Shared Function GetOpenByGUIDEmployeeQuery(Connections As Connections, Columns As String, _
                                                      GUIDEmployee As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDEmployee]" & SQLIsEqualTo(GUIDEmployee) & ""
    End Function
    ''' <summary>
    ''' BillingType values are clipped to three characters when written through the property, so the
    ''' argument must use that clipped form to match.
    ''' </summary>
    Public Shared Function OpenDataTableByBillingType(Connections As Connections, Columns As String, _
                                                      BillingType As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByBillingTypeQuery(Connections, Columns, BillingType), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on BillingType.
    ''' </summary>
    Public Shared Function GetOpenByBillingTypeQuery(Connections As Connections, Columns As String, _
                                                     BillingType As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [BillingType]" & SQLIsEqualTo(BillingType) & ""
    End Function
    ''' <summary>
    ''' Fetches the child rows that point at a given line through GUIDParentOrderDetail, which is
    ''' how component lines under a parent line are gathered.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDParentOrderDetail(Connections As Connections, Columns As String, _
                                                                GUIDParentOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDParentOrderDetailQuery(Connections, Columns, GUIDParentOrderDetail), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDParentOrderDetail.
    ''' </summary>
    Public Shared Function GetOpenByGUIDParentOrderDetailQuery(Connections As Connections, Columns As String, _
                                                               GUIDParentOrderDetail As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDParentOrderDetail]" & SQLIsEqualTo(GUIDParentOrderDetail) & ""
    End Function
    ''' <summary>
    ''' Lists lines assigned to one warehouse location.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDWHLocation(Connections As Connections, Columns As String, _
                                                                GUIDWHLocation As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWHLocationQuery(Connections, Columns, GUIDWHLocation), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Single condition on GUIDWHLocation.
    ''' </summary>
    Public Shared Function GetOpenByGUIDWHLocationQuery(Connections As Connections, Columns As String, _
                                                               GUIDWHLocation As String) As String
        Return "Select " & Columns & " From [tbOrderDetail] Where [GUIDWHLocation]" & SQLIsEqualTo(GUIDWHLocation) & ""
    End Function
    ''' <summary>
    ''' GUID columns are stored as Guid in the row but exposed as String. The getter converts with
    ''' ToAdodbGuid and the setter with ToAdoDotNetGuid, so a value round-trips only in the form
    ''' those helpers accept and produce.
    ''' </summary>
    Public Overridable Property GUIDOrderDetail As String
        Get
            ' Concatenating with an empty string gives a String result, and VB's & turns Nothing
            ' or DBNull into empty text instead of failing.
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrderDetail"))
        End Get
        Set(value As String)
            ' The conversion runs on every assignment, so the row always receives what
            ' ToAdoDotNetGuid returns, never the caller's raw string.
            m__Row.Item("GUIDOrderDetail") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDOrder As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrder"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDOrder") = ToAdoDotNetGuid(value)
        End Set
    End Property
    ''' <summary>
    ''' Numeric columns are exposed as Object so an absent value can be represented. The getter
    ''' returns NothingIfNull's result, and the setter routes the value through NumericOrEmpty
    ''' before storing it.
    ''' </summary>
    Public Overridable Property LineNumber As Object
        Get
            Return NothingIfNull(m__Row.Item("LineNumber"))
        End Get
        Set(value As Object)
            ' NumericOrEmpty receives the table and column names together with the value; whatever
            ' it returns is stored as is.
            m__Row.Item("LineNumber") = NumericOrEmpty(value, TABLE_NAME, "LineNumber")
        End Set
    End Property
    ''' <summary>
    ''' The getter's Object result is converted to Integer implicitly, so if NothingIfNull yields
    ''' Nothing the property reads 0. The setter stores the Integer directly, so this property can
    ''' never write a null.
    ''' </summary>
    Public Overridable Property SubLineNumber As Integer
        Get
            Return NothingIfNull(m__Row.Item("SubLineNumber"))
        End Get
        Set(value As Integer)
            m__Row.Item("SubLineNumber") = value
        End Set
    End Property
    Public Overridable Property ComponentLevel As Integer
        Get
            ' Same implicit Integer conversion as SubLineNumber; a fresh row already holds the
            ' default 0.
            Return NothingIfNull(m__Row.Item("ComponentLevel"))
        End Get
        Set(value As Integer)
            m__Row.Item("ComponentLevel") = value
        End Set
    End Property
    Public Overridable Property LineType As String
        Get
            ' Text getters return empty text for an unset column because VB's & treats DBNull and
            ' Nothing as empty strings.
            Return "" & m__Row.Item("LineType")
        End Get
        Set(value As String)
            ' Left keeps at most the first character, so "Inventory" is stored as "I". Left of
            ' Nothing returns an empty string, so assigning Nothing stores empty text, not DBNull.
            m__Row.Item("LineType") = Left(value, 1)
        End Set
    End Property
    Public Overridable Property GUIDProduct As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDProduct"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDProduct") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property ProductID As String
        Get
            Return "" & m__Row.Item("ProductID")
        End Get
        Set(value As String)
            ' Clipped to 30 characters: a 35-character ID is stored as its first 30, which then no
            ' longer matches the full ID in OpenDataTableByProductID.
            m__Row.Item("ProductID") = Left(value, 30)
        End Set
    End Property
    Public Overridable Property GUIDWarehouse As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDWarehouse"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDWarehouse") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property Description As String
        Get
            Return "" & m__Row.Item("Description")
        End Get
        Set(value As String)
            ' Description keeps up to 4095 characters; anything longer is cut off silently with no
            ' error.
            m__Row.Item("Description") = Left(value, 4095)
        End Set
    End Property
    Public Overridable Property GUIDSubstituteForProduct As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDSubstituteForProduct"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDSubstituteForProduct") = ToAdoDotNetGuid(value)
        End Set
    End Property
    ''' <summary>
    ''' Each quantity column follows the numeric pattern: NothingIfNull on read and NumericOrEmpty
    ''' on write, with the column's own name passed along.
    ''' </summary>
    Public Overridable Property QtyOrdered As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyOrdered"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyOrdered") = NumericOrEmpty(value, TABLE_NAME, "QtyOrdered")
        End Set
    End Property
    Public Overridable Property QtyShipped As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyShipped"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyShipped") = NumericOrEmpty(value, TABLE_NAME, "QtyShipped")
        End Set
    End Property
    Public Overridable Property QtyPicked As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyPicked"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyPicked") = NumericOrEmpty(value, TABLE_NAME, "QtyPicked")
        End Set
    End Property
    Public Overridable Property QtyScheduled As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyScheduled"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyScheduled") = NumericOrEmpty(value, TABLE_NAME, "QtyScheduled")
        End Set
    End Property
    Public Overridable Property QtyInvoiced As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyInvoiced"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyInvoiced") = NumericOrEmpty(value, TABLE_NAME, "QtyInvoiced")
        End Set
    End Property
    Public Overridable Property QtyBackordered As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyBackordered"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyBackordered") = NumericOrEmpty(value, TABLE_NAME, "QtyBackordered")
        End Set
    End Property
    ''' <summary>
    ''' Boolean flags convert NothingIfNull's Object result implicitly; a Nothing result reads as
    ''' False. Fresh rows start at False from the schema default.
    ''' </summary>
    Public Overridable Property Completed As Boolean
        Get
            ' The implicit conversion requires the stored value to be Boolean or convertible to
            ' it; any other value would throw InvalidCastException here.
            Return NothingIfNull(m__Row.Item("Completed"))
        End Get
        Set(value As Boolean)
            m__Row.Item("Completed") = value
        End Set
    End Property
    Public Overridable Property LineCancelled As Boolean
        Get
            Return NothingIfNull(m__Row.Item("LineCancelled"))
        End Get
        Set(value As Boolean)
            m__Row.Item("LineCancelled") = value
        End Set
    End Property
    Public Overridable Property Unit As String
        Get
            Return "" & m__Row.Item("Unit")
        End Get
        Set(value As String)
            ' Unit codes keep at most five characters, so "BOXES12" is stored as "BOXES".
            m__Row.Item("Unit") = Left(value, 5)
        End Set
    End Property
    Public Overridable Property DisplayUnit As String
        Get
            Return "" & m__Row.Item("DisplayUnit")
        End Get
        Set(value As String)
            ' DisplayUnit uses the same five-character limit as Unit and PriceUnit.
            m__Row.Item("DisplayUnit") = Left(value, 5)
        End Set
    End Property
    Public Overridable Property DisplayUnitFactor As Object
        Get
            Return NothingIfNull(m__Row.Item("DisplayUnitFactor"))
        End Get
        Set(value As Object)
            ' Goes through the same numeric conversion as the quantity and price columns.
            m__Row.Item("DisplayUnitFactor") = NumericOrEmpty(value, TABLE_NAME, "DisplayUnitFactor")
        End Set
    End Property
    Public Overridable Property PriceCode As String
        Get
            Return "" & m__Row.Item("PriceCode")
        End Get
        Set(value As String)
            ' PriceCode keeps the first three characters, so "RETAIL" becomes "RET".
            m__Row.Item("PriceCode") = Left(value, 3)
        End Set
    End Property
    Public Overridable Property Price As Object
        Get
            Return NothingIfNull(m__Row.Item("Price"))
        End Get
        Set(value As Object)
            m__Row.Item("Price") = NumericOrEmpty(value, TABLE_NAME, "Price")
        End Set
    End Property
    Public Overridable Property DisplayPrice As Object
        Get
            Return NothingIfNull(m__Row.Item("DisplayPrice"))
        End Get
        Set(value As Object)
            m__Row.Item("DisplayPrice") = NumericOrEmpty(value, TABLE_NAME, "DisplayPrice")
        End Set
    End Property
    Public Overridable Property LineTaxPrice As Object
        Get
            Return NothingIfNull(m__Row.Item("LineTaxPrice"))
        End Get
        Set(value As Object)
            m__Row.Item("LineTaxPrice") = NumericOrEmpty(value, TABLE_NAME, "LineTaxPrice")
        End Set
    End Property
    Public Overridable Property PriceUnit As String
        Get
            Return "" & m__Row.Item("PriceUnit")
        End Get
        Set(value As String)
            m__Row.Item("PriceUnit") = Left(value, 5)
        End Set
    End Property
    Public Overridable Property PriceUnitFactor As Object
        Get
            Return NothingIfNull(m__Row.Item("PriceUnitFactor"))
        End Get
        Set(value As Object)
            m__Row.Item("PriceUnitFactor") = NumericOrEmpty(value, TABLE_NAME, "PriceUnitFactor")
        End Set
    End Property
    Public Overridable Property PriceUnitFactorType As String
        Get
            Return "" & m__Row.Item("PriceUnitFactorType")
        End Get
        Set(value As String)
            ' Only the first character of the factor type is kept.
            m__Row.Item("PriceUnitFactorType") = Left(value, 1)
        End Set
    End Property
    Public Overridable Property ProductTaxID As String
        Get
            Return "" & m__Row.Item("ProductTaxID")
        End Get
        Set(value As String)
            ' Tax IDs are clipped to 15 characters.
            m__Row.Item("ProductTaxID") = Left(value, 15)
        End Set
    End Property
    Public Overridable Property MiscChargeType As String
        Get
            Return "" & m__Row.Item("MiscChargeType")
        End Get
        Set(value As String)
            ' Misc charge type keeps one character, like LineType.
            m__Row.Item("MiscChargeType") = Left(value, 1)
        End Set
    End Property
    Public Overridable Property Freight As Boolean
        Get
            Return NothingIfNull(m__Row.Item("Freight"))
        End Get
        Set(value As Boolean)
            ' Freight is a plain flag stored directly; its schema default is False.
            m__Row.Item("Freight") = value
        End Set
    End Property
    Public Overridable Property ProductTaxPct As Object
        Get
            Return NothingIfNull(m__Row.Item("ProductTaxPct"))
        End Get
        Set(value As Object)
            ' Percentages are stored through NumericOrEmpty like any other number; this class
            ' applies no range check.
            m__Row.Item("ProductTaxPct") = NumericOrEmpty(value, TABLE_NAME, "ProductTaxPct")
        End Set
    End Property
    Public Overridable Property LineDiscountPct As Object
        Get
            Return NothingIfNull(m__Row.Item("LineDiscountPct"))
        End Get
        Set(value As Object)
            m__Row.Item("LineDiscountPct") = NumericOrEmpty(value, TABLE_NAME, "LineDiscountPct")
        End Set
    End Property
    Public Overridable Property Amount As Object
        Get
            Return NothingIfNull(m__Row.Item("Amount"))
        End Get
        Set(value As Object)
            ' Amounts, display amounts and scheduled amounts below are independent columns;
            ' setting one does not recalculate another here.
            m__Row.Item("Amount") = NumericOrEmpty(value, TABLE_NAME, "Amount")
        End Set
    End Property
    Public Overridable Property DisplayAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("DisplayAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("DisplayAmount") = NumericOrEmpty(value, TABLE_NAME, "DisplayAmount")
        End Set
    End Property
    Public Overridable Property InvoiceDiscountAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("InvoiceDiscountAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("InvoiceDiscountAmount") = NumericOrEmpty(value, TABLE_NAME, "InvoiceDiscountAmount")
        End Set
    End Property
    Public Overridable Property LineTaxAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("LineTaxAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("LineTaxAmount") = NumericOrEmpty(value, TABLE_NAME, "LineTaxAmount")
        End Set
    End Property
    Public Overridable Property SchedAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("SchedAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("SchedAmount") = NumericOrEmpty(value, TABLE_NAME, "SchedAmount")
        End Set
    End Property
    Public Overridable Property SchedInvoiceDiscountAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("SchedInvoiceDiscountAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("SchedInvoiceDiscountAmount") = NumericOrEmpty(value, TABLE_NAME, "SchedInvoiceDiscountAmount")
        End Set
    End Property
    Public Overridable Property SchedLineTaxAmount As Object
        Get
            Return NothingIfNull(m__Row.Item("SchedLineTaxAmount"))
        End Get
        Set(value As Object)
            m__Row.Item("SchedLineTaxAmount") = NumericOrEmpty(value, TABLE_NAME, "SchedLineTaxAmount")
        End Set
    End Property
    Public Overridable Property Discountable As Boolean
        Get
            Return NothingIfNull(m__Row.Item("Discountable"))
        End Get
        Set(value As Boolean)
            m__Row.Item("Discountable") = value
        End Set
    End Property
    Public Overridable Property GUIDTaxCode As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDTaxCode"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDTaxCode") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDProductClass As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDProductClass"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDProductClass") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property Length As Object
        Get
            Return NothingIfNull(m__Row.Item("Length"))
        End Get
        Set(value As Object)
            ' Length and Weight share the numeric pattern; VariableLength and VariableWeight are
            ' separate flags that this class does not tie to them.
            m__Row.Item("Length") = NumericOrEmpty(value, TABLE_NAME, "Length")
        End Set
    End Property
    Public Overridable Property Weight As Object
        Get
            Return NothingIfNull(m__Row.Item("Weight"))
        End Get
        Set(value As Object)
            m__Row.Item("Weight") = NumericOrEmpty(value, TABLE_NAME, "Weight")
        End Set
    End Property
    Public Overridable Property VariableLength As Boolean
        Get
            Return NothingIfNull(m__Row.Item("VariableLength"))
        End Get
        Set(value As Boolean)
            m__Row.Item("VariableLength") = value
        End Set
    End Property
    Public Overridable Property VariableWeight As Boolean
        Get
            Return NothingIfNull(m__Row.Item("VariableWeight"))
        End Get
        Set(value As Boolean)
            m__Row.Item("VariableWeight") = value
        End Set
    End Property
    Public Overridable Property Specification As String
        Get
            Return "" & m__Row.Item("Specification")
        End Get
        Set(value As String)
            ' Specification keeps up to 80 characters.
            m__Row.Item("Specification") = Left(value, 80)
        End Set
    End Property
    Public Overridable Property SpecialInstructions As String
        Get
            Return "" & m__Row.Item("SpecialInstructions")
        End Get
        Set(value As String)
            ' Unlike most text setters there is no Left call, so the full string is written.
            ' Assigning Nothing stores Nothing, which the getter reads back as empty text.
            m__Row.Item("SpecialInstructions") = value
        End Set
    End Property
    Public Overridable Property InvoiceComment As String
        Get
            Return "" & m__Row.Item("InvoiceComment")
        End Get
        Set(value As String)
            ' Stored without clipping, like SpecialInstructions and Note.
            m__Row.Item("InvoiceComment") = value
        End Set
    End Property
    Public Overridable Property Note As String
        Get
            Return "" & m__Row.Item("Note")
        End Get
        Set(value As String)
            ' Unclipped text column that SmallColumns omits, so it is only present in rows loaded
            ' with "*" or built by NewTable().
            m__Row.Item("Note") = value
        End Set
    End Property
    Public Overridable Property InventoryControlType As String
        Get
            Return "" & m__Row.Item("InventoryControlType")
        End Get
        Set(value As String)
            ' Keeps one character, like the other single-letter code columns.
            m__Row.Item("InventoryControlType") = Left(value, 1)
        End Set
    End Property
    Public Overridable Property QtyLotSerial As Object
        Get
            Return NothingIfNull(m__Row.Item("QtyLotSerial"))
        End Get
        Set(value As Object)
            m__Row.Item("QtyLotSerial") = NumericOrEmpty(value, TABLE_NAME, "QtyLotSerial")
        End Set
    End Property
    Public Overridable Property SalesCategory As String
        Get
            Return "" & m__Row.Item("SalesCategory")
        End Get
        Set(value As String)
            ' Sales categories are clipped to eight characters.
            m__Row.Item("SalesCategory") = Left(value, 8)
        End Set
    End Property
    Public Overridable Property POPrice As Object
        Get
            Return NothingIfNull(m__Row.Item("POPrice"))
        End Get
        Set(value As Object)
            m__Row.Item("POPrice") = NumericOrEmpty(value, TABLE_NAME, "POPrice")
        End Set
    End Property
    Public Overridable Property CreatePO As Boolean
        Get
            Return NothingIfNull(m__Row.Item("CreatePO"))
        End Get
        Set(value As Boolean)
            ' CreatePO defaults to False in NewTable() and is stored directly.
            m__Row.Item("CreatePO") = value
        End Set
    End Property
    Public Overridable Property ComponentQuantity As Object
        Get
            Return NothingIfNull(m__Row.Item("ComponentQuantity"))
        End Get
        Set(value As Object)
            ' Numeric pattern as above; the value is stored without reference to the parent line.
            m__Row.Item("ComponentQuantity") = NumericOrEmpty(value, TABLE_NAME, "ComponentQuantity")
        End Set
    End Property
    Public Overridable Property GUIDParentOrderDetail As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDParentOrderDetail"))
        End Get
        Set(value As String)
            ' Links a component line to its parent line; OpenDataTableByGUIDParentOrderDetail
            ' queries on this column.
            m__Row.Item("GUIDParentOrderDetail") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDVendor As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDVendor"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDVendor") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDPODetail As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDPODetail"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDPODetail") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDClass As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDClass"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDClass") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property GUIDIssue As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDIssue"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDIssue") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property Reference As String
        Get
            Return "" & m__Row.Item("Reference")
        End Get
        Set(value As String)
            ' Reference keeps up to 30 characters, the same limit as ProductID.
            m__Row.Item("Reference") = Left(value, 30)
        End Set
    End Property
    Public Overridable Property ActivityDate As Object
        Get
            Return NothingIfNull(m__Row.Item("ActivityDate"))
        End Get
        Set(value As Object)
            ' Dates go through DateOrEmpty with the table and column names, parallel to
            ' NumericOrEmpty for numbers; the getter returns NothingIfNull's result.
            m__Row.Item("ActivityDate") = DateOrEmpty(value, TABLE_NAME, "ActivityDate")
        End Set
    End Property
    Public Overridable Property GUIDEmployee As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDEmployee"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDEmployee") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property BillingType As String
        Get
            Return "" & m__Row.Item("BillingType")
        End Get
        Set(value As String)
            ' Keeps the first three characters, the form OpenDataTableByBillingType must be given
            ' to match.
            m__Row.Item("BillingType") = Left(value, 3)
        End Set
    End Property
    Public Overridable Property ToBeBilled As Boolean
        Get
            Return NothingIfNull(m__Row.Item("ToBeBilled"))
        End Get
        Set(value As Boolean)
            ' ToBeBilled defaults to False and is stored directly.
            m__Row.Item("ToBeBilled") = value
        End Set
    End Property
    Public Overridable Property GUIDWHLocation As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDWHLocation"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDWHLocation") = ToAdoDotNetGuid(value)
        End Set
    End Property
    Public Overridable Property Exported940 As Boolean
        Get
            Return NothingIfNull(m__Row.Item("Exported940"))
        End Get
        Set(value As Boolean)
            ' Exported940 is an independent flag; setting it does not fill Exported940Date, which
            ' must be set separately.
            m__Row.Item("Exported940") = value
        End Set
    End Property
    Public Overridable Property Exported940Date As Object
        Get
            Return NothingIfNull(m__Row.Item("Exported940Date"))
        End Get
        Set(value As Object)
            ' Written through DateOrEmpty like ActivityDate; it has no schema default, so it stays
            ' DBNull until set.
            m__Row.Item("Exported940Date") = DateOrEmpty(value, TABLE_NAME, "Exported940Date")
        End Set
    End Property
    Public Overridable Property WebOrderLineID As String
        Get
            Return "" & m__Row.Item("WebOrderLineID")
        End Get
        Set(value As String)
            ' Web order line IDs keep up to 40 characters; longer IDs are cut off silently.
            m__Row.Item("WebOrderLineID") = Left(value, 40)
        End Set
    End Property
End Class
End Namespace
