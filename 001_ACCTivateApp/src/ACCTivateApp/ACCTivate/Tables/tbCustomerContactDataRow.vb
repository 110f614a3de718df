Option Explicit On

Namespace ACCTivateApp.ACCTivate.Tables

    ''' <summary>
    ''' Wraps one DataRow of tbCustomerContact. Every property reads and writes m__Row directly, so
    ''' anything sharing that row sees the changes. String setters cut values to fixed widths before
    ''' storing them.
    ''' </summary>
    Public Class tbCustomerContactDataRow

        Inherits TableRow

        ''' <summary>
        ''' Lists every column that NewTable defines, in the same order. A column added to the table
        ''' must be added here too, or callers that select with this list will not load it.
        ''' </summary>
        Public Const SmallColumns As String = _
            "[GUIDCustomerContact], [GUIDCustomer], [ContactId], [Name], [Title], [Phone]" + _
            ", [PhoneDesc], [Fax], [FaxDesc], [Email], [EmailDesc], [AltPhone]" + _
            ", [AltPhoneDesc], [Mobile], [MobileDesc], [Pager], [PagerDesc], [Status]" + _
            ", [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate]"

        ''' <summary>
        ''' Used as the DataTable name and the update target. The SELECT strings in this class name
        ''' [tbCustomerContact] separately, so a rename must change both places.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbCustomerContact"

        ''' <summary>
        ''' NewTable creates an in-memory DataTable object with the same definition
        ''' as a database table.  You can then modify that DataTable object and save
        ''' it, just like you can with a table returned by the Connection.OpenTable
        ''' method).  Such an in-memory object is one everyone can share without
        ''' having to clone each other's objects.
        ''' </summary>
        ''' <returns>DataTable to be saved later in the database</returns>
        Public Shared Function NewTable() As System.Data.DataTable
            Dim Results As New System.Data.DataTable(TABLE_NAME)

            ' Add each column as DataColumns and give them the correct default values.
            With Results
                .Columns.Add("GUIDCustomerContact", GetType(System.Guid))
                ' The default is a single Guid fixed when this table is built, not one per row.
                ' Rows made with NewRow get their own Guid from OnNewContactRow below; rows added
                ' another way keep that default unless GUIDCustomerContact is set explicitly.
                ' Update statements are keyed on that column, so rows left with the shared
                ' default all match the same key.
                .Columns("GUIDCustomerContact").DefaultValue = System.Guid.NewGuid
                .Columns.Add("GUIDCustomer", GetType(System.Guid))
                .Columns("GUIDCustomer").DefaultValue = System.Guid.Empty
                .Columns.Add("ContactId", GetType(System.String))
                ' ContactId starts as an empty string. The other string columns have no default
                ' and start as DBNull, which their getters still report as "".
                .Columns("ContactId").DefaultValue = ""
                .Columns.Add("Name", GetType(System.String))
                .Columns.Add("Title", GetType(System.String))
                .Columns.Add("Phone", GetType(System.String))
                .Columns.Add("PhoneDesc", GetType(System.String))
                .Columns.Add("Fax", GetType(System.String))
                .Columns.Add("FaxDesc", GetType(System.String))
                .Columns.Add("Email", GetType(System.String))
                .Columns.Add("EmailDesc", GetType(System.String))
                .Columns.Add("AltPhone", GetType(System.String))
                .Columns.Add("AltPhoneDesc", GetType(System.String))
                .Columns.Add("Mobile", GetType(System.String))
                .Columns.Add("MobileDesc", GetType(System.String))
                .Columns.Add("Pager", GetType(System.String))
                .Columns.Add("PagerDesc", GetType(System.String))
                .Columns.Add("Status", GetType(System.Boolean))
                .Columns.Add("CreatedBy", GetType(System.String))
                .Columns.Add("CreatedDate", GetType(System.DateTime))
                .Columns.Add("UpdatedBy", GetType(System.String))
                .Columns.Add("UpdatedDate", GetType(System.DateTime))
            End With

            AddHandler Results.TableNewRow, AddressOf OnNewContactRow

            Return Results
        End Function

        Private Shared Sub OnNewContactRow(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)
            e.Row("GUIDCustomerContact") = System.Guid.NewGuid
        End Sub

        ''' <summary>
        ''' Creates an in-memory DataTable object with the same column attributes
        ''' that the table CustomerContact has.  Queries the database to retrieve
        ''' that information.  In general, it'd be more efficient
        ''' to simply hard-code this information in and use the other overloaded
        ''' version of NewTable.
        ''' </summary>
        ''' <param name="Session">Current Session object; needed for access to
        ''' operating connection and database in general</param>
        ''' <returns>DataTable generated from the definition of the database
        ''' table</returns>
        Public Shared Function NewTable(ByVal Session As Session) As System.Data.DataTable

            ' The condition 1 = 0 never matches, so only the column definitions come back and the
            ' table starts empty.
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbCustomerContact] WHERE 1 = 0", TABLE_NAME, False)

        End Function


        ''' <summary>
        ''' Construct and initialize a new TableRow.
        ''' </summary>
        Public Sub New()
            ' Each instance made this way owns a private table holding only this row. NewRow fills
            ' in the column defaults before the row is added.
            Dim Table As System.Data.DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Construct and initialize a new TableRow.
        ''' </summary>
        ''' <param name="Table">DataTable object to create new row within</param>
        Public Sub New(ByVal Table As System.Data.DataTable)
            ' The table must already have the column names used by the properties. A missing
            ' column throws when its accessor is first used, not here. The row is added to Table
            ' at once, so it counts as Added in that table.
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Constructor to build an TableRow from a already existing row.  When
        ''' you need to load a Row or add new Rows, you must use the other overloaded
        ''' version of New.
        ''' </summary>
        ''' <param name="Row">Previously obtained DataRow to be used as backer</param>
        Public Sub New(ByVal Row As System.Data.DataRow)
            ' The row is wrapped, not copied. Property setters write straight into the caller's
            ' row and its table.
            m__Row = Row
        End Sub


        ''' <summary>
        ''' GenerateUpdateStatement generates a SqlCommand object that will update
        ''' this row of data to the database.  The created command is not attached
        ''' to any connection nor does it attempt to perform the update.  That is
        ''' up to the calling routine.
        ''' </summary>
        ''' <param name="AcceptChanges">
        ''' Optionally specify that the row be marked as if the change has been
        ''' successfully saved to the database.  AcceptChanges allows you to
        ''' update the row's original values to those that match its current
        ''' values.  Setting AcceptChanges to True is the same as calling the
        ''' AcceptChanges method, but saves the overhead of an additional call.
        ''' </param>
        ''' <returns>SqlCommand with update query to use, or might be Nothing if
        ''' the table has no updatable columns</returns>
        Public Overrides Function GenerateUpdateStatement (Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            ' The WHERE clause matches on the row's GUIDCustomerContact as read at generation
            ' time. Changing the key afterwards does not affect a command already built.
            Return SQLModifyGenerator.Generate (Me, _
             TABLE_NAME, "[GUIDCustomerContact]" & SQLIsEqualTo (SQLModifyGenerator.GetDataRowValue (Me.m__Row, "GUIDCustomerContact")), _
              AcceptChanges)
        End Function

        ''' <summary>
        ''' GenerateUpdateStatementForRow generates a SqlCommand object that will update
        ''' this row of data to the database.  The created command is not attached
        ''' to any connection nor does it attempt to perform the update.  That is
        ''' up to the calling routine.
        ''' </summary>
        ''' <param name="m__Row">The row to create the update statement for.</param>
        ''' <param name="AcceptChanges">
        ''' Optionally specify that the row be marked as if the change has been
        ''' successfully saved to the database.  AcceptChanges allows you to
        ''' update the row's original values to those that match its current
        ''' values.  Setting AcceptChanges to True is the same as calling the
        ''' AcceptChanges method, but saves the overhead of an additional call.
        ''' </param>
        ''' <returns>SqlCommand with update query to use, or might be Nothing if
        ''' the table has no updatable columns</returns>
        Public overloads Shared Function GenerateUpdateStatementForRow (ByVal m__Row as System.Data.DataRow, _
                                                                        Optional ByVal AcceptChanges As Boolean = False _
                                                                       ) As System.Data.SqlClient.SqlCommand
            ' This matches GenerateUpdateStatement but works on a bare DataRow, so no wrapper
            ' object is needed.
            Return SQLModifyGenerator.Generate (m__Row, _
             TABLE_NAME, "[GUIDCustomerContact]" & SQLIsEqualTo (SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDCustomerContact")), _
              AcceptChanges)
        End Function

        ''' <summary>
        ''' GenerateUpdateStatementsForTable generates a SqlCommand object for each
        ''' row on the table that will update each row of data to the database.  
        ''' Each of the created commands is not attached to any connection nor 
        ''' does it attempt to perform the update.  That is up to the calling routine.
        ''' </summary>
        ''' <param name="Table">The DataTable object to obtain the rows from.</param>
        ''' <param name="Statements">Arraylist to hold SqlCommands for each updated
        ''' row in the Table.  Caller needs to create the ArrayList before calling
        ''' this method.</param>
        ''' <param name="AcceptChanges">
        ''' Optionally specify that the row be marked as if the change has been
        ''' successfully saved to the database.  AcceptChanges allows you to
        ''' update the row's original values to those that match its current
        ''' values.  Setting AcceptChanges to True is the same as calling the
        ''' AcceptChanges method, but saves the overhead of an additional call.
        ''' </param>
        Public overloads Shared Sub GenerateUpdateStatementsForTable (ByVal Table As System.Data.DataTable, _
                                                                      ByVal Statements as ArrayList, _
                                                                      Optional ByVal AcceptChanges As Boolean = False _
                                                                     )
            ' Commands are added in table row order. A row that yields Nothing is skipped, so
            ' Statements can end up shorter than Table.Rows. Statements must not be Nothing.
            For Each m__Row as System.Data.DataRow in Table.Rows
                Dim sqlCmd as System.Data.Sqlclient.SqlCommand
                sqlCmd = GenerateUpdateStatementForRow (m__Row, AcceptChanges)
                if sqlCmd IsNot Nothing then
                   Statements.Add (sqlCmd)
                end if
            Next
        End Sub 


        ''' <summary>
        ''' Get a collection of objects based on a table or view of data from a datatable.
        ''' </summary>
        ''' <param name="Table">The source datatable.</param>
        ''' <returns>The collection.</returns>
        Public Shared Function CollectionFromTable(ByVal Table As System.Data.DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbCustomerContactDataRow)
            ' Each item wraps the table's own row, so edits through the collection change the
            ' table. Rows added to the table later do not appear in the collection.
            Dim Results As New System.Collections.ObjectModel.ObservableCollection(Of tbCustomerContactDataRow)

            For Each Row As System.Data.DataRow In Table.Rows
                Results.Add(New tbCustomerContactDataRow(Row))
            Next

            Return Results
        End Function

        Public Shared Function FromDataRow(ByVal Row As System.Data.DataRow) As tbCustomerContactDataRow
            ' Passing Nothing through lets the Open methods return Nothing when no row was found,
            ' instead of a wrapper around no row.
            If Row Is Nothing Then
                Return Nothing
            End If

            Return New tbCustomerContactDataRow(Row)
        End Function

        ''' <summary>
        ''' Constructor that creates a new row with the given GUIDCustomerContact.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="GUIDCustomerContact">GUIDCustomerContact</param>
        Public Sub New(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal GUIDCustomerContact As System.String)
            ' Nothing is read from the database here. The result is a new, unsaved row that
            ' carries the given key.
            Me.New()

            ' This must follow Me.New, which creates the m__Row the setter writes to.
            Me.GUIDCustomerContact = GUIDCustomerContact
        End Sub

        ''' <summary>
        ''' Open a tbCustomerContact object by the primary key.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="GUIDCustomerContact">GUIDCustomerContact</param>
        ''' <returns>The desired CustomerContact object or nothing if not found.</returns>
        Public Shared Function OpenByGUIDCustomerContact(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal GUIDCustomerContact As System.String) As tbCustomerContactDataRow
            ' "*" loads every column, so all properties can be read. A row loaded with a narrower
            ' Columns list throws from the accessor of any column it lacks.
            Return FromDataRow(OpenDataRowByGUIDCustomerContact(Connections, "*", GUIDCustomerContact))
        End Function

        ''' <summary>
        ''' Open a tbCustomerContact DataRow by the primary key.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomerContact">GUIDCustomerContact</param>
        ''' <returns>The desired CustomerContact DataRow or nothing if not found.</returns>
        Public Shared Function OpenDataRowByGUIDCustomerContact(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomerContact As System.String) As System.Data.DataRow
            ' Columns is inserted verbatim into the SELECT. It must be a valid select list, such
            ' as "*" or SmallColumns.
            Return Connections.ReturnDataRow(GetOpenByGUIDCustomerContactQuery(Connections, Columns, GUIDCustomerContact), TABLE_NAME)
        End Function

        ''' <summary>
        ''' Open a tbCustomerContact table by the primary key.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomerContact">GUIDCustomerContact</param>
        ''' <returns>The desired CustomerContact table or Nothing if not found.</returns>
        Public Shared Function OpenDataTableByGUIDCustomerContact(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomerContact As System.String) As System.Data.DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDCustomerContactQuery(Connections, Columns, GUIDCustomerContact), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Get the query to open the tbCustomerContact table by the primary key.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomerContact">GUIDCustomerContact</param>
        ''' <returns>The query.</returns>
        Public Shared Function GetOpenByGUIDCustomerContactQuery(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomerContact As System.String) As String
            Return "Select " + Columns + " From [tbCustomerContact] Where [GUIDCustomerContact]" & SQLIsEqualTo(GUIDCustomerContact) & ""
        End Function

        ''' <summary>
        ''' Open a tbCustomerContact object by customer and contact id.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="GUIDCustomer">GUIDCustomer</param>
        ''' <param name="ContactId">ContactId</param>
        ''' <returns>The desired CustomerContact object or nothing if not found.</returns>
        Public Shared Function OpenByGUIDCustomerContactId(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal GUIDCustomer As System.String, ByVal ContactId As System.String) As tbCustomerContactDataRow
            Return FromDataRow(OpenDataRowByGUIDCustomerContactId(Connections, "*", GUIDCustomer, ContactId))
        End Function

        ''' <summary>
        ''' Open a tbCustomerContact DataRow by customer and contact id.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomer">GUIDCustomer</param>
        ''' <param name="ContactId">ContactId</param>
        ''' <returns>The desired CustomerContact DataRow or nothing if not found.</returns>
        Public Shared Function OpenDataRowByGUIDCustomerContactId(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomer As System.String, ByVal ContactId As System.String) As System.Data.DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDCustomerContactIdQuery(Connections, Columns, GUIDCustomer, ContactId), TABLE_NAME)
        End Function

        ''' <summary>
        ''' Open a tbCustomerContact table by customer and contact id.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomer">GUIDCustomer</param>
        ''' <param name="ContactId">ContactId</param>
        ''' <returns>The desired CustomerContact table or Nothing if not found.</returns>
        Public Shared Function OpenDataTableByGUIDCustomerContactId(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomer As System.String, ByVal ContactId As System.String) As System.Data.DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDCustomerContactIdQuery(Connections, Columns, GUIDCustomer, ContactId), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Get the query to open the CustomerContact table by customer and contact id.
        ''' </summary>
        ''' <param name="Connections">Connections information class.</param>
        ''' <param name="Columns">Columns to retrieve.</param>
        ''' <param name="GUIDCustomer">GUIDCustomer</param>
        ''' <param name="ContactId">ContactId</param>
        ''' <returns>The query.</returns>
        Public Shared Function GetOpenByGUIDCustomerContactIdQuery(ByVal Connections As ACCTivateApp.ACCTivate.Connections, ByVal Columns As System.String, ByVal GUIDCustomer As System.String, ByVal ContactId As System.String) As String
            ' Both conditions must hold. A row is found only when the customer matches and the
            ' ContactId matches as stored, which is after truncation to 20 characters.
            Return "Select " + Columns + " From [tbCustomerContact] Where [GUIDCustomer]" & SQLIsEqualTo(GUIDCustomer) & " And [ContactId]" & SQLIsEqualTo(ContactId) & ""
        End Function

        Public Overridable property GUIDCustomerContact as System.String
            Get
                ' Concatenating with "" turns a DBNull cell into an empty string, so these getters
                ' never return Nothing. An empty result does not tell a stored null apart from a
                ' stored empty value.
                Return ("" & Common.ToAdodbGuid (m__Row ("GUIDCustomerContact")))
            End Get
            Set (ByVal value as System.String)
                ' The string form is converted through the Common helpers in both directions. The
                ' column holds a Guid, not text.
                m__Row ("GUIDCustomerContact") = Common.ToAdoDotNetGuid (value)
            End Set
        End Property

        Public Overridable property GUIDCustomer as System.String
            Get
                Return ("" & Common.ToAdodbGuid (m__Row ("GUIDCustomer")))
            End Get
            Set (ByVal value as System.String)
                m__Row ("GUIDCustomer") = Common.ToAdoDotNetGuid (value)
            End Set
        End Property

        Public Overridable property ContactId as System.String
            Get
                Return ("" & m__Row ("ContactId"))
            End Get
            Set (ByVal Value as System.String)
                ' Left truncates silently, and it stores "" when value is Nothing. For example, a
                ' 25-character id keeps only its first 20 characters. Ids that differ only after
                ' character 20 become equal for the customer-and-ContactId lookup.
                m__Row ("ContactId") = Left (value, 20)
            End Set
        End Property

        Public Overridable property Name as System.String
            Get
                Return ("" & m__Row ("Name"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Name") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Title as System.String
            Get
                Return ("" & m__Row ("Title"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Title") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Phone as System.String
            Get
                Return ("" & m__Row ("Phone"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Phone") = Left (value, 30)
            End Set
        End Property

        Public Overridable property PhoneDesc as System.String
            Get
                Return ("" & m__Row ("PhoneDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("PhoneDesc") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Fax as System.String
            Get
                Return ("" & m__Row ("Fax"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Fax") = Left (value, 30)
            End Set
        End Property

        Public Overridable property FaxDesc as System.String
            Get
                Return ("" & m__Row ("FaxDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("FaxDesc") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Email as System.String
            Get
                Return ("" & m__Row ("Email"))
            End Get
            Set (ByVal Value as System.String)
                ' Email allows 200 characters, while every *Desc field is cut to 50 and each
                ' phone-style field to 30.
                m__Row ("Email") = Left (value, 200)
            End Set
        End Property

        Public Overridable property EmailDesc as System.String
            Get
                Return ("" & m__Row ("EmailDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("EmailDesc") = Left (value, 50)
            End Set
        End Property

        Public Overridable property AltPhone as System.String
            Get
                Return ("" & m__Row ("AltPhone"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("AltPhone") = Left (value, 30)
            End Set
        End Property

        Public Overridable property AltPhoneDesc as System.String
            Get
                Return ("" & m__Row ("AltPhoneDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("AltPhoneDesc") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Mobile as System.String
            Get
                Return ("" & m__Row ("Mobile"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Mobile") = Left (value, 30)
            End Set
        End Property

        Public Overridable property MobileDesc as System.String
            Get
                Return ("" & m__Row ("MobileDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("MobileDesc") = Left (value, 50)
            End Set
        End Property

        Public Overridable property Pager as System.String
            Get
                Return ("" & m__Row ("Pager"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("Pager") = Left (value, 30)
            End Set
        End Property

        Public Overridable property PagerDesc as System.String
            Get
                Return ("" & m__Row ("PagerDesc"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("PagerDesc") = Left (value, 50)
            End Set
        End Property

        ''' <summary>
        ''' Exposed as Object, not Boolean, so a caller can receive a value other than True or False
        ''' when the cell is null.
        ''' </summary>
        Public Overridable property Status As Object
            Get
                Return (Common.NothingIfNull ( m__Row ("Status")))
            End Get
            Set (ByVal Value As Object)
                ' No truncation applies here. BooleanOrEmpty receives the table and column names
                ' along with the value. CreatedDate and UpdatedDate use DateOrEmpty the same way.
                m__Row ("Status") = BooleanOrEmpty (Value, TABLE_NAME, "Status")
            End Set
        End Property

        Public Overridable property CreatedBy as System.String
            Get
                Return ("" & m__Row ("CreatedBy"))
            End Get
            Set (ByVal Value as System.String)
                ' Only 3 characters are kept, so "ABCD" is stored as "ABC" with no error.
                ' UpdatedBy below follows the same rule.
                m__Row ("CreatedBy") = Left (value, 3)
            End Set
        End Property

        Public Overridable property CreatedDate As Object
            Get
                Return (Common.NothingIfNull ( m__Row ("CreatedDate")))
            End Get
            Set (ByVal Value As Object)
                m__Row ("CreatedDate") = DateOrEmpty (Value, TABLE_NAME, "CreatedDate")
            End Set
        End Property

        Public Overridable property UpdatedBy as System.String
            Get
                Return ("" & m__Row ("UpdatedBy"))
            End Get
            Set (ByVal Value as System.String)
                m__Row ("UpdatedBy") = Left (value, 3)
            End Set
        End Property

        Public Overridable property UpdatedDate As Object
            Get
                Return (Common.NothingIfNull ( m__Row ("UpdatedDate")))
            End Get
            Set (ByVal Value As Object)
                m__Row ("UpdatedDate") = DateOrEmpty (Value, TABLE_NAME, "UpdatedDate")
            End Set
        End Property


    End Class


End Namespace
