' Wraps one row of the tbImportSourceFields table, which describes a named field under a
' TemplateID, SubdocumentID and Source, with Match and Select text, StartPos and Length positions
' and an Active flag. A wrapper can sit over a fresh standalone table, over a new row in a
' caller's table, or over an existing row, and all properties work on that single DataRow. The key
' here is four columns: TemplateID, SubdocumentID, Source and Name. The Open methods build a
' select string from them, and the update methods hand them to SQLModifyGenerator.Generate as the
' WHERE clause. Source is the one Integer key column, and NewTable gives it a default of 0.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportSourceFieldsDataRow
    Inherits TableRow

    ''' <summary>
    ''' Lists every NewTable column in order; Select is bracketed because it is a reserved word in
    ''' SQL.
    ''' </summary>
    Public Const SmallColumns = "[TemplateID], [SubdocumentID], [Source], [Name], [Match], [Select], [StartPos], [Length], [Active]"

    Private Const TABLE_NAME = "tbImportSourceFields"

    ''' <summary>
    ''' Defaults are empty strings for TemplateID, SubdocumentID and Name, 0 for Source and True for
    ''' Active; Match, Select, StartPos and Length have none, so they start as DBNull in a row made
    ''' here.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim oTable As New DataTable(TABLE_NAME)

        oTable.Columns.Add("TemplateID", GetType(String))
        oTable.Columns("TemplateID").DefaultValue = ""
        oTable.Columns.Add("SubdocumentID", GetType(String))
        oTable.Columns("SubdocumentID").DefaultValue = ""
        oTable.Columns.Add("Source", GetType(Integer))
        oTable.Columns("Source").DefaultValue = 0
        oTable.Columns.Add("Name", GetType(String))
        oTable.Columns("Name").DefaultValue = ""
        oTable.Columns.Add("Match", GetType(String))
        oTable.Columns.Add("Select", GetType(String))
        oTable.Columns.Add("StartPos", GetType(Integer))
        oTable.Columns.Add("Length", GetType(Integer))
        oTable.Columns.Add("Active", GetType(Boolean))
        oTable.Columns("Active").DefaultValue = True

        Return oTable
    End Function

    ''' <summary>
    ''' The 1 = 0 condition returns no rows, only the database's column layout.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportSourceFields] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Adds the new row to its own one-row table immediately, so defaults such as Active = True
    ''' apply and the row is in the Added state.
    ''' </summary>
    Public Sub New()
        Dim oTable As DataTable = NewTable()
        m__Row = oTable.NewRow()
        oTable.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The row joins the caller's table, so that table's pending changes include it.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps the given row by reference; edits made through the wrapper change that row.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' The WHERE clause joins TemplateID, SubdocumentID, Source and Name with AND; Match, Select,
    ''' StartPos, Length and Active sit outside it and are the fields an update can change without
    ''' changing the key.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [Name]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Name")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared form for a bare DataRow, letting GenerateUpdateStatementsForTable skip building
    ''' wrappers.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Source]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source")) + " AND [Name]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Name")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Adds one command per row to Statements, leaving out rows for which Generate returns Nothing.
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
    ''' Each element wraps the table's own row rather than a copy.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As Data.DataTable) As Collections.ObjectModel.ObservableCollection(Of tbImportSourceFieldsDataRow)
        Dim oCollection As New Collections.ObjectModel.ObservableCollection(Of tbImportSourceFieldsDataRow)
        For Each oRow As DataRow In Table.Rows
            oCollection.Add(New tbImportSourceFieldsDataRow(oRow))
        Next
        Return oCollection
    End Function

    ''' <summary>
    ''' Nothing in gives Nothing out, so a lookup that returns no row yields Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportSourceFieldsDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbImportSourceFieldsDataRow(Row)
    End Function

    ''' <summary>
    ''' Builds the row in a private table through New(), then sets the four keys through the
    ''' properties, so TemplateID and SubdocumentID are cut to 15 characters and Name to 100; Active
    ''' stays True.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Name As String)
        Me.New()
        Me.TemplateID = TemplateID
        Me.SubdocumentID = SubdocumentID
        Me.Source = Source
        Me.Name = Name
    End Sub

    Public Shared Function OpenByTemplateIDSubdocumentIDSourceName(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Name As String) As tbImportSourceFieldsDataRow
        Return FromDataRow(OpenDataRowByTemplateIDSubdocumentIDSourceName(Connections, "*", TemplateID, SubdocumentID, Source, Name))
    End Function

    Public Shared Function OpenDataRowByTemplateIDSubdocumentIDSourceName(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Name As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByTemplateIDSubdocumentIDSourceNameQuery(Connections, Columns, TemplateID, SubdocumentID, Source, Name), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByTemplateIDSubdocumentIDSourceName(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Name As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTemplateIDSubdocumentIDSourceNameQuery(Connections, Columns, TemplateID, SubdocumentID, Source, Name), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns is inserted verbatim, and Source, an Integer, goes through SQLIsEqualTo like the
    ''' text keys; for example Columns "[Name], [Active]" produces "Select [Name], [Active] From
    ''' [tbImportSourceFields] Where [TemplateID]" followed by each key's comparison.
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDSubdocumentIDSourceNameQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Source As Integer, ByVal Name As String) As String
        Return "Select " + Columns + " From [tbImportSourceFields] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SubdocumentID]" + SQLIsEqualTo(SubdocumentID) + " And [Source]" + SQLIsEqualTo(Source) + " And [Name]" + SQLIsEqualTo(Name)
    End Function
    ''' <summary>
    ''' Text getters prefix an empty string so DBNull reads as ""; setters store only the leftmost
    ''' characters, up to the column width.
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
    ''' Typed Integer, unlike StartPos and Length, and stored without conversion; the getter's value
    ''' passes through NothingIfNull and is then returned as Integer.
    ''' </summary>
    Public Overridable Property Source() As Integer
        Get
            Return NothingIfNull(m__Row("Source"))
        End Get
        Set(ByVal Value As Integer)
            m__Row("Source") = Value
        End Set
    End Property
    ''' <summary>
    ''' Name is a key column, so a value longer than 100 characters is stored and matched in its
    ''' truncated form.
    ''' </summary>
    Public Overridable Property Name() As String
        Get
            Return "" & m__Row("Name")
        End Get
        Set(ByVal Value As String)
            m__Row("Name") = Left(Value, 100)
        End Set
    End Property
    ''' <summary>
    ''' Match and Select each keep at most 1024 characters.
    ''' </summary>
    Public Overridable Property Match() As String
        Get
            Return "" & m__Row("Match")
        End Get
        Set(ByVal Value As String)
            m__Row("Match") = Left(Value, 1024)
        End Set
    End Property
    ''' <summary>
    ''' The brackets let the VB keyword Select serve as the property name.
    ''' </summary>
    Public Overridable Property [Select]() As String
        Get
            Return "" & m__Row("Select")
        End Get
        Set(ByVal Value As String)
            m__Row("Select") = Left(Value, 1024)
        End Set
    End Property
    ''' <summary>
    ''' StartPos and Length are typed As Object; the setter passes the value, table name and column
    ''' name to TableRow.NumericOrEmpty and stores its result.
    ''' </summary>
    Public Overridable Property StartPos() As Object
        Get
            Return NothingIfNull(m__Row("StartPos"))
        End Get
        Set(ByVal Value As Object)
            m__Row("StartPos") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "StartPos")
        End Set
    End Property
    Public Overridable Property Length() As Object
        Get
            Return NothingIfNull(m__Row("Length"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Length") = TableRow.NumericOrEmpty(Value, TABLE_NAME, "Length")
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True in a row from NewTable(); the getter passes the stored value through
    ''' NothingIfNull before it is returned as Boolean.
    ''' </summary>
    Public Overridable Property Active() As Boolean
        Get
            Return NothingIfNull(m__Row("Active"))
        End Get
        Set(ByVal Value As Boolean)
            m__Row("Active") = Value
        End Set
    End Property

End Class
End Namespace
