' Wraps one row of tbImportTemplateOptions, where each row is keyed by TemplateID, OptionGroup and
' Option and carries a text Value. The wrapper holds a DataRow that comes from a table built in
' code, an empty schema read from the database, or a row the caller already has. Every property
' reads and writes that row. The Open methods build a SELECT on the three key columns and wrap the
' row found. The Generate methods produce a SqlCommand whose WHERE clause matches the same three
' columns.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportTemplateOptionsDataRow
     Inherits TableRow

    ''' <summary>
    ''' Holds the three key columns but not Value, so an Open call given this list returns rows
    ''' without their Value.
    ''' </summary>
    Public Const SmallColumns As String = "[TemplateID], [OptionGroup], [Option]"

    Private Const TABLE_NAME As String = "tbImportTemplateOptions"

    ''' <summary>
    ''' Only the key columns get the default "", so a fresh row has three empty keys and a DBNull
    ''' Value.
    ''' </summary>
    Public Shared Function NewTable() As DataTable

        Dim Table As DataTable = New DataTable(TABLE_NAME)

        Table.Columns.Add("TemplateID", GetType(String))
        Table.Columns("TemplateID").DefaultValue = ""
        Table.Columns.Add("OptionGroup", GetType(String))
        Table.Columns("OptionGroup").DefaultValue = ""
        Table.Columns.Add("Option", GetType(String))
        Table.Columns("Option").DefaultValue = ""
        Table.Columns.Add("Value", GetType(String))

        Return Table

    End Function

    Public Shared Function NewTable(Session As Session) As DataTable

        ' The condition 1 = 0 matches no row, giving the database's column layout with zero rows.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportTemplateOptions] WHERE 1 = 0", TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' Wraps a new row added to a private table built by NewTable, so the key defaults apply.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Dim Table As DataTable = tbImportTemplateOptionsDataRow.NewTable
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    Public Sub New(ByVal Table As DataTable)

        MyBase.New()

        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Stores the row by reference; edits through the properties change the caller's row in place.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        MyBase.New()

        m__Row = Row

    End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand

        ' All three key columns go into the WHERE clause, so the command targets one option of one
        ' group for one template.
        Dim strWhere As String = "[TemplateID]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) & " AND [OptionGroup]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "OptionGroup")) & " AND [Option]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Option"))

        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, strWhere, AcceptChanges)

    End Function

    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand

        Dim strWhere As String = "[TemplateID]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) & " AND [OptionGroup]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "OptionGroup")) & " AND [Option]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Option"))

        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, strWhere, AcceptChanges)

    End Function

    ''' <summary>
    ''' Collects a command for each row that yields one, in row order, into the caller's Statements
    ''' list.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)

        For Each m__Row As DataRow In Table.Rows
            Dim NewStatement As SqlClient.SqlCommand = tbImportTemplateOptionsDataRow.GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            If NewStatement IsNot Nothing Then
                Statements.Add(NewStatement)
            End If
        Next

    End Sub

    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbImportTemplateOptionsDataRow)

        Dim Collection As New ObjectModel.ObservableCollection(Of tbImportTemplateOptionsDataRow)

        For Each dr As DataRow In Table.Rows
            Collection.Add(New tbImportTemplateOptionsDataRow(dr))
        Next

        Return Collection

    End Function

    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportTemplateOptionsDataRow

        ' A missing row stays Nothing instead of becoming an empty wrapper.
        If Row Is Nothing Then Return Nothing

        Return New tbImportTemplateOptionsDataRow(Row)

    End Function

    ''' <summary>
    ''' Builds a detached row and sets the three keys through the properties, so they are cut to 15,
    ''' 50 and 50 characters; Value stays DBNull and nothing is read from the database.
    ''' </summary>
    Public Sub New(Connections As Connections, TemplateID As String, OptionGroup As String, [Option] As String)

        Me.New

        Me.TemplateID = TemplateID
        Me.OptionGroup = OptionGroup
        Me.[Option] = [Option]

    End Sub

    Public Shared Function OpenByTemplateIDOptionGroupOption(Connections As Connections, TemplateID As String, OptionGroup As String, [Option] As String) As tbImportTemplateOptionsDataRow

        Return FromDataRow(OpenDataRowByTemplateIDOptionGroupOption(Connections, "*", TemplateID, OptionGroup, [Option]))

    End Function

    Public Shared Function OpenDataRowByTemplateIDOptionGroupOption(Connections As Connections, Columns As String, TemplateID As String, OptionGroup As String, [Option] As String) As DataRow

        Return Connections.ReturnDataRow(GetOpenByTemplateIDOptionGroupOptionQuery(Connections, Columns, TemplateID, OptionGroup, [Option]), TABLE_NAME)

    End Function

    Public Shared Function OpenDataTableByTemplateIDOptionGroupOption(Connections As Connections, Columns As String, TemplateID As String, OptionGroup As String, [Option] As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByTemplateIDOptionGroupOptionQuery(Connections, Columns, TemplateID, OptionGroup, [Option]), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByTemplateIDOptionGroupOptionQuery(Connections As Connections, Columns As String, TemplateID As String, OptionGroup As String, [Option] As String) As String

        ' Columns is inserted verbatim; each key value is passed through SQLIsEqualTo and the
        ' three tests are joined with And.
        Return "Select " & Columns & " From [tbImportTemplateOptions] Where [TemplateID]" & SQLIsEqualTo(TemplateID) & " And [OptionGroup]" & SQLIsEqualTo(OptionGroup) & " And [Option]" & SQLIsEqualTo([Option]) & ""

    End Function

    Public Overridable Property TemplateID As String
        Get
            Return "" & m__Row("TemplateID")
        End Get
        Set(value As String)
            m__Row("TemplateID") = Left(value, 15)
        End Set
    End Property

    Public Overridable Property OptionGroup As String
        Get
            Return "" & m__Row("OptionGroup")
        End Get
        Set(value As String)
            ' Left cuts to 50 characters, so a 60-character group name keeps only its first 50.
            m__Row("OptionGroup") = Left(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' The brackets are needed because Option is a Visual Basic keyword; the column itself is named
    ''' Option.
    ''' </summary>
    Public Overridable Property [Option] As String
        Get
            Return "" & m__Row("Option")
        End Get
        Set(value As String)
            m__Row("Option") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Value As String
        Get
            Return "" & m__Row("Value")
        End Get
        Set(NewValue As String)
            ' Unlike the key setters, this one stores the value without Left, so its length is not
            ' cut here.
            m__Row("Value") = NewValue
        End Set
    End Property

End Class
End Namespace
