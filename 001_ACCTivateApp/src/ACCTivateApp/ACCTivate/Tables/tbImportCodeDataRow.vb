Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportCodeDataRow
    Inherits TableRow
    Public Const SmallColumns As String = "[GUIDImportCode], [TemplateID], [Code], [WebBaseID], [WebID], [Description]"
    Private Const TABLE_NAME As String = "tbImportCode"
    ''' <summary>
    ''' Return a datatable with the same schema as this table
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        ' Builds the schema in memory. It must be kept in step by hand with the server table and
        ' with SmallColumns.
        NewTable = New DataTable(TABLE_NAME)
        NewTable.Columns.Add("GUIDImportCode", GetType(System.Guid))
        NewTable.Columns("GUIDImportCode").DefaultValue = System.Guid.Empty
        NewTable.Columns.Add("TemplateID", GetType(System.String))
        NewTable.Columns("TemplateID").DefaultValue = ""
        NewTable.Columns.Add("Code", GetType(System.String))
        NewTable.Columns("Code").DefaultValue = ""
        ' WebBaseID, WebID and Description have no default, so a new row holds DBNull in them. The
        ' getters still return a string, because VB concatenation treats DBNull as an empty
        ' string.
        NewTable.Columns.Add("WebBaseID", GetType(System.String))
        NewTable.Columns.Add("WebID", GetType(System.String))
        NewTable.Columns.Add("Description", GetType(System.String))
    End Function
    ''' <summary>
    ''' Return a datatable with the same schema as this table
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' WHERE 1 = 0 returns only the live column layout, with no rows.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportCode] WHERE 1 = 0", TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Create a new Row in the table
    ''' </summary>
    Public Sub New()
        ' The row is added to a private table so it starts in the Added state.
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Add a new row to the table
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Attach to an existing row
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub
    ''' <summary>
    ''' Generate an SQL update statement
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        ' The update finds its row by GUIDImportCode alone, which means TemplateID and Code can be
        ' changed by it.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDImportCode]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(Me.m__Row, "GUIDImportCode")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Generate an SQL update statment for a row from this table
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDImportCode]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDImportCode")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Generate a list of update statements for all modified rows in Table
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        ' Every row is passed to the generator, and rows that yield Nothing add no command.
        ' Statements is appended to and must not be Nothing.
        For Each m__Row As DataRow In Table.Rows
            Dim SQLCommand As SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            If SQLCommand IsNot Nothing Then
                Statements.Add(SQLCommand)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Create a collection of table rows from a datatable
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbImportCodeDataRow)
        Dim Result As New ObjectModel.ObservableCollection(Of tbImportCodeDataRow)
        For Each m__Row As DataRow In Table.Rows
            Result.Add(New tbImportCodeDataRow(m__Row))
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Called when inserting a row in a grid
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportCodeDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbImportCodeDataRow(Row)
    End Function
    ''' <summary>
    ''' Create a row and set the Table Keys
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDImportCode As String)
        ' Me.New() runs first so that the key given here replaces the Guid.Empty default.
        Me.New()
        Me.GUIDImportCode = GUIDImportCode
    End Sub
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenByGUIDImportCode(ByVal Connections As Connections, ByVal GUIDImportCode As String) As tbImportCodeDataRow
        ' Returns Nothing when no row matches the key.
        Return FromDataRow(OpenDataRowByGUIDImportCode(Connections, "*", GUIDImportCode))
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDImportCode(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDImportCode As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByGUIDImportCodeQuery(Connections, Columns, GUIDImportCode), TABLE_NAME)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDImportCode(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDImportCode As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByGUIDImportCodeQuery(Connections, Columns, GUIDImportCode), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function GetOpenByGUIDImportCodeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDImportCode As String) As String
        ' Columns goes into the SELECT verbatim, so it must be "*" or a valid list such as
        ' SmallColumns.
        Return "Select " & Columns & " From [tbImportCode] Where [GUIDImportCode]" & SQLIsEqualTo(GUIDImportCode) & ""
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function OpenDataTableByTemplateIDCode(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal Code As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTemplateIDCodeQuery(Connections, Columns, TemplateID, Code), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Load a row by the table keys
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDCodeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal Code As String) As String
        ' TemplateID and Code are matched together, and every row sharing the pair is returned in
        ' the table.
        Return "Select " & Columns & " From [tbImportCode] Where [TemplateID]" & SQLIsEqualTo(TemplateID) & " And [Code]" & SQLIsEqualTo(Code) & ""
    End Function
    ''' <summary>
    ''' Guid
    ''' </summary>
    Public Overridable Property GUIDImportCode() As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDImportCode"))
        End Get
        Set(ByVal Value As String)
            m__Row.Item("GUIDImportCode") = ToAdoDotNetGuid(Value)
        End Set
    End Property
    ''' <summary>
    ''' String
    ''' </summary>
    Public Overridable Property TemplateID() As String
        Get
            Return "" & m__Row.Item("TemplateID")
        End Get
        Set(ByVal Value As String)
            ' Left cuts longer values without warning. A 20-character TemplateID keeps only its
            ' first 15 characters.
            m__Row.Item("TemplateID") = Left(Value, 15)
        End Set
    End Property
    ''' <summary>
    ''' String
    ''' </summary>
    Public Overridable Property Code() As String
        Get
            Return "" & m__Row.Item("Code")
        End Get
        Set(ByVal Value As String)
            ' Code is cut to 50 characters, so codes that differ only after the 50th character
            ' collide in the TemplateID and Code lookup.
            m__Row.Item("Code") = Left(Value, 50)
        End Set
    End Property
    ''' <summary>
    ''' String
    ''' </summary>
    Public Overridable Property WebBaseID() As String
        Get
            Return "" & m__Row.Item("WebBaseID")
        End Get
        Set(ByVal Value As String)
            m__Row.Item("WebBaseID") = Left(Value, 50)
        End Set
    End Property
    ''' <summary>
    ''' String
    ''' </summary>
    Public Overridable Property WebID() As String
        Get
            Return "" & m__Row.Item("WebID")
        End Get
        Set(ByVal Value As String)
            m__Row.Item("WebID") = Left(Value, 50)
        End Set
    End Property
    ''' <summary>
    ''' String
    ''' </summary>
    Public Overridable Property Description() As String
        Get
            Return "" & m__Row.Item("Description")
        End Get
        Set(ByVal Value As String)
            ' Description is also cut to 50 characters without warning. A 70-character text keeps
            ' only its first 50.
            m__Row.Item("Description") = Left(Value, 50)
        End Set
    End Property
End Class
End Namespace
