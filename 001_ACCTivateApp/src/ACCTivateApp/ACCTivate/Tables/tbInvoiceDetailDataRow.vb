' Wraps one row of the tbInvoiceDetail table in typed properties and adds Shared helpers that
' build its schema, load rows and produce update commands. An instance keeps its data in m__Row. A
' constructor either creates that row inside a fresh or supplied DataTable or takes over an
' existing DataRow, so every property reads and writes that row directly. Loading runs through a
' Get…Query builder that joins a column list and a WHERE clause, then through
' Connections.ReturnDataRow or ReturnDataTable; FromDataRow or CollectionFromTable wraps the
' result. Saving goes the other way: SQLModifyGenerator turns a row into a SqlCommand keyed on
' GUIDInvoiceDetail.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.DataDictionary

Namespace ACCTivateApp.ACCTivate.Tables


''' <summary>
''' Each property maps to the column of m__Row with the same name. String columns read back as text
''' with "" prefixed and are cut to a fixed length on write. GUID columns pass through
''' Common.ToAdodbGuid on read and Common.ToAdoDotNetGuid on write. Numeric and date columns go
''' through NumericOrEmpty or DateOrEmpty on write.
''' </summary>
Public Class tbInvoiceDetailDataRow
  Inherits TableRow

#Region "SQL Select Column Lists"

  ''' <summary>
  ''' Column list for the Columns argument of the Open… methods. It names every column that NewTable
  ''' defines except InvoiceComment, SpecialInstructions and Note. A row loaded with it therefore
  ''' lacks those three columns, and reading their properties throws the ArgumentException that
  ''' DataRow raises for an unknown column name.
  ''' </summary>
  Public Const SmallColumns As String = _
     "[GUIDInvoiceDetail], [GUIDInvoice], " & _
      "[LineNumber], [LineType], [ProductID], " & _
      "[GUIDProduct], [GUIDWarehouse], [Description], " & _
      "[QtyOrdered], [QtyShipped], [QtyInvoiced], " & _
      "[QtyBackOrdered], [LineCancelled], [Unit], " & _
      "[DisplayUnit], [DisplayUnitFactor], [PriceCode], " & _
      "[Price], [DisplayPrice], [LineTaxPrice], " & _
      "[PriceUnit], [LineDiscountPct], [LineTaxAmount], " & _
      "[Amount], [DisplayAmount], [Discountable], " & _
      "[GUIDTaxCode], [ProductTaxID], [ProductTaxPct], " & _
      "[GUIDProductClass], [GUIDSalesAccount], " & _
      "[UnitCost], [CostUnit], [CGSAmount], " & _
      "[GUIDCGSAccount], [CGSPostedToGL], " & _
      "[GLTransactionBatch], [InvoiceDiscountAmount], " & _
      "[SalesAmount], [TransactionDate], " & _
      "[TransactionPeriod], [TransactionYear], " & _
      "[GLTransactionLine], [MiscChargeType], " & _
      "[Freight], [RetainagePercent], [RetainageAmount], " & _
      "[PercentCompleteThisBilling], " & _
      "[PercentCompleteLastBilling], " & _
      "[StoredMaterials], [ScheduledValue], " & _
      "[PreviousBilling], [ScheduleOfValuesCode], " & _
      "[PreviousChangeOrderAdditions], " & _
      "[PreviousChangeOrderDeductions], " & _
      "[CurrentChangeOrderAdditions], " & _
      "[CurrentChangeOrderDeductions], " & _
      "[PreviousRetainage], [GUIDOrderDetail], " & _
      "[SubLineNumber], [ComponentLevel], " & _
      "[ComponentQuantity], [CGSAmountPostedToGL], " & _
      "[GUIDClass], [InventoryControlType], " & _
      "[ListPrice], [ListPriceType], " & _
      "[MgmtCost], [AvgCost], [GUIDIssue], " & _
      "[Reference], [ActivityDate], [GUIDEmployee], " & _
      "[BillingType], [GUIDWHLocation]"
#End Region

