' Wraps one row of the tbImportMap table, which links a TemplateID, SubdocumentID and Destination
' to a Source number and a SourceField name. A wrapper can sit over a fresh standalone table, over
' a new row in a caller's table, or over an existing row, and all properties read and write that
' single DataRow. Lookups and writes both key on TemplateID, SubdocumentID and Destination: the
' Open methods build a select string from them, and the update methods give them to
' SQLModifyGenerator.Generate as the WHERE clause. Source and SourceField lie outside that key and
' get no default value in NewTable.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportMapDataRow
    Inherits TableRow

    ''' <summary>
    ''' Lists every NewTable column in order, bracketed, in a form that fits the Columns argument of
    ''' the Open methods.
    ''' </summary>
    Public Const SmallColumns = "[TemplateID], [SubdocumentID], [Source], [SourceField], [Destination]"

    Private Const TABLE_NAME = "tbImportMap"

    ''' <summary>
    ''' Only TemplateID, SubdocumentID and Destination get an empty-string default; Source, an
    ''' integer column, and SourceField start as DBNull in a row made here.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim oTable As New DataTable(TABLE_NAME)

        oTable.Columns.Add("TemplateID", GetType(String))
        oTable.Columns("TemplateID").DefaultValue = ""
        oTable.Columns.Add("SubdocumentID", GetType(String))
        oTable.Columns("SubdocumentID").DefaultValue = ""
        oTable.Columns.Add("Source", GetType(Integer))
        oTable.Columns.Add("SourceField", GetType(String))
        oTable.Columns.Add("Destination", GetType(String))
        oTable.Columns("Destination").DefaultValue = ""

        Return oTable
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 returns no rows, giving the database's column layout as an empty table.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportMap] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' The row goes straight into a private one-row table, so it is in the Added state before any
    ''' property is set.
    ''' </summary>
    Public Sub New()
        Dim oTable As DataTable = NewTable()
        m__Row = oTable.NewRow()
        oTable.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The new row is added to the caller's table rather than to a private one.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Shares the given row; nothing is copied or added.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' Source and SourceField are not in the WHERE clause, so they are the columns an update can
    ''' change without touching the key.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Destination]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Destination")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared counterpart working on a bare DataRow, used by GenerateUpdateStatementsForTable.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Destination]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Destination")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Rows for which Generate returns Nothing add no entry to Statements.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each m__Row As DataRow In Table.Rows
            Dim oStatement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            If oStatement IsNot Nothing Then
                Statements.Add(oStatement)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The wrappers share the table's rows, so edits through the collection reach the table.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As Data.DataTable) As Collections.ObjectModel.ObservableCollection(Of tbImportMapDataRow)
        Dim oCollection As New Collections.ObjectModel.ObservableCollection(Of tbImportMapDataRow)
        For Each oRow As DataRow In Table.Rows
            oCollection.Add(New tbImportMapDataRow(oRow))
        Next
        Return oCollection
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing, so an Open call that finds no row gives Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportMapDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbImportMapDataRow(Row)
    End Function

    ''' <summary>
    ''' The keys go through the property setters, so they are truncated; Source and SourceField stay
    ''' DBNull.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String)
        Me.New()
        Me.TemplateID = TemplateID
        Me.SubdocumentID = SubdocumentID
        Me.Destination = Destination
    End Sub

    Public Shared Function OpenByTemplateIDSubdocumentIDDestination(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String) As tbImportMapDataRow
        Return FromDataRow(OpenDataRowByTemplateIDSubdocumentIDDestination(Connections, "*", TemplateID, SubdocumentID, Destination))
    End Function

    Public Shared Function OpenDataRowByTemplateIDSubdocumentIDDestination(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByTemplateIDSubdocumentIDDestinationQuery(Connections, Columns, TemplateID, SubdocumentID, Destination), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByTemplateIDSubdocumentIDDestination(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTemplateIDSubdocumentIDDestinationQuery(Connections, Columns, TemplateID, SubdocumentID, Destination), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns is inserted verbatim; with "*" every column is selected, and each key value is
    ''' rendered by SQLIsEqualTo after its column name.
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDSubdocumentIDDestinationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String) As String
        Return "Select " + Columns + " From [tbImportMap] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SubdocumentID]" + SQLIsEqualTo(SubdocumentID) + " And [Destination]" + SQLIsEqualTo(Destination)
    End Function
    ''' <summary>
    ''' Text getters prefix "" so DBNull reads as an empty string; setters keep at most the column
    ''' width of leading characters, 15 here.
    ''' </summary>
    Public Overridable Property TemplateID() As String
        Get
            Return "" & m__Row("TemplateID")
        End Get
        Set(ByVal Value As String)
            m__Row("TemplateID") = Left(Value, 15)
        End Set
    End Property
    Public Overridable Property SubdocumentID() As String
        Get
            Return "" & m__Row("SubdocumentID")
        End Get
        Set(ByVal Value As String)
            m__Row("SubdocumentID") = Left(Value, 15)
        End Set
    End Property
    ''' <summary>
    ''' Typed As Object; the getter passes the stored value through NothingIfNull, and the setter
    ''' hands the value, table name and column name to TableRow.NumericOrEmpty and stores what it
    ''' returns.
    ''' </summary>
    Public Overridable Property Source() As Object
        Get
            Return NothingIfNull(m__Row("Source"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Source") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "Source")
        End Set
    End Property
    Public Overridable Property SourceField() As String
        Get
            Return "" & m__Row("SourceField")
        End Get
        Set(ByVal Value As String)
            ' SourceField keeps at most 50 characters.
            m__Row("SourceField") = Left(Value, 50)
        End Set
    End Property
    Public Overridable Property Destination() As String
        Get
            Return "" & m__Row("Destination")
        End Get
        Set(ByVal Value As String)
            m__Row("Destination") = Left(Value, 50)
        End Set
    End Property

End Class
End Namespace
