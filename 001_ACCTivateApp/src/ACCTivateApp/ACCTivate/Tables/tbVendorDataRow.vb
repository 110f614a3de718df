' Wraps one row of the tbVendor table in typed properties and provides the queries and update
' commands for it. A row comes from one of three places: a fresh local table built by NewTable, a
' caller's table, or a database lookup through the Open methods, which build a SELECT string, run
' it through Connections and wrap the result with FromDataRow. Each property reads and writes the
' wrapped DataRow directly, so changes show up in that row's table. The GenerateUpdateStatement
' methods pass the row to SQLModifyGenerator with a WHERE clause keyed on GUIDVendor, so
' GUIDVendor must be set before an update command is built.
Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbVendorDataRow
        Inherits TableRow

        ''' <summary>
        ''' Column list for the Columns argument of the Open methods. It names every column that
        ''' NewTable creates except Notes, so queries using it leave the possibly long Notes text
        ''' out, and a row read this way has no Notes column for the Notes property to read.
        ''' </summary>
        Public Const SmallColumns = "[GUIDVendor], [VendorListID], [VendorID], [Name], [Salutation], [FirstName], [MiddleName], [LastName], [Suffix], [Address1], [Address2], [Address3], [Address4], [City], [State], [Zip], [Country], [ShipAddress1], [ShipAddress2], [ShipAddress3], [ShipAddress4], [ShipCity], [ShipState], [ShipZip], [ShipCountry], [Phone], [Mobile], [Pager], [AltPhone], [Fax], [Email], [Contact], [AltContact], [NameOnCheck], [AccountNumber], [GUIDVendorType], [GUIDTerms], [CreditLimit], [VendorTaxIdent], [IsVendorEligibleFor1099], [Balance], [VendCustID], [IsTaxOnTax], [Active], [GUIDCurrency], [GUIDTaxCode], [TimeCreated], [TimeModified]"

        ''' <summary>
        ''' Used as the DataTable name and in the SQL built by NewTable(Session) and the update
        ''' generators; the SELECT builders below write [tbVendor] literally instead, so a rename
        ''' must change both.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbVendor"
        ''' <summary>
        ''' Builds the table schema in memory without touching the database. Column names must match
        ''' the strings the properties use, because each property indexes m__Row by name.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim t = New DataTable(TABLE_NAME)

            t.Columns.Add("GUIDVendor", GetType(Guid))
            ' Gives a new row an empty Guid rather than DBNull, so a row made by the parameterless
            ' constructor already holds a Guid value for its key before GUIDVendor is assigned.
            t.Columns("GUIDVendor").DefaultValue = Guid.Empty
            t.Columns.Add("VendorListID", GetType(Integer))
            t.Columns.Add("VendorID", GetType(String))
            t.Columns.Add("Name", GetType(String))
            t.Columns.Add("Salutation", GetType(String))
            t.Columns.Add("FirstName", GetType(String))
            t.Columns.Add("MiddleName", GetType(String))
            t.Columns.Add("LastName", GetType(String))
            t.Columns.Add("Suffix", GetType(String))
            t.Columns.Add("Address1", GetType(String))
            t.Columns.Add("Address2", GetType(String))
            t.Columns.Add("Address3", GetType(String))
            t.Columns.Add("Address4", GetType(String))
            t.Columns.Add("City", GetType(String))
            t.Columns.Add("State", GetType(String))
            t.Columns.Add("Zip", GetType(String))
            t.Columns.Add("Country", GetType(String))
            t.Columns.Add("ShipAddress1", GetType(String))
            t.Columns.Add("ShipAddress2", GetType(String))
            t.Columns.Add("ShipAddress3", GetType(String))
            t.Columns.Add("ShipAddress4", GetType(String))
            t.Columns.Add("ShipCity", GetType(String))
            t.Columns.Add("ShipState", GetType(String))
            t.Columns.Add("ShipZip", GetType(String))
            t.Columns.Add("ShipCountry", GetType(String))
            t.Columns.Add("Phone", GetType(String))
            t.Columns.Add("Mobile", GetType(String))
            t.Columns.Add("Pager", GetType(String))
            t.Columns.Add("AltPhone", GetType(String))
            t.Columns.Add("Fax", GetType(String))
            t.Columns.Add("Email", GetType(String))
            t.Columns.Add("Contact", GetType(String))
            t.Columns.Add("AltContact", GetType(String))
            t.Columns.Add("NameOnCheck", GetType(String))
            ' Notes sits between NameOnCheck and AccountNumber here but is absent from
            ' SmallColumns.
            t.Columns.Add("Notes", GetType(String))
            t.Columns.Add("AccountNumber", GetType(String))
            t.Columns.Add("GUIDVendorType", GetType(Guid))
            t.Columns.Add("GUIDTerms", GetType(Guid))
            t.Columns.Add("CreditLimit", GetType(Decimal))
            t.Columns.Add("VendorTaxIdent", GetType(String))
            t.Columns.Add("IsVendorEligibleFor1099", GetType(Boolean))
            ' The three Boolean columns default to False, so their properties read False on a new
            ' row even if they were never set.
            t.Columns("IsVendorEligibleFor1099").DefaultValue = False
            t.Columns.Add("Balance", GetType(Decimal))
            t.Columns.Add("VendCustID", GetType(String))
            t.Columns.Add("IsTaxOnTax", GetType(Boolean))
            t.Columns("IsTaxOnTax").DefaultValue = False
            t.Columns.Add("Active", GetType(Boolean))
            t.Columns("Active").DefaultValue = False
            t.Columns.Add("GUIDCurrency", GetType(Guid))
            t.Columns.Add("GUIDTaxCode", GetType(Guid))
            t.Columns.Add("TimeCreated", GetType(DateTime))
            t.Columns.Add("TimeModified", GetType(DateTime))
            Return t
        End Function

        ''' <summary>
        ''' Gets the column layout from the database itself: the condition 1 = 0 matches no row, so
        ''' the query returns only the schema of tbVendor with zero rows.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [" & TABLE_NAME & "] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Builds a private one-row table for this instance. NewRow applies the column defaults set
        ''' in NewTable, and Rows.Add attaches the row so its state becomes Added.
        ''' </summary>
        Public Sub New()
            ' The empty constructor must set the DefaultValues.
            Dim t = NewTable
            m__Row = t.NewRow
            t.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The caller's table must contain the columns the properties use, by name. The new row is
        ''' added to that table at once, so it is counted in Table.Rows before any value is set.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row by reference without copying it, so setting a property here changes
        ''' the caller's row and its table.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' Builds the update command for this instance. The key value is read from the row and
        ''' turned into the "[GUIDVendor] = ..." condition by SQLIsEqualTo. AcceptChanges is passed
        ''' on unchanged to the generator.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As  _
                   SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDVendor]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(Me.m__Row, "GUIDVendor")), AcceptChanges)
        End Function


        ''' <summary>
        ''' Same as GenerateUpdateStatement but for a bare DataRow, so callers with a table of rows
        ''' need not wrap each one. The parameter is named like the instance field, but it is a
        ''' plain argument and refers to no instance.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As  _
            SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDVendor]" &
                TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDVendor")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Appends one command per row to the caller's Statements list, in the order of Table.Rows,
        ''' so statements run in list order are applied in that row order. An empty table adds
        ''' nothing.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable,
                                                           ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)

            Dim s As SqlClient.SqlCommand
            For Each r As DataRow In Table.Rows
                s = GenerateUpdateStatementForRow(r, AcceptChanges)
                ' A row for which the generator returns Nothing adds no entry, so Statements can
                ' end up with fewer entries than Table has rows.
                If Not (s Is Nothing) Then
                    Statements.Add(s)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each wrapper shares its row with Table, so edits made through the collection show up in
        ''' the table and in any update commands built from it later. An empty table gives an empty
        ''' collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbVendorDataRow)
            Dim c As New System.Collections.ObjectModel.ObservableCollection(Of tbVendorDataRow)
            For Each r As DataRow In Table.Rows
                c.Add(New tbVendorDataRow(r))
            Next
            Return c
        End Function

        ''' <summary>
        ''' Turns a missing row into Nothing instead of a wrapper around Nothing, so the Open...
        ''' lookups give Nothing when the query returns no row.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbVendorDataRow
            If Row Is Nothing Then Return Nothing
            Return New tbVendorDataRow(Row)
        End Function


        ''' <summary>
        ''' Starts from the same default one-row local table as the parameterless constructor and
        ''' only assigns the key. Nothing is read from the database, and the string goes through the
        ''' GUIDVendor setter, so it is converted to a Guid there.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections, ByVal GUIDVendor As String)
            Me.New()
            Me.GUIDVendor = GUIDVendor
        End Sub

        ''' <summary>
        ''' Selects with "*", so the row includes Notes as well as every SmallColumns column.
        ''' </summary>
        Public Shared Function OpenByGUIDVendor(ByVal Connections As Connections, ByVal GUIDVendor As String) As tbVendorDataRow
            Return FromDataRow(OpenDataRowByGUIDVendor(Connections, "*", GUIDVendor))
        End Function
        ''' <summary>
        ''' Columns is passed through as written, so it must be valid SQL select-list text such as
        ''' "*" or SmallColumns.
        ''' </summary>
        Public Shared Function OpenDataRowByGUIDVendor(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDVendor As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDVendorQuery(Connections, Columns, GUIDVendor), TABLE_NAME)
        End Function
        ''' <summary>
        ''' Unlike OpenDataRowByGUIDVendor this returns the whole result table, so all matching rows
        ''' are kept.
        ''' </summary>
        Public Shared Function OpenDataTableByGUIDVendor(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDVendor As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDVendorQuery(Connections, Columns, GUIDVendor), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Builds the text only and runs nothing. For example, with Columns "[Name]" the result
        ''' begins "Select [Name] From [tbVendor] Where [GUIDVendor]" followed by whatever
        ''' SQLIsEqualTo produces for the given value.
        ''' </summary>
        Public Shared Function GetOpenByGUIDVendorQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDVendor As String) As String
            Return "Select " & Columns & " From [tbVendor] Where [GUIDVendor]" & TableRow.SQLIsEqualTo(GUIDVendor) & ""
        End Function


        ''' <summary>
        ''' VendorListID is typed Object so that the numeric key can be handed to SQLIsEqualTo as
        ''' whatever type the caller holds.
        ''' </summary>
        Public Shared Function OpenDataTableByVendorListID(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorListID As Object) As DataTable
            Return Connections.ReturnDataTable(GetOpenByVendorListIDQuery(Connections, Columns, VendorListID), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Same shape as the GUIDVendor query, but the condition is on the [VendorListID] column.
        ''' </summary>
        Public Shared Function GetOpenByVendorListIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorListID As Object) As String
            Return "Select " & Columns & " From [tbVendor] Where [VendorListID]" & TableRow.SQLIsEqualTo(VendorListID) & ""
        End Function


        ''' <summary>
        ''' Looks a vendor up by its VendorID text; the whole row is read with "*" and wrapped, or
        ''' Nothing is returned if ReturnDataRow gives no row.
        ''' </summary>
        Public Shared Function OpenByVendorID(ByVal Connections As Connections, ByVal VendorID As String) As tbVendorDataRow
            Return FromDataRow(OpenDataRowByVendorID(Connections, "*", VendorID))
        End Function
        ''' <summary>
        ''' Returns a single DataRow from Connections.ReturnDataRow; use OpenDataTableByVendorID to
        ''' get every match.
        ''' </summary>
        Public Shared Function OpenDataRowByVendorID(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorID As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByVendorIDQuery(Connections, Columns, VendorID), TABLE_NAME)
        End Function
        Public Shared Function OpenDataTableByVendorID(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByVendorIDQuery(Connections, Columns, VendorID), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' The comparison value is the caller's string as given. It is not cut to the 20 characters
        ''' the VendorID setter stores, so a longer search value is compared in full.
        ''' </summary>
        Public Shared Function GetOpenByVendorIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal VendorID As String) As String
            Return "Select " & Columns & " From [tbVendor] Where [VendorID]" & TableRow.SQLIsEqualTo(VendorID) & ""
        End Function


        ''' <summary>
        ''' Name has no single-row or wrapper variant; callers receive the table of all matches and
        ''' can wrap them with CollectionFromTable.
        ''' </summary>
        Public Shared Function OpenDataTableByName(ByVal Connections As Connections, ByVal Columns As String, ByVal Name As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByNameQuery(Connections, Columns, Name), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Condition is on the [Name] column, built the same way as the other lookup queries.
        ''' </summary>
        Public Shared Function GetOpenByNameQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal Name As String) As String
            Return "Select " & Columns & " From [tbVendor] Where [Name]" & TableRow.SQLIsEqualTo(Name) & ""
        End Function


        ' Public Properties
        Public Overridable Property GUIDVendor() As String
            Get
                ' Stored as a Guid in the row but exposed as a string: Common.ToAdodbGuid converts
                ' on read and Common.ToAdoDotNetGuid converts back on write, so the same string
                ' format is expected both ways.
                Return "" & Common.ToAdodbGuid(Me.m__Row.Item("GUIDVendor"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("GUIDVendor") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property
        Public Overridable Property VendorListID() As Object
            Get
                ' Typed Object so that Common.NothingIfNull can hand back Nothing for a database
                ' null instead of a number.
                Return Common.NothingIfNull(Me.m__Row.Item("VendorListID"))
            End Get
            Set(ByVal Value As Object)
                ' NumericOrEmpty gets the table and column names along with the value, so its
                ' handling of non-numeric input can refer to this exact column.
                Me.m__Row.Item("VendorListID") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "VendorListID")
            End Set
        End Property
        Public Overridable Property VendorID() As String
            Get
                ' Concatenating with an empty string makes a null database value read back as an
                ' empty string, so callers never see DBNull from the text properties.
                Return "" & Me.m__Row.Item("VendorID")
            End Get
            Set(ByVal Value As String)
                ' Left cuts the input to the first 20 characters, so a 25-character ID is stored
                ' as its first 20 with no error. Each text setter below does the same with its own
                ' limit.
                Me.m__Row.Item("VendorID") = Left(Value, 20)
            End Set
        End Property
        Public Overridable Property Name() As String
            Get
                Return "" & Me.m__Row.Item("Name")
            End Get
            Set(ByVal Value As String)
                ' Longest text limit among the named fields: 209 characters.
                Me.m__Row.Item("Name") = Left(Value, 209)
            End Set
        End Property
        Public Overridable Property Salutation() As String
            Get
                Return "" & Me.m__Row.Item("Salutation")
            End Get
            Set(ByVal Value As String)
                ' Kept to 15 characters, the same limit VendorTaxIdent uses.
                Me.m__Row.Item("Salutation") = Left(Value, 15)
            End Set
        End Property
        Public Overridable Property FirstName() As String
            Get
                Return "" & Me.m__Row.Item("FirstName")
            End Get
            Set(ByVal Value As String)
                ' First, middle and last names share a 40-character limit.
                Me.m__Row.Item("FirstName") = Left(Value, 40)
            End Set
        End Property
        Public Overridable Property MiddleName() As String
            Get
                Return "" & Me.m__Row.Item("MiddleName")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("MiddleName") = Left(Value, 40)
            End Set
        End Property
        Public Overridable Property LastName() As String
            Get
                Return "" & Me.m__Row.Item("LastName")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("LastName") = Left(Value, 40)
            End Set
        End Property
        Public Overridable Property Suffix() As String
            Get
                Return "" & Me.m__Row.Item("Suffix")
            End Get
            Set(ByVal Value As String)
                ' Suffix has the shortest text limit here, 10 characters.
                Me.m__Row.Item("Suffix") = Left(Value, 10)
            End Set
        End Property
        Public Overridable Property Address1() As String
            Get
                Return "" & Me.m__Row.Item("Address1")
            End Get
            Set(ByVal Value As String)
                ' The four billing address lines and City each keep up to 80 characters; the Ship
                ' fields below use the same limits as their billing counterparts.
                Me.m__Row.Item("Address1") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property Address2() As String
            Get
                Return "" & Me.m__Row.Item("Address2")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Address2") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property Address3() As String
            Get
                Return "" & Me.m__Row.Item("Address3")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Address3") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property Address4() As String
            Get
                Return "" & Me.m__Row.Item("Address4")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Address4") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property City() As String
            Get
                Return "" & Me.m__Row.Item("City")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("City") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property State() As String
            Get
                Return "" & Me.m__Row.Item("State")
            End Get
            Set(ByVal Value As String)
                ' State allows 40 characters, Zip 30 and Country 60, mirrored by ShipState,
                ' ShipZip and ShipCountry.
                Me.m__Row.Item("State") = Left(Value, 40)
            End Set
        End Property
        Public Overridable Property Zip() As String
            Get
                Return "" & Me.m__Row.Item("Zip")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Zip") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property Country() As String
            Get
                Return "" & Me.m__Row.Item("Country")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Country") = Left(Value, 60)
            End Set
        End Property
        Public Overridable Property ShipAddress1() As String
            Get
                Return "" & Me.m__Row.Item("ShipAddress1")
            End Get
            Set(ByVal Value As String)
                ' Same 80-character limit as Address1.
                Me.m__Row.Item("ShipAddress1") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property ShipAddress2() As String
            Get
                Return "" & Me.m__Row.Item("ShipAddress2")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipAddress2") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property ShipAddress3() As String
            Get
                Return "" & Me.m__Row.Item("ShipAddress3")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipAddress3") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property ShipAddress4() As String
            Get
                Return "" & Me.m__Row.Item("ShipAddress4")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipAddress4") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property ShipCity() As String
            Get
                Return "" & Me.m__Row.Item("ShipCity")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipCity") = Left(Value, 80)
            End Set
        End Property
        Public Overridable Property ShipState() As String
            Get
                Return "" & Me.m__Row.Item("ShipState")
            End Get
            Set(ByVal Value As String)
                ' Same 40-character limit as State.
                Me.m__Row.Item("ShipState") = Left(Value, 40)
            End Set
        End Property
        Public Overridable Property ShipZip() As String
            Get
                Return "" & Me.m__Row.Item("ShipZip")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipZip") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property ShipCountry() As String
            Get
                Return "" & Me.m__Row.Item("ShipCountry")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("ShipCountry") = Left(Value, 60)
            End Set
        End Property
        Public Overridable Property Phone() As String
            Get
                Return "" & Me.m__Row.Item("Phone")
            End Get
            Set(ByVal Value As String)
                ' Phone, Mobile, Pager, AltPhone and Fax share a 30-character limit.
                Me.m__Row.Item("Phone") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property Mobile() As String
            Get
                Return "" & Me.m__Row.Item("Mobile")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Mobile") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property Pager() As String
            Get
                Return "" & Me.m__Row.Item("Pager")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Pager") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property AltPhone() As String
            Get
                Return "" & Me.m__Row.Item("AltPhone")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("AltPhone") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property Fax() As String
            Get
                Return "" & Me.m__Row.Item("Fax")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("Fax") = Left(Value, 30)
            End Set
        End Property
        Public Overridable Property Email() As String
            Get
                Return "" & Me.m__Row.Item("Email")
            End Get
            Set(ByVal Value As String)
                ' Email keeps up to 200 characters.
                Me.m__Row.Item("Email") = Left(Value, 200)
            End Set
        End Property
        Public Overridable Property Contact() As String
            Get
                Return "" & Me.m__Row.Item("Contact")
            End Get
            Set(ByVal Value As String)
                ' Contact, AltContact and NameOnCheck share a 41-character limit.
                Me.m__Row.Item("Contact") = Left(Value, 41)
            End Set
        End Property
        Public Overridable Property AltContact() As String
            Get
                Return "" & Me.m__Row.Item("AltContact")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("AltContact") = Left(Value, 41)
            End Set
        End Property
        Public Overridable Property NameOnCheck() As String
            Get
                Return "" & Me.m__Row.Item("NameOnCheck")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("NameOnCheck") = Left(Value, 41)
            End Set
        End Property
        Public Overridable Property Notes() As String
            Get
                ' Reading Notes from a row fetched with SmallColumns fails, because that row has
                ' no Notes column for Item to find.
                Return "" & Me.m__Row.Item("Notes")
            End Get
            Set(ByVal Value As String)
                ' Notes is the only text property stored without a Left call, so its full length
                ' goes to the row.
                Me.m__Row.Item("Notes") = Value
            End Set
        End Property
        Public Overridable Property AccountNumber() As String
            Get
                Return "" & Me.m__Row.Item("AccountNumber")
            End Get
            Set(ByVal Value As String)
                ' AccountNumber keeps up to 99 characters.
                Me.m__Row.Item("AccountNumber") = Left(Value, 99)
            End Set
        End Property
        Public Overridable Property GUIDVendorType() As String
            Get
                ' Stored as a Guid and exposed as a string through the same Common conversions
                ' used by GUIDVendor; GUIDTerms, GUIDCurrency and GUIDTaxCode follow the same
                ' pattern.
                Return "" & Common.ToAdodbGuid(Me.m__Row.Item("GUIDVendorType"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("GUIDVendorType") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property
        Public Overridable Property GUIDTerms() As String
            Get
                Return "" & Common.ToAdodbGuid(Me.m__Row.Item("GUIDTerms"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("GUIDTerms") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property
        Public Overridable Property CreditLimit() As Object
            Get
                Return Common.NothingIfNull(Me.m__Row.Item("CreditLimit"))
            End Get
            Set(ByVal Value As Object)
                ' CreditLimit and Balance both go through NumericOrEmpty with their own column
                ' names, so a caller may pass any numeric-looking object.
                Me.m__Row.Item("CreditLimit") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "CreditLimit")
            End Set
        End Property
        Public Overridable Property VendorTaxIdent() As String
            Get
                Return "" & Me.m__Row.Item("VendorTaxIdent")
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("VendorTaxIdent") = Left(Value, 15)
            End Set
        End Property
        Public Overridable Property IsVendorEligibleFor1099() As Boolean
            Get
                ' When NothingIfNull gives Nothing for a database null, CBool turns it into False,
                ' so this property reads False both for a stored False and for a missing value.
                Return CBool(Common.NothingIfNull(Me.m__Row.Item("IsVendorEligibleFor1099")))
            End Get
            Set(ByVal Value As Boolean)
                ' Written as a plain Boolean, so once assigned a value the column is never left
                ' DBNull.
                Me.m__Row.Item("IsVendorEligibleFor1099") = Value
            End Set
        End Property
        Public Overridable Property Balance() As Object
            Get
                Return Common.NothingIfNull(Me.m__Row.Item("Balance"))
            End Get
            Set(ByVal Value As Object)
                ' Balance is converted the same way as CreditLimit.
                Me.m__Row.Item("Balance") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "Balance")
            End Set
        End Property
        Public Overridable Property VendCustID() As String
            Get
                Return "" & Me.m__Row.Item("VendCustID")
            End Get
            Set(ByVal Value As String)
                ' VendCustID keeps up to 20 characters, the same as VendorID.
                Me.m__Row.Item("VendCustID") = Left(Value, 20)
            End Set
        End Property
        Public Overridable Property IsTaxOnTax() As Boolean
            Get
                ' Reads False for a database null in the same way as IsVendorEligibleFor1099.
                Return CBool(Common.NothingIfNull(Me.m__Row.Item("IsTaxOnTax")))
            End Get
            Set(ByVal Value As Boolean)
                Me.m__Row.Item("IsTaxOnTax") = Value
            End Set
        End Property
        Public Overridable Property Active() As Boolean
            Get
                ' A new local row starts False because of the default in NewTable, so a vendor
                ' created through the parameterless constructor reads inactive until Active is set
                ' to True.
                Return CBool(Common.NothingIfNull(Me.m__Row.Item("Active")))
            End Get
            Set(ByVal Value As Boolean)
                Me.m__Row.Item("Active") = Value
            End Set
        End Property
        Public Overridable Property GUIDCurrency() As String
            Get
                Return "" & Common.ToAdodbGuid(Me.m__Row.Item("GUIDCurrency"))
            End Get
            Set(ByVal Value As String)
                ' Converted to a Guid on write by Common.ToAdoDotNetGuid, like the other GUID
                ' properties.
                Me.m__Row.Item("GUIDCurrency") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property
        Public Overridable Property GUIDTaxCode() As String
            Get
                Return "" & Common.ToAdodbGuid(Me.m__Row.Item("GUIDTaxCode"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row.Item("GUIDTaxCode") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property
        Public Overridable Property TimeCreated() As Object
            Get
                ' Typed Object so that a missing time reads back as Nothing rather than a default
                ' DateTime.
                Return Common.NothingIfNull(Me.m__Row.Item("TimeCreated"))
            End Get
            Set(ByVal Value As Object)
                ' DateOrEmpty gets the table and column names along with the value, matching how
                ' NumericOrEmpty is called for the numeric columns.
                Me.m__Row.Item("TimeCreated") = TableRow.DateOrEmpty(Value, TABLE_NAME, "TimeCreated")
            End Set
        End Property
        Public Overridable Property TimeModified() As Object
            Get
                Return Common.NothingIfNull(Me.m__Row.Item("TimeModified"))
            End Get
            Set(ByVal Value As Object)
                ' TimeModified is set only when a caller assigns it; nothing in this class changes
                ' it when other properties are edited.
                Me.m__Row.Item("TimeModified") = TableRow.DateOrEmpty(Value, TABLE_NAME, "TimeModified")
            End Set
        End Property

    End Class
End Namespace
