' Two row wrappers map the tbShipmentPack and tbTaxCode tables onto typed properties over one
' ADO.NET DataRow held in the inherited m__Row field. Each class can build its table schema in
' memory or fetch an empty schema from the database, and can wrap a new row or an existing one.
' Reads build a SELECT string whose WHERE clause comes from SQLIsEqualTo and run it through
' Connections. Property setters write straight into m__Row, cutting strings to fixed lengths and
' passing numbers, dates and GUIDs through shared helpers, so edits stay in the DataRow until an
' update command is generated. Update commands come from SQLModifyGenerator.Generate, keyed on
' each table's GUID column, for one wrapper, one bare row or every row of a table.
Imports ACCTivateApp.ACCTivate

Namespace ACCTivateApp.ACCTivate.Tables



    ''' <summary>
    ''' Wraps one tbShipmentPack row. Every property reads and writes m__Row directly and the
    ''' wrapper keeps no copy of its own, so each constructor must set m__Row before any property is
    ''' touched.
    ''' </summary>
    Public Class tbShipmentPackDataRow
        Inherits TableRow

        ''' <summary>
        ''' Names the same 22 columns, in the same order, as the in-memory NewTable schema. Because
        ''' it is a bracketed, comma-separated list, it fits the Columns argument of the Open query
        ''' builders, which splice that argument verbatim after Select.
        ''' </summary>
        Public Const SmallColumns = "[GUIDShipmentPack], [GUIDShipment], [PackNumber], [QtyShipped], [Weight], [WeightUnit], [OuterPack], [InnerPack], [PackagingCode], [CarrierPackageID], [PackageID], [StoreLocation], [Voided], [VoidDate], [NotBillable], [Comment], [CODAmount], [DeclaredValue], [ShippingCharge], [HandlingCharge], [ShipmentDate], [WebPackageID]"

        Private Const TABLE_NAME = "tbShipmentPack"


        ''' <summary>
        ''' Builds the schema without a database round trip. Column types here must agree with what
        ''' the setters store, for example Guid for the two key columns that ToAdoDotNetGuid fills.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim Table As New DataTable(TABLE_NAME)

            Table.Columns.Add("GUIDShipmentPack", GetType(Guid))
            ' Giving the key column a default means a row made through NewRow holds a Guid rather
            ' than DBNull.
            Table.Columns("GUIDShipmentPack").DefaultValue = New Guid
            Table.Columns.Add("GUIDShipment", GetType(Guid))
            Table.Columns.Add("PackNumber", GetType(Integer))
            Table.Columns.Add("QtyShipped", GetType(Decimal))
            Table.Columns.Add("Weight", GetType(Decimal))
            Table.Columns.Add("WeightUnit", GetType(String))
            Table.Columns.Add("OuterPack", GetType(Integer))
            Table.Columns.Add("InnerPack", GetType(Integer))
            Table.Columns.Add("PackagingCode", GetType(String))
            Table.Columns.Add("CarrierPackageID", GetType(String))
            Table.Columns.Add("PackageID", GetType(String))
            Table.Columns.Add("StoreLocation", GetType(String))
            Table.Columns.Add("Voided", GetType(Boolean))
            ' Voided and NotBillable default to False, so a new row starts with False in these
            ' flags rather than DBNull.
            Table.Columns("Voided").DefaultValue = False
            Table.Columns.Add("VoidDate", GetType(DateTime))
            Table.Columns.Add("NotBillable", GetType(Boolean))
            Table.Columns("NotBillable").DefaultValue = False
            Table.Columns.Add("Comment", GetType(String))
            Table.Columns.Add("CODAmount", GetType(Decimal))
            Table.Columns.Add("DeclaredValue", GetType(Decimal))
            Table.Columns.Add("ShippingCharge", GetType(Decimal))
            Table.Columns.Add("HandlingCharge", GetType(Decimal))
            Table.Columns.Add("ShipmentDate", GetType(DateTime))
            Table.Columns.Add("WebPackageID", GetType(String))
            Return Table
        End Function

        ''' <summary>
        ''' Fetches the server's schema instead. The condition 1 = 0 matches no row, so the returned
        ''' table has the database's columns and no data.
        ''' </summary>
        Public Shared Function NewTable(Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbShipmentPack] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Creates a private one-row table and adds the row to it at once. The row is therefore
        ''' attached with RowState Added and carries the column defaults set in NewTable.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Appends a new row to a caller's table, such as one from either NewTable overload. That
        ''' table must already have every column the properties use, and several wrappers built this
        ''' way share it.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps an existing row by reference, so edits through the properties change that DataRow
        ''' and its table in place.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' Passes the wrapper itself to Generate. The WHERE clause compares GUIDShipmentPack with
        ''' the value GetDataRowValue reads from the row, so the key held in the row decides which
        ''' record the command targets.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDShipmentPack]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentPack")), AcceptChanges)
        End Function

        'export the row into a new SqlCommand that updates a record in a table given a table row
        Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' Does the same as GenerateUpdateStatement but takes a bare DataRow, so callers can
            ' produce commands without a wrapper. The method is Shared, so the parameter named
            ' m__Row is the only row it sees.
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDShipmentPack]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipmentPack")), AcceptChanges)
        End Function

        'export the row into a new SqlCommand that updates a record in a table given a table
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            'generate update statements for each changed row
            For Each Row As DataRow In Table.Rows
                ' Each row of Table goes to GenerateUpdateStatementForRow. A command is appended
                ' to Statements only when one comes back, and earlier entries stay, so several
                ' tables can fill one list.
                Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
                If Not Statement Is Nothing Then Statements.Add(Statement)
            Next
        End Sub

        ''' <summary>
        ''' Wraps each row in table order, sharing the rows rather than copying them. An empty table
        ''' gives an empty collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbShipmentPackDataRow)
            Dim result As New ObjectModel.ObservableCollection(Of tbShipmentPackDataRow)
            For Each Row As DataRow In Table.Rows
                result.Add(New tbShipmentPackDataRow(Row))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns Nothing for a missing row instead of a wrapper around Nothing, whose properties
        ''' would throw on first use.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbShipmentPackDataRow
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New ACCTivate.Tables.tbShipmentPackDataRow(Row)
            End If
        End Function


        ''' <summary>
        ''' Builds a new in-memory row through the parameterless constructor, then sets the key
        ''' through the GUIDShipmentPack property. The string therefore passes through
        ''' ToAdoDotNetGuid before it reaches the Guid column.
        ''' </summary>
        Public Sub New(Connections As Connections, GUIDShipmentPack As String)
            Me.New()
            Me.GUIDShipmentPack = GUIDShipmentPack
        End Sub

        ''' <summary>
        ''' Selects every column with "*" and wraps the row that ReturnDataRow gives back. When
        ''' ReturnDataRow gives Nothing, FromDataRow passes Nothing on.
        ''' </summary>
        Public Shared Function OpenByGUIDShipmentPack(Connections As Connections, GUIDShipmentPack As String) As tbShipmentPackDataRow
            Return FromDataRow(OpenDataRowByGUIDShipmentPack(Connections, "*", GUIDShipmentPack))
        End Function

        ''' <summary>
        ''' The row variant and the table variant below share the text from
        ''' GetOpenByGUIDShipmentPackQuery, so a change to that query affects both.
        ''' </summary>
        Public Shared Function OpenDataRowByGUIDShipmentPack(Connections As Connections, Columns As String, GUIDShipmentPack As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDShipmentPackQuery(Connections, Columns, GUIDShipmentPack), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDShipmentPack(Connections As Connections, Columns As String, GUIDShipmentPack As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDShipmentPackQuery(Connections, Columns, GUIDShipmentPack), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' With Columns set to "[PackNumber], [Weight]", the text starts "Select [PackNumber],
        ''' [Weight] From [tbShipmentPack] Where [GUIDShipmentPack]" and ends with whatever
        ''' SQLIsEqualTo returns for the key.
        ''' </summary>
        Public Shared Function GetOpenByGUIDShipmentPackQuery(Connections As Connections, Columns As String, GUIDShipmentPack As String) As String
            Return "Select " & Columns & " From [tbShipmentPack] Where [GUIDShipmentPack]" & SQLIsEqualTo(GUIDShipmentPack) & ""
        End Function

        ''' <summary>
        ''' Returns a DataTable rather than a single row, so every matching pack comes back. Pass
        ''' the result to CollectionFromTable to get wrappers; the PackageID and CarrierPackageID
        ''' pairs below follow the same builder-plus-runner pattern.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDShipment(Connections As Connections, Columns As String, GUIDShipment As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDShipmentQuery(Connections, Columns, GUIDShipment), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDShipmentQuery(Connections As Connections, Columns As String, GUIDShipment As String) As String
            Return "Select " & Columns & " From [tbShipmentPack] Where [GUIDShipment]" & SQLIsEqualTo(GUIDShipment) & ""
        End Function

        Public Shared Function OpenDataTableByPackageID(Connections As Connections, Columns As String, PackageID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByPackageIDQuery(Connections, Columns, PackageID), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByPackageIDQuery(Connections As Connections, Columns As String, PackageID As String) As String
            Return "Select " & Columns & " From [tbShipmentPack] Where [PackageID]" & SQLIsEqualTo(PackageID) & ""
        End Function

        Public Shared Function OpenDataTableByCarrierPackageID(Connections As Connections, Columns As String, CarrierPackageID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByCarrierPackageIDQuery(Connections, Columns, CarrierPackageID), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByCarrierPackageIDQuery(Connections As Connections, Columns As String, CarrierPackageID As String) As String
            Return "Select " & Columns & " From [tbShipmentPack] Where [CarrierPackageID]" & SQLIsEqualTo(CarrierPackageID) & ""
        End Function


        ''' <summary>
        ''' VoidDate is taken as Object rather than String, so a date value reaches SQLIsEqualTo
        ''' without conversion.
        ''' </summary>
        Public Shared Function OpenDataTableByVoidDate(Connections As Connections, Columns As String, VoidDate As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByVoidDateQuery(Connections, Columns, VoidDate), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByVoidDateQuery(Connections As Connections, Columns As String, VoidDate As Object) As String
            Return "Select " & Columns & " From [tbShipmentPack] Where [VoidDate]" & SQLIsEqualTo(VoidDate) & ""
        End Function

        ''' <summary>
        ''' Exposes the key as a String. The getter converts the Guid column through ToAdodbGuid and
        ''' prefixes "" so the result is a String even for DBNull, and the setter converts back with
        ''' ToAdoDotNetGuid.
        ''' </summary>
        Public Overridable Property GUIDShipmentPack As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDShipmentPack"))
            End Get
            Set
                m__Row("GUIDShipmentPack") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDShipment As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDShipment"))
            End Get
            Set
                m__Row("GUIDShipment") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        ''' <summary>
        ''' Declared without a type, so the property is Object. Reads pass the stored value through
        ''' NothingIfNull, and writes go through NumericOrEmpty, along with the table and column
        ''' names, before landing in the Integer column.
        ''' </summary>
        Public Overridable Property PackNumber
            Get
                Return NothingIfNull(m__Row("PackNumber"))
            End Get
            Set
                m__Row("PackNumber") = NumericOrEmpty(Value, TABLE_NAME, "PackNumber")
            End Set
        End Property

        Public Overridable Property QtyShipped
            Get
                Return NothingIfNull(m__Row("QtyShipped"))
            End Get
            Set
                m__Row("QtyShipped") = NumericOrEmpty(Value, TABLE_NAME, "QtyShipped")
            End Set
        End Property

        Public Overridable Property Weight
            Get
                Return NothingIfNull(m__Row("Weight"))
            End Get
            Set
                m__Row("Weight") = NumericOrEmpty(Value, TABLE_NAME, "Weight")
            End Set
        End Property

        ''' <summary>
        ''' Keeps only the first 5 characters, so "Pounds" is stored as "Pound". Each string setter
        ''' below cuts to its own length the same way.
        ''' </summary>
        Public Overridable Property WeightUnit As String
            Get
                Return "" & m__Row("WeightUnit")
            End Get
            Set
                m__Row("WeightUnit") = Left(Value, 5)
            End Set
        End Property

        Public Overridable Property OuterPack
            Get
                Return NothingIfNull(m__Row("OuterPack"))
            End Get
            Set
                m__Row("OuterPack") = NumericOrEmpty(Value, TABLE_NAME, "OuterPack")
            End Set
        End Property

        Public Overridable Property InnerPack
            Get
                Return NothingIfNull(m__Row("InnerPack"))
            End Get
            Set
                m__Row("InnerPack") = NumericOrEmpty(Value, TABLE_NAME, "InnerPack")
            End Set
        End Property

        Public Overridable Property PackagingCode As String
            Get
                Return "" & m__Row("PackagingCode")
            End Get
            Set
                m__Row("PackagingCode") = Left(Value, 12)
            End Set
        End Property

        Public Overridable Property CarrierPackageID As String
            Get
                Return "" & m__Row("CarrierPackageID")
            End Get
            Set
                m__Row("CarrierPackageID") = Left(Value, 50)
            End Set
        End Property

        ''' <summary>
        ''' PackageID keeps 48 characters and CarrierPackageID keeps 50. A 49-character value set on
        ''' both therefore loses its last character only in PackageID.
        ''' </summary>
        Public Overridable Property PackageID As String
            Get
                Return "" & m__Row("PackageID")
            End Get
            Set
                m__Row("PackageID") = Left(Value, 48)
            End Set
        End Property

        Public Overridable Property StoreLocation As String
            Get
                Return "" & m__Row("StoreLocation")
            End Get
            Set
                m__Row("StoreLocation") = Left(Value, 41)
            End Set
        End Property

        ''' <summary>
        ''' The property is typed Boolean, so whatever NothingIfNull returns is converted to Boolean
        ''' on the way out. The setter stores Value as given.
        ''' </summary>
        Public Overridable Property Voided As Boolean
            Get
                Return NothingIfNull(m__Row("Voided"))
            End Get
            Set
                m__Row("Voided") = Value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed like the numeric fields. Writes pass through DateOrEmpty, with the table
        ''' and column names, before the DateTime column receives them.
        ''' </summary>
        Public Overridable Property VoidDate
            Get
                Return NothingIfNull(m__Row("VoidDate"))
            End Get
            Set
                m__Row("VoidDate") = DateOrEmpty(Value, TABLE_NAME, "VoidDate")
            End Set
        End Property

        Public Overridable Property NotBillable As Boolean
            Get
                Return NothingIfNull(m__Row("NotBillable"))
            End Get
            Set
                m__Row("NotBillable") = Value
            End Set
        End Property

        Public Overridable Property Comment As String
            Get
                Return "" & m__Row("Comment")
            End Get
            Set
                ' Text over 50 characters is cut without any error reaching the caller.
                m__Row("Comment") = Left(Value, 50)
            End Set
        End Property

        ''' <summary>
        ''' The four money fields share the NumericOrEmpty path into Decimal columns.
        ''' </summary>
        Public Overridable Property CODAmount
            Get
                Return NothingIfNull(m__Row("CODAmount"))
            End Get
            Set
                m__Row("CODAmount") = NumericOrEmpty(Value, TABLE_NAME, "CODAmount")
            End Set
        End Property

        Public Overridable Property DeclaredValue
            Get
                Return NothingIfNull(m__Row("DeclaredValue"))
            End Get
            Set
                m__Row("DeclaredValue") = NumericOrEmpty(Value, TABLE_NAME, "DeclaredValue")
            End Set
        End Property

        Public Overridable Property ShippingCharge
            Get
                Return NothingIfNull(m__Row("ShippingCharge"))
            End Get
            Set
                m__Row("ShippingCharge") = NumericOrEmpty(Value, TABLE_NAME, "ShippingCharge")
            End Set
        End Property

        Public Overridable Property HandlingCharge
            Get
                Return NothingIfNull(m__Row("HandlingCharge"))
            End Get
            Set
                m__Row("HandlingCharge") = NumericOrEmpty(Value, TABLE_NAME, "HandlingCharge")
            End Set
        End Property

        Public Overridable Property ShipmentDate
            Get
                Return NothingIfNull(m__Row("ShipmentDate"))
            End Get
            Set
                m__Row("ShipmentDate") = DateOrEmpty(Value, TABLE_NAME, "ShipmentDate")
            End Set
        End Property

        ''' <summary>
        ''' Kept to 40 characters, fewer than the 50 that CarrierPackageID allows.
        ''' </summary>
        Public Overridable Property WebPackageID As String
            Get
                Return "" & m__Row("WebPackageID")
            End Get
            Set
                m__Row("WebPackageID") = Left(Value, 40)
            End Set
        End Property


    End Class


    ''' <summary>
    ''' Wraps one tbTaxCode row, keyed on GUIDTaxCode, with the same construction, query and update
    ''' pattern as tbShipmentPackDataRow.
    ''' </summary>
    Public Class tbTaxCodeDataRow
        Inherits TableRow

        ''' <summary>
        ''' Names the same 10 columns as NewTable below, in the same order.
        ''' </summary>
        Public Const SmallColumns = "[GUIDTaxCode], [TaxCodeListID], [Name], [Active], [Taxable], [SalesGUIDTaxCategory], [PurchaseGUIDTaxCategory], [Description], [TimeCreated], [TimeModified]"

        Private Const TABLE_NAME = "tbTaxCode"


        ''' <summary>
        ''' Active and Taxable get False defaults. The two tax category Guid columns get none, so
        ''' they start as DBNull in a new row.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim Table As New DataTable(TABLE_NAME)

            Table.Columns.Add("GUIDTaxCode", GetType(Guid))
            Table.Columns("GUIDTaxCode").DefaultValue = New Guid
            Table.Columns.Add("TaxCodeListID", GetType(String))
            Table.Columns.Add("Name", GetType(String))
            Table.Columns.Add("Active", GetType(Boolean))
            Table.Columns("Active").DefaultValue = False
            Table.Columns.Add("Taxable", GetType(Boolean))
            Table.Columns("Taxable").DefaultValue = False
            Table.Columns.Add("SalesGUIDTaxCategory", GetType(Guid))
            Table.Columns.Add("PurchaseGUIDTaxCategory", GetType(Guid))
            Table.Columns.Add("Description", GetType(String))
            Table.Columns.Add("TimeCreated", GetType(DateTime))
            Table.Columns.Add("TimeModified", GetType(DateTime))
            Return Table
        End Function

        ''' <summary>
        ''' Fetches the schema only: the 1 = 0 condition returns the columns with no rows.
        ''' </summary>
        Public Shared Function NewTable(Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbTaxCode] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Builds a private one-row table. Use New(Table) instead to gather several new rows in one
        ''' table for GenerateUpdateStatementsForTable.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' Targets the record whose GUIDTaxCode equals the key held in the row, read through
            ' GetDataRowValue.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDTaxCode]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTaxCode")), AcceptChanges)
        End Function

        'export the row into a new SqlCommand that updates a record in a table given a table row
        Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDTaxCode]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTaxCode")), AcceptChanges)
        End Function

        'export the row into a new SqlCommand that updates a record in a table given a table
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            'generate update statements for each changed row
            For Each Row As DataRow In Table.Rows
                ' Adds a command only when GenerateUpdateStatementForRow returns one. Statements
                ' keeps its earlier entries.
                Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
                If Not Statement Is Nothing Then Statements.Add(Statement)
            Next
        End Sub

        ''' <summary>
        ''' Builds one wrapper per row, in table order, sharing the rows.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbTaxCodeDataRow)
            Dim result As New ObjectModel.ObservableCollection(Of tbTaxCodeDataRow)
            For Each Row As DataRow In Table.Rows
                result.Add(New tbTaxCodeDataRow(Row))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Passes Nothing through, so callers test for Nothing rather than catch errors from an
        ''' empty wrapper.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbTaxCodeDataRow
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New ACCTivate.Tables.tbTaxCodeDataRow(Row)
            End If
        End Function


        ''' <summary>
        ''' Sets only the key. Every other column keeps its NewTable default or DBNull.
        ''' </summary>
        Public Sub New(Connections As Connections, GUIDTaxCode As String)
            Me.New()
            Me.GUIDTaxCode = GUIDTaxCode
        End Sub

        ''' <summary>
        ''' Returns Nothing when ReturnDataRow gives Nothing.
        ''' </summary>
        Public Shared Function OpenByGUIDTaxCode(Connections As Connections, GUIDTaxCode As String) As tbTaxCodeDataRow
            Return FromDataRow(OpenDataRowByGUIDTaxCode(Connections, "*", GUIDTaxCode))
        End Function

        Public Shared Function OpenDataRowByGUIDTaxCode(Connections As Connections, Columns As String, GUIDTaxCode As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDTaxCodeQuery(Connections, Columns, GUIDTaxCode), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDTaxCode(Connections As Connections, Columns As String, GUIDTaxCode As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDTaxCodeQuery(Connections, Columns, GUIDTaxCode), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDTaxCodeQuery(Connections As Connections, Columns As String, GUIDTaxCode As String) As String
            ' With Columns set to SmallColumns, the text starts "Select [GUIDTaxCode],
            ' [TaxCodeListID], ..." and ends with the Where on GUIDTaxCode built by SQLIsEqualTo.
            Return "Select " & Columns & " From [tbTaxCode] Where [GUIDTaxCode]" & SQLIsEqualTo(GUIDTaxCode) & ""
        End Function

        Public Shared Function OpenDataTableByTaxCodeListID(Connections As Connections, Columns As String, TaxCodeListID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByTaxCodeListIDQuery(Connections, Columns, TaxCodeListID), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByTaxCodeListIDQuery(Connections As Connections, Columns As String, TaxCodeListID As String) As String
            Return "Select " & Columns & " From [tbTaxCode] Where [TaxCodeListID]" & SQLIsEqualTo(TaxCodeListID) & ""
        End Function

        ''' <summary>
        ''' Returns a DataTable, so every row whose Name matches comes back, not just one.
        ''' </summary>
        Public Shared Function OpenDataTableByName(Connections As Connections, Columns As String, Name As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByNameQuery(Connections, Columns, Name), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByNameQuery(Connections As Connections, Columns As String, Name As String) As String
            Return "Select " & Columns & " From [tbTaxCode] Where [Name]" & SQLIsEqualTo(Name) & ""
        End Function

        Public Overridable Property GUIDTaxCode As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDTaxCode"))
            End Get
            Set
                m__Row("GUIDTaxCode") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property TaxCodeListID As String
            Get
                Return "" & m__Row("TaxCodeListID")
            End Get
            Set
                m__Row("TaxCodeListID") = Left(Value, 20)
            End Set
        End Property

        ''' <summary>
        ''' Keeps only 3 characters, so "Exempt" is stored as "Exe".
        ''' </summary>
        Public Overridable Property Name As String
            Get
                Return "" & m__Row("Name")
            End Get
            Set
                m__Row("Name") = Left(Value, 3)
            End Set
        End Property

        ''' <summary>
        ''' Typed Boolean, so the NothingIfNull result is converted to Boolean when read.
        ''' </summary>
        Public Overridable Property Active As Boolean
            Get
                Return NothingIfNull(m__Row("Active"))
            End Get
            Set
                m__Row("Active") = Value
            End Set
        End Property

        Public Overridable Property Taxable As Boolean
            Get
                Return NothingIfNull(m__Row("Taxable"))
            End Get
            Set
                m__Row("Taxable") = Value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same string-to-Guid conversion as GUIDTaxCode. A new row leaves this column
        ''' DBNull because NewTable gives it no default.
        ''' </summary>
        Public Overridable Property SalesGUIDTaxCategory As String
            Get
                Return "" & ToAdodbGuid(m__Row("SalesGUIDTaxCategory"))
            End Get
            Set
                m__Row("SalesGUIDTaxCategory") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property PurchaseGUIDTaxCategory As String
            Get
                Return "" & ToAdodbGuid(m__Row("PurchaseGUIDTaxCategory"))
            End Get
            Set
                m__Row("PurchaseGUIDTaxCategory") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        ''' <summary>
        ''' Cut to the first 31 characters.
        ''' </summary>
        Public Overridable Property Description As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set
                m__Row("Description") = Left(Value, 31)
            End Set
        End Property

        ''' <summary>
        ''' Object-typed and passed through DateOrEmpty on writes. Nothing in this class sets the
        ''' timestamps automatically.
        ''' </summary>
        Public Overridable Property TimeCreated
            Get
                Return NothingIfNull(m__Row("TimeCreated"))
            End Get
            Set
                m__Row("TimeCreated") = DateOrEmpty(Value, TABLE_NAME, "TimeCreated")
            End Set
        End Property

        Public Overridable Property TimeModified
            Get
                Return NothingIfNull(m__Row("TimeModified"))
            End Get
            Set
                m__Row("TimeModified") = DateOrEmpty(Value, TABLE_NAME, "TimeModified")
            End Set
        End Property


    End Class
End Namespace
