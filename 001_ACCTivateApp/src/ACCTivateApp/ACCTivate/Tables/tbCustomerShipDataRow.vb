' Wraps one DataRow of the tbCustomerShip table in typed String, Boolean and Object properties,
' and adds shared helpers that build empty tables, load rows by key and turn rows into SQL
' commands. A wrapper gets its row in one of three ways: a fresh one-row table from NewTable(), a
' new row added to a caller's table, or an existing row taken as it is. Loading builds a SELECT
' text, hands it to Connections for a DataRow or DataTable, and wraps the result. Saving passes
' the row, the table name and a GUIDLocation filter to SQLModifyGenerator. Every property reads
' and writes the inherited m__Row directly, so several wrappers over the same row see each other's
' changes.
Namespace ACCTivateApp.ACCTivate.Tables

Public Class tbCustomerShipDataRow
    Inherits TableRow

    ''' <summary>
    ''' Comma-separated, bracketed column list in the form the Columns parameter of the Open helpers
    ''' expects; it names every column NewTable() adds except Comment.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDLocation], [LocationID], [GUIDCustomer], [LocationName], [Address1], [Address2], [Address3], [Address4], [City], [State], [Zip], [Country], [Attn], [GUIDTaxCategory], [Phone], [PhoneDesc], [Fax], [FaxDesc], [Email], [EmailDesc], [AltPhone], [AltPhoneDesc], [Mobile], [MobileDesc], [Pager], [PagerDesc], [Status], [Default], [PopupNotes], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate]"

    ''' <summary>
    ''' Used as the DataTable name, as the table name handed to SQLModifyGenerator, and as the label
    ''' passed to BooleanOrEmpty and DateOrEmpty. The SELECT texts below spell [tbCustomerShip] out
    ''' separately, so renaming the table means changing both.
    ''' </summary>
    Const TABLE_NAME As String = "tbCustomerShip"
    ''' <summary>
    ''' Builds the schema in memory without a database round trip. Only GUIDLocation, LocationID,
    ''' GUIDCustomer, Default and PopupNotes get default values; every other column of a new row
    ''' starts as DBNull.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        NewTable = New DataTable(TABLE_NAME)
        NewTable.Columns.Add("GUIDLocation", GetType(System.Guid))
        NewTable.Columns("GUIDLocation").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("LocationID", GetType(String))
        NewTable.Columns("LocationID").DefaultValue = ""
        NewTable.Columns.Add("GUIDCustomer", GetType(System.Guid))
        NewTable.Columns("GUIDCustomer").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("LocationName", GetType(String))
        NewTable.Columns.Add("Address1", GetType(String))
        NewTable.Columns.Add("Address2", GetType(String))
        NewTable.Columns.Add("Address3", GetType(String))
        NewTable.Columns.Add("Address4", GetType(String))
        NewTable.Columns.Add("City", GetType(String))
        NewTable.Columns.Add("State", GetType(String))
        NewTable.Columns.Add("Zip", GetType(String))
        NewTable.Columns.Add("Country", GetType(String))
        NewTable.Columns.Add("Attn", GetType(String))
        NewTable.Columns.Add("GUIDTaxCategory", GetType(System.Guid))
        NewTable.Columns.Add("Phone", GetType(String))
        NewTable.Columns.Add("PhoneDesc", GetType(String))
        NewTable.Columns.Add("Fax", GetType(String))
        NewTable.Columns.Add("FaxDesc", GetType(String))
        NewTable.Columns.Add("Email", GetType(String))
        NewTable.Columns.Add("EmailDesc", GetType(String))
        NewTable.Columns.Add("AltPhone", GetType(String))
        NewTable.Columns.Add("AltPhoneDesc", GetType(String))
        NewTable.Columns.Add("Mobile", GetType(String))
        NewTable.Columns.Add("MobileDesc", GetType(String))
        NewTable.Columns.Add("Pager", GetType(String))
        NewTable.Columns.Add("PagerDesc", GetType(String))
        NewTable.Columns.Add("Status", GetType(Boolean))
        NewTable.Columns.Add("Default", GetType(Boolean))
        NewTable.Columns("Default").DefaultValue = False
        ' Comment is the only string column whose setter has no length cap, and the only column
        ' left out of SmallColumns.
        NewTable.Columns.Add("Comment", GetType(String))
        NewTable.Columns.Add("PopupNotes", GetType(Boolean))
        NewTable.Columns("PopupNotes").DefaultValue = False
        NewTable.Columns.Add("CreatedBy", GetType(String))
        NewTable.Columns.Add("CreatedDate", GetType(Date))
        NewTable.Columns.Add("UpdatedBy", GetType(String))
        NewTable.Columns.Add("UpdatedDate", GetType(Date))
        Return NewTable
    End Function
    ''' <summary>
    ''' Takes the schema from the database instead: the WHERE 1 = 0 filter matches no row, so the
    ''' result has the server's columns and zero rows.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbCustomerShip] WHERE 1 = 0", TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Each parameterless instance owns a private one-row table, and because the row is added
    ''' through Rows.Add its RowState is Added.
    ''' </summary>
    Public Sub New()
        With NewTable()
            m__Row = .NewRow
            .Rows.Add(m__Row)
        End With
    End Sub
    ''' <summary>
    ''' Adds the new row to the caller's table, so GenerateUpdateStatementsForTable on that table
    ''' also produces a command for it.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Wraps an existing row without adding or copying it; property writes change that row in
    ''' place.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub
    ''' <summary>
    ''' The WHERE text is [GUIDLocation] followed by whatever SQLIsEqualTo builds from the row's
    ''' current GUIDLocation value, so the row is matched on that column alone.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDLocation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDLocation")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared form of GenerateUpdateStatement for a bare DataRow. Its parameter shadows the
    ''' inherited field of the same name, so only the passed row is read.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDLocation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDLocation")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Appends to the caller's Statements list without clearing it. When the generator returns
    ''' Nothing for a row, nothing is added, so the list can grow by fewer entries than
    ''' Table.Rows.Count.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional AcceptChanges As Boolean = False)
        Dim Row As DataRow
        Dim Statement As System.Data.SqlClient.SqlCommand
        For Each Row In Table.Rows
            Statement = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Not Statement Is Nothing Then
                Statements.Add(Statement)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each wrapper shares its DataRow with Table, so edits made through the collection land in the
    ''' table. An empty table yields an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbCustomerShipDataRow)
        Dim Result As New ObjectModel.ObservableCollection(Of tbCustomerShipDataRow)
        For Each Row As DataRow In Table.Rows
            Result.Add(New tbCustomerShipDataRow(Row))
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Passes Nothing straight through, so a lookup that found no row gives Nothing rather than a
    ''' wrapper around Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbCustomerShipDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbCustomerShipDataRow(Row)
    End Function
    ''' <summary>
    ''' Starts from the parameterless constructor's fresh one-row table, then stores GUIDLocation
    ''' through the property setter, so the string goes through ToAdoDotNetGuid before it reaches
    ''' the Guid column.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDLocation As String)
        Me.New
        Me.GUIDLocation = GUIDLocation
    End Sub
    ''' <summary>
    ''' Loads all columns with "*"; the result is Nothing whenever the DataRow lookup returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function OpenByGUIDLocation(ByVal Connections As Connections, ByVal GUIDLocation As String) As tbCustomerShipDataRow
        Return FromDataRow(OpenDataRowByGUIDLocation(Connections, "*", GUIDLocation))
    End Function
    Public Shared Function OpenDataRowByGUIDLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLocation As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME)
    End Function
    ''' <summary>
    ''' Runs the same query as the DataRow form, but the whole result comes back as a DataTable
    ''' named tbCustomerShip.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDLocation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLocation As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Columns is inserted verbatim, so it must already be a valid select list such as "*" or
    ''' SmallColumns; SQLIsEqualTo supplies the comparison text for GUIDLocation.
    ''' </summary>
    Public Shared Function GetOpenByGUIDLocationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLocation As String) As String
        Return "Select " & Columns & " From [tbCustomerShip] Where [GUIDLocation]" & SQLIsEqualTo(GUIDLocation) & ""
    End Function
    Public Shared Function OpenByGUIDCustomerLocationID(ByVal Connections As Connections, ByVal GUIDCustomer As String, ByVal LocationID As String) As tbCustomerShipDataRow
        Return FromDataRow(OpenDataRowByGUIDCustomerLocationID(Connections, "*", GUIDCustomer, LocationID))
    End Function
    Public Shared Function OpenDataRowByGUIDCustomerLocationID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal LocationID As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDCustomerLocationIDQuery(Connections, Columns, GUIDCustomer, LocationID), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByGUIDCustomerLocationID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal LocationID As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDCustomerLocationIDQuery(Connections, Columns, GUIDCustomer, LocationID), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Finds a location by the pair of customer GUID and LocationID, each compared through
    ''' SQLIsEqualTo and joined with And.
    ''' </summary>
    Public Shared Function GetOpenByGUIDCustomerLocationIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String, ByVal LocationID As String) As String
        Return "Select " & Columns & " From [tbCustomerShip] Where [GUIDCustomer]" & SQLIsEqualTo(GUIDCustomer) & " And [LocationID]" & SQLIsEqualTo(LocationID) & ""
    End Function

    Public Overridable Property GUIDLocation As String
        Get
            ' ToAdodbGuid turns the Guid column value into a string. The leading "" & makes the
            ' result a String even when that helper returns Nothing.
            Return "" & ToAdodbGuid(m__Row("GUIDLocation"))
        End Get
        Set(ByVal Value As String)
            ' Writes go back through ToAdoDotNetGuid so the column keeps its Guid type;
            ' GUIDCustomer and GUIDTaxCategory use the same pair of helpers.
            m__Row("GUIDLocation") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property LocationID As String
        Get
            ' Concatenating with "" turns a DBNull column into an empty string rather than raising
            ' an error; every string getter below repeats this.
            Return "" & m__Row("LocationID")
        End Get
        Set(ByVal Value As String)
            ' Left caps the stored text at the column width: a 45-character value keeps its first
            ' 41 characters, and a Nothing value is stored as "" rather than DBNull.
            m__Row("LocationID") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property GUIDCustomer As String
        Get
            Return "" & ToAdodbGuid(m__Row("GUIDCustomer"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDCustomer") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property LocationName As String
        Get
            Return "" & m__Row("LocationName")
        End Get
        Set(ByVal Value As String)
            m__Row("LocationName") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Address1 As String
        Get
            Return "" & m__Row("Address1")
        End Get
        Set(ByVal Value As String)
            ' Address1 through Address4 and City all cap at 80 characters.
            m__Row("Address1") = Microsoft.VisualBasic.Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address2 As String
        Get
            Return "" & m__Row("Address2")
        End Get
        Set(ByVal Value As String)
            m__Row("Address2") = Microsoft.VisualBasic.Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address3 As String
        Get
            Return "" & m__Row("Address3")
        End Get
        Set(ByVal Value As String)
            m__Row("Address3") = Microsoft.VisualBasic.Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address4 As String
        Get
            Return "" & m__Row("Address4")
        End Get
        Set(ByVal Value As String)
            m__Row("Address4") = Microsoft.VisualBasic.Left(Value, 80)
        End Set
    End Property

    Public Overridable Property City As String
        Get
            Return "" & m__Row("City")
        End Get
        Set(ByVal Value As String)
            m__Row("City") = Microsoft.VisualBasic.Left(Value, 80)
        End Set
    End Property

    Public Overridable Property State As String
        Get
            Return "" & m__Row("State")
        End Get
        Set(ByVal Value As String)
            ' State caps at 40 characters, Zip below it at 30, and Country at 60.
            m__Row("State") = Microsoft.VisualBasic.Left(Value, 40)
        End Set
    End Property

    Public Overridable Property Zip As String
        Get
            Return "" & m__Row("Zip")
        End Get
        Set(ByVal Value As String)
            m__Row("Zip") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property Country As String
        Get
            Return "" & m__Row("Country")
        End Get
        Set(ByVal Value As String)
            m__Row("Country") = Microsoft.VisualBasic.Left(Value, 60)
        End Set
    End Property

    Public Overridable Property Attn As String
        Get
            Return "" & m__Row("Attn")
        End Get
        Set(ByVal Value As String)
            m__Row("Attn") = Microsoft.VisualBasic.Left(Value, 50)
        End Set
    End Property

    Public Overridable Property GUIDTaxCategory As String
        Get
            ' NewTable() gives GUIDTaxCategory no default, so on a fresh row this getter passes
            ' DBNull to ToAdodbGuid.
            Return "" & ToAdodbGuid(m__Row("GUIDTaxCategory"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDTaxCategory") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property Phone As String
        Get
            Return "" & m__Row("Phone")
        End Get
        Set(ByVal Value As String)
            ' Each number field (Phone, Fax, AltPhone, Mobile, Pager) caps at 30 characters, and
            ' each matching Desc field caps at 41.
            m__Row("Phone") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property PhoneDesc As String
        Get
            Return "" & m__Row("PhoneDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("PhoneDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Fax As String
        Get
            Return "" & m__Row("Fax")
        End Get
        Set(ByVal Value As String)
            m__Row("Fax") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property FaxDesc As String
        Get
            Return "" & m__Row("FaxDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("FaxDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Email As String
        Get
            Return "" & m__Row("Email")
        End Get
        Set(ByVal Value As String)
            ' Email allows 200 characters, the widest cap in this class.
            m__Row("Email") = Microsoft.VisualBasic.Left(Value, 200)
        End Set
    End Property

    Public Overridable Property EmailDesc As String
        Get
            Return "" & m__Row("EmailDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("EmailDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property AltPhone As String
        Get
            Return "" & m__Row("AltPhone")
        End Get
        Set(ByVal Value As String)
            m__Row("AltPhone") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property AltPhoneDesc As String
        Get
            Return "" & m__Row("AltPhoneDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("AltPhoneDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Mobile As String
        Get
            Return "" & m__Row("Mobile")
        End Get
        Set(ByVal Value As String)
            m__Row("Mobile") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property MobileDesc As String
        Get
            Return "" & m__Row("MobileDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("MobileDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Pager As String
        Get
            Return "" & m__Row("Pager")
        End Get
        Set(ByVal Value As String)
            m__Row("Pager") = Microsoft.VisualBasic.Left(Value, 30)
        End Set
    End Property

    Public Overridable Property PagerDesc As String
        Get
            Return "" & m__Row("PagerDesc")
        End Get
        Set(ByVal Value As String)
            m__Row("PagerDesc") = Microsoft.VisualBasic.Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Status As Object
        Get
            ' Status is typed Object rather than Boolean, so it returns whatever NothingIfNull
            ' gives for the column without conversion.
            Return NothingIfNull(m__Row("Status"))
        End Get
        Set(ByVal Value As Object)
            ' Writes pass through TableRow.BooleanOrEmpty, which also receives the table and
            ' column names.
            m__Row("Status") = TableRow.BooleanOrEmpty(Value, TABLE_NAME, "Status")
        End Set
    End Property

    Public Overridable Property [Default] As Boolean
        Get
            ' The Boolean return type converts whatever NothingIfNull gives, and Nothing converts
            ' to False. NewTable() sets this column's default to False.
            Return NothingIfNull(m__Row("Default"))
        End Get
        Set(ByVal Value As Boolean)
            m__Row("Default") = Value
        End Set
    End Property

    Public Overridable Property Comment As String
        Get
            Return "" & m__Row("Comment")
        End Get
        Set(ByVal Value As String)
            ' Stored as given, with no length cap.
            m__Row("Comment") = Value
        End Set
    End Property

    Public Overridable Property PopupNotes As Boolean
        Get
            ' Same Boolean conversion as Default; NewTable() also defaults this column to False.
            Return NothingIfNull(m__Row("PopupNotes"))
        End Get
        Set(ByVal Value As Boolean)
            m__Row("PopupNotes") = Value
        End Set
    End Property

    Public Overridable Property CreatedBy As String
        Get
            Return "" & m__Row("CreatedBy")
        End Get
        Set(ByVal Value As String)
            ' CreatedBy and UpdatedBy keep at most 3 characters, so "ABCD" is stored as "ABC".
            m__Row("CreatedBy") = Microsoft.VisualBasic.Left(Value, 3)
        End Set
    End Property

    Public Overridable Property CreatedDate As Object
        Get
            ' The date properties are typed Object: reads go through NothingIfNull and writes
            ' through TableRow.DateOrEmpty, which also receives the table and column names.
            Return NothingIfNull(m__Row("CreatedDate"))
        End Get
        Set(ByVal Value As Object)
            m__Row("CreatedDate") = TableRow.DateOrEmpty(Value, TABLE_NAME, "CreatedDate")
        End Set
    End Property

    Public Overridable Property UpdatedBy As String
        Get
            Return "" & m__Row("UpdatedBy")
        End Get
        Set(ByVal Value As String)
            m__Row("UpdatedBy") = Microsoft.VisualBasic.Left(Value, 3)
        End Set
    End Property

    Public Overridable Property UpdatedDate As Object
        Get
            Return NothingIfNull(m__Row("UpdatedDate"))
        End Get
        Set(ByVal Value As Object)
            ' Same conversion as CreatedDate, with this column's name passed for the label.
            m__Row("UpdatedDate") = TableRow.DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property
End Class

End Namespace
