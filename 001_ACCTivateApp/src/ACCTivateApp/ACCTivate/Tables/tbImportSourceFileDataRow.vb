' Wraps one row of the tbImportSourceFile table so callers can read and write its columns through
' typed properties, with each string setter cutting its value to a fixed length. The row comes
' from one of three places: a fresh DataTable built in code, an empty schema read from the
' database, or an existing DataRow the caller passes in. Every property then reads and writes that
' same row. The Open methods build a SELECT keyed on TemplateID and Source and wrap the row they
' get back. The Generate methods turn a row back into a SqlCommand whose WHERE clause matches the
' same two key columns.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportSourceFileDataRow
     Inherits TableRow

    ''' <summary>
    ''' Lists all thirteen columns that NewTable creates, ready to pass as the Columns argument of
    ''' the Open methods instead of "*".
    ''' </summary>
    Public Const SmallColumns As String = "[TemplateID], [Source], [FileType], [FilePath], [RecordLength], [LineFeed], [Delimiter], [FirstRowFieldNames], [TextQualifier], [Table], [Username], [Password], [EncryptionKey]"

    Private Const TABLE_NAME As String = "tbImportSourceFile"

    ''' <summary>
    ''' Builds an empty, detached table in code. Only TemplateID, Source, LineFeed and
    ''' FirstRowFieldNames get defaults, so a new row starts with "", 0, False and False there and
    ''' DBNull in every other column.
    ''' </summary>
    Public Shared Function NewTable() As DataTable

        Dim Table As DataTable = New DataTable(TABLE_NAME)

        Table.Columns.Add("TemplateID", GetType(String))
        Table.Columns("TemplateID").DefaultValue = ""
        Table.Columns.Add("Source", GetType(Int32))
        Table.Columns("Source").DefaultValue = 0
        Table.Columns.Add("FileType", GetType(String))
        Table.Columns.Add("FilePath", GetType(String))
        Table.Columns.Add("RecordLength", GetType(Int32))
        Table.Columns.Add("LineFeed", GetType(Boolean))
        Table.Columns("LineFeed").DefaultValue = False
        Table.Columns.Add("Delimiter", GetType(String))
        Table.Columns.Add("FirstRowFieldNames", GetType(Boolean))
        Table.Columns("FirstRowFieldNames").DefaultValue = False
        Table.Columns.Add("TextQualifier", GetType(String))
        Table.Columns.Add("Table", GetType(String))
        Table.Columns.Add("Username", GetType(String))
        Table.Columns.Add("Password", GetType(String))
        Table.Columns.Add("EncryptionKey", GetType(String))

        Return Table

    End Function

    Public Shared Function NewTable(Session As Session) As DataTable

        ' The condition 1 = 0 matches no row, so the result carries the database's column layout
        ' with zero rows.
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportSourceFile] WHERE 1 = 0", TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' Creates a wrapper over a new row in its own private table; adding the row to Rows attaches
    ''' it to that table, with the column defaults above applied.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Dim Table As DataTable = tbImportSourceFileDataRow.NewTable
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Adds a new row to the caller's table and wraps it, so several wrappers can share one table
    ''' whose rows are later passed to GenerateUpdateStatementsForTable.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)

        MyBase.New()

        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Wraps the given row by reference; property setters change that row inside its table and
    ''' nothing is copied.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        MyBase.New()

        m__Row = Row

    End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand

        ' The WHERE clause matches on the two key columns TemplateID and Source, with values taken
        ' from the row through GetDataRowValue.
        Dim strWhere As String = "[TemplateID]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) & " AND [Source]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source"))

        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, strWhere, AcceptChanges)

    End Function

    ''' <summary>
    ''' Shared twin of GenerateUpdateStatement for a bare DataRow, building the same two-column
    ''' WHERE clause without a wrapper.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand

        Dim strWhere As String = "[TemplateID]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) & " AND [Source]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Source"))

        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, strWhere, AcceptChanges)

    End Function

    ''' <summary>
    ''' Appends one command per row to Statements in the table's row order, skipping rows for which
    ''' no command comes back; Statements must already exist.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)

        For Each m__Row As DataRow In Table.Rows
            Dim NewStatement As SqlClient.SqlCommand = tbImportSourceFileDataRow.GenerateUpdateStatementForRow(m__Row, AcceptChanges)
            If NewStatement IsNot Nothing Then
                Statements.Add(NewStatement)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each item wraps a row of Table by reference, so edits made through the collection land in
    ''' Table.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbImportSourceFileDataRow)

        Dim Collection As New ObjectModel.ObservableCollection(Of tbImportSourceFileDataRow)

        For Each dr As DataRow In Table.Rows
            Collection.Add(New tbImportSourceFileDataRow(dr))
        Next

        Return Collection

    End Function

    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportSourceFileDataRow

        ' Passes Nothing through, so an Open call that finds no row yields Nothing instead of a
        ' wrapper.
        If Row Is Nothing Then Return Nothing

        Return New tbImportSourceFileDataRow(Row)

    End Function

    ''' <summary>
    ''' Starts from the parameterless constructor's detached row and sets the key through the
    ''' properties, so TemplateID is cut to 15 characters; the database is not queried.
    ''' </summary>
    Public Sub New(Connections As Connections, TemplateID As String, Source As Integer)

        Me.New

        Me.TemplateID = TemplateID
        Me.Source = Source

    End Sub

    Public Shared Function OpenByTemplateIDSource(Connections As Connections, TemplateID As String, Source As Integer) As tbImportSourceFileDataRow

        Return FromDataRow(OpenDataRowByTemplateIDSource(Connections, "*", TemplateID, Source))

    End Function

    Public Shared Function OpenDataRowByTemplateIDSource(Connections As Connections, Columns As String, TemplateID As String, Source As Integer) As DataRow

        Return Connections.ReturnDataRow(GetOpenByTemplateIDSourceQuery(Connections, Columns, TemplateID, Source), TABLE_NAME)

    End Function

    Public Shared Function OpenDataTableByTemplateIDSource(Connections As Connections, Columns As String, TemplateID As String, Source As Integer) As DataTable

        Return Connections.ReturnDataTable(GetOpenByTemplateIDSourceQuery(Connections, Columns, TemplateID, Source), TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' Columns is placed into the text unchanged, so it may be "*", SmallColumns or any column
    ''' list; the key values go through SQLIsEqualTo as in the update methods.
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDSourceQuery(Connections As Connections, Columns As String, TemplateID As String, Source As Integer) As String

        Return "Select " & Columns & " From [tbImportSourceFile] Where [TemplateID]" & SQLIsEqualTo(TemplateID) & " And [Source]" & SQLIsEqualTo(Source) & ""

    End Function

    Public Overridable Property TemplateID As String
        Get
            ' Concatenating with an empty string hands the stored value back as text.
            Return "" & m__Row("TemplateID")
        End Get
        Set(value As String)
            ' Left keeps the first 15 characters, so a 17-character value such as
            ' "ABCDEFGHIJKLMNOPQ" is stored as "ABCDEFGHIJKLMNO"; the other string setters do the
            ' same with their own lengths.
            m__Row("TemplateID") = Left(value, 15)
        End Set
    End Property

    Public Overridable Property Source As Integer
        Get
            ' If NothingIfNull yields Nothing, the conversion to Integer gives 0.
            Return NothingIfNull(m__Row("Source"))
        End Get
        Set(value As Integer)
            m__Row("Source") = value
        End Set
    End Property

    Public Overridable Property FileType As String
        Get
            Return "" & m__Row("FileType")
        End Get
        Set(value As String)
            m__Row("FileType") = Left(value, 20)
        End Set
    End Property

    Public Overridable Property FilePath As String
        Get
            Return "" & m__Row("FilePath")
        End Get
        Set(value As String)
            m__Row("FilePath") = Left(value, 150)
        End Set
    End Property

    ''' <summary>
    ''' Typed Object rather than Integer, so the getter returns NothingIfNull's result without
    ''' converting it to a number; the setter passes the value with the table and column names
    ''' through NumericOrEmpty before storing it.
    ''' </summary>
    Public Overridable Property RecordLength As Object
        Get
            Return NothingIfNull(m__Row("RecordLength"))
        End Get
        Set(value As Object)
            m__Row("RecordLength") = NumericOrEmpty(value, TABLE_NAME, "RecordLength")
        End Set
    End Property

    Public Overridable Property LineFeed As Boolean
        Get
            ' If NothingIfNull yields Nothing, the conversion to Boolean gives False;
            ' FirstRowFieldNames behaves the same way.
            Return NothingIfNull(m__Row("LineFeed"))
        End Get
        Set(value As Boolean)
            m__Row("LineFeed") = value
        End Set
    End Property

    Public Overridable Property Delimiter As String
        Get
            Return "" & m__Row("Delimiter")
        End Get
        Set(value As String)
            m__Row("Delimiter") = Left(value, 10)
        End Set
    End Property

    Public Overridable Property FirstRowFieldNames As Boolean
        Get
            Return NothingIfNull(m__Row("FirstRowFieldNames"))
        End Get
        Set(value As Boolean)
            m__Row("FirstRowFieldNames") = value
        End Set
    End Property

    Public Overridable Property TextQualifier As String
        Get
            Return "" & m__Row("TextQualifier")
        End Get
        Set(value As String)
            m__Row("TextQualifier") = Left(value, 10)
        End Set
    End Property

    Public Overridable Property Table As String
        Get
            Return "" & m__Row("Table")
        End Get
        Set(value As String)
            m__Row("Table") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Username As String
        Get
            Return "" & m__Row("Username")
        End Get
        Set(value As String)
            m__Row("Username") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Password As String
        Get
            Return "" & m__Row("Password")
        End Get
        Set(value As String)
            m__Row("Password") = Left(value, 120)
        End Set
    End Property

    Public Overridable Property EncryptionKey As String
        Get
            Return "" & m__Row("EncryptionKey")
        End Get
        Set(value As String)
            m__Row("EncryptionKey") = Left(value, 100)
        End Set
    End Property

End Class
End Namespace