#Region "Constructors - Generated"
  ''' <summary>
  ''' Used as the DataTable name and passed to NumericOrEmpty and DateOrEmpty, but the SQL strings
  ''' below write [tbInvoiceDetail] literally. Renaming the table means changing both this constant
  ''' and those literals.
  ''' </summary>
  Const TABLE_NAME As String = "tbInvoiceDetail"

  ''' <summary>
  ''' Builds the schema in memory with no database round trip, declaring each column with its CLR
  ''' type. In a new row, only the columns given a DefaultValue below start with a value; every
  ''' other column starts as DBNull until it is set.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim Table As New DataTable(TABLE_NAME)
    Table.Columns.Add("GUIDInvoiceDetail",GetType(System.Guid))
' A new row starts with Guid.Empty as its key. GenerateUpdateStatement reads this column for its
' WHERE clause, so it uses Guid.Empty until a real key is assigned.
Table.Columns("GUIDInvoiceDetail").DefaultValue = Guid.Empty
Table.Columns.Add("GUIDInvoice",GetType(System.Guid))
Table.Columns.Add("LineNumber",GetType(System.Int32))
Table.Columns.Add("LineType",GetType(System.String))
Table.Columns.Add("ProductID",GetType(System.String))
Table.Columns.Add("GUIDProduct",GetType(System.Guid))
Table.Columns.Add("GUIDWarehouse",GetType(System.Guid))
Table.Columns.Add("Description",GetType(System.String))
Table.Columns.Add("QtyOrdered",GetType(System.Decimal))
Table.Columns.Add("QtyShipped",GetType(System.Decimal))
Table.Columns.Add("QtyInvoiced",GetType(System.Decimal))
Table.Columns.Add("QtyBackOrdered",GetType(System.Decimal))
Table.Columns.Add("LineCancelled",GetType(System.Boolean))
' The Boolean flags default to false, so LineCancelled, Discountable, CGSPostedToGL and Freight
' read False on a new row built from this schema.
Table.Columns("LineCancelled").DefaultValue = false
Table.Columns.Add("Unit",GetType(System.String))
Table.Columns.Add("DisplayUnit",GetType(System.String))
Table.Columns.Add("DisplayUnitFactor",GetType(System.Decimal))
Table.Columns.Add("PriceCode",GetType(System.String))
Table.Columns.Add("Price",GetType(System.Decimal))
Table.Columns.Add("DisplayPrice",GetType(System.Decimal))
Table.Columns.Add("LineTaxPrice",GetType(System.Decimal))
Table.Columns.Add("PriceUnit",GetType(System.String))
Table.Columns.Add("LineDiscountPct",GetType(System.Decimal))
Table.Columns.Add("LineTaxAmount",GetType(System.Decimal))
Table.Columns.Add("Amount",GetType(System.Decimal))
Table.Columns.Add("DisplayAmount",GetType(System.Decimal))
Table.Columns.Add("Discountable",GetType(System.Boolean))
Table.Columns("Discountable").DefaultValue = false
Table.Columns.Add("GUIDTaxCode",GetType(System.Guid))
Table.Columns.Add("ProductTaxID",GetType(System.String))
Table.Columns.Add("ProductTaxPct",GetType(System.Decimal))
Table.Columns.Add("GUIDProductClass",GetType(System.Guid))
Table.Columns.Add("GUIDSalesAccount",GetType(System.Guid))
Table.Columns.Add("UnitCost",GetType(System.Decimal))
Table.Columns.Add("CostUnit",GetType(System.String))
Table.Columns.Add("CGSAmount",GetType(System.Decimal))
Table.Columns.Add("GUIDCGSAccount",GetType(System.Guid))
Table.Columns.Add("CGSPostedToGL",GetType(System.Boolean))
Table.Columns("CGSPostedToGL").DefaultValue = false
' InvoiceComment, SpecialInstructions and Note are the only string columns whose setters store the
' whole value with no Left cut. They are also the three left out of SmallColumns.
Table.Columns.Add("InvoiceComment",GetType(System.String))
Table.Columns.Add("SpecialInstructions",GetType(System.String))
Table.Columns.Add("Note",GetType(System.String))
Table.Columns.Add("GLTransactionBatch",GetType(System.Int32))
Table.Columns.Add("InvoiceDiscountAmount",GetType(System.Decimal))
Table.Columns.Add("SalesAmount",GetType(System.Decimal))
Table.Columns.Add("TransactionDate",GetType(System.DateTime))
Table.Columns.Add("TransactionPeriod",GetType(System.Int32))
Table.Columns.Add("TransactionYear",GetType(System.Int32))
Table.Columns.Add("GLTransactionLine",GetType(System.Int32))
Table.Columns.Add("MiscChargeType",GetType(System.String))
Table.Columns.Add("Freight",GetType(System.Boolean))
Table.Columns("Freight").DefaultValue = false
Table.Columns.Add("RetainagePercent",GetType(System.Decimal))
Table.Columns.Add("RetainageAmount",GetType(System.Decimal))
Table.Columns.Add("PercentCompleteThisBilling",GetType(System.Decimal))
Table.Columns.Add("PercentCompleteLastBilling",GetType(System.Decimal))
Table.Columns.Add("StoredMaterials",GetType(System.Decimal))
Table.Columns.Add("ScheduledValue",GetType(System.Decimal))
Table.Columns.Add("PreviousBilling",GetType(System.Decimal))
Table.Columns.Add("ScheduleOfValuesCode",GetType(System.String))
Table.Columns.Add("PreviousChangeOrderAdditions",GetType(System.Decimal))
Table.Columns.Add("PreviousChangeOrderDeductions",GetType(System.Decimal))
Table.Columns.Add("CurrentChangeOrderAdditions",GetType(System.Decimal))
Table.Columns.Add("CurrentChangeOrderDeductions",GetType(System.Decimal))
Table.Columns.Add("PreviousRetainage",GetType(System.Decimal))
Table.Columns.Add("GUIDOrderDetail",GetType(System.Guid))
Table.Columns.Add("SubLineNumber",GetType(System.Int32))
' SubLineNumber and ComponentLevel default to 0, which matches their Integer-typed properties
' further down.
Table.Columns("SubLineNumber").DefaultValue = 0
Table.Columns.Add("ComponentLevel",GetType(System.Int32))
Table.Columns("ComponentLevel").DefaultValue = 0
Table.Columns.Add("ComponentQuantity",GetType(System.Decimal))
Table.Columns.Add("CGSAmountPostedToGL",GetType(System.Decimal))
Table.Columns.Add("GUIDClass",GetType(System.Guid))
Table.Columns.Add("InventoryControlType",GetType(System.String))
Table.Columns.Add("ListPrice",GetType(System.Decimal))
Table.Columns.Add("ListPriceType",GetType(System.String))
Table.Columns.Add("MgmtCost",GetType(System.Decimal))
Table.Columns.Add("AvgCost",GetType(System.Decimal))
Table.Columns.Add("GUIDIssue",GetType(System.Guid))
Table.Columns.Add("Reference",GetType(System.String))
Table.Columns.Add("ActivityDate",GetType(System.DateTime))
Table.Columns.Add("GUIDEmployee",GetType(System.Guid))
Table.Columns.Add("BillingType",GetType(System.String))
Table.Columns.Add("GUIDWHLocation",GetType(System.Guid))
    Return Table
  End Function
  
  ''' <summary>
  ''' Gets the schema from the database instead. The WHERE 1 = 0 predicate is never true, so the
  ''' query returns the column layout with zero rows. Column types then come from the server's table
  ''' definition rather than the hand-written list above.
  ''' </summary>
  Public Shared Function NewTable(ByVal Session As Session) As DataTable
    Return Session.Connections.ReturnDataTable("SELECT * FROM [tbInvoiceDetail] WHERE 1 = 0", TABLE_NAME, False)
  End Function

  ''' <summary>
  ''' Creates a standalone instance. Each call builds its own one-row DataTable from NewTable(). The
  ''' row is added to that table, so it is attached with RowState Added rather than detached, and
  ''' the column defaults apply to it.
  ''' </summary>
  Public Sub New()
    MyBase.new()
    Dim Table As DataTable = NewTable()
    m__Row = Table.NewRow()
    Table.Rows.Add(m__Row)
  End Sub

  ''' <summary>
  ''' Appends a new row to the caller's table, so that table must have the column names the
  ''' properties use, such as one from either NewTable overload. The row is added at once and counts
  ''' in Table.Rows even if no property is ever set.
  ''' </summary>
  Public Sub New(ByVal Table As DataTable)
    MyBase.new()
    m__Row = Table.NewRow()
    Table.Rows.Add(m__Row)
  End Sub

  ''' <summary>
  ''' Wraps an existing row without copying it. Property writes change that row in place, and
  ''' anything else holding the same row or its table sees them.
  ''' </summary>
  Public Sub New(ByVal Row As DataRow)
    MyBase.new()
    m__Row = Row
  End Sub
  ''' <summary>
  ''' Passes this instance, the table name and a WHERE clause to SQLModifyGenerator. The clause is
  ''' "[GUIDInvoiceDetail]" followed by SQLIsEqualTo of the row's current key. AcceptChanges is
  ''' passed through unchanged. The key is read when the call runs, so changing GUIDInvoiceDetail
  ''' afterwards does not alter a command already built.
  ''' </summary>
  Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges as Boolean = False) as System.Data.SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDInvoiceDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDInvoiceDetail")),AcceptChanges)
  End Function

  ''' <summary>
  ''' Builds the same command as GenerateUpdateStatement for a bare DataRow, so rows from an
  ''' OpenDataTableBy… result need not be wrapped first. The parameter has the same name as the
  ''' instance field, but the method is Shared, so only the argument is used.
  ''' </summary>
  Public Shared Function GenerateUpdateStatementForRow(m__Row as DataRow, Optional AcceptChanges as Boolean = False) as System.Data.SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDInvoiceDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDInvoiceDetail")),AcceptChanges)
  End Function

  ''' <summary>
  ''' Appends one command per row to Statements, in Table.Rows order. A row for which
  ''' GenerateUpdateStatementForRow returns Nothing adds nothing, so Statements can grow by fewer
  ''' entries than the table has rows. An empty table leaves it unchanged.
  ''' </summary>
  Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements as ArrayList, Optional AcceptChanges as Boolean = False)
    For Each m__Row as DataRow in Table.Rows
      Dim Statement As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
      if Statement isnot Nothing then
        Statements.Add(Statement)
      end if
    Next
  End Sub

  ''' <summary>
  ''' Wraps every row in table order. The wrappers share the table's rows, so edits through them
  ''' land in Table. Rows added to or removed from Table after this call are not reflected in the
  ''' collection, and an empty table gives an empty collection.
  ''' </summary>
  Public Shared Function CollectionFromTable(Table as DataTable) as ObservableCollection(of tbInvoiceDetailDataRow)
    Dim Collection as new ObservableCollection(Of tbInvoiceDetailDataRow)
    For Each m__Row as DataRow in Table.Rows
      Collection.Add(new tbInvoiceDetailDataRow(m__Row))
    Next
    Return Collection
  End Function

  ''' <summary>
  ''' Returns Nothing for a Nothing row instead of wrapping it. When ReturnDataRow finds no match
  ''' and yields Nothing, OpenByGUIDInvoiceDetail therefore returns Nothing rather than an empty
  ''' wrapper.
  ''' </summary>
  Public Shared Function FromDataRow(Row as DataRow) as tbInvoiceDetailDataRow
    If Row is Nothing Then Return Nothing 
    Return new tbInvoiceDetailDataRow(Row)
  End Function
    

  ''' <summary>
  ''' Prepares a new row that carries the given key, on its own one-row table. Nothing is read from
  ''' the database here, so every other column holds the NewTable defaults. OpenByGUIDInvoiceDetail
  ''' is the path that loads an existing row.
  ''' </summary>
  Public Sub New(Connections As Connections, GUIDInvoiceDetail As String)
    Me.New()
    Me.GUIDInvoiceDetail = GUIDInvoiceDetail
  End Sub


    ''' <summary>
    ''' Loads all columns ("*") of the row with the given key and wraps it through FromDataRow.
    ''' Because every column is selected, InvoiceComment, SpecialInstructions and Note are readable
    ''' on the result.
    ''' </summary>
    Public Shared Function OpenByGUIDInvoiceDetail(ByVal Connections As Connections, ByVal GUIDInvoiceDetail As String) As tbInvoiceDetailDataRow
        Return FromDataRow(OpenDataRowByGUIDInvoiceDetail(Connections, "*", GUIDInvoiceDetail))
    End Function

    ''' <summary>
    ''' Columns is inserted into the SELECT list exactly as given, for example "*" or SmallColumns.
    ''' The returned row holds only those columns, and the properties for any others throw when
    ''' read.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDInvoiceDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoiceDetail As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDInvoiceDetailQuery(Connections, Columns, GUIDInvoiceDetail), TABLE_NAME)
    End Function

    ''' <summary>
    ''' Runs the same query as OpenDataRowByGUIDInvoiceDetail but returns the whole result as a
    ''' DataTable. That form suits CollectionFromTable and GenerateUpdateStatementsForTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoiceDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoiceDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceDetailQuery(Connections, Columns, GUIDInvoiceDetail), TABLE_NAME, False)
    End Function


    ''' <summary>
    ''' Builds the text by plain concatenation. With Columns "[Price]" the result is "Select [Price]
    ''' From [tbInvoiceDetail] Where [GUIDInvoiceDetail]" followed by whatever SQLIsEqualTo returns
    ''' for the key. The trailing &amp; "" adds nothing. Every Get…Query method below follows this
    ''' pattern with a different filter column.
    ''' </summary>
    Public Shared Function GetOpenByGUIDInvoiceDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoiceDetail As String) As String
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDInvoiceDetail]" & SQLIsEqualTo(GUIDInvoiceDetail) & ""
    End Function


    ''' <summary>
    ''' Finds the invoice lines that point at one order line through GUIDOrderDetail. More than one
    ''' row can match, so the result is a DataTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function


    ''' <summary>
    ''' Filters on GUIDOrderDetail alone. The value goes to SQLIsEqualTo as a string, like the other
    ''' GUID filters.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As String
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
    End Function


    ''' <summary>
    ''' LineNumber is typed Object, so SQLIsEqualTo receives the value with no conversion here.
    ''' </summary>
    Public Shared Function OpenDataTableByLineNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal LineNumber As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByLineNumberQuery(Connections, Columns, LineNumber), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByLineNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal LineNumber As Object) As String
        ' The WHERE clause tests LineNumber alone, with no GUIDInvoice condition. The result
        ' therefore holds that line number from every invoice in the table, not from a single
        ' invoice.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [LineNumber]" & SQLIsEqualTo(LineNumber) & ""
    End Function


    ''' <summary>
    ''' Returns every line whose GUIDProductClass matches, across all invoices.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDProductClass(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProductClass As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductClassQuery(Connections, Columns, GUIDProductClass), TABLE_NAME, False)
    End Function


    ''' <summary>
    ''' Single-column filter on GUIDProductClass, built the same way as
    ''' GetOpenByGUIDInvoiceDetailQuery.
    ''' </summary>
    Public Shared Function GetOpenByGUIDProductClassQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProductClass As String) As String
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDProductClass]" & SQLIsEqualTo(GUIDProductClass) & ""
    End Function


    ''' <summary>
    ''' Returns every invoice line for one product, across all invoices and warehouses.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDProduct(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductQuery(Connections, Columns, GUIDProduct), TABLE_NAME, False)
    End Function


    ''' <summary>
    ''' Single-column filter on GUIDProduct.
    ''' </summary>
    Public Shared Function GetOpenByGUIDProductQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String) As String
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & ""
    End Function


    ''' <summary>
    ''' Narrows the product lookup to one warehouse. A row must match both values.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDProductGUIDWarehouse(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDWarehouseQuery(Connections, Columns, GUIDProduct, GUIDWarehouse), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDProductGUIDWarehouseQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String) As String
        ' Joins two equality tests with And, giving "… Where [GUIDProduct]" +
        ' SQLIsEqualTo(product) + " And [GUIDWarehouse]" + SQLIsEqualTo(warehouse). A leading
        ' space is added only before And, so any spacing around each comparison comes from what
        ' SQLIsEqualTo returns.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDWarehouse]" & SQLIsEqualTo(GUIDWarehouse) & ""
    End Function


    ''' <summary>
    ''' Selects lines by the CGSPostedToGL flag across all invoices.
    ''' </summary>
    Public Shared Function OpenDataTableByCGSPostedToGL(ByVal Connections As Connections, ByVal Columns As String, ByVal CGSPostedToGL As Boolean) As DataTable
        Return Connections.ReturnDataTable(GetOpenByCGSPostedToGLQuery(Connections, Columns, CGSPostedToGL), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByCGSPostedToGLQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal CGSPostedToGL As Boolean) As String
        ' CGSPostedToGL is a Boolean here, so SQLIsEqualTo gets a Boolean rather than a string,
        ' unlike the GUID filters.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [CGSPostedToGL]" & SQLIsEqualTo(CGSPostedToGL) & ""
    End Function


    ''' <summary>
    ''' Loads all lines of one invoice. The result can be wrapped with CollectionFromTable or turned
    ''' back into update commands with GenerateUpdateStatementsForTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceQuery(Connections, Columns, GUIDInvoice), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDInvoiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String) As String
        ' Single-column filter on the parent invoice key.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDInvoice]" & SQLIsEqualTo(GUIDInvoice) & ""
    End Function


    ''' <summary>
    ''' Lines of one invoice that have a given CGSPostedToGL state. Both conditions must hold.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoiceCGSPostedToGL(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String, ByVal CGSPostedToGL As Boolean) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceCGSPostedToGLQuery(Connections, Columns, GUIDInvoice, CGSPostedToGL), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDInvoiceCGSPostedToGLQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDInvoice As String, ByVal CGSPostedToGL As Boolean) As String
        ' The GUIDInvoice and CGSPostedToGL tests are joined with And, in the same way as
        ' GetOpenByGUIDProductGUIDWarehouseQuery.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDInvoice]" & SQLIsEqualTo(GUIDInvoice) & " And [CGSPostedToGL]" & SQLIsEqualTo(CGSPostedToGL) & ""
    End Function


    ''' <summary>
    ''' Returns every line that carries the given GUIDIssue value.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDIssue(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDIssue As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDIssueQuery(Connections, Columns, GUIDIssue), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDIssueQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDIssue As String) As String
        ' Single-column filter on GUIDIssue.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDIssue]" & SQLIsEqualTo(GUIDIssue) & ""
    End Function


    ''' <summary>
    ''' Returns every line that carries the given GUIDEmployee value, across all invoices.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDEmployee(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDEmployee As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDEmployeeQuery(Connections, Columns, GUIDEmployee), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDEmployeeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDEmployee As String) As String
        ' Single-column filter on GUIDEmployee.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDEmployee]" & SQLIsEqualTo(GUIDEmployee) & ""
    End Function


    ''' <summary>
    ''' ActivityDate is typed Object and passed untouched to SQLIsEqualTo. The filter is an equality
    ''' test, not a date range.
    ''' </summary>
    Public Shared Function OpenDataTableByActivityDate(ByVal Connections As Connections, ByVal Columns As String, ByVal ActivityDate As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByActivityDateQuery(Connections, Columns, ActivityDate), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByActivityDateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ActivityDate As Object) As String
        ' Only rows whose stored ActivityDate equals the supplied value as rendered by
        ' SQLIsEqualTo match, so any time part in the value takes part in the comparison.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [ActivityDate]" & SQLIsEqualTo(ActivityDate) & ""
    End Function


    ''' <summary>
    ''' Returns every line stored against the given GUIDWHLocation.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDWHLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWHLocation As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDWHLocationQuery(Connections, Columns, GUIDWHLocation), TABLE_NAME, False)
    End Function


    Public Shared Function GetOpenByGUIDWHLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDWHLocation As String) As String
        ' Single-column filter on GUIDWHLocation.
        Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDWHLocation]" & SQLIsEqualTo(GUIDWHLocation) & ""
    End Function

  ''' <summary>
  ''' Lines for one product within one invoice. Both keys must match.
  ''' </summary>
  Public Shared Function OpenDataTableByGUIDProductGUIDInvoice(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String, ByVal GUIDInvoice As String) As DataTable
    Return Connections.ReturnDataTable(GetOpenByGUIDProductGUIDInvoiceQuery(Connections, Columns, GUIDProduct, GUIDInvoice), TABLE_NAME, False)
  End Function


  Public Shared Function GetOpenByGUIDProductGUIDInvoiceQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProduct As String, ByVal GUIDInvoice As String) As String
    ' Joins the GUIDProduct and GUIDInvoice tests with And. The parameter order is product first,
    ' then invoice, the same order as in the WHERE text.
    Return "Select " & Columns & " From [tbInvoiceDetail] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & " And [GUIDInvoice]" & SQLIsEqualTo(GUIDInvoice) & ""
  End Function

