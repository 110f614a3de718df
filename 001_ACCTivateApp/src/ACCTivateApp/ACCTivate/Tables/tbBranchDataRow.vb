' Wraps one row of the tbBranch table in typed properties and supplies that table's schema, lookup
' queries and update commands. A DataTable comes either from NewTable, which builds it in code, or
' from the database through Session or Connections. The constructors then either add a new row to
' such a table or wrap a row that already exists, and every property reads and writes that one row
' held in m__Row. The Open methods build a SELECT string on one filter column and hand it to
' Connections, and FromDataRow or CollectionFromTable turn the returned rows into wrappers. Edits
' made through the properties stay in the DataRow until a GenerateUpdateStatement method passes it
' to SQLModifyGenerator, keyed on GUIDBranch.
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Tables

    ''' <summary>
    ''' Keeps no state besides the m__Row it inherits from TableRow, so two wrappers built on the
    ''' same DataRow see each other's changes at once.
    ''' </summary>
    Public Class tbBranchDataRow
        Inherits TableRow

        ''' <summary>
        ''' Names every column that NewTable defines except Logo, in the same order. Passing it as
        ''' the Columns argument of an Open method fetches a branch without its byte-array image,
        ''' whereas OpenByGUIDBranch and OpenByBranchID use * and include Logo.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDBranch], [BranchID], [Name], [Address1], [Address2], [Address3], [Address4], [City], [State], [Zip], [Country], [Phone], [FAX], [EMail], [GUIDARAccount], [GUIDInvoiceDiscountAccount], [GUIDSalesAccount], [GUIDReturnsAccount], [GUIDTradeDiscount], [GUIDCOGSAccount], [GUIDShippingChargeAccount], [ShippingChargeTaxable], [ShippingChargeDescription], [ShippingChargeProductID], [GUIDOrderDefaultWarehouse], [GUIDSpecialOrderDefaultWarehouse], [OrderWarehouseSelection], [GUIDAPAccount], [GUIDPODefaultWarehouse], [POWarehouseSelection], [GUIDClass], [GUIDCurrency], [Active]"

        ''' <summary>
        ''' Used as the DataTable name and in the update calls, while the SELECT strings below spell
        ''' tbBranch out literally, so renaming the table means changing both.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbBranch"

        ''' <summary>
        ''' Builds the schema in code with no database round trip. Only GUIDBranch,
        ''' ShippingChargeTaxable and Active get defaults, so a fresh row has Guid.Empty as its key
        ''' and False in both flags, while every other column starts as DBNull.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim Table As New DataTable(TABLE_NAME)

            Table.Columns.Add("GUIDBranch", GetType(System.Guid))
            Table.Columns("GUIDBranch").DefaultValue = Guid.Empty
            Table.Columns.Add("BranchID", GetType(System.String))
            Table.Columns.Add("Name", GetType(System.String))
            Table.Columns.Add("Address1", GetType(System.String))
            Table.Columns.Add("Address2", GetType(System.String))
            Table.Columns.Add("Address3", GetType(System.String))
            Table.Columns.Add("Address4", GetType(System.String))
            Table.Columns.Add("City", GetType(System.String))
            Table.Columns.Add("State", GetType(System.String))
            Table.Columns.Add("Zip", GetType(System.String))
            Table.Columns.Add("Country", GetType(System.String))
            Table.Columns.Add("Phone", GetType(System.String))
            Table.Columns.Add("FAX", GetType(System.String))
            Table.Columns.Add("EMail", GetType(System.String))
            Table.Columns.Add("GUIDARAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDInvoiceDiscountAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDSalesAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDReturnsAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDTradeDiscount", GetType(System.Guid))
            Table.Columns.Add("GUIDCOGSAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDShippingChargeAccount", GetType(System.Guid))
            Table.Columns.Add("ShippingChargeTaxable", GetType(System.Boolean))
            Table.Columns("ShippingChargeTaxable").DefaultValue = False
            Table.Columns.Add("ShippingChargeDescription", GetType(System.String))
            Table.Columns.Add("ShippingChargeProductID", GetType(System.String))
            Table.Columns.Add("GUIDOrderDefaultWarehouse", GetType(System.Guid))
            Table.Columns.Add("GUIDSpecialOrderDefaultWarehouse", GetType(System.Guid))
            Table.Columns.Add("OrderWarehouseSelection", GetType(System.String))
            Table.Columns.Add("GUIDAPAccount", GetType(System.Guid))
            Table.Columns.Add("GUIDPODefaultWarehouse", GetType(System.Guid))
            Table.Columns.Add("POWarehouseSelection", GetType(System.String))
            Table.Columns.Add("GUIDClass", GetType(System.Guid))
            Table.Columns.Add("GUIDCurrency", GetType(System.Guid))
            Table.Columns.Add("Active", GetType(System.Boolean))
            Table.Columns("Active").DefaultValue = False
            Table.Columns.Add("Logo", GetType(Byte()))

            Return Table
        End Function

        ''' <summary>
        ''' Takes the column layout from the database instead: the condition 1 = 0 matches no row,
        ''' so the result carries the server's columns and no data.
        ''' </summary>
        Public Shared Function NewTable(Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbBranch] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' The new row is added to its own private table at once, so it is attached and in Added
        ''' state rather than detached, as a row from NewRow alone would be.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The caller's table must already hold the columns the properties use, for example one
        ''' made by either NewTable. Because the row is appended to it, a later
        ''' GenerateUpdateStatementsForTable over that table includes this row.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row instead of building a new one, so property setters change that row
        ''' inside its own table directly.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' Passes this wrapper, the table name and a WHERE condition on the row's current
        ''' GUIDBranch to SQLModifyGenerator, and returns its command as is; AcceptChanges is handed
        ''' through unchanged.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDBranch]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDBranch")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Does the same as GenerateUpdateStatement for a bare DataRow, so a whole table can be
        ''' processed without building a wrapper per row; the parameter only shares its name with
        ''' the inherited field.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDBranch]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDBranch")), AcceptChanges)
        End Function

        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            ' Visits rows in table order and appends one command per row to Statements. A Nothing
            ' result is skipped, so the list can grow by fewer items than there are rows, and it
            ' stays unchanged for an empty table.
            For Each m__Row As DataRow In Table.Rows
                Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
                If Statement IsNot Nothing Then
                    Statements.Add(Statement)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each wrapper shares its DataRow with Table, so edits made through the collection show up
        ''' in the table; an empty table yields an empty collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObjectModel.ObservableCollection(Of tbBranchDataRow)
            Dim Collection As New ObjectModel.ObservableCollection(Of tbBranchDataRow)
            For Each Row As DataRow In Table.Rows
                Collection.Add(New tbBranchDataRow(Row))
            Next
            Return Collection
        End Function

        ''' <summary>
        ''' Lets lookups that find no row return Nothing instead of a wrapper around a missing row,
        ''' which callers must check before touching a property.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbBranchDataRow
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New tbBranchDataRow(Row)
            End If
        End Function

        ''' <summary>
        ''' The row is created in memory through New() and only its key is set, through the property
        ''' setter and so through Common.ToAdoDotNetGuid; every other column keeps the NewTable
        ''' defaults.
        ''' </summary>
        Public Sub New(Connections As Connections, GUIDBranch As String)
            MyClass.New()

            Me.GUIDBranch = GUIDBranch

        End Sub

        ''' <summary>
        ''' Selects every column, Logo included, and returns Nothing when ReturnDataRow gives back
        ''' no row.
        ''' </summary>
        Public Shared Function OpenByGUIDBranch(Connections As Connections, GUIDBranch As String) As tbBranchDataRow
            Return FromDataRow(OpenDataRowByGUIDBranch(Connections, "*", GUIDBranch))
        End Function

        ''' <summary>
        ''' Columns is pasted into the SELECT text as given, such as * or SmallColumns. If it leaves
        ''' a column out, the returned row has no such column, and reading that column's property
        ''' throws an ArgumentException from the DataRow indexer.
        ''' </summary>
        Public Shared Function OpenDataRowByGUIDBranch(Connections As Connections, Columns As String, GUIDBranch As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDBranchQuery(Connections, Columns, GUIDBranch), TABLE_NAME)
        End Function


        ''' <summary>
        ''' Runs the same query as OpenDataRowByGUIDBranch but keeps the result as a table, for
        ''' callers that want every returned row.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDBranch(Connections As Connections, Columns As String, GUIDBranch As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDBranchQuery(Connections, Columns, GUIDBranch), TABLE_NAME, False)
        End Function


        ''' <summary>
        ''' Example: Columns "[Name], [City]" gives Select [Name], [City] From [tbBranch] Where
        ''' [GUIDBranch] followed by whatever SQLIsEqualTo returns for the key string.
        ''' </summary>
        Public Shared Function GetOpenByGUIDBranchQuery(Connections As Connections, Columns As String, GUIDBranch As String) As String
            Return "Select " & Columns & " From [tbBranch] Where [GUIDBranch]" & SQLIsEqualTo(GUIDBranch) & ""
        End Function

        ''' <summary>
        ''' Looks a branch up by BranchID and returns Nothing when no row comes back; stored values
        ''' are at most 15 characters because of the BranchID setter.
        ''' </summary>
        Public Shared Function OpenByBranchID(Connections As Connections, BranchID As String) As tbBranchDataRow
            Return FromDataRow(OpenDataRowByBranchID(Connections, "*", BranchID))
        End Function

        Public Shared Function OpenDataRowByBranchID(Connections As Connections, Columns As String, BranchID As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByBranchIDQuery(Connections, Columns, BranchID), TABLE_NAME)
        End Function


        ''' <summary>
        ''' The table form keeps every row the query returns, whereas OpenDataRowByBranchID asks
        ''' ReturnDataRow for a single row.
        ''' </summary>
        Public Shared Function OpenDataTableByBranchID(Connections As Connections, Columns As String, BranchID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByBranchIDQuery(Connections, Columns, BranchID), TABLE_NAME, False)
        End Function


        ''' <summary>
        ''' Same shape as GetOpenByGUIDBranchQuery with BranchID as the filter column; this method
        ''' does not trim or shorten the value before SQLIsEqualTo.
        ''' </summary>
        Public Shared Function GetOpenByBranchIDQuery(Connections As Connections, Columns As String, BranchID As String) As String
            Return "Select " & Columns & " From [tbBranch] Where [BranchID]" & SQLIsEqualTo(BranchID) & ""
        End Function


        ''' <summary>
        ''' Only a table form exists for this filter, so callers get every branch whose
        ''' GUIDOrderDefaultWarehouse matches.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDOrderDefaultWarehouse(Connections As Connections, Columns As String, GUIDOrderDefaultWarehouse As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDOrderDefaultWarehouseQuery(Connections, Columns, GUIDOrderDefaultWarehouse), TABLE_NAME, False)
        End Function


        ''' <summary>
        ''' Filters on GUIDOrderDefaultWarehouse alone; GUIDSpecialOrderDefaultWarehouse is not
        ''' searched by this query.
        ''' </summary>
        Public Shared Function GetOpenByGUIDOrderDefaultWarehouseQuery(Connections As Connections, Columns As String, GUIDOrderDefaultWarehouse As String) As String
            Return "Select " & Columns & " From [tbBranch] Where [GUIDOrderDefaultWarehouse]" & SQLIsEqualTo(GUIDOrderDefaultWarehouse) & ""
        End Function


        ''' <summary>
        ''' Same pattern as the order warehouse lookup, filtering on GUIDPODefaultWarehouse.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDPODefaultWarehouse(Connections As Connections, Columns As String, GUIDPODefaultWarehouse As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDPODefaultWarehouseQuery(Connections, Columns, GUIDPODefaultWarehouse), TABLE_NAME, False)
        End Function


        ''' <summary>
        ''' Example: Columns "*" gives Select * From [tbBranch] Where [GUIDPODefaultWarehouse] plus
        ''' the SQLIsEqualTo text for the value.
        ''' </summary>
        Public Shared Function GetOpenByGUIDPODefaultWarehouseQuery(Connections As Connections, Columns As String, GUIDPODefaultWarehouse As String) As String
            Return "Select " & Columns & " From [tbBranch] Where [GUIDPODefaultWarehouse]" & SQLIsEqualTo(GUIDPODefaultWarehouse) & ""
        End Function


        ''' <summary>
        ''' The search value is not cut to 8 characters here as the ShippingChargeProductID setter
        ''' does, so a longer value is searched as given.
        ''' </summary>
        Public Shared Function OpenDataTableByShippingChargeProductID(Connections As Connections, Columns As String, ShippingChargeProductID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByShippingChargeProductIDQuery(Connections, Columns, ShippingChargeProductID), TABLE_NAME, False)
        End Function


        Public Shared Function GetOpenByShippingChargeProductIDQuery(Connections As Connections, Columns As String, ShippingChargeProductID As String) As String
            Return "Select " & Columns & " From [tbBranch] Where [ShippingChargeProductID]" & SQLIsEqualTo(ShippingChargeProductID) & ""
        End Function


        ''' <summary>
        ''' The key is exposed as a string: the getter converts the stored Guid with
        ''' Common.ToAdodbGuid and the setter converts back with Common.ToAdoDotNetGuid. Prefixing
        ''' with an empty string makes a Nothing result read as an empty string.
        ''' </summary>
        Public Overridable Property GUIDBranch() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDBranch"))
            End Get
            Set(Value As String)
                m__Row("GUIDBranch") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property BranchID() As String
            Get
                ' Concatenating with an empty string turns a DBNull column into an empty string,
                ' so the text getters never hand DBNull to callers.
                Return "" & m__Row("BranchID")
            End Get
            Set(Value As String)
                ' Left keeps at most 15 characters and drops the rest without error:
                ' ABCDEFGHIJKLMNOPQ, 17 characters, is stored as ABCDEFGHIJKLMNO. Left also turns
                ' Nothing into an empty string, so the text setters never store DBNull.
                m__Row("BranchID") = Left(Value, 15)
            End Set
        End Property


        Public Overridable Property Name() As String
            Get
                Return "" & m__Row("Name")
            End Get
            Set(Value As String)
                ' Each text column has its own limit: 50 here and for ShippingChargeDescription,
                ' 80 for the address lines and City, 40 for State.
                m__Row("Name") = Left(Value, 50)
            End Set
        End Property


        Public Overridable Property Address1() As String
            Get
                Return "" & m__Row("Address1")
            End Get
            Set(Value As String)
                m__Row("Address1") = Left(Value, 80)
            End Set
        End Property


        Public Overridable Property Address2() As String
            Get
                Return "" & m__Row("Address2")
            End Get
            Set(Value As String)
                m__Row("Address2") = Left(Value, 80)
            End Set
        End Property


        Public Overridable Property Address3() As String
            Get
                Return "" & m__Row("Address3")
            End Get
            Set(Value As String)
                m__Row("Address3") = Left(Value, 80)
            End Set
        End Property


        Public Overridable Property Address4() As String
            Get
                Return "" & m__Row("Address4")
            End Get
            Set(Value As String)
                m__Row("Address4") = Left(Value, 80)
            End Set
        End Property


        Public Overridable Property City() As String
            Get
                Return "" & m__Row("City")
            End Get
            Set(Value As String)
                m__Row("City") = Left(Value, 80)
            End Set
        End Property


        Public Overridable Property State() As String
            Get
                Return "" & m__Row("State")
            End Get
            Set(Value As String)
                m__Row("State") = Left(Value, 40)
            End Set
        End Property


        Public Overridable Property Zip() As String
            Get
                Return "" & m__Row("Zip")
            End Get
            Set(Value As String)
                ' Zip, Phone and FAX each keep at most 30 characters, so longer values are cut
                ' without error.
                m__Row("Zip") = Left(Value, 30)
            End Set
        End Property


        Public Overridable Property Country() As String
            Get
                Return "" & m__Row("Country")
            End Get
            Set(Value As String)
                ' Country keeps the first 60 characters.
                m__Row("Country") = Left(Value, 60)
            End Set
        End Property


        Public Overridable Property Phone() As String
            Get
                Return "" & m__Row("Phone")
            End Get
            Set(Value As String)
                m__Row("Phone") = Left(Value, 30)
            End Set
        End Property


        Public Overridable Property FAX() As String
            Get
                Return "" & m__Row("FAX")
            End Get
            Set(Value As String)
                m__Row("FAX") = Left(Value, 30)
            End Set
        End Property


        Public Overridable Property EMail() As String
            Get
                Return "" & m__Row("EMail")
            End Get
            Set(Value As String)
                ' EMail has the largest limit in this class, 200 characters.
                m__Row("EMail") = Left(Value, 200)
            End Set
        End Property


        Public Overridable Property GUIDARAccount() As String
            Get
                ' The account and other GUID properties follow the GUIDBranch pattern, so callers
                ' compare them as strings produced by Common.ToAdodbGuid, not as Guid values.
                Return "" & Common.ToAdodbGuid(m__Row("GUIDARAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDARAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDInvoiceDiscountAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDInvoiceDiscountAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDInvoiceDiscountAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDSalesAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDSalesAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDSalesAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDReturnsAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDReturnsAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDReturnsAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDTradeDiscount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDTradeDiscount"))
            End Get
            Set(Value As String)
                m__Row("GUIDTradeDiscount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDCOGSAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDCOGSAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDCOGSAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDShippingChargeAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDShippingChargeAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDShippingChargeAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property ShippingChargeTaxable() As Boolean
            Get
                ' If Common.NothingIfNull returns Nothing, CBool turns it into False, so an unset
                ' flag reads the same as a stored False.
                Return CBool(Common.NothingIfNull(m__Row("ShippingChargeTaxable")))
            End Get
            Set(Value As Boolean)
                ' Writes the Boolean directly; this property cannot set the column back to DBNull.
                m__Row("ShippingChargeTaxable") = Value
            End Set
        End Property


        Public Overridable Property ShippingChargeDescription() As String
            Get
                Return "" & m__Row("ShippingChargeDescription")
            End Get
            Set(Value As String)
                m__Row("ShippingChargeDescription") = Left(Value, 50)
            End Set
        End Property


        Public Overridable Property ShippingChargeProductID() As String
            Get
                Return "" & m__Row("ShippingChargeProductID")
            End Get
            Set(Value As String)
                ' Only the first 8 characters are kept: a 10-character product ID loses its last 2
                ' before it is stored.
                m__Row("ShippingChargeProductID") = Left(Value, 8)
            End Set
        End Property


        Public Overridable Property GUIDOrderDefaultWarehouse() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDOrderDefaultWarehouse"))
            End Get
            Set(Value As String)
                m__Row("GUIDOrderDefaultWarehouse") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDSpecialOrderDefaultWarehouse() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDSpecialOrderDefaultWarehouse"))
            End Get
            Set(Value As String)
                m__Row("GUIDSpecialOrderDefaultWarehouse") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property OrderWarehouseSelection() As String
            Get
                Return "" & m__Row("OrderWarehouseSelection")
            End Get
            Set(Value As String)
                ' Keeps a single character: a longer value such as Default is stored as D.
                m__Row("OrderWarehouseSelection") = Left(Value, 1)
            End Set
        End Property


        Public Overridable Property GUIDAPAccount() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDAPAccount"))
            End Get
            Set(Value As String)
                m__Row("GUIDAPAccount") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDPODefaultWarehouse() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDPODefaultWarehouse"))
            End Get
            Set(Value As String)
                m__Row("GUIDPODefaultWarehouse") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property POWarehouseSelection() As String
            Get
                Return "" & m__Row("POWarehouseSelection")
            End Get
            Set(Value As String)
                ' Same one-character limit as OrderWarehouseSelection.
                m__Row("POWarehouseSelection") = Left(Value, 1)
            End Set
        End Property


        Public Overridable Property GUIDClass() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDClass"))
            End Get
            Set(Value As String)
                m__Row("GUIDClass") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property GUIDCurrency() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDCurrency"))
            End Get
            Set(Value As String)
                m__Row("GUIDCurrency") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        Public Overridable Property Active() As Boolean
            Get
                ' Reads False from a null column the same way ShippingChargeTaxable does, and
                ' NewTable defaults Active to False, so a fresh row reads as inactive.
                Return CBool(Common.NothingIfNull(m__Row("Active")))
            End Get
            Set(Value As Boolean)
                m__Row("Active") = Value
            End Set
        End Property


        Public Overridable Property Logo() As Byte()
            Get
                ' DirectCast requires the stored value to be a Byte array; when
                ' Common.NothingIfNull yields Nothing the getter returns Nothing, which callers
                ' must check before reading bytes. On a row loaded with SmallColumns there is no
                ' Logo column, and this read throws.
                Return DirectCast(Common.NothingIfNull(m__Row("Logo")), Byte())
            End Get
            Set(Value As Byte())
                ' Stores the given array in the row; NewTable gives Logo no default, so a fresh
                ' row's Logo stays DBNull until this setter runs.
                m__Row("Logo") = Value
            End Set
        End Property


    End Class

End Namespace
