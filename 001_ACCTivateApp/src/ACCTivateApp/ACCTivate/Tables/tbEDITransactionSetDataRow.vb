' Wraps one row of tbEDITransactionSet in typed properties over the inherited m__Row DataRow,
' keyed by GUIDTransactionSet. A wrapper gets its row in one of three ways: from a fresh in-memory
' table, from a table the caller supplies, or from a row loaded by the Open helpers, which
' assemble a Select string and run it through Connections. Besides the GUID key, a row can be
' found by InterchangeControlNumber, GroupControlNumber and TransactionSetControlNumber together,
' with their three conditions joined by And. Edited rows become SqlCommand objects through
' SQLModifyGenerator, and the update condition always uses GUIDTransactionSet.
Namespace ACCTivateApp.ACCTivate.Tables


    Public Class tbEDITransactionSetDataRow
        Inherits TableRow

        ''' <summary>
        ''' Names the same six columns that NewTable defines, for use as the Columns argument of the
        ''' Open helpers.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDTransactionSet], [InterchangeControlNumber], [GroupControlNumber], [TransactionSetControlNumber], [TransactionSetIdentifierCode], [ImplementationConventionReference]"

        Private Const TABLE_NAME As String = "tbEDITransactionSet"

        ''' <summary>
        ''' Every column gets a default: Guid.Empty for the key, 0 for both integers and "" for the
        ''' three strings. A fresh row therefore holds no DBNull, and a row never given a key
        ''' carries Guid.Empty.
        ''' </summary>
        Public Shared Function NewTable() As DataTable

            NewTable = New DataTable(TABLE_NAME)

            NewTable.Columns.Add("GUIDTransactionSet", GetType(System.Guid))
            NewTable.Columns("GUIDTransactionSet").DefaultValue = System.Guid.Empty

            NewTable.Columns.Add("InterchangeControlNumber", GetType(System.Int32))
            NewTable.Columns("InterchangeControlNumber").DefaultValue = 0

            NewTable.Columns.Add("GroupControlNumber", GetType(System.Int32))
            NewTable.Columns("GroupControlNumber").DefaultValue = 0

            NewTable.Columns.Add("TransactionSetControlNumber", GetType(System.String))
            NewTable.Columns("TransactionSetControlNumber").DefaultValue = ""

            NewTable.Columns.Add("TransactionSetIdentifierCode", GetType(System.String))
            NewTable.Columns("TransactionSetIdentifierCode").DefaultValue = ""

            NewTable.Columns.Add("ImplementationConventionReference", GetType(System.String))
            NewTable.Columns("ImplementationConventionReference").DefaultValue = ""
        End Function

        ''' <summary>
        ''' The WHERE 1 = 0 condition returns the server's columns with no rows, so the result is a
        ''' schema-only table.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable

            NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbEDITransactionSet] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Creates a private one-row table so the wrapper works offline; the row is added to that
        ''' table immediately.
        ''' </summary>
        Public Sub New()
            Dim m__Table As DataTable = NewTable()
            m__Row = m__Table.NewRow
            m__Table.Rows.Add(m__Row)
        End Sub
        ''' <summary>
        ''' The caller's table must have the columns the properties use; the new row is appended to
        ''' it.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps an existing row by reference; nothing is added to any table.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' The key condition comes from SQLModifyGenerator.GetDataRowValue on the
        ''' GUIDTransactionSet column, passed through SQLIsEqualTo; AcceptChanges goes straight to
        ''' Generate.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(DirectCast(Me, TableRow), TABLE_NAME, "[GUIDTransactionSet]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTransactionSet")), AcceptChanges)
        End Function
        ''' <summary>
        ''' Shared form of the same call for a bare DataRow, used by the table loop below.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDTransactionSet]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTransactionSet")), AcceptChanges)
        End Function
        ''' <summary>
        ''' Collects one command per row into an existing list and drops any Nothing result.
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
        ''' The wrappers share rows with Table, so changes made through the collection change Table
        ''' too.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbEDITransactionSetDataRow)

            CollectionFromTable = New System.Collections.ObjectModel.ObservableCollection(Of tbEDITransactionSetDataRow)
            For Each Row As DataRow In Table.Rows
                CollectionFromTable.Add(New tbEDITransactionSetDataRow(Row))
            Next

        End Function

        ''' <summary>
        ''' Returns Nothing for a Nothing row instead of building a wrapper around it.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDITransactionSetDataRow

            If Row Is Nothing Then Return Nothing
            Return New tbEDITransactionSetDataRow(Row)

        End Function


        ''' <summary>
        ''' Uses the parameterless constructor's standalone table and then sets the key through the
        ''' property, which converts the string with ToAdoDotNetGuid.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections, ByVal GUIDTransactionSet As String)
            Me.New
            Me.GUIDTransactionSet = GUIDTransactionSet

        End Sub

        ''' <summary>
        ''' Asks for "*", so the row carries every column the query returns; the result is Nothing
        ''' whenever the row lookup gives Nothing.
        ''' </summary>
        Public Shared Function OpenByGUIDTransactionSet(ByVal Connections As Connections, ByVal GUIDTransactionSet As String) As tbEDITransactionSetDataRow
            Return tbEDITransactionSetDataRow.FromDataRow(tbEDITransactionSetDataRow.OpenDataRowByGUIDTransactionSet(Connections, "*", GUIDTransactionSet))
        End Function

        Public Shared Function OpenDataRowByGUIDTransactionSet(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As DataRow
            OpenDataRowByGUIDTransactionSet = Connections.ReturnDataRow(tbEDITransactionSetDataRow.GetOpenByGUIDTransactionSetQuery(Connections, Columns, GUIDTransactionSet), TABLE_NAME)
        End Function
        Public Shared Function OpenDataTableByGUIDTransactionSet(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As DataTable
            OpenDataTableByGUIDTransactionSet = Connections.ReturnDataTable(tbEDITransactionSetDataRow.GetOpenByGUIDTransactionSetQuery(Connections, Columns, GUIDTransactionSet), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Columns goes into the text exactly as given, between Select and From.
        ''' </summary>
        Public Shared Function GetOpenByGUIDTransactionSetQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTransactionSet As String) As String
            Return "Select " & Columns & " From [tbEDITransactionSet] Where [GUIDTransactionSet]" & tbEDITransactionSetDataRow.SQLIsEqualTo(GUIDTransactionSet) & ""
        End Function

        ''' <summary>
        ''' Looks up the row by the three control numbers together instead of the GUID; it returns
        ''' Nothing under the same rule as OpenByGUIDTransactionSet.
        ''' </summary>
        Public Shared Function OpenByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber(ByVal Connections As Connections, ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As Integer, ByVal TransactionSetControlNumber As String) As tbEDITransactionSetDataRow
            Return tbEDITransactionSetDataRow.FromDataRow(tbEDITransactionSetDataRow.OpenDataRowByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber(Connections, "*", InterchangeControlNumber, GroupControlNumber, TransactionSetControlNumber))
        End Function

        Public Shared Function OpenDataRowByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As Integer, ByVal TransactionSetControlNumber As String) As DataRow
            OpenDataRowByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber = Connections.ReturnDataRow(tbEDITransactionSetDataRow.GetOpenByInterchangeControlNumberGroupControlNumberTransactionSetControlNumberQuery(Connections, Columns, InterchangeControlNumber, GroupControlNumber, TransactionSetControlNumber), TABLE_NAME)
        End Function
        ''' <summary>
        ''' Returns every matching row as a table rather than a single row.
        ''' </summary>
        Public Shared Function OpenDataTableByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber(ByVal Connections As Connections, ByVal Columns As String, ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As Integer, ByVal TransactionSetControlNumber As String) As DataTable
            OpenDataTableByInterchangeControlNumberGroupControlNumberTransactionSetControlNumber = Connections.ReturnDataTable(tbEDITransactionSetDataRow.GetOpenByInterchangeControlNumberGroupControlNumberTransactionSetControlNumberQuery(Connections, Columns, InterchangeControlNumber, GroupControlNumber, TransactionSetControlNumber), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Joins the three conditions with And; with Columns "*", the text starts "Select * From
        ''' [tbEDITransactionSet] Where [InterchangeControlNumber]" followed by SQLIsEqualTo of the
        ''' first number, then " And [GroupControlNumber]" and so on. The two numbers are passed to
        ''' SQLIsEqualTo as Integer and the control number as String.
        ''' </summary>
        Public Shared Function GetOpenByInterchangeControlNumberGroupControlNumberTransactionSetControlNumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal InterchangeControlNumber As Integer, ByVal GroupControlNumber As Integer, ByVal TransactionSetControlNumber As String) As String
            Return "Select " & Columns & " From [tbEDITransactionSet] Where [InterchangeControlNumber]" & tbEDITransactionSetDataRow.SQLIsEqualTo(InterchangeControlNumber) & " And [GroupControlNumber]" & tbEDITransactionSetDataRow.SQLIsEqualTo(GroupControlNumber) & " And [TransactionSetControlNumber]" & tbEDITransactionSetDataRow.SQLIsEqualTo(TransactionSetControlNumber) & ""
        End Function

        ' GUIDTransactionSet
        Public Overridable Property GUIDTransactionSet() As String
            Get
                ' The "" & prefix guarantees a String result even when ToAdodbGuid yields Nothing.
                Return "" & ToAdodbGuid(m__Row("GUIDTransactionSet"))
            End Get
            Set(ByVal value As String)
                m__Row("GUIDTransactionSet") = ToAdoDotNetGuid(value)
            End Set
        End Property


        ' InterchangeControlNumber
        Public Overridable Property InterchangeControlNumber() As Integer
            Get
                ' If NothingIfNull yields Nothing, the Integer return converts it to 0, which
                ' matches the column default.
                Return NothingIfNull(m__Row("InterchangeControlNumber"))
            End Get
            Set(ByVal value As Integer)
                ' Any Int32 is stored as given, with no range check.
                m__Row("InterchangeControlNumber") = value
            End Set
        End Property

        ' GroupControlNumber
        Public Overridable Property GroupControlNumber() As Integer
            Get
                Return NothingIfNull(m__Row("GroupControlNumber"))
            End Get
            Set(ByVal value As Integer)
                m__Row("GroupControlNumber") = value
            End Set
        End Property

        ' TransactionSetControlNumber
        Public Overridable Property TransactionSetControlNumber() As String
            Get
                Return "" & m__Row("TransactionSetControlNumber")
            End Get
            Set(ByVal value As String)
                ' Keeps nine characters, so "1234567890" is stored as "123456789".
                m__Row("TransactionSetControlNumber") = Left(value, 9)
            End Set
        End Property

        ' TransactionSetIdentifierCode
        Public Overridable Property TransactionSetIdentifierCode() As String
            Get
                Return "" & m__Row("TransactionSetIdentifierCode")
            End Get
            Set(ByVal value As String)
                ' Keeps three characters of the identifier code.
                m__Row("TransactionSetIdentifierCode") = Left(value, 3)
            End Set
        End Property

        ' ImplementationConventionReference
        Public Overridable Property ImplementationConventionReference() As String
            Get
                Return "" & m__Row("ImplementationConventionReference")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 35 characters of the reference.
                m__Row("ImplementationConventionReference") = Left(value, 35)
            End Set
        End Property

    End Class

End Namespace
