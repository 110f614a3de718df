' Wraps one row of the tbEDIPurchaseOrderTransactionSet table in typed properties that read and
' write the DataRow held in the inherited m__Row field. The row is keyed by GUIDTransactionSet. A
' wrapper gets its row in one of three ways: from a fresh in-memory table built by NewTable, from
' a table the caller supplies, or from an existing DataRow, often one loaded by the Open helpers.
' Those helpers build a Select on the key and pass it to Connections. After edits, the
' GenerateUpdate methods give the row and a key condition to SQLModifyGenerator, which returns a
' SqlCommand. String setters cut values to fixed lengths before storing them.
Namespace ACCTivateApp.ACCTivate.Tables

    Public Class tbEDIPurchaseOrderTransactionSetDataRow
        Inherits TableRow

        ''' <summary>
        ''' Callers can pass this as the Columns argument of the Open helpers instead of "*"; it
        ''' names every column that NewTable defines.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDTransactionSet], [GUIDPartner], [PONumber], [PODate], [TermsBasisDateCode], [TermsDescription]"

        Private Const TABLE_NAME As String = "tbEDIPurchaseOrderTransactionSet"

        ''' <summary>
        ''' Builds the schema without a database call. Only GUIDTransactionSet gets a default,
        ''' Guid.Empty, so every other column of a fresh row starts as DBNull, and the string
        ''' getters turn that into "".
        ''' </summary>
        Public Shared Function NewTable() As DataTable

            NewTable = New DataTable(TABLE_NAME)

            NewTable.Columns.Add("GUIDTransactionSet", GetType(System.Guid))
            NewTable.Columns("GUIDTransactionSet").DefaultValue = System.Guid.Empty

            NewTable.Columns.Add("GUIDPartner", GetType(System.Guid))

            NewTable.Columns.Add("PONumber", GetType(System.String))

            NewTable.Columns.Add("PODate", GetType(System.DateTime))


            NewTable.Columns.Add("TermsBasisDateCode", GetType(System.String))

            NewTable.Columns.Add("TermsDescription", GetType(System.String))
        End Function

        ''' <summary>
        ''' Reads the schema from the database instead; the WHERE 1 = 0 condition matches no row, so
        ''' the table arrives with the server's columns and no data.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable

            NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIPurchaseOrderTransactionSet] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Gives the wrapper its own one-row table, so the properties work with no database;
        ''' Rows.Add puts the row in the Added state at once.
        ''' </summary>
        Public Sub New()
            Dim m__Table As DataTable = NewTable()
            m__Row = m__Table.NewRow
            m__Table.Rows.Add(m__Row)
        End Sub
        ''' <summary>
        ''' The new row is appended to the caller's table, which must contain every column the
        ''' properties touch, or reading or writing that property throws.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Keeps a reference to the given row itself, so property writes change that row and any
        ''' table holding it.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' The WHERE condition is the key column name followed by SQLIsEqualTo of the row's
        ''' GUIDTransactionSet value; AcceptChanges is passed on unchanged.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(DirectCast(Me, TableRow), TABLE_NAME, "[GUIDTransactionSet]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTransactionSet")), AcceptChanges)
        End Function
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDTransactionSet]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTransactionSet")), AcceptChanges)
        End Function
        ''' <summary>
        ''' Statements must already exist; one command is appended per row, and rows for which
        ''' GenerateUpdateStatementForRow returns Nothing are skipped.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each m__Row As DataRow In Table.Rows
                Dim Cmd As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
                If Cmd IsNot Nothing Then
                    Statements.Add(Cmd)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each wrapper shares its DataRow with Table, so edits made through the collection land in
        ''' Table.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbEDIPurchaseOrderTransactionSetDataRow)

            CollectionFromTable = New System.Collections.ObjectModel.ObservableCollection(Of tbEDIPurchaseOrderTransactionSetDataRow)
            For Each Row As DataRow In Table.Rows
                CollectionFromTable.Add(New tbEDIPurchaseOrderTransactionSetDataRow(Row))
            Next

        End Function

        ''' <summary>
        ''' A Nothing row gives back Nothing, so OpenByGUIDTransactionSet returns Nothing whenever
        ''' the row lookup yields Nothing.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDIPurchaseOrderTransactionSetDataRow

            If Row Is Nothing Then Return Nothing
            Return New tbEDIPurchaseOrderTransactionSetDataRow(Row)

        End Function


        ''' <summary>
        ''' Runs the parameterless constructor first, so the row lives in its own new table, then
        ''' assigns the key through the property so that it passes through ToAdoDotNetGuid.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections, ByVal GUIDTransactionSet As String)
            Me.New
            Me.GUIDTransactionSet = GUIDTransactionSet

        End Sub

        Public Shared Function OpenByGUIDTransactionSet(ByVal Connections As Connections, ByVal GUIDTransactionSet As String) As tbEDIPurchaseOrderTransactionSetDataRow
            Return tbEDIPurchaseOrderTransactionSetDataRow.FromDataRow(tbEDIPurchaseOrderTransactionSetDataRow.OpenDataRowByGUIDTransactionSet(Connections, "*", GUIDTransactionSet))
        End Function

        Public Shared Function OpenDataRowByGUIDTransactionSet(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As DataRow
            OpenDataRowByGUIDTransactionSet = Connections.ReturnDataRow(tbEDIPurchaseOrderTransactionSetDataRow.GetOpenByGUIDTransactionSetQuery(Connections, Columns, GUIDTransactionSet), TABLE_NAME)
        End Function
        Public Shared Function OpenDataTableByGUIDTransactionSet(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As DataTable
            OpenDataTableByGUIDTransactionSet = Connections.ReturnDataTable(tbEDIPurchaseOrderTransactionSetDataRow.GetOpenByGUIDTransactionSetQuery(Connections, Columns, GUIDTransactionSet), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Columns is placed verbatim between Select and From, so it must be "*" or a valid column
        ''' list such as SmallColumns.
        ''' </summary>
        Public Shared Function GetOpenByGUIDTransactionSetQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As String
            Return "Select " & Columns & " From [tbEDIPurchaseOrderTransactionSet] Where [GUIDTransactionSet]" & tbEDIPurchaseOrderTransactionSetDataRow.SQLIsEqualTo(GUIDTransactionSet) & ""
        End Function

        ' GUIDTransactionSet
        Public Overridable Property GUIDTransactionSet() As String
            Get
                ' The "" & prefix makes the getter return a String even when the conversion yields
                ' Nothing.
                Return "" & ToAdodbGuid(m__Row("GUIDTransactionSet"))
            End Get
            Set(ByVal value As String)
                m__Row("GUIDTransactionSet") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ' GUIDPartner
        Public Overridable Property GUIDPartner() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDPartner"))
            End Get
            Set(ByVal value As String)
                m__Row("GUIDPartner") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ' PONumber
        Public Overridable Property PONumber() As String
            Get
                Return "" & m__Row("PONumber")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 40 characters; a 45-character number is stored as its first 40.
                m__Row("PONumber") = Left(value, 40)
            End Set
        End Property


        ' PODate
        Public Overridable Property PODate As Object
            Get
                Return NothingIfNull(m__Row("PODate"))
            End Get
            Set(ByVal value As Object)
                ' DateOrEmpty receives the value together with the table and column names, and its
                ' result is what gets stored.
                m__Row("PODate") = DateOrEmpty(value, TABLE_NAME, "PODate")
            End Set
        End Property

        ' TermsBasisDateCode
        Public Overridable Property TermsBasisDateCode() As String
            Get
                Return "" & m__Row("TermsBasisDateCode")
            End Get
            Set(ByVal value As String)
                ' Keeps two characters, so "123" is stored as "12".
                m__Row("TermsBasisDateCode") = Left(value, 2)
            End Set
        End Property

        ' TermsDescription
        Public Overridable Property TermsDescription() As String
            Get
                Return "" & m__Row("TermsDescription")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 80 characters of the description.
                m__Row("TermsDescription") = Left(value, 80)
            End Set
        End Property

    End Class

End Namespace
