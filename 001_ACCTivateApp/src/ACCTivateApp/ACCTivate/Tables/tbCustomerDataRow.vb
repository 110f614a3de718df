' Wraps one row of the tbCustomer table in a typed object and builds the SQL text used to read
' that table. NewTable defines the in-memory column schema, or fetches an empty copy from the
' database. The constructors either attach a new row to such a table or wrap an existing row. The
' Open* functions join a column list and a key filter into a SELECT and pass it to Connections,
' getting back a DataRow or DataTable. Properties read and write m__Row directly, so edits stay in
' the DataRow until GenerateUpdateStatement or its shared variants turn it into a SqlCommand keyed
' on GUIDCustomer.
Imports System.Data.SqlClient


Namespace ACCTivateApp.ACCTivate.Tables

''' <summary>
''' Typed view over a single DataRow held in the inherited m__Row. Each property reads and writes
''' that row, so several wrappers built on the same DataRow see each other's edits.
''' </summary>
Public Class tbCustomerDataRow
    Inherits TableRow

    ''' <summary>
    ''' Bracketed column list that can be passed as the Columns argument of the query builders
    ''' instead of "*". It omits Comment, which NewTable does define, so rows loaded with this list
    ''' have no Comment column and the Comment property must not be used on them.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDCustomer], [CustListID], [CustId], [GUIDParent], [Method], [GUIDCustomerType], [CompanyName], [Name], [Salutation], [FirstName], [MiddleName], [LastName], [Suffix], [Address], [Address2], [Address3], [Address4], [City], [State], [Zip], [Country], [Phone], [PhoneDesc], [Fax], [FaxDesc], [Email], [EmailDesc], [AltPhone], [AltPhoneDesc], [Mobile], [MobileDesc], [Pager], [PagerDesc], [GUIDSalesperson], [GUIDTaxCode], [StateSalesTaxId], [TaxIncluded], [GUIDTerms], [LocationId], [CreditLimit], [CreditHold], [PreferredPaymentMethod], [Status], [CCNumber], [CCDisplayNumber], [CCExpMonth], [CCExpYear], [CCName], [CCAddress], [CCPostalCode], [AccountNumber], [PopupNotes], [GUIDCurrency], [SyncAsGUIDCustomer], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate]"
    ''' <summary>
    ''' Used both as the DataTable name and as the SQL table name handed to SQLModifyGenerator and
    ''' to the *OrEmpty helpers.
    ''' </summary>
    Private Const TABLE_NAME As String = "tbCustomer"

    ''' <summary>
    ''' Builds the schema entirely in memory, without touching the database. Only GUIDCustomer,
    ''' CustId, TaxIncluded, CreditHold and PopupNotes get defaults. Every other column starts as
    ''' DBNull in a new row, which the getters below turn into "" or the result of NothingIfNull.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As New DataTable(TABLE_NAME)

        Table.Columns.Add("GUIDCustomer", GetType(System.Guid))
        ' A new row therefore starts with an empty GUID as its key rather than DBNull, and that
        ' empty GUID is what GenerateUpdateStatement would filter on until GUIDCustomer is set.
        Table.Columns("GUIDCustomer").DefaultValue = System.Guid.Empty
        Table.Columns.Add("CustListID", GetType(Integer))
        Table.Columns.Add("CustId", GetType(String))
        ' Default of "" keeps CustId non-null in new rows, unlike the other string columns.
        Table.Columns("CustId").DefaultValue = ""
        Table.Columns.Add("GUIDParent", GetType(System.Guid))
        Table.Columns.Add("Method", GetType(Integer))
        Table.Columns.Add("GUIDCustomerType", GetType(System.Guid))
        Table.Columns.Add("CompanyName", GetType(String))
        Table.Columns.Add("Name", GetType(String))
        Table.Columns.Add("Salutation", GetType(String))
        Table.Columns.Add("FirstName", GetType(String))
        Table.Columns.Add("MiddleName", GetType(String))
        Table.Columns.Add("LastName", GetType(String))
        Table.Columns.Add("Suffix", GetType(String))
        Table.Columns.Add("Address", GetType(String))
        Table.Columns.Add("Address2", GetType(String))
        Table.Columns.Add("Address3", GetType(String))
        Table.Columns.Add("Address4", GetType(String))
        Table.Columns.Add("City", GetType(String))
        Table.Columns.Add("State", GetType(String))
        Table.Columns.Add("Zip", GetType(String))
        Table.Columns.Add("Country", GetType(String))
        Table.Columns.Add("Phone", GetType(String))
        Table.Columns.Add("PhoneDesc", GetType(String))
        Table.Columns.Add("Fax", GetType(String))
        Table.Columns.Add("FaxDesc", GetType(String))
        Table.Columns.Add("Email", GetType(String))
        Table.Columns.Add("EmailDesc", GetType(String))
        Table.Columns.Add("AltPhone", GetType(String))
        Table.Columns.Add("AltPhoneDesc", GetType(String))
        Table.Columns.Add("Mobile", GetType(String))
        Table.Columns.Add("MobileDesc", GetType(String))
        Table.Columns.Add("Pager", GetType(String))
        Table.Columns.Add("PagerDesc", GetType(String))
        Table.Columns.Add("GUIDSalesperson", GetType(System.Guid))
        Table.Columns.Add("GUIDTaxCode", GetType(System.Guid))
        Table.Columns.Add("StateSalesTaxId", GetType(String))
        Table.Columns.Add("TaxIncluded", GetType(Boolean))
        ' The three Boolean flags with defaults start False, so their Boolean getters read a real
        ' value on a fresh row. Status gets no default and stays DBNull.
        Table.Columns("TaxIncluded").DefaultValue = False
        Table.Columns.Add("GUIDTerms", GetType(System.Guid))
        Table.Columns.Add("LocationId", GetType(String))
        Table.Columns.Add("CreditLimit", GetType(Decimal))
        Table.Columns.Add("CreditHold", GetType(Boolean))
        Table.Columns("CreditHold").DefaultValue = False
        Table.Columns.Add("PreferredPaymentMethod", GetType(System.Guid))
        Table.Columns.Add("Status", GetType(Boolean))
        Table.Columns.Add("CCNumber", GetType(String))
        Table.Columns.Add("CCDisplayNumber", GetType(String))
        Table.Columns.Add("CCExpMonth", GetType(Integer))
        Table.Columns.Add("CCExpYear", GetType(Integer))
        Table.Columns.Add("CCName", GetType(String))
        Table.Columns.Add("CCAddress", GetType(String))
        Table.Columns.Add("CCPostalCode", GetType(String))
        Table.Columns.Add("AccountNumber", GetType(String))
        ' Comment sits here in the schema but is absent from SmallColumns, so its position differs
        ' between the two lists.
        Table.Columns.Add("Comment", GetType(String))
        Table.Columns.Add("PopupNotes", GetType(Boolean))
        Table.Columns("PopupNotes").DefaultValue = False
        Table.Columns.Add("GUIDCurrency", GetType(System.Guid))
        Table.Columns.Add("SyncAsGUIDCustomer", GetType(System.Guid))
        Table.Columns.Add("CreatedBy", GetType(String))
        Table.Columns.Add("CreatedDate", GetType(DateTime))
        Table.Columns.Add("UpdatedBy", GetType(String))
        Table.Columns.Add("UpdatedDate", GetType(DateTime))

        Return Table
    End Function

    ''' <summary>
    ''' The WHERE 1 = 0 filter matches no rows, so only the column schema comes back from the
    ''' server. This gives a table shaped like the live tbCustomer rather than the hand-built one
    ''' above.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbCustomer] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Creates a standalone row with its own private table from NewTable(). Adding the row to that
    ''' table puts it in the Added state and applies the column defaults.
    ''' </summary>
    Public Sub New()
        Dim Table As DataTable = tbCustomerDataRow.NewTable()

        ' NewRow only creates a detached row with the schema. The Rows.Add on the next line
        ' attaches it, so later Table.Rows iteration includes it.
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The row follows the caller's table schema, for example one from NewTable(Session), and is
    ''' appended to that table at once. Every wrapper created this way adds one row to Table.Rows.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps the given row as is, without adding it anywhere. Property setters write straight into
    ''' the caller's DataRow and its table.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' Delegates to SQLModifyGenerator with this wrapper and a WHERE fragment built from the row's
    ''' current GUIDCustomer value read by GetDataRowValue. AcceptChanges is passed through
    ''' unchanged.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDCustomer]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDCustomer")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared counterpart of GenerateUpdateStatement for a bare DataRow. The parameter is named
    ''' m__Row but is the argument, not an instance field, since a Shared method has no instance.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDCustomer]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDCustomer")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Appends one command per row in Table.Rows order, skipping rows for which the generator
    ''' returns Nothing. Statements must already exist, and an empty table adds nothing.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As System.Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each m__Row As DataRow In Table.Rows
            Dim Stmt As SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            ' The Nothing check keeps the list free of null entries, so callers can run every
            ' element without testing it.
            If Stmt IsNot Nothing Then Statements.Add(Stmt)
        Next
    End Sub

    ''' <summary>
    ''' Wraps each row without copying, so edits made through the collection land in Table. An empty
    ''' table yields an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbCustomerDataRow)
        Dim Collection As New ObjectModel.ObservableCollection(Of tbCustomerDataRow)

        For Each Row As DataRow In Table.Rows
            Collection.Add(New tbCustomerDataRow(Row))
        Next

        Return Collection
    End Function

    ''' <summary>
    ''' Passes Nothing through as Nothing, so the Open* wrappers return Nothing instead of a wrapper
    ''' around a missing row.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbCustomerDataRow
        Dim Result As tbCustomerDataRow

        If Row Is Nothing Then
            Result = Nothing
        Else
            Result = New tbCustomerDataRow(Row)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Only builds a new in-memory row through New() and stamps the key on it. Nothing is read from
    ''' the database here; OpenByGUIDCustomer is the loading path.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDCustomer As String)
        Me.New()

        ' Goes through the GUIDCustomer property setter, so the string is converted by
        ' ToAdoDotNetGuid before it is stored.
        Me.GUIDCustomer = GUIDCustomer
    End Sub

    ''' <summary>
    ''' Selects every column, then wraps the first row returned by ReturnDataRow, or returns Nothing
    ''' if that call yields Nothing.
    ''' </summary>
    Public Shared Function OpenByGUIDCustomer(ByVal Connections As Connections, ByVal GUIDCustomer As String) As tbCustomerDataRow
        Return FromDataRow(OpenDataRowByGUIDCustomer(Connections, "*", GUIDCustomer))
    End Function

    ''' <summary>
    ''' Columns is spliced into the SELECT as given, so it can be "*", SmallColumns or any bracketed
    ''' subset. Properties whose column was not selected cannot be used on the result.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDCustomer(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDCustomerQuery(Connections, Columns, GUIDCustomer), TABLE_NAME)
    End Function

    ''' <summary>
    ''' Same query as OpenDataRowByGUIDCustomer but keeps every matching row as a table.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDCustomer(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDCustomerQuery(Connections, Columns, GUIDCustomer), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Builds "Select &lt;Columns&gt; From [tbCustomer] Where [GUIDCustomer]" followed by whatever
    ''' SQLIsEqualTo returns for the key. Connections takes no part in the text.
    ''' </summary>
    Public Shared Function GetOpenByGUIDCustomerQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String) As String
        GetOpenByGUIDCustomerQuery = "Select " + Columns + " From [tbCustomer] Where [GUIDCustomer]" + SQLIsEqualTo(GUIDCustomer) & ""
    End Function

    ''' <summary>
    ''' CustListID is typed Object, so the caller's value reaches SQLIsEqualTo unconverted.
    ''' </summary>
    Public Shared Function OpenDataTableByCustListID(ByVal Connections As Connections, ByVal Columns As String, ByVal CustListID As Object) As DataTable
        Return Connections.ReturnDataTable(GetOpenByCustListIDQuery(Connections, Columns, CustListID), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Same pattern as the GUIDCustomer query, filtered on [CustListID].
    ''' </summary>
    Public Shared Function GetOpenByCustListIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal CustListID As Object) As String
        GetOpenByCustListIDQuery = "Select " + Columns + " From [tbCustomer] Where [CustListID]" + SQLIsEqualTo(CustListID) & ""
    End Function

    ''' <summary>
    ''' Returns a table rather than a single row, since the filter is only on CustID.
    ''' </summary>
    Public Shared Function OpenDataTableByCustID(ByVal Connections As Connections, ByVal Columns As String, ByVal CustId As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByCustIDQuery(Connections, Columns, CustId), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Filters on [CustID], written with a capital D, against the CustId column.
    ''' </summary>
    Public Shared Function GetOpenByCustIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal CustId As String) As String
        GetOpenByCustIDQuery = "Select " + Columns + " From [tbCustomer] Where [CustID]" + SQLIsEqualTo(CustId) & ""
    End Function

    ''' <summary>
    ''' Looks up a customer by the pair of parent GUID and CustId, selecting all columns. Returns
    ''' Nothing when no row comes back.
    ''' </summary>
    Public Shared Function OpenByGUIDParentCustID(ByVal Connections As Connections, ByVal GUIDParent As String, ByVal CustId As String) As tbCustomerDataRow
        Return FromDataRow(OpenDataRowByGUIDParentCustID(Connections, "*", GUIDParent, CustId))
    End Function

    ''' <summary>
    ''' Single-row form of the parent plus CustId lookup, with the caller choosing the columns.
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDParentCustID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDParent As String, ByVal CustId As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDParentCustIDQuery(Connections, Columns, GUIDParent, CustId), TABLE_NAME)
    End Function

    ''' <summary>
    ''' Table form of the same two-key lookup.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDParentCustID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDParent As String, ByVal CustId As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDParentCustIDQuery(Connections, Columns, GUIDParent, CustId), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Both conditions are joined with And, so a row must match the parent GUID and the CustID to
    ''' be returned.
    ''' </summary>
    Public Shared Function GetOpenByGUIDParentCustIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDParent As String, ByVal CustId As String) As String
        GetOpenByGUIDParentCustIDQuery = "Select " + Columns + " From [tbCustomer] Where [GUIDParent]" + SQLIsEqualTo(GUIDParent) + " And [CustID]" + SQLIsEqualTo(CustId) & ""
    End Function

    ''' <summary>
    ''' Returns every customer under one parent, with the caller's column list.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDParent(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDParent As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDParentQuery(Connections, Columns, GUIDParent), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Single-condition filter on [GUIDParent], built the same way as the other query strings.
    ''' </summary>
    Public Shared Function GetOpenByGUIDParentQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDParent As String) As String
        GetOpenByGUIDParentQuery = "Select " + Columns + " From [tbCustomer] Where [GUIDParent]" + SQLIsEqualTo(GUIDParent) & ""
    End Function

    ''' <summary>
    ''' GUID columns are exposed as strings. The getter passes the stored value through ToAdodbGuid,
    ''' and the setter turns the string back into the stored form with ToAdoDotNetGuid.
    ''' </summary>
    Public Overridable Property GUIDCustomer() As String

        Get
            ' Prefixing "" with & turns a Nothing result into an empty string, so this getter
            ' never returns Nothing.
            Return "" & ToAdodbGuid(m__Row("GUIDCustomer"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDCustomer") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    ''' <summary>
    ''' Number-like columns are exposed as Object so an unset value can be represented. The getter
    ''' unwraps through NothingIfNull, and the setter validates through NumericOrEmpty, which also
    ''' receives the table and column name.
    ''' </summary>
    Public Overridable Property CustListID As Object

        Get
            Return NothingIfNull(m__Row("CustListID"))
        End Get

        Set(ByVal Value As Object)
            m__Row("CustListID") = NumericOrEmpty(Value, TABLE_NAME, "CustListID")
        End Set
    End Property

    Public Overridable Property CustId() As String

        Get
            ' VB's & treats DBNull as an empty string, so a null CustId reads as "" rather than
            ' throwing.
            Return "" & m__Row("CustId")
        End Get

        Set(ByVal Value As String)
            ' Left keeps at most the first 20 characters, so a 25-character value is stored as its
            ' first 20. Every string setter in this class except Comment trims this way, each to
            ' its own width.
            m__Row("CustId") = Left(Value, 20)
        End Set
    End Property

    Public Overridable Property GUIDParent() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDParent"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDParent") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property Method As Object

        Get
            Return NothingIfNull(m__Row("Method"))
        End Get

        Set(ByVal Value As Object)
            m__Row("Method") = NumericOrEmpty(Value, TABLE_NAME, "Method")
        End Set
    End Property

    Public Overridable Property GUIDCustomerType() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDCustomerType"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDCustomerType") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property CompanyName() As String

        Get
            Return "" & m__Row("CompanyName")
        End Get

        Set(ByVal Value As String)
            m__Row("CompanyName") = Left(Value, 60)
        End Set
    End Property

    Public Overridable Property Name() As String

        Get
            Return "" & m__Row("Name")
        End Get

        Set(ByVal Value As String)
            ' Name allows 209 characters, far more than the separate first, middle and last name
            ' fields at 40 each.
            m__Row("Name") = Left(Value, 209)
        End Set
    End Property

    Public Overridable Property Salutation() As String

        Get
            Return "" & m__Row("Salutation")
        End Get

        Set(ByVal Value As String)
            m__Row("Salutation") = Left(Value, 15)
        End Set
    End Property

    Public Overridable Property FirstName() As String

        Get
            Return "" & m__Row("FirstName")
        End Get

        Set(ByVal Value As String)
            m__Row("FirstName") = Left(Value, 40)
        End Set
    End Property

    Public Overridable Property MiddleName() As String

        Get
            Return "" & m__Row("MiddleName")
        End Get

        Set(ByVal Value As String)
            m__Row("MiddleName") = Left(Value, 40)
        End Set
    End Property

    Public Overridable Property LastName() As String

        Get
            Return "" & m__Row("LastName")
        End Get

        Set(ByVal Value As String)
            m__Row("LastName") = Left(Value, 40)
        End Set
    End Property

    Public Overridable Property Suffix() As String

        Get
            Return "" & m__Row("Suffix")
        End Get

        Set(ByVal Value As String)
            m__Row("Suffix") = Left(Value, 10)
        End Set
    End Property

    Public Overridable Property Address() As String

        Get
            Return "" & m__Row("Address")
        End Get

        Set(ByVal Value As String)
            m__Row("Address") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address2() As String

        Get
            Return "" & m__Row("Address2")
        End Get

        Set(ByVal Value As String)
            m__Row("Address2") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address3() As String

        Get
            Return "" & m__Row("Address3")
        End Get

        Set(ByVal Value As String)
            m__Row("Address3") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property Address4() As String

        Get
            Return "" & m__Row("Address4")
        End Get

        Set(ByVal Value As String)
            m__Row("Address4") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property City() As String

        Get
            Return "" & m__Row("City")
        End Get

        Set(ByVal Value As String)
            m__Row("City") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property State() As String

        Get
            Return "" & m__Row("State")
        End Get

        Set(ByVal Value As String)
            m__Row("State") = Left(Value, 40)
        End Set
    End Property

    Public Overridable Property Zip() As String

        Get
            Return "" & m__Row("Zip")
        End Get

        Set(ByVal Value As String)
            m__Row("Zip") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property Country() As String

        Get
            Return "" & m__Row("Country")
        End Get

        Set(ByVal Value As String)
            m__Row("Country") = Left(Value, 60)
        End Set
    End Property

    Public Overridable Property Phone() As String

        Get
            Return "" & m__Row("Phone")
        End Get

        Set(ByVal Value As String)
            m__Row("Phone") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property PhoneDesc() As String

        Get
            Return "" & m__Row("PhoneDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("PhoneDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Fax() As String

        Get
            Return "" & m__Row("Fax")
        End Get

        Set(ByVal Value As String)
            m__Row("Fax") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property FaxDesc() As String

        Get
            Return "" & m__Row("FaxDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("FaxDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Email() As String

        Get
            Return "" & m__Row("Email")
        End Get

        Set(ByVal Value As String)
            m__Row("Email") = Left(Value, 200)
        End Set
    End Property

    Public Overridable Property EmailDesc() As String

        Get
            Return "" & m__Row("EmailDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("EmailDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property AltPhone() As String

        Get
            Return "" & m__Row("AltPhone")
        End Get

        Set(ByVal Value As String)
            m__Row("AltPhone") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property AltPhoneDesc() As String

        Get
            Return "" & m__Row("AltPhoneDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("AltPhoneDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Mobile() As String

        Get
            Return "" & m__Row("Mobile")
        End Get

        Set(ByVal Value As String)
            m__Row("Mobile") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property MobileDesc() As String

        Get
            Return "" & m__Row("MobileDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("MobileDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property Pager() As String

        Get
            Return "" & m__Row("Pager")
        End Get

        Set(ByVal Value As String)
            m__Row("Pager") = Left(Value, 30)
        End Set
    End Property

    Public Overridable Property PagerDesc() As String

        Get
            Return "" & m__Row("PagerDesc")
        End Get

        Set(ByVal Value As String)
            m__Row("PagerDesc") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property GUIDSalesperson() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDSalesperson"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDSalesperson") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property GUIDTaxCode() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDTaxCode"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDTaxCode") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property StateSalesTaxId() As String

        Get
            Return "" & m__Row("StateSalesTaxId")
        End Get

        Set(ByVal Value As String)
            m__Row("StateSalesTaxId") = Left(Value, 15)
        End Set
    End Property

    ''' <summary>
    ''' The Boolean flags TaxIncluded, CreditHold and PopupNotes take a plain Boolean on set. On
    ''' get, the Object from NothingIfNull is narrowed by VB conversion, so a Nothing result would
    ''' read as False.
    ''' </summary>
    Public Overridable Property TaxIncluded() As Boolean

        Get
            Return NothingIfNull(m__Row("TaxIncluded"))
        End Get

        Set(ByVal Value As Boolean)
            m__Row("TaxIncluded") = Value
        End Set
    End Property

    Public Overridable Property GUIDTerms() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDTerms"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDTerms") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property LocationId() As String

        Get
            Return "" & m__Row("LocationId")
        End Get

        Set(ByVal Value As String)
            m__Row("LocationId") = Left(Value, 41)
        End Set
    End Property

    ''' <summary>
    ''' CreditLimit is a Decimal column but is exposed as Object, so an empty limit can be told
    ''' apart from zero.
    ''' </summary>
    Public Overridable Property CreditLimit As Object

        Get
            Return NothingIfNull(m__Row("CreditLimit"))
        End Get

        Set(ByVal Value As Object)
            m__Row("CreditLimit") = NumericOrEmpty(Value, TABLE_NAME, "CreditLimit")
        End Set
    End Property

    Public Overridable Property CreditHold() As Boolean

        Get
            Return NothingIfNull(m__Row("CreditHold"))
        End Get

        Set(ByVal Value As Boolean)
            m__Row("CreditHold") = Value
        End Set
    End Property

    Public Overridable Property PreferredPaymentMethod() As String

        Get
            Return "" & ToAdodbGuid(m__Row("PreferredPaymentMethod"))
        End Get

        Set(ByVal Value As String)
            m__Row("PreferredPaymentMethod") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other flags, Status is typed Object and has no default in NewTable, so a fresh
    ''' row holds DBNull. Its getter can therefore yield the NothingIfNull result for null, not just
    ''' True or False.
    ''' </summary>
    Public Overridable Property Status As Object

        Get
            Return NothingIfNull(m__Row("Status"))
        End Get

        Set(ByVal Value As Object)
            ' BooleanOrEmpty handles the incoming Object, with the table and column name passed
            ' alongside the value as the numeric and date setters do.
            m__Row("Status") = BooleanOrEmpty(Value, TABLE_NAME, "Status")
        End Set
    End Property

    Public Overridable Property CCNumber() As String

        Get
            Return "" & m__Row("CCNumber")
        End Get

        Set(ByVal Value As String)
            ' Stored up to 64 characters, while CCDisplayNumber below keeps up to 25.
            m__Row("CCNumber") = Left(Value, 64)
        End Set
    End Property

    Public Overridable Property CCDisplayNumber() As String

        Get
            Return "" & m__Row("CCDisplayNumber")
        End Get

        Set(ByVal Value As String)
            m__Row("CCDisplayNumber") = Left(Value, 25)
        End Set
    End Property

    Public Overridable Property CCExpMonth As Object

        Get
            Return NothingIfNull(m__Row("CCExpMonth"))
        End Get

        Set(ByVal Value As Object)
            ' Month and year are kept as separate Integer columns, each validated on its own by
            ' NumericOrEmpty. Nothing here checks that they form a valid date.
            m__Row("CCExpMonth") = NumericOrEmpty(Value, TABLE_NAME, "CCExpMonth")
        End Set
    End Property

    Public Overridable Property CCExpYear As Object

        Get
            Return NothingIfNull(m__Row("CCExpYear"))
        End Get

        Set(ByVal Value As Object)
            m__Row("CCExpYear") = NumericOrEmpty(Value, TABLE_NAME, "CCExpYear")
        End Set
    End Property

    Public Overridable Property CCName() As String

        Get
            Return "" & m__Row("CCName")
        End Get

        Set(ByVal Value As String)
            m__Row("CCName") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property CCAddress() As String

        Get
            Return "" & m__Row("CCAddress")
        End Get

        Set(ByVal Value As String)
            m__Row("CCAddress") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property CCPostalCode() As String

        Get
            Return "" & m__Row("CCPostalCode")
        End Get

        Set(ByVal Value As String)
            m__Row("CCPostalCode") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property AccountNumber() As String

        Get
            Return "" & m__Row("AccountNumber")
        End Get

        Set(ByVal Value As String)
            m__Row("AccountNumber") = Left(Value, 99)
        End Set
    End Property

    ''' <summary>
    ''' Comment is the only string property whose setter stores the value without truncating it. It
    ''' needs a Comment column in the row, which SmallColumns-based loads lack, and the DataRow
    ''' indexer throws for a missing column.
    ''' </summary>
    Public Overridable Property Comment() As String

        Get
            Return "" & m__Row("Comment")
        End Get

        Set(ByVal Value As String)
            m__Row("Comment") = Value
        End Set
    End Property

    Public Overridable Property PopupNotes() As Boolean

        Get
            Return NothingIfNull(m__Row("PopupNotes"))
        End Get

        Set(ByVal Value As Boolean)
            m__Row("PopupNotes") = Value
        End Set
    End Property

    Public Overridable Property GUIDCurrency() As String

        Get
            Return "" & ToAdodbGuid(m__Row("GUIDCurrency"))
        End Get

        Set(ByVal Value As String)
            m__Row("GUIDCurrency") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    ''' <summary>
    ''' Another customer GUID kept as a string through the same conversion pair as GUIDCustomer.
    ''' </summary>
    Public Overridable Property SyncAsGUIDCustomer() As String

        Get
            Return "" & ToAdodbGuid(m__Row("SyncAsGUIDCustomer"))
        End Get

        Set(ByVal Value As String)
            m__Row("SyncAsGUIDCustomer") = ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property CreatedBy() As String

        Get
            Return "" & m__Row("CreatedBy")
        End Get

        Set(ByVal Value As String)
            ' Only the first three characters are kept, so "ABCD" is stored as "ABC". UpdatedBy
            ' follows the same rule.
            m__Row("CreatedBy") = Left(Value, 3)
        End Set
    End Property

    ''' <summary>
    ''' Date columns are exposed as Object. Setting passes through DateOrEmpty, and reading returns
    ''' the NothingIfNull result, so an unset date is not forced to a placeholder DateTime.
    ''' </summary>
    Public Overridable Property CreatedDate As Object

        Get
            Return NothingIfNull(m__Row("CreatedDate"))
        End Get

        Set(ByVal Value As Object)
            m__Row("CreatedDate") = DateOrEmpty(Value, TABLE_NAME, "CreatedDate")
        End Set
    End Property

    Public Overridable Property UpdatedBy() As String

        Get
            Return "" & m__Row("UpdatedBy")
        End Get

        Set(ByVal Value As String)
            m__Row("UpdatedBy") = Left(Value, 3)
        End Set
    End Property

    Public Overridable Property UpdatedDate As Object

        Get
            Return NothingIfNull(m__Row("UpdatedDate"))
        End Get

        Set(ByVal Value As Object)
            ' Nothing here stamps UpdatedDate when other properties change, so callers set it
            ' themselves before generating the update.
            m__Row("UpdatedDate") = DateOrEmpty(Value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property

End Class

End Namespace
