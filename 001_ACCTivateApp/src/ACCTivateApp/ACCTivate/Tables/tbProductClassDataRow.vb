' Wraps one row of tbProductClass so callers can read and write its columns as typed properties,
' capping string lengths on write and converting GUID columns through the inherited helpers. A row
' comes from a detached table built in memory by NewTable, from a table the caller supplies, or
' from the database through the Open methods. The Open methods build a SELECT with a
' GetOpen...Query function and pass it to Connections. Edits go straight into the inherited m__Row
' field, and so into its DataTable. They stay there until GenerateUpdateStatement or its shared
' variants turn them into SqlCommand objects keyed on GUIDProductClass.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel

' This class is generated.  To add a method to this class create a partial class with same name and namespace.
' Then add the methods you want in the partial class. They WILL survive being regenerated.

Namespace ACCTivateApp.ACCTivate.Tables

    ''' <summary>
    ''' Represents a Class
    ''' </summary>
    ''' <remarks>Generated from table tbProductClass Definition</remarks>
    Public Class tbProductClassDataRow : Inherits TableRow

        ' Used as the SELECT clause by us and other modules that need to query this table
        Public Const SmallColumns As String = "" & _
                  "[GUIDProductClass], " & _
                  "[ItemListID], " & _
                  "[ProductClassID], " & _
                  "[Description], " & _
                  "[GUIDSalesAccount], " & _
                  "[GUIDReturnsAccount], " & _
                  "[GUIDTradeDiscountAccount], " & _
                  "[GUIDCGSAccount], " & _
                  "[Active], " & _
                  "[GUIDCGSAdjAccount], " & _
                  "[GUIDClass]"

        ''' <summary>
        ''' Names every DataTable this class creates and is passed to SQLModifyGenerator, but the
        ''' SELECT strings below spell [tbProductClass] out themselves, so a rename must change both
        ''' places.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbProductClass"

        ' Returns a table of the structure matching this table. Used when building tables of this
        ' type that are intended not to represent the records in the table of this type.
        Public Shared Function NewTable() As DataTable
            ' The table name is set so that tables built here match the ones returned by
            ' Connections for this table.
            Dim T As New DataTable(TABLE_NAME)

            T.Columns.Add("GUIDProductClass", GetType(Guid))
            ' Only the key and Active get defaults, so a fresh row holds Guid.Empty as its key
            ' while the other GUID columns stay DBNull until set.
            T.Columns("GUIDProductClass").DefaultValue = Guid.Empty
            T.Columns.Add("ItemListID", GetType(String))
            T.Columns.Add("ProductClassID", GetType(String))
            T.Columns.Add("Description", GetType(String))
            T.Columns.Add("GUIDSalesAccount", GetType(Guid))
            T.Columns.Add("GUIDReturnsAccount", GetType(Guid))
            T.Columns.Add("GUIDTradeDiscountAccount", GetType(Guid))
            T.Columns.Add("GUIDCGSAccount", GetType(Guid))
            T.Columns.Add("Active", GetType(Boolean))
            ' A new row reads False for Active instead of DBNull, which keeps the Boolean property
            ' readable before any value is assigned.
            T.Columns("Active").DefaultValue = False
            T.Columns.Add("GUIDCGSAdjAccount", GetType(Guid))
            T.Columns.Add("GUIDClass", GetType(Guid))

            Return T
        End Function

        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            ' The WHERE 1 = 0 condition matches no row, so the call returns the database's own
            ' column schema with zero records instead of the hand-built one above.
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbProductClass] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ' Creates a new row with a new RowID. The row is attached to a table of the structure
        ' of this table. The row is appended to the tabele.
        Public Sub New()
            ' The row is added to its table at once, so it is in the Added state and is treated as
            ' a new record when update statements are generated.
            Dim T As DataTable = NewTable()
            m__Row = T.NewRow
            T.Rows.Add(m__Row)
        End Sub

        ' Creates a new row from the given table. The row is appended to that table.
        Public Sub New(ByVal Table As DataTable)
            ' The caller's table must have this table's columns, since the properties index m__Row
            ' by column name and fail on a missing one.
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ' Represents an existing row.
        Public Sub New(ByVal Row As DataRow)
            ' No copy is made; property writes change the caller's DataRow itself.
            m__Row = Row
        End Sub

        Public Overrides Function GenerateUpdateStatement(ByVal Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' The WHERE clause compares the key column to the row's current GUIDProductClass
            ' value, so changing the key before generating the statement targets the new key, not
            ' the stored one.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDProductClass]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDProductClass")), AcceptChanges)
        End Function

        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, ByVal Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' Same as GenerateUpdateStatement but works on a bare DataRow, so tables loaded
            ' without wrappers can still be saved.
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDProductClass]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDProductClass")), AcceptChanges)
        End Function

        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, ByVal Optional AcceptChanges As Boolean = False)
            Dim R As DataRow
            ' Rows are visited in table order and their commands are appended to Statements in
            ' that order.
            For Each R In Table.Rows
                Dim SQL As SqlClient.SqlCommand = GenerateUpdateStatementForRow(R, AcceptChanges)
                ' A row for which Generate returns Nothing adds no entry, so Statements can end up
                ' shorter than the row count.
                If SQL IsNot Nothing Then Statements.Add(SQL)
            Next
        End Sub

        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbProductClassDataRow)
            Dim C As New ObservableCollection(Of tbProductClassDataRow)
            Dim R As DataRow
            ' Each wrapper refers to the table's own row, so edits made through the collection
            ' show up in Table and in later update statements.
            For Each R In Table.Rows
                C.Add(New tbProductClassDataRow(R))
            Next
            Return C
        End Function

        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbProductClassDataRow
            ' Lets the Open methods return Nothing when the lookup gives no row, instead of a
            ' wrapper around a null row.
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New tbProductClassDataRow(Row)
            End If
        End Function

        ' Represents a new row
        Public Sub New(ByVal Connections As Connections, ByVal GUIDProductClass As String)
            Me.New()
            ' Sets the key through the property so the string is converted by ToAdoDotNetGuid
            ' before it is stored.
            Me.GUIDProductClass = GUIDProductClass
        End Sub

        ' This method opens a specific record from the database and returns an instance
        Public Shared Function OpenByGUIDProductClass(ByVal Connections As Connections, ByVal GUIDProductClass As String) As tbProductClassDataRow
            ' Passes "*" so the wrapper gets every column; callers wanting fewer columns can use
            ' the DataRow or DataTable variants with SmallColumns.
            Return FromDataRow(OpenDataRowByGUIDProductClass(Connections, "*", GUIDProductClass))
        End Function

        ' This method opens a specific record from the database and returns a datarow
        Public Shared Function OpenDataRowByGUIDProductClass(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProductClass As String) As DataRow
            ' Columns goes into the SELECT unchanged, so it must be a valid column list such as
            ' SmallColumns or "*".
            Return Connections.ReturnDataRow(GetOpenByGUIDProductClassQuery(Connections, Columns, GUIDProductClass), TABLE_NAME)
        End Function

        ' This method opens a specific record from the database and returns a table
        Public Shared Function OpenDataTableByGUIDProductClass(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProductClass As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDProductClassQuery(Connections, Columns, GUIDProductClass), TABLE_NAME, False)
        End Function

        ' Returns a SQL statement string to fetch a specific record
        Public Shared Function GetOpenByGUIDProductClassQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDProductClass As String) As String
            ' The empty-string tail adds nothing; the query ends with the comparison produced by
            ' SQLIsEqualTo for the given key.
            Return "Select " & Columns & " From [tbProductClass] Where [GUIDProductClass]" & TableRow.SQLIsEqualTo(GUIDProductClass) & ""
        End Function

        Public Shared Function OpenByProductClassID(ByVal Connections As Connections, ByVal ProductClassID As String) As tbProductClassDataRow
            Return FromDataRow(OpenDataRowByProductClassID(Connections, "*", ProductClassID))
        End Function

        Public Shared Function OpenDataRowByProductClassID(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductClassID As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByProductClassIDQuery(Connections, Columns, ProductClassID), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByProductClassID(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductClassID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByProductClassIDQuery(Connections, Columns, ProductClassID), TABLE_NAME, False)
        End Function

        ' Returns a SQL statement string to fetch a specific record
        Public Shared Function GetOpenByProductClassIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductClassID As String) As String
            ' Filters on ProductClassID instead of the GUID key; values longer than 8 characters
            ' can never have been stored, because the setter truncates them.
            Return "Select " & Columns & " From [tbProductClass] Where [ProductClassID]" & TableRow.SQLIsEqualTo(ProductClassID) & ""
        End Function

        Public Overridable Property GUIDProductClass() As String
            Get
                ' The leading empty string makes the getter always return a String, whatever
                ' ToAdodbGuid gives back.
                Return "" & ToAdodbGuid(m__Row("GUIDProductClass"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDProductClass") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property ItemListID() As String
            Get
                Return "" & m__Row("ItemListID")
            End Get
            Set(ByVal Value As String)
                ' Truncates to at most 20 characters; for example, a 25-character value stores
                ' only its first 20.
                m__Row("ItemListID") = Left(Value, 20)
            End Set
        End Property

        Public Overridable Property ProductClassID() As String
            Get
                Return "" & m__Row("ProductClassID")
            End Get
            Set(ByVal Value As String)
                ' Capped at 8 characters, so two IDs that differ only after the eighth character
                ' collide once stored.
                m__Row("ProductClassID") = Left(Value, 8)
            End Set
        End Property

        Public Overridable Property Description() As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set(ByVal Value As String)
                ' Capped at 50 characters; a shorter value is stored as given.
                m__Row("Description") = Left(Value, 50)
            End Set
        End Property

        Public Overridable Property GUIDSalesAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDSalesAccount"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDSalesAccount") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDReturnsAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDReturnsAccount"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDReturnsAccount") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDTradeDiscountAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDTradeDiscountAccount"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDTradeDiscountAccount") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDCGSAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDCGSAccount"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDCGSAccount") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property Active() As Boolean
            Get
                ' The column value goes through NothingIfNull before being returned as the Boolean
                ' result of the property.
                Return NothingIfNull(m__Row("Active"))
            End Get
            Set(ByVal Value As Boolean)
                ' Writes the Boolean directly, so the setter never stores DBNull in this column.
                m__Row("Active") = Value
            End Set
        End Property

        Public Overridable Property GUIDCGSAdjAccount() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDCGSAdjAccount"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDCGSAdjAccount") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDClass() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDClass"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDClass") = ToAdoDotNetGuid(Value)
            End Set
        End Property

    End Class

End Namespace
