' Wraps one row of the tbImportConversion table, which pairs a FromValue with a ToValue under a
' TemplateID, SubdocumentID and Destination. A wrapper can sit over a fresh standalone table, over
' a new row added to a caller's table, or over an existing row, and every property reads and
' writes that one shared DataRow. Lookups build a select string from the four key columns, fetch
' through Connections and pass the row to FromDataRow. Writes use the same four key values as the
' WHERE clause handed to SQLModifyGenerator.Generate. ToValue is the only column outside that key.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportConversionDataRow
    Inherits TableRow

    ''' <summary>
    ''' Names every column NewTable defines, in the same order and bracketed, in a form that fits
    ''' the Columns argument of the Open methods.
    ''' </summary>
    Public Const SmallColumns = "[TemplateID], [SubdocumentID], [Destination], [FromValue], [ToValue]"

    Private Const TABLE_NAME = "tbImportConversion"

    ''' <summary>
    ''' Builds the schema in memory with no database round trip; every column is text and defaults
    ''' to an empty string, so a row made here reads "" everywhere until it is set.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim oTable As New DataTable(TABLE_NAME)

        oTable.Columns.Add("TemplateID", GetType(String))
        oTable.Columns("TemplateID").DefaultValue = ""
        oTable.Columns.Add("SubdocumentID", GetType(String))
        oTable.Columns("SubdocumentID").DefaultValue = ""
        oTable.Columns.Add("Destination", GetType(String))
        oTable.Columns("Destination").DefaultValue = ""
        oTable.Columns.Add("FromValue", GetType(String))
        oTable.Columns("FromValue").DefaultValue = ""
        oTable.Columns.Add("ToValue", GetType(String))
        oTable.Columns("ToValue").DefaultValue = ""

        Return oTable
    End Function

    ''' <summary>
    ''' The 1 = 0 condition matches no row, so the result carries the database table's own column
    ''' layout with no data.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportConversion] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' The new row goes into a private one-row table at once, so it is in the Added state and the
    ''' properties work before the wrapper joins any other table.
    ''' </summary>
    Public Sub New()
        Dim oTable As DataTable = NewTable()
        m__Row = oTable.NewRow()
        oTable.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Adds the new row to the caller's table, so that table's pending changes include it.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps the given row as it is, without adding it anywhere; wrapper and table share the same
    ''' row object, so property writes show up in the table.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' The WHERE clause uses TemplateID, SubdocumentID, Destination and FromValue, so changing
    ''' ToValue alone changes no key; the key values are read from the row through GetDataRowValue
    ''' rather than through the properties.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Destination]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Destination")) + " AND [FromValue]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "FromValue")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared counterpart of GenerateUpdateStatement for a bare DataRow, so a whole table can be
    ''' processed without building wrappers.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SubdocumentID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SubdocumentID")) + " AND [Destination]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "Destination")) + " AND [FromValue]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "FromValue")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Appends one command per row to Statements and skips any row for which Generate returns
    ''' Nothing; an empty table adds nothing.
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
    ''' Each wrapper refers to the table's own row, so edits made through the collection land in the
    ''' table.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As Data.DataTable) As Collections.ObjectModel.ObservableCollection(Of tbImportConversionDataRow)
        Dim oCollection As New Collections.ObjectModel.ObservableCollection(Of tbImportConversionDataRow)
        For Each oRow As DataRow In Table.Rows
            oCollection.Add(New tbImportConversionDataRow(oRow))
        Next
        Return oCollection
    End Function

    ''' <summary>
    ''' Passes Nothing through, so a lookup that returns no row yields Nothing instead of a wrapper.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportConversionDataRow
        If Row Is Nothing Then Return Nothing
        Return New tbImportConversionDataRow(Row)
    End Function

    ''' <summary>
    ''' Starts from the parameterless constructor, so the row lives in its own new table; the keys
    ''' are assigned through the properties, which truncates them, and ToValue stays "".
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String)
        Me.New()
        Me.TemplateID = TemplateID
        Me.SubdocumentID = SubdocumentID
        Me.Destination = Destination
        Me.FromValue = FromValue
    End Sub

    ''' <summary>
    ''' Fetches all columns ("*") for the one key combination.
    ''' </summary>
    Public Shared Function OpenByTemplateIDSubdocumentIDDestinationFromValue(ByVal Connections As Connections, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As tbImportConversionDataRow
        Return FromDataRow(OpenDataRowByTemplateIDSubdocumentIDDestinationFromValue(Connections, "*", TemplateID, SubdocumentID, Destination, FromValue))
    End Function

    Public Shared Function OpenDataRowByTemplateIDSubdocumentIDDestinationFromValue(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByTemplateIDSubdocumentIDDestinationFromValueQuery(Connections, Columns, TemplateID, SubdocumentID, Destination, FromValue), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByTemplateIDSubdocumentIDDestinationFromValue(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTemplateIDSubdocumentIDDestinationFromValueQuery(Connections, Columns, TemplateID, SubdocumentID, Destination, FromValue), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns is placed into the text verbatim; for example Columns "[ToValue]" gives "Select
    ''' [ToValue] From [tbImportConversion] Where [TemplateID]" followed by the SQLIsEqualTo text
    ''' for each key in turn.
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDSubdocumentIDDestinationFromValueQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String, ByVal SubdocumentID As String, ByVal Destination As String, ByVal FromValue As String) As String
        Return "Select " + Columns + " From [tbImportConversion] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SubdocumentID]" + SQLIsEqualTo(SubdocumentID) + " And [Destination]" + SQLIsEqualTo(Destination) + " And [FromValue]" + SQLIsEqualTo(FromValue)
    End Function
    ''' <summary>
    ''' Getters prefix an empty string so the stored value comes back as text and a DBNull reads as
    ''' ""; setters keep only the leftmost characters, up to the column width.
    ''' </summary>
    Public Overridable Property TemplateID() As String
        Get
            Return "" & m__Row("TemplateID")
        End Get
        Set(ByVal Value As String)
            ' At most 15 characters are stored; a 20-character value keeps its first 15.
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
    Public Overridable Property Destination() As String
        Get
            Return "" & m__Row("Destination")
        End Get
        Set(ByVal Value As String)
            m__Row("Destination") = Left(Value, 50)
        End Set
    End Property
    ''' <summary>
    ''' Because FromValue is a key column, a value over 256 characters is stored, and later matched,
    ''' in its truncated form.
    ''' </summary>
    Public Overridable Property FromValue() As String
        Get
            Return "" & m__Row("FromValue")
        End Get
        Set(ByVal Value As String)
            m__Row("FromValue") = Left(Value, 256)
        End Set
    End Property
    Public Overridable Property ToValue() As String
        Get
            Return "" & m__Row("ToValue")
        End Get
        Set(ByVal Value As String)
            ' ToValue is also cut to 256 characters.
            m__Row("ToValue") = Left(Value, 256)
        End Set
    End Property

End Class
End Namespace