#End Region
#Region "Flags"


#End Region

#Region "Properties - Generated"

  ''' <summary>
  ''' Key column. Reading passes the stored Guid through Common.ToAdodbGuid and prefixes "", so a
  ''' Nothing or DBNull result comes back as "" rather than Nothing. Writing stores the result of
  ''' Common.ToAdoDotNetGuid. The other GUID… properties below use the same pair of calls.
  ''' </summary>
  Public overridable Property GUIDInvoiceDetail() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDInvoiceDetail")) 
    End Get
    Set(value as String)
      m__Row("GUIDInvoiceDetail") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Parent invoice key, the value that OpenDataTableByGUIDInvoice and the GUIDInvoice-based
  ''' filters compare against.
  ''' </summary>
  Public overridable Property GUIDInvoice() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDInvoice")) 
    End Get
    Set(value as String)
      m__Row("GUIDInvoice") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Typed Object so a null column can surface. The getter returns Common.NothingIfNull of the raw
  ''' value, and the setter passes the value, TABLE_NAME and the column name to NumericOrEmpty
  ''' before storing. Every numeric and date property typed Object below follows this pattern.
  ''' </summary>
  Public Overridable Property LineNumber As Object
    Get
      Return Common.NothingIfNull(m__Row("LineNumber"))
    End Get
    Set(value As Object)
      m__Row("LineNumber") = NumericOrEmpty(value,TABLE_NAME,"LineNumber")
    End Set
  End Property

  ''' <summary>
  ''' Left keeps at most one character, so "ABC" is stored as "A". Reading prefixes "", which turns
  ''' a DBNull column into "".
  ''' </summary>
  Public overridable Property LineType() as String 
    Get
      Return "" & m__Row("LineType") 
    End Get
    Set(value as String)
      m__Row("LineType") = Left(value, 1) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at 30 characters: a 35-character code keeps its first 30 and loses the last 5.
  ''' </summary>
  Public overridable Property ProductID() as String 
    Get
      Return "" & m__Row("ProductID") 
    End Get
    Set(value as String)
      m__Row("ProductID") = Left(value, 30) 
    End Set
  End Property

  ''' <summary>
  ''' Product key; OpenDataTableByGUIDProduct and the two combined product filters compare against
  ''' it.
  ''' </summary>
  Public overridable Property GUIDProduct() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDProduct")) 
    End Get
    Set(value as String)
      m__Row("GUIDProduct") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Warehouse key, paired with GUIDProduct in OpenDataTableByGUIDProductGUIDWarehouse.
  ''' </summary>
  Public overridable Property GUIDWarehouse() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDWarehouse")) 
    End Get
    Set(value as String)
      m__Row("GUIDWarehouse") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at 4095 characters, the largest cap of any string setter here.
  ''' </summary>
  Public overridable Property Description() as String 
    Get
      Return "" & m__Row("Description") 
    End Get
    Set(value as String)
      m__Row("Description") = Left(value, 4095) 
    End Set
  End Property

  ''' <summary>
  ''' Stored through NumericOrEmpty like the other quantity columns. The getter may return Nothing
  ''' when the column is null, so callers must handle a non-numeric result before doing arithmetic.
  ''' </summary>
  Public Overridable Property QtyOrdered As Object
    Get
      Return Common.NothingIfNull(m__Row("QtyOrdered"))
    End Get
    Set(value As Object)
      m__Row("QtyOrdered") = NumericOrEmpty(value,TABLE_NAME,"QtyOrdered")
    End Set
  End Property

  Public Overridable Property QtyShipped As Object
    Get
      Return Common.NothingIfNull(m__Row("QtyShipped"))
    End Get
    Set(value As Object)
      m__Row("QtyShipped") = NumericOrEmpty(value,TABLE_NAME,"QtyShipped")
    End Set
  End Property

  Public Overridable Property QtyInvoiced As Object
    Get
      Return Common.NothingIfNull(m__Row("QtyInvoiced"))
    End Get
    Set(value As Object)
      m__Row("QtyInvoiced") = NumericOrEmpty(value,TABLE_NAME,"QtyInvoiced")
    End Set
  End Property

  Public Overridable Property QtyBackOrdered As Object
    Get
      Return Common.NothingIfNull(m__Row("QtyBackOrdered"))
    End Get
    Set(value As Object)
      m__Row("QtyBackOrdered") = NumericOrEmpty(value,TABLE_NAME,"QtyBackOrdered")
    End Set
  End Property

  ''' <summary>
  ''' The getter converts the Object returned by NothingIfNull to Boolean. If that call yields
  ''' Nothing for a null column, the conversion gives False, so null and an explicit False read
  ''' alike. The setter stores the Boolean directly, with no helper call.
  ''' </summary>
  Public Overridable Property LineCancelled As Boolean
    Get
      Return Common.NothingIfNull(m__Row("LineCancelled"))
    End Get
    Set(value As Boolean)
      m__Row("LineCancelled") = value
    End Set
  End Property

  ''' <summary>
  ''' Capped at 5 characters, so "PIECES" is stored as "PIECE". The same 5-character cap applies to
  ''' DisplayUnit, PriceUnit and CostUnit.
  ''' </summary>
  Public overridable Property Unit() as String 
    Get
      Return "" & m__Row("Unit") 
    End Get
    Set(value as String)
      m__Row("Unit") = Left(value, 5) 
    End Set
  End Property

  Public overridable Property DisplayUnit() as String 
    Get
      Return "" & m__Row("DisplayUnit") 
    End Get
    Set(value as String)
      m__Row("DisplayUnit") = Left(value, 5) 
    End Set
  End Property

  ''' <summary>
  ''' Numeric column written through NumericOrEmpty. NewTable() gives it no default, so a new row
  ''' reads whatever NothingIfNull returns for DBNull.
  ''' </summary>
  Public Overridable Property DisplayUnitFactor As Object
    Get
      Return Common.NothingIfNull(m__Row("DisplayUnitFactor"))
    End Get
    Set(value As Object)
      m__Row("DisplayUnitFactor") = NumericOrEmpty(value,TABLE_NAME,"DisplayUnitFactor")
    End Set
  End Property

  ''' <summary>
  ''' Capped at 3 characters, the same width as BillingType.
  ''' </summary>
  Public overridable Property PriceCode() as String 
    Get
      Return "" & m__Row("PriceCode") 
    End Get
    Set(value as String)
      m__Row("PriceCode") = Left(value, 3) 
    End Set
  End Property

  ''' <summary>
  ''' Price, DisplayPrice and LineTaxPrice are independent columns. Setting one does not recompute
  ''' the others or Amount; each setter writes only its own column.
  ''' </summary>
  Public Overridable Property Price As Object
    Get
      Return Common.NothingIfNull(m__Row("Price"))
    End Get
    Set(value As Object)
      m__Row("Price") = NumericOrEmpty(value,TABLE_NAME,"Price")
    End Set
  End Property

  Public Overridable Property DisplayPrice As Object
    Get
      Return Common.NothingIfNull(m__Row("DisplayPrice"))
    End Get
    Set(value As Object)
      m__Row("DisplayPrice") = NumericOrEmpty(value,TABLE_NAME,"DisplayPrice")
    End Set
  End Property

  Public Overridable Property LineTaxPrice As Object
    Get
      Return Common.NothingIfNull(m__Row("LineTaxPrice"))
    End Get
    Set(value As Object)
      m__Row("LineTaxPrice") = NumericOrEmpty(value,TABLE_NAME,"LineTaxPrice")
    End Set
  End Property

  Public overridable Property PriceUnit() as String 
    Get
      Return "" & m__Row("PriceUnit") 
    End Get
    Set(value as String)
      m__Row("PriceUnit") = Left(value, 5) 
    End Set
  End Property

  Public Overridable Property LineDiscountPct As Object
    Get
      Return Common.NothingIfNull(m__Row("LineDiscountPct"))
    End Get
    Set(value As Object)
      m__Row("LineDiscountPct") = NumericOrEmpty(value,TABLE_NAME,"LineDiscountPct")
    End Set
  End Property

  Public Overridable Property LineTaxAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("LineTaxAmount"))
    End Get
    Set(value As Object)
      m__Row("LineTaxAmount") = NumericOrEmpty(value,TABLE_NAME,"LineTaxAmount")
    End Set
  End Property

  ''' <summary>
  ''' Amount is stored as given and not derived here from quantity, price or discount; any such
  ''' calculation has to happen in the caller.
  ''' </summary>
  Public Overridable Property Amount As Object
    Get
      Return Common.NothingIfNull(m__Row("Amount"))
    End Get
    Set(value As Object)
      m__Row("Amount") = NumericOrEmpty(value,TABLE_NAME,"Amount")
    End Set
  End Property

  Public Overridable Property DisplayAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("DisplayAmount"))
    End Get
    Set(value As Object)
      m__Row("DisplayAmount") = NumericOrEmpty(value,TABLE_NAME,"DisplayAmount")
    End Set
  End Property

  ''' <summary>
  ''' Boolean flag defaulting to false in NewTable(). It reads through the same Object-to-Boolean
  ''' conversion as LineCancelled.
  ''' </summary>
  Public Overridable Property Discountable As Boolean
    Get
      Return Common.NothingIfNull(m__Row("Discountable"))
    End Get
    Set(value As Boolean)
      m__Row("Discountable") = value
    End Set
  End Property

  Public overridable Property GUIDTaxCode() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDTaxCode")) 
    End Get
    Set(value as String)
      m__Row("GUIDTaxCode") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at 15 characters, the same width as ScheduleOfValuesCode.
  ''' </summary>
  Public overridable Property ProductTaxID() as String 
    Get
      Return "" & m__Row("ProductTaxID") 
    End Get
    Set(value as String)
      m__Row("ProductTaxID") = Left(value, 15) 
    End Set
  End Property

  ''' <summary>
  ''' Stored through NumericOrEmpty. Nothing here ties it to ProductTaxID or LineTaxAmount.
  ''' </summary>
  Public Overridable Property ProductTaxPct As Object
    Get
      Return Common.NothingIfNull(m__Row("ProductTaxPct"))
    End Get
    Set(value As Object)
      m__Row("ProductTaxPct") = NumericOrEmpty(value,TABLE_NAME,"ProductTaxPct")
    End Set
  End Property

  Public overridable Property GUIDProductClass() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDProductClass")) 
    End Get
    Set(value as String)
      m__Row("GUIDProductClass") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  Public overridable Property GUIDSalesAccount() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDSalesAccount")) 
    End Get
    Set(value as String)
      m__Row("GUIDSalesAccount") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  Public Overridable Property UnitCost As Object
    Get
      Return Common.NothingIfNull(m__Row("UnitCost"))
    End Get
    Set(value As Object)
      m__Row("UnitCost") = NumericOrEmpty(value,TABLE_NAME,"UnitCost")
    End Set
  End Property

  ''' <summary>
  ''' Capped at 5 characters, like the other unit columns.
  ''' </summary>
  Public overridable Property CostUnit() as String 
    Get
      Return "" & m__Row("CostUnit") 
    End Get
    Set(value as String)
      m__Row("CostUnit") = Left(value, 5) 
    End Set
  End Property

  Public Overridable Property CGSAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("CGSAmount"))
    End Get
    Set(value As Object)
      m__Row("CGSAmount") = NumericOrEmpty(value,TABLE_NAME,"CGSAmount")
    End Set
  End Property

  Public overridable Property GUIDCGSAccount() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDCGSAccount")) 
    End Get
    Set(value as String)
      m__Row("GUIDCGSAccount") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' The flag that OpenDataTableByCGSPostedToGL and OpenDataTableByGUIDInvoiceCGSPostedToGL filter
  ''' on. Changing it in memory only affects those queries after an update command built from this
  ''' row has been run.
  ''' </summary>
  Public Overridable Property CGSPostedToGL As Boolean
    Get
      Return Common.NothingIfNull(m__Row("CGSPostedToGL"))
    End Get
    Set(value As Boolean)
      m__Row("CGSPostedToGL") = value
    End Set
  End Property

  ''' <summary>
  ''' Stores the value whole, with no Left cap. The column is absent from SmallColumns, so reading
  ''' this property on a row loaded with that list throws.
  ''' </summary>
  Public overridable Property InvoiceComment() as String 
    Get
      Return "" & m__Row("InvoiceComment") 
    End Get
    Set(value as string)
      m__Row("InvoiceComment") = value 
    End Set
  End Property

  ''' <summary>
  ''' Stored whole and absent from SmallColumns, the same as InvoiceComment.
  ''' </summary>
  Public overridable Property SpecialInstructions() as String 
    Get
      Return "" & m__Row("SpecialInstructions") 
    End Get
    Set(value as string)
      m__Row("SpecialInstructions") = value 
    End Set
  End Property

  ''' <summary>
  ''' Stored whole and absent from SmallColumns, the same as InvoiceComment.
  ''' </summary>
  Public overridable Property Note() as String 
    Get
      Return "" & m__Row("Note") 
    End Get
    Set(value as string)
      m__Row("Note") = value 
    End Set
  End Property

  ''' <summary>
  ''' Integer column in the schema, written through NumericOrEmpty with its column name so the
  ''' helper knows which column it is converting for.
  ''' </summary>
  Public Overridable Property GLTransactionBatch As Object
    Get
      Return Common.NothingIfNull(m__Row("GLTransactionBatch"))
    End Get
    Set(value As Object)
      m__Row("GLTransactionBatch") = NumericOrEmpty(value,TABLE_NAME,"GLTransactionBatch")
    End Set
  End Property

  Public Overridable Property InvoiceDiscountAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("InvoiceDiscountAmount"))
    End Get
    Set(value As Object)
      m__Row("InvoiceDiscountAmount") = NumericOrEmpty(value,TABLE_NAME,"InvoiceDiscountAmount")
    End Set
  End Property

  Public Overridable Property SalesAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("SalesAmount"))
    End Get
    Set(value As Object)
      m__Row("SalesAmount") = NumericOrEmpty(value,TABLE_NAME,"SalesAmount")
    End Set
  End Property

  ''' <summary>
  ''' Date column. The setter goes through DateOrEmpty instead of NumericOrEmpty; the getter still
  ''' returns Common.NothingIfNull of the raw value.
  ''' </summary>
  Public Overridable Property TransactionDate As Object
    Get
      Return Common.NothingIfNull(m__Row("TransactionDate"))
    End Get
    Set(value As Object)
      m__Row("TransactionDate") = DateOrEmpty(value,TABLE_NAME,"TransactionDate")
    End Set
  End Property

  ''' <summary>
  ''' TransactionPeriod and TransactionYear are separate Integer columns written independently.
  ''' Nothing here derives them from TransactionDate.
  ''' </summary>
  Public Overridable Property TransactionPeriod As Object
    Get
      Return Common.NothingIfNull(m__Row("TransactionPeriod"))
    End Get
    Set(value As Object)
      m__Row("TransactionPeriod") = NumericOrEmpty(value,TABLE_NAME,"TransactionPeriod")
    End Set
  End Property

  Public Overridable Property TransactionYear As Object
    Get
      Return Common.NothingIfNull(m__Row("TransactionYear"))
    End Get
    Set(value As Object)
      m__Row("TransactionYear") = NumericOrEmpty(value,TABLE_NAME,"TransactionYear")
    End Set
  End Property

  Public Overridable Property GLTransactionLine As Object
    Get
      Return Common.NothingIfNull(m__Row("GLTransactionLine"))
    End Get
    Set(value As Object)
      m__Row("GLTransactionLine") = NumericOrEmpty(value,TABLE_NAME,"GLTransactionLine")
    End Set
  End Property

  ''' <summary>
  ''' Capped at one character, like LineType and InventoryControlType.
  ''' </summary>
  Public overridable Property MiscChargeType() as String 
    Get
      Return "" & m__Row("MiscChargeType") 
    End Get
    Set(value as String)
      m__Row("MiscChargeType") = Left(value, 1) 
    End Set
  End Property

  ''' <summary>
  ''' Boolean flag defaulting to false, read with the same Object-to-Boolean conversion as
  ''' LineCancelled.
  ''' </summary>
  Public Overridable Property Freight As Boolean
    Get
      Return Common.NothingIfNull(m__Row("Freight"))
    End Get
    Set(value As Boolean)
      m__Row("Freight") = value
    End Set
  End Property

  ''' <summary>
  ''' RetainagePercent and RetainageAmount are stored independently; setting the percent does not
  ''' recalculate the amount.
  ''' </summary>
  Public Overridable Property RetainagePercent As Object
    Get
      Return Common.NothingIfNull(m__Row("RetainagePercent"))
    End Get
    Set(value As Object)
      m__Row("RetainagePercent") = NumericOrEmpty(value,TABLE_NAME,"RetainagePercent")
    End Set
  End Property

  Public Overridable Property RetainageAmount As Object
    Get
      Return Common.NothingIfNull(m__Row("RetainageAmount"))
    End Get
    Set(value As Object)
      m__Row("RetainageAmount") = NumericOrEmpty(value,TABLE_NAME,"RetainageAmount")
    End Set
  End Property

  ''' <summary>
  ''' The this-billing and last-billing percentages are separate columns with no link enforced
  ''' between them here.
  ''' </summary>
  Public Overridable Property PercentCompleteThisBilling As Object
    Get
      Return Common.NothingIfNull(m__Row("PercentCompleteThisBilling"))
    End Get
    Set(value As Object)
      m__Row("PercentCompleteThisBilling") = NumericOrEmpty(value,TABLE_NAME,"PercentCompleteThisBilling")
    End Set
  End Property

  Public Overridable Property PercentCompleteLastBilling As Object
    Get
      Return Common.NothingIfNull(m__Row("PercentCompleteLastBilling"))
    End Get
    Set(value As Object)
      m__Row("PercentCompleteLastBilling") = NumericOrEmpty(value,TABLE_NAME,"PercentCompleteLastBilling")
    End Set
  End Property

  Public Overridable Property StoredMaterials As Object
    Get
      Return Common.NothingIfNull(m__Row("StoredMaterials"))
    End Get
    Set(value As Object)
      m__Row("StoredMaterials") = NumericOrEmpty(value,TABLE_NAME,"StoredMaterials")
    End Set
  End Property

  Public Overridable Property ScheduledValue As Object
    Get
      Return Common.NothingIfNull(m__Row("ScheduledValue"))
    End Get
    Set(value As Object)
      m__Row("ScheduledValue") = NumericOrEmpty(value,TABLE_NAME,"ScheduledValue")
    End Set
  End Property

  Public Overridable Property PreviousBilling As Object
    Get
      Return Common.NothingIfNull(m__Row("PreviousBilling"))
    End Get
    Set(value As Object)
      m__Row("PreviousBilling") = NumericOrEmpty(value,TABLE_NAME,"PreviousBilling")
    End Set
  End Property

  ''' <summary>
  ''' Capped at 15 characters, so a longer code keeps only its first 15.
  ''' </summary>
  Public overridable Property ScheduleOfValuesCode() as String 
    Get
      Return "" & m__Row("ScheduleOfValuesCode") 
    End Get
    Set(value as String)
      m__Row("ScheduleOfValuesCode") = Left(value, 15) 
    End Set
  End Property

  Public Overridable Property PreviousChangeOrderAdditions As Object
    Get
      Return Common.NothingIfNull(m__Row("PreviousChangeOrderAdditions"))
    End Get
    Set(value As Object)
      m__Row("PreviousChangeOrderAdditions") = NumericOrEmpty(value,TABLE_NAME,"PreviousChangeOrderAdditions")
    End Set
  End Property

  Public Overridable Property PreviousChangeOrderDeductions As Object
    Get
      Return Common.NothingIfNull(m__Row("PreviousChangeOrderDeductions"))
    End Get
    Set(value As Object)
      m__Row("PreviousChangeOrderDeductions") = NumericOrEmpty(value,TABLE_NAME,"PreviousChangeOrderDeductions")
    End Set
  End Property

  Public Overridable Property CurrentChangeOrderAdditions As Object
    Get
      Return Common.NothingIfNull(m__Row("CurrentChangeOrderAdditions"))
    End Get
    Set(value As Object)
      m__Row("CurrentChangeOrderAdditions") = NumericOrEmpty(value,TABLE_NAME,"CurrentChangeOrderAdditions")
    End Set
  End Property

  Public Overridable Property CurrentChangeOrderDeductions As Object
    Get
      Return Common.NothingIfNull(m__Row("CurrentChangeOrderDeductions"))
    End Get
    Set(value As Object)
      m__Row("CurrentChangeOrderDeductions") = NumericOrEmpty(value,TABLE_NAME,"CurrentChangeOrderDeductions")
    End Set
  End Property

  Public Overridable Property PreviousRetainage As Object
    Get
      Return Common.NothingIfNull(m__Row("PreviousRetainage"))
    End Get
    Set(value As Object)
      m__Row("PreviousRetainage") = NumericOrEmpty(value,TABLE_NAME,"PreviousRetainage")
    End Set
  End Property

  ''' <summary>
  ''' Link to an order line. OpenDataTableByGUIDOrderDetail finds lines by this value.
  ''' </summary>
  Public overridable Property GUIDOrderDetail() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDOrderDetail")) 
    End Get
    Set(value as String)
      m__Row("GUIDOrderDetail") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Typed Integer rather than Object. The getter's NothingIfNull result is converted to Integer,
  ''' where Nothing becomes 0, and the setter stores the value directly with no NumericOrEmpty call.
  ''' NewTable() also defaults the column to 0.
  ''' </summary>
  Public Overridable Property SubLineNumber As Integer
    Get
      Return Common.NothingIfNull(m__Row("SubLineNumber"))
    End Get
    Set(value As Integer)
      m__Row("SubLineNumber") = value
    End Set
  End Property

  ''' <summary>
  ''' Same Integer handling as SubLineNumber, including the 0 default from NewTable().
  ''' </summary>
  Public Overridable Property ComponentLevel As Integer
    Get
      Return Common.NothingIfNull(m__Row("ComponentLevel"))
    End Get
    Set(value As Integer)
      m__Row("ComponentLevel") = value
    End Set
  End Property

  Public Overridable Property ComponentQuantity As Object
    Get
      Return Common.NothingIfNull(m__Row("ComponentQuantity"))
    End Get
    Set(value As Object)
      m__Row("ComponentQuantity") = NumericOrEmpty(value,TABLE_NAME,"ComponentQuantity")
    End Set
  End Property

  Public Overridable Property CGSAmountPostedToGL As Object
    Get
      Return Common.NothingIfNull(m__Row("CGSAmountPostedToGL"))
    End Get
    Set(value As Object)
      m__Row("CGSAmountPostedToGL") = NumericOrEmpty(value,TABLE_NAME,"CGSAmountPostedToGL")
    End Set
  End Property

  Public overridable Property GUIDClass() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDClass")) 
    End Get
    Set(value as String)
      m__Row("GUIDClass") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at one character.
  ''' </summary>
  Public overridable Property InventoryControlType() as String 
    Get
      Return "" & m__Row("InventoryControlType") 
    End Get
    Set(value as String)
      m__Row("InventoryControlType") = Left(value, 1) 
    End Set
  End Property

  Public Overridable Property ListPrice As Object
    Get
      Return Common.NothingIfNull(m__Row("ListPrice"))
    End Get
    Set(value As Object)
      m__Row("ListPrice") = NumericOrEmpty(value,TABLE_NAME,"ListPrice")
    End Set
  End Property

  ''' <summary>
  ''' Capped at 2 characters, so "ABC" is stored as "AB".
  ''' </summary>
  Public overridable Property ListPriceType() as String 
    Get
      Return "" & m__Row("ListPriceType") 
    End Get
    Set(value as String)
      m__Row("ListPriceType") = Left(value, 2) 
    End Set
  End Property

  ''' <summary>
  ''' MgmtCost, AvgCost and UnitCost are separate numeric columns, each written through
  ''' NumericOrEmpty with its own column name.
  ''' </summary>
  Public Overridable Property MgmtCost As Object
    Get
      Return Common.NothingIfNull(m__Row("MgmtCost"))
    End Get
    Set(value As Object)
      m__Row("MgmtCost") = NumericOrEmpty(value,TABLE_NAME,"MgmtCost")
    End Set
  End Property

  Public Overridable Property AvgCost As Object
    Get
      Return Common.NothingIfNull(m__Row("AvgCost"))
    End Get
    Set(value As Object)
      m__Row("AvgCost") = NumericOrEmpty(value,TABLE_NAME,"AvgCost")
    End Set
  End Property

  ''' <summary>
  ''' Key that OpenDataTableByGUIDIssue compares against.
  ''' </summary>
  Public overridable Property GUIDIssue() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDIssue")) 
    End Get
    Set(value as String)
      m__Row("GUIDIssue") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at 30 characters, the same width as ProductID.
  ''' </summary>
  Public overridable Property Reference() as String 
    Get
      Return "" & m__Row("Reference") 
    End Get
    Set(value as String)
      m__Row("Reference") = Left(value, 30) 
    End Set
  End Property

  ''' <summary>
  ''' Date column written through DateOrEmpty. OpenDataTableByActivityDate matches it by equality.
  ''' </summary>
  Public Overridable Property ActivityDate As Object
    Get
      Return Common.NothingIfNull(m__Row("ActivityDate"))
    End Get
    Set(value As Object)
      m__Row("ActivityDate") = DateOrEmpty(value,TABLE_NAME,"ActivityDate")
    End Set
  End Property

  Public overridable Property GUIDEmployee() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDEmployee")) 
    End Get
    Set(value as String)
      m__Row("GUIDEmployee") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property

  ''' <summary>
  ''' Capped at 3 characters, the same width as PriceCode.
  ''' </summary>
  Public overridable Property BillingType() as String 
    Get
      Return "" & m__Row("BillingType") 
    End Get
    Set(value as String)
      m__Row("BillingType") = Left(value, 3) 
    End Set
  End Property

  ''' <summary>
  ''' Warehouse-location key compared by OpenDataTableByGUIDWHLocation. It is the last column in
  ''' both NewTable() and SmallColumns.
  ''' </summary>
  Public overridable Property GUIDWHLocation() as String 
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDWHLocation")) 
    End Get
    Set(value as String)
      m__Row("GUIDWHLocation") = Common.ToAdoDotNetGuid(value) 
    End Set
  End Property


#End Region

End Class
End Namespace
