' Wraps one row of the tbINVTransaction table in typed properties. Shared helpers build that
' table, load rows from the database and turn rows into update commands. Every constructor puts a
' DataRow in the inherited m__Row field. The parameterless one makes a one-row table from
' NewTable, the table constructor adds a row to a caller's table, and the row constructor and
' FromDataRow wrap a row that already exists, such as one loaded by the OpenBy helpers. Each
' lookup has a Get...Query function that builds the SELECT text and OpenDataRow or OpenDataTable
' functions that run it through Connections; the key, GUID and RegNumber plus TransactionNumber
' lookups also have an OpenBy function that wraps the row. Setters convert or cut values before
' writing them into the row, and the update functions read PKIDINVTransaction from the row to
' build their key condition.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Tables
Imports ADODB
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbINVTransactionDataRow
        Inherits TableRow

        ''' <summary>
        ''' Column list that callers can pass as Columns to the query builders instead of "*". Note
        ''' is the one NewTable column left out, so a row loaded with this list has no Note column
        ''' for the Note property to use.
        ''' </summary>
        Public Const SmallColumns As String = "[PKIDINVTransaction], [GUIDINVTransaction], [RegNumber], [TransactionNumber], [GUIDWarehouse], [GUIDToWarehouse], [DocumentType], [DocumentDate], [AssemblyType], [VendorInvoiceID], [GLTransactionNumber], [GUIDGLInventoryAccount], [GUIDGLOffsetAccount], [PostedToGL], [PostedToAP], [PostedToINV], [GUIDVendor], [VendorName], [PONumber], [ExchangeRate], [Reference], [Document], [Description], [TransactionPeriod], [GUIDProductionWorkflowStatus], [TaxIncluded], [BeginningOfDay], [InvoiceAmount], [SalesTax], [GUIDInProgressUser], [InProgressDate], [GUIDOrderDetail]"

        ''' <summary>
        ''' Used as the name of every DataTable built or loaded here and by the update generator. It
        ''' is also passed with each column name to NumericOrEmpty and DateOrEmpty.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbINVTransaction"

        ''' <summary>
        ''' Builds an empty, unattached DataTable whose columns match the properties below; no
        ''' database is touched. The flag columns default to False and ExchangeRate defaults to 1.
        ''' Columns given no default, such as PKIDINVTransaction, InvoiceAmount and SalesTax, start
        ''' as DBNull in each new row.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim Table As DataTable = New DataTable(TABLE_NAME)

            ' No default is set for the key, so a new row's PKIDINVTransaction stays DBNull until
            ' it is assigned.
            Table.Columns.Add("PKIDINVTransaction", GetType(Int32))
            Table.Columns.Add("GUIDINVTransaction", GetType(Guid))
            ' Each new row made from this table gets its own fresh GUID from the TableNewRow
            ' handler, unless GUIDINVTransaction is set afterwards.
            Table.Columns("GUIDINVTransaction").DefaultValue = Guid.NewGuid
            AddHandler Table.TableNewRow, Sub(sender As Object, e As DataTableNewRowEventArgs) e.Row("GUIDINVTransaction") = Guid.NewGuid
            Table.Columns.Add("RegNumber", GetType(Int32))
            Table.Columns.Add("TransactionNumber", GetType(Int32))
            Table.Columns.Add("GUIDWarehouse", GetType(Guid))
            Table.Columns.Add("GUIDToWarehouse", GetType(Guid))
            ' None of the string columns gets a MaxLength. Lengths are cut only in the property
            ' setters, so text written straight into the row is not shortened.
            Table.Columns.Add("DocumentType", GetType(String))
            Table.Columns.Add("DocumentDate", GetType(DateTime))
            Table.Columns.Add("AssemblyType", GetType(String))
            Table.Columns.Add("VendorInvoiceID", GetType(String))
            Table.Columns.Add("GLTransactionNumber", GetType(Int32))
            Table.Columns.Add("GUIDGLInventoryAccount", GetType(Guid))
            Table.Columns.Add("GUIDGLOffsetAccount", GetType(Guid))
            Table.Columns.Add("PostedToGL", GetType(Boolean))
            ' With these False defaults, a new row's Posted flags read False rather than DBNull.
            Table.Columns("PostedToGL").DefaultValue = False
            Table.Columns.Add("PostedToAP", GetType(Boolean))
            Table.Columns("PostedToAP").DefaultValue = False
            Table.Columns.Add("PostedToINV", GetType(Boolean))
            Table.Columns("PostedToINV").DefaultValue = False
            Table.Columns.Add("GUIDVendor", GetType(Guid))
            Table.Columns.Add("VendorName", GetType(String))
            Table.Columns.Add("PONumber", GetType(String))
            Table.Columns.Add("ExchangeRate", GetType(Decimal))
            ' DataColumn converts the Integer 1 to the column's Decimal type, so a new row reads
            ' ExchangeRate as 1.
            Table.Columns("ExchangeRate").DefaultValue = 1
            Table.Columns.Add("Reference", GetType(String))
            Table.Columns.Add("Document", GetType(String))
            Table.Columns.Add("Description", GetType(String))
            ' Note is the only string column whose setter keeps the full value, and the only
            ' column here not listed in SmallColumns.
            Table.Columns.Add("Note", GetType(String))
            Table.Columns.Add("TransactionPeriod", GetType(Int32))
            Table.Columns.Add("GUIDProductionWorkflowStatus", GetType(Guid))
            Table.Columns.Add("TaxIncluded", GetType(Boolean))
            Table.Columns("TaxIncluded").DefaultValue = False
            Table.Columns.Add("BeginningOfDay", GetType(Boolean))
            Table.Columns("BeginningOfDay").DefaultValue = False
            Table.Columns.Add("InvoiceAmount", GetType(Decimal))
            Table.Columns.Add("SalesTax", GetType(Decimal))
            Table.Columns.Add("GUIDInProgressUser", GetType(Guid))
            Table.Columns.Add("InProgressDate", GetType(DateTime))
            Table.Columns.Add("GUIDOrderDetail", GetType(Guid))

            Return Table
        End Function

        ''' <summary>
        ''' Gets the column layout from the server instead of from this file. WHERE 1 = 0 is false
        ''' for every row, so the SELECT yields column definitions and no data. The defaults and the
        ''' new-row GUID handler set in the parameterless NewTable are not added to this table.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbINVTransaction] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Gives a stand-alone wrapper a row in a private one-row table, so the row has NewTable's
        ''' columns, defaults and a fresh GUIDINVTransaction.
        ''' </summary>
        Public Sub New()
            Dim TempTable = NewTable()
            m__Row = TempTable.NewRow
            ' Rows.Add moves the row from Detached to Added, so it is part of TempTable.Rows.
            TempTable.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The new row is added to the given table at once. It takes that table's column defaults.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row without copying it. Sets through this wrapper change that row inside
        ''' its own table, and changes made to the row elsewhere show through the properties.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' Builds the update for this wrapper's row. The WHERE text is [PKIDINVTransaction]
        ''' followed by SQLIsEqualTo of the key value currently in the row, so the key must be set
        ''' before the call. AcceptChanges is passed to SQLModifyGenerator.Generate unchanged, and
        ''' its result, possibly Nothing, is returned as is.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[PKIDINVTransaction]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDINVTransaction")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Shared form of GenerateUpdateStatement for a bare DataRow. Here m__Row is the parameter,
        ''' not any wrapper's field, and the row itself rather than a wrapper goes to Generate.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[PKIDINVTransaction]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDINVTransaction")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Appends one command per row of Table to Statements, in Table.Rows order; nothing already
        ''' in Statements is removed. Example: for three rows where the second yields Nothing, two
        ''' commands are added, for the first and third rows. An empty table adds nothing.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each Row As DataRow In Table.Rows
                Dim newStatement = GenerateUpdateStatementForRow(Row, AcceptChanges)
                If newStatement IsNot Nothing Then Statements.Add(newStatement)
            Next
        End Sub

        ''' <summary>
        ''' Wraps every row of Table in order, sharing the rows rather than copying them; an empty
        ''' table gives an empty collection. Adding or removing items in the collection does not add
        ''' or remove rows in Table.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbINVTransactionDataRow)
            Dim Collection As New ObservableCollection(Of tbINVTransactionDataRow)
            For Each Row As DataRow In Table.Rows
                Collection.Add(New tbINVTransactionDataRow(Row))
            Next
            Return Collection
        End Function

        ''' <summary>
        ''' Lets lookups pass a missing result on: a Nothing row gives Nothing instead of a wrapper
        ''' with no row.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbINVTransactionDataRow
            If Row Is Nothing Then Return Nothing
            Return New tbINVTransactionDataRow(Row)
        End Function

        ''' <summary>
        ''' Makes a new, unsaved row through New() and only sets its key. Nothing is read from the
        ''' database, so every other column keeps NewTable's default or DBNull.
        ''' OpenByPKIDINVTransaction is the function that loads the stored row.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections, PKIDINVTransaction As Int32)
            Me.New()
            Me.PKIDINVTransaction = PKIDINVTransaction
        End Sub

        ''' <summary>
        ''' Loads every column ("*") of the row with this key and wraps it. The result is Nothing
        ''' when ReturnDataRow gives Nothing.
        ''' </summary>
        Public Shared Function OpenByPKIDINVTransaction(ByVal Connections As Connections, PKIDINVTransaction As Int32) As tbINVTransactionDataRow
            Return FromDataRow(OpenDataRowByPKIDINVTransaction(Connections, "*", PKIDINVTransaction))
        End Function

        ''' <summary>
        ''' The returned row has only the columns named in Columns. Reading any other column from it
        ''' by name throws, including through a wrapper's properties.
        ''' </summary>
        Public Shared Function OpenDataRowByPKIDINVTransaction(ByVal Connections As Connections, ByVal Columns As String, PKIDINVTransaction As Int32) As DataRow
            Return Connections.ReturnDataRow(GetOpenByPKIDINVTransactionQuery(Connections, Columns, PKIDINVTransaction), TABLE_NAME)
        End Function

        ''' <summary>
        ''' Runs the same query as the DataRow form but returns the whole result as a DataTable,
        ''' passing False as the third argument like every OpenDataTable helper here.
        ''' </summary>
        Public Shared Function OpenDataTableByPKIDINVTransaction(ByVal Connections As Connections, ByVal Columns As String, PKIDINVTransaction As Int32) As DataTable
            Return Connections.ReturnDataTable(GetOpenByPKIDINVTransactionQuery(Connections, Columns, PKIDINVTransaction), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Columns is pasted into the SQL text as given, so it must already be valid column syntax
        ''' such as "*" or SmallColumns. Example: Columns "[RegNumber]" and key 7 give "Select
        ''' [RegNumber] From [tbINVTransaction] Where [PKIDINVTransaction]" followed by whatever
        ''' SQLIsEqualTo returns for 7.
        ''' </summary>
        Public Shared Function GetOpenByPKIDINVTransactionQuery(ByVal Connections As Connections, ByVal Columns As String, PKIDINVTransaction As Int32) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [PKIDINVTransaction]" & SQLIsEqualTo(PKIDINVTransaction) & ""
        End Function

        ''' <summary>
        ''' Takes the GUID as a String, the same type the GUIDINVTransaction property returns, and
        ''' wraps the row as OpenByPKIDINVTransaction does.
        ''' </summary>
        Public Shared Function OpenByGUIDINVTransaction(ByVal Connections As Connections, GUIDINVTransaction As String) As tbINVTransactionDataRow
            Return FromDataRow(OpenDataRowByGUIDINVTransaction(Connections, "*", GUIDINVTransaction))
        End Function

        Public Shared Function OpenDataRowByGUIDINVTransaction(ByVal Connections As Connections, ByVal Columns As String, GUIDINVTransaction As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDINVTransactionQuery(Connections, Columns, GUIDINVTransaction), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDINVTransaction(ByVal Connections As Connections, ByVal Columns As String, GUIDINVTransaction As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDINVTransactionQuery(Connections, Columns, GUIDINVTransaction), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' The GUID string goes to SQLIsEqualTo as given. It is not passed through ToAdoDotNetGuid,
        ''' as the property setter does.
        ''' </summary>
        Public Shared Function GetOpenByGUIDINVTransactionQuery(ByVal Connections As Connections, ByVal Columns As String, GUIDINVTransaction As String) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [GUIDINVTransaction]" & SQLIsEqualTo(GUIDINVTransaction) & ""
        End Function

        ''' <summary>
        ''' GLTransactionNumber is typed Object, as the property is, so a value read from that
        ''' property can be passed straight in.
        ''' </summary>
        Public Shared Function OpenDataTableByGLTransactionNumber(ByVal Connections As Connections, ByVal Columns As String, GLTransactionNumber As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGLTransactionNumberQuery(Connections, Columns, GLTransactionNumber), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGLTransactionNumberQuery(ByVal Connections As Connections, ByVal Columns As String, GLTransactionNumber As Object) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [GLTransactionNumber]" & SQLIsEqualTo(GLTransactionNumber) & ""
        End Function

        ''' <summary>
        ''' Builds a single SQLIsEqualTo condition on DocumentDate; no date range is formed.
        ''' </summary>
        Public Shared Function OpenDataTableByDocumentDate(ByVal Connections As Connections, ByVal Columns As String, DocumentDate As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByDocumentDateQuery(Connections, Columns, DocumentDate), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByDocumentDateQuery(ByVal Connections As Connections, ByVal Columns As String, DocumentDate As Object) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [DocumentDate]" & SQLIsEqualTo(DocumentDate) & ""
        End Function

        ''' <summary>
        ''' The PONumber setter keeps 40 characters, so a value stored through it is never longer
        ''' than 40 characters when searched for here.
        ''' </summary>
        Public Shared Function OpenDataTableByPONumber(ByVal Connections As Connections, ByVal Columns As String, PONumber As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByPONumberQuery(Connections, Columns, PONumber), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByPONumberQuery(ByVal Connections As Connections, ByVal Columns As String, PONumber As String) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [PONumber]" & SQLIsEqualTo(PONumber) & ""
        End Function

        ''' <summary>
        ''' Reference values stored through the setter hold at most 20 characters, which bounds what
        ''' this lookup can match.
        ''' </summary>
        Public Shared Function OpenDataTableByReference(ByVal Connections As Connections, ByVal Columns As String, Reference As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByReferenceQuery(Connections, Columns, Reference), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByReferenceQuery(ByVal Connections As Connections, ByVal Columns As String, Reference As String) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [Reference]" & SQLIsEqualTo(Reference) & ""
        End Function

        ''' <summary>
        ''' Filters on RegNumber alone, so every TransactionNumber under that RegNumber comes back
        ''' in the DataTable.
        ''' </summary>
        Public Shared Function OpenDataTableByRegNumber(ByVal Connections As Connections, ByVal Columns As String, RegNumber As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByRegNumberQuery(Connections, Columns, RegNumber), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByRegNumberQuery(ByVal Connections As Connections, ByVal Columns As String, RegNumber As Object) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [RegNumber]" & SQLIsEqualTo(RegNumber) & ""
        End Function

        ''' <summary>
        ''' Wraps the row for one RegNumber and TransactionNumber pair, or returns Nothing when no
        ''' row comes back.
        ''' </summary>
        Public Shared Function OpenByRegNumberTransactionNumber(ByVal Connections As Connections, RegNumber As Object, TransactionNumber As Object) As tbINVTransactionDataRow
            Return FromDataRow(OpenDataRowByRegNumberTransactionNumber(Connections, "*", RegNumber, TransactionNumber))
        End Function

        Public Shared Function OpenDataRowByRegNumberTransactionNumber(ByVal Connections As Connections, ByVal Columns As String, RegNumber As Object, TransactionNumber As Object) As DataRow
            Return Connections.ReturnDataRow(GetOpenByRegNumberTransactionNumberQuery(Connections, Columns, RegNumber, TransactionNumber), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByRegNumberTransactionNumber(ByVal Connections As Connections, ByVal Columns As String, RegNumber As Object, TransactionNumber As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByRegNumberTransactionNumberQuery(Connections, Columns, RegNumber, TransactionNumber), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Joins the two conditions with And, so a row must match both. Example: RegNumber 3 and
        ''' TransactionNumber 10 give "... Where [RegNumber]" &amp; SQLIsEqualTo(3) &amp; " And
        ''' [TransactionNumber]" &amp; SQLIsEqualTo(10).
        ''' </summary>
        Public Shared Function GetOpenByRegNumberTransactionNumberQuery(ByVal Connections As Connections, ByVal Columns As String, RegNumber As Object, TransactionNumber As Object) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [RegNumber]" & SQLIsEqualTo(RegNumber) & " And [TransactionNumber]" & SQLIsEqualTo(TransactionNumber) & ""
        End Function

        Public Shared Function OpenDataTableByTransactionNumber(ByVal Connections As Connections, ByVal Columns As String, TransactionNumber As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByTransactionNumberQuery(Connections, Columns, TransactionNumber), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByTransactionNumberQuery(ByVal Connections As Connections, ByVal Columns As String, TransactionNumber As Object) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [TransactionNumber]" & SQLIsEqualTo(TransactionNumber) & ""
        End Function

        ''' <summary>
        ''' VendorInvoiceID values stored through the setter hold at most 15 characters.
        ''' </summary>
        Public Shared Function OpenDataTableByVendorInvoiceID(ByVal Connections As Connections, ByVal Columns As String, VendorInvoiceID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByVendorInvoiceIDQuery(Connections, Columns, VendorInvoiceID), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByVendorInvoiceIDQuery(ByVal Connections As Connections, ByVal Columns As String, VendorInvoiceID As String) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [VendorInvoiceID]" & SQLIsEqualTo(VendorInvoiceID) & ""
        End Function

        ''' <summary>
        ''' The parameter is a Boolean, so this lookup can only be built for True or False, never
        ''' for a DBNull flag.
        ''' </summary>
        Public Shared Function OpenDataTableByPostedToINV(ByVal Connections As Connections, ByVal Columns As String, PostedToINV As Boolean) As DataTable
            Return Connections.ReturnDataTable(GetOpenByPostedToINVQuery(Connections, Columns, PostedToINV), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByPostedToINVQuery(ByVal Connections As Connections, ByVal Columns As String, PostedToINV As Boolean) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [PostedToINV]" & SQLIsEqualTo(PostedToINV) & ""
        End Function

        ''' <summary>
        ''' Same Boolean-only filter as the PostedToINV lookup, applied to PostedToGL.
        ''' </summary>
        Public Shared Function OpenDataTableByPostedToGL(ByVal Connections As Connections, ByVal Columns As String, PostedToGL As Boolean) As DataTable
            Return Connections.ReturnDataTable(GetOpenByPostedToGLQuery(Connections, Columns, PostedToGL), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByPostedToGLQuery(ByVal Connections As Connections, ByVal Columns As String, PostedToGL As Boolean) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [PostedToGL]" & SQLIsEqualTo(PostedToGL) & ""
        End Function

        ''' <summary>
        ''' The GUID is taken and passed on as a String, like the GUIDINVTransaction lookup.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, GUIDOrderDetail As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, GUIDOrderDetail As String) As String
            Return "Select " & Columns & " From [tbINVTransaction] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
        End Function

        ''' <summary>
        ''' Getter converts NothingIfNull's result to Int32 on return; the setter stores the Int32
        ''' as is.
        ''' </summary>
        Public Overridable Property PKIDINVTransaction() As Int32
            Get
                Return NothingIfNull(m__Row("PKIDINVTransaction"))
            End Get
            Set(value As Int32)
                m__Row("PKIDINVTransaction") = value
            End Set
        End Property

        ''' <summary>
        ''' The row holds a System.Guid, but the property is a String. Reads pass the stored value
        ''' through ToAdodbGuid and writes pass text through ToAdoDotNetGuid. The leading "" &amp;
        ''' turns a Nothing result into "".
        ''' </summary>
        Public Overridable Property GUIDINVTransaction() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDINVTransaction"))
            End Get
            Set(value As String)
                m__Row("GUIDINVTransaction") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' Typed Object. The getter returns NothingIfNull's result unconverted, and the setter
        ''' stores whatever NumericOrEmpty returns for the value, table name and column name.
        ''' </summary>
        Public Overridable Property RegNumber() As Object
            Get
                Return NothingIfNull(m__Row("RegNumber"))
            End Get
            Set(value As Object)
                m__Row("RegNumber") = NumericOrEmpty(value, TABLE_NAME, "RegNumber")
            End Set
        End Property

        Public Overridable Property TransactionNumber() As Object
            Get
                Return NothingIfNull(m__Row("TransactionNumber"))
            End Get
            Set(value As Object)
                m__Row("TransactionNumber") = NumericOrEmpty(value, TABLE_NAME, "TransactionNumber")
            End Set
        End Property

        ''' <summary>
        ''' Same String-to-Guid conversion pair as GUIDINVTransaction, here for the source warehouse
        ''' column.
        ''' </summary>
        Public Overridable Property GUIDWarehouse() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDWarehouse"))
            End Get
            Set(value As String)
                m__Row("GUIDWarehouse") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' Uses the same conversions as GUIDWarehouse, on its own column.
        ''' </summary>
        Public Overridable Property GUIDToWarehouse() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDToWarehouse"))
            End Get
            Set(value As String)
                m__Row("GUIDToWarehouse") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps only the first character: "AB" is stored as "A", and Nothing is stored
        ''' as "" because Left returns an empty string for Nothing. The getter's "" &amp; reads
        ''' DBNull as "".
        ''' </summary>
        Public Overridable Property DocumentType() As String
            Get
                Return "" & m__Row("DocumentType")
            End Get
            Set(value As String)
                m__Row("DocumentType") = Left(value, 1)
            End Set
        End Property

        ''' <summary>
        ''' Dates are written through DateOrEmpty with the table and column name, and read back
        ''' unconverted through NothingIfNull.
        ''' </summary>
        Public Overridable Property DocumentDate() As Object
            Get
                Return NothingIfNull(m__Row("DocumentDate"))
            End Get
            Set(value As Object)
                m__Row("DocumentDate") = DateOrEmpty(value, TABLE_NAME, "DocumentDate")
            End Set
        End Property

        ''' <summary>
        ''' Cut to one character like DocumentType, so any longer code keeps only its first letter.
        ''' </summary>
        Public Overridable Property AssemblyType() As String
            Get
                Return "" & m__Row("AssemblyType")
            End Get
            Set(value As String)
                m__Row("AssemblyType") = Left(value, 1)
            End Set
        End Property

        ''' <summary>
        ''' Keeps the first 15 characters, so an 18-character invoice ID loses its last three.
        ''' </summary>
        Public Overridable Property VendorInvoiceID() As String
            Get
                Return "" & m__Row("VendorInvoiceID")
            End Get
            Set(value As String)
                m__Row("VendorInvoiceID") = Left(value, 15)
            End Set
        End Property

        ''' <summary>
        ''' Handled like RegNumber: Object-typed and routed through NumericOrEmpty.
        ''' </summary>
        Public Overridable Property GLTransactionNumber() As Object
            Get
                Return NothingIfNull(m__Row("GLTransactionNumber"))
            End Get
            Set(value As Object)
                m__Row("GLTransactionNumber") = NumericOrEmpty(value, TABLE_NAME, "GLTransactionNumber")
            End Set
        End Property

        Public Overridable Property GUIDGLInventoryAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDGLInventoryAccount"))
            End Get
            Set(value As String)
                m__Row("GUIDGLInventoryAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property GUIDGLOffsetAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDGLOffsetAccount"))
            End Get
            Set(value As String)
                m__Row("GUIDGLOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' On a row from the parameterless NewTable this reads False until set, because of the
        ''' column default. The setter writes the Boolean directly.
        ''' </summary>
        Public Overridable Property PostedToGL() As Boolean
            Get
                Return NothingIfNull(m__Row("PostedToGL"))
            End Get
            Set(value As Boolean)
                m__Row("PostedToGL") = value
            End Set
        End Property

        Public Overridable Property PostedToAP() As Boolean
            Get
                Return NothingIfNull(m__Row("PostedToAP"))
            End Get
            Set(value As Boolean)
                m__Row("PostedToAP") = value
            End Set
        End Property

        Public Overridable Property PostedToINV() As Boolean
            Get
                Return NothingIfNull(m__Row("PostedToINV"))
            End Get
            Set(value As Boolean)
                m__Row("PostedToINV") = value
            End Set
        End Property

        ''' <summary>
        ''' Vendor GUID uses the same ToAdodbGuid and ToAdoDotNetGuid pair as the other GUID
        ''' columns.
        ''' </summary>
        Public Overridable Property GUIDVendor() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDVendor"))
            End Get
            Set(value As String)
                m__Row("GUIDVendor") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' Cut to 50 characters before storing.
        ''' </summary>
        Public Overridable Property VendorName() As String
            Get
                Return "" & m__Row("VendorName")
            End Get
            Set(value As String)
                m__Row("VendorName") = Left(value, 50)
            End Set
        End Property

        ''' <summary>
        ''' Cut to 40 characters, the same bound that applies to the PONumber lookup.
        ''' </summary>
        Public Overridable Property PONumber() As String
            Get
                Return "" & m__Row("PONumber")
            End Get
            Set(value As String)
                m__Row("PONumber") = Left(value, 40)
            End Set
        End Property

        ''' <summary>
        ''' Decimal with no conversion in the setter; rows built from the parameterless NewTable
        ''' start at 1.
        ''' </summary>
        Public Overridable Property ExchangeRate() As Decimal
            Get
                Return NothingIfNull(m__Row("ExchangeRate"))
            End Get
            Set(value As Decimal)
                m__Row("ExchangeRate") = value
            End Set
        End Property

        ''' <summary>
        ''' Keeps the first 20 characters, so a 25-character reference is stored as its first 20.
        ''' </summary>
        Public Overridable Property Reference() As String
            Get
                Return "" & m__Row("Reference")
            End Get
            Set(value As String)
                m__Row("Reference") = Left(value, 20)
            End Set
        End Property

        ''' <summary>
        ''' Cut to 15 characters before storing.
        ''' </summary>
        Public Overridable Property Document() As String
            Get
                Return "" & m__Row("Document")
            End Get
            Set(value As String)
                m__Row("Document") = Left(value, 15)
            End Set
        End Property

        ''' <summary>
        ''' Cut to 50 characters, the same as VendorName.
        ''' </summary>
        Public Overridable Property Description() As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set(value As String)
                m__Row("Description") = Left(value, 50)
            End Set
        End Property

        ''' <summary>
        ''' Stored without any length cut. On rows loaded with SmallColumns the Note column is
        ''' absent, so both get and set throw there.
        ''' </summary>
        Public Overridable Property Note() As String
            Get
                Return "" & m__Row("Note")
            End Get
            Set(value As String)
                m__Row("Note") = value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed number, written through NumericOrEmpty like RegNumber.
        ''' </summary>
        Public Overridable Property TransactionPeriod() As Object
            Get
                Return NothingIfNull(m__Row("TransactionPeriod"))
            End Get
            Set(value As Object)
                m__Row("TransactionPeriod") = NumericOrEmpty(value, TABLE_NAME, "TransactionPeriod")
            End Set
        End Property

        Public Overridable Property GUIDProductionWorkflowStatus() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDProductionWorkflowStatus"))
            End Get
            Set(value As String)
                m__Row("GUIDProductionWorkflowStatus") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' Starts False on rows from the parameterless NewTable; set directly as a Boolean.
        ''' </summary>
        Public Overridable Property TaxIncluded() As Boolean
            Get
                Return NothingIfNull(m__Row("TaxIncluded"))
            End Get
            Set(value As Boolean)
                m__Row("TaxIncluded") = value
            End Set
        End Property

        ''' <summary>
        ''' Same False default and direct Boolean write as TaxIncluded.
        ''' </summary>
        Public Overridable Property BeginningOfDay() As Boolean
            Get
                Return NothingIfNull(m__Row("BeginningOfDay"))
            End Get
            Set(value As Boolean)
                m__Row("BeginningOfDay") = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike ExchangeRate, this amount is typed Object and goes through NumericOrEmpty, and
        ''' the column has no default, so a new row holds DBNull here.
        ''' </summary>
        Public Overridable Property InvoiceAmount() As Object
            Get
                Return NothingIfNull(m__Row("InvoiceAmount"))
            End Get
            Set(value As Object)
                m__Row("InvoiceAmount") = NumericOrEmpty(value, TABLE_NAME, "InvoiceAmount")
            End Set
        End Property

        ''' <summary>
        ''' Handled like InvoiceAmount, with no default and NumericOrEmpty on write.
        ''' </summary>
        Public Overridable Property SalesTax() As Object
            Get
                Return NothingIfNull(m__Row("SalesTax"))
            End Get
            Set(value As Object)
                m__Row("SalesTax") = NumericOrEmpty(value, TABLE_NAME, "SalesTax")
            End Set
        End Property

        Public Overridable Property GUIDInProgressUser() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDInProgressUser"))
            End Get
            Set(value As String)
                m__Row("GUIDInProgressUser") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' Written through DateOrEmpty like DocumentDate, and DBNull on a new row.
        ''' </summary>
        Public Overridable Property InProgressDate() As Object
            Get
                Return NothingIfNull(m__Row("InProgressDate"))
            End Get
            Set(value As Object)
                m__Row("InProgressDate") = DateOrEmpty(value, TABLE_NAME, "InProgressDate")
            End Set
        End Property

        ''' <summary>
        ''' Returns a String, the same type OpenDataTableByGUIDOrderDetail takes for its GUID.
        ''' </summary>
        Public Overridable Property GUIDOrderDetail() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDOrderDetail"))
            End Get
            Set(value As String)
                m__Row("GUIDOrderDetail") = ToAdoDotNetGuid(value)
            End Set
        End Property

    End Class

End Namespace
