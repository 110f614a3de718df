' Wraps one DataRow of the tbReportDefinition table in typed properties, with shared helpers to
' build an empty table, load rows by ReportNumber or ReportID, and turn rows into SqlCommand
' updates. A caller either opens a row through an Open* function, which builds a SELECT string and
' hands it to Connections, or constructs an instance that appends a new row to a fresh or given
' table. Property setters then write straight into the wrapped m__Row. GenerateUpdateStatement
' hands that row to SQLModifyGenerator, keyed on its current ReportNumber. String setters cut
' values to fixed lengths, while numeric and date setters go through TableRow helpers.
Namespace ACCTivateApp.ACCTivate.Tables
#Region "tbReportDefinition"
Public Class tbReportDefinitionDataRow : Inherits TableRow
    Public Const SmallColumns = "[ReportNumber], [Module], [SubModule], [ReportID], [PermissionGroup], [Permission], [Description], [ReportFileName], [PaperSize], [Copies], [Collate], [PaperSource], [Customized], [DocumentType], [ReportType], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate], [LegacyCSVExport]"
    Private Const TABLE_NAME As String = "tbReportDefinition"
    ''' <summary>
    ''' Builds the schema in memory with no database round-trip. ReportID defaults to "" and
    ''' Collate, Customized and LegacyCSVExport default to False, so a new row starts with those
    ''' set. Every other column starts as DBNull.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As DataTable = New DataTable(TABLE_NAME)
        Table.Columns.Add("ReportNumber", GetType(Integer))
        Table.Columns.Add("Module", GetType(String))
        Table.Columns.Add("SubModule", GetType(String))
        Table.Columns.Add("ReportID", GetType(String))
        Table.Columns("ReportID").DefaultValue = ""
        Table.Columns.Add("PermissionGroup", GetType(String))
        Table.Columns.Add("Permission", GetType(String))
        Table.Columns.Add("Description", GetType(String))
        Table.Columns.Add("ReportFileName", GetType(String))
        Table.Columns.Add("PaperSize", GetType(Integer))
        Table.Columns.Add("Copies", GetType(Integer))
        Table.Columns.Add("Collate", GetType(Boolean))
        Table.Columns("Collate").DefaultValue = False
        Table.Columns.Add("PaperSource", GetType(Integer))
        Table.Columns.Add("Note", GetType(String))
        Table.Columns.Add("Customized", GetType(Boolean))
        Table.Columns("Customized").DefaultValue = False
        Table.Columns.Add("DocumentType", GetType(String))
        Table.Columns.Add("ReportType", GetType(String))
        Table.Columns.Add("ReportDefinition", GetType(String))
        Table.Columns.Add("CreatedBy", GetType(String))
        Table.Columns.Add("CreatedDate", GetType(Date))
        Table.Columns.Add("UpdatedBy", GetType(String))
        Table.Columns.Add("UpdatedDate", GetType(Date))
        Table.Columns.Add("LegacyCSVExport", GetType(Boolean))
        Table.Columns("LegacyCSVExport").DefaultValue = False
        Return Table
    End Function
    ''' <summary>
    ''' WHERE 1 = 0 matches no rows, so the result carries only the database's real column layout.
    ''' That layout may differ from the hand-written list in the overload above.
    ''' </summary>
    Public Shared Function NewTable(ByVal [Session] As [Session]) As DataTable
        Return [Session].Connections.ReturnDataTable("SELECT * FROM [tbReportDefinition] WHERE 1 = 0", TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Creates a private one-row table. Because the row is added at once, its RowState is Added
    ''' rather than Detached.
    ''' </summary>
    Public Sub New()
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Appending to the caller's table lets many instances share one table, which
    ''' GenerateUpdateStatementsForTable can later process in one pass.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub
    ''' <summary>
    ''' Wraps the given row without copying it, so setter writes change the caller's row and its
    ''' table.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub
    ''' <summary>
    ''' The key clause is built from the row's ReportNumber at call time. Changing ReportNumber
    ''' before this call therefore changes which record the command targets. AcceptChanges is passed
    ''' through unchanged.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[ReportNumber]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "ReportNumber")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Does the same for a bare DataRow. The parameter is named like the instance field, but this
    ''' method is Shared and uses only the argument.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[ReportNumber]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "ReportNumber")), AcceptChanges)
    End Function
    ''' <summary>
    ''' Rows are visited in table order. A row for which the generator returns Nothing adds no
    ''' entry, so Statements can grow by fewer items than the table has rows.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        For Each Row As DataRow In Table.Rows
            Dim Statement As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Not Statement Is Nothing Then Statements.Add(Statement)
        Next
    End Sub
    ''' <summary>
    ''' Each item wraps the table's own row, so editing an item edits the table. Adding to or
    ''' removing from the collection does not add or remove table rows.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of tbReportDefinitionDataRow)
        Dim Collection As ObjectModel.ObservableCollection(Of tbReportDefinitionDataRow) = New ObjectModel.ObservableCollection(Of tbReportDefinitionDataRow)
        For Each Row As DataRow In Table.Rows
            Collection.Add(New tbReportDefinitionDataRow(Row))
        Next
        Return Collection
    End Function
    ''' <summary>
    ''' Passes Nothing through, so the OpenBy* functions return Nothing rather than a wrapper around
    ''' a null row.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbReportDefinitionDataRow
        If Row Is Nothing Then
            Return Nothing
        Else
            Return New tbReportDefinitionDataRow(Row)
        End If
    End Function
    ''' <summary>
    ''' Builds a fresh standalone row through the parameterless constructor and sets only
    ''' ReportNumber. Nothing is read through Connections here.
    ''' </summary>
    Public Sub New(ByVal Connections As [Connections], ByVal ReportNumber As Integer)
        Me.New()
        Me.ReportNumber = ReportNumber
    End Sub
    ''' <summary>
    ''' Loads all columns ("*"), so every property on the result is readable.
    ''' </summary>
    Public Shared Function OpenByReportNumber(ByVal Connections As [Connections], ByVal ReportNumber As Integer) As tbReportDefinitionDataRow
        Return FromDataRow(OpenDataRowByReportNumber(Connections, "*", ReportNumber))
    End Function
    ''' <summary>
    ''' Columns is pasted into the SELECT verbatim, for example "*" or SmallColumns.
    ''' </summary>
    Public Shared Function OpenDataRowByReportNumber(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportNumber As Integer) As DataRow
        Return Connections.ReturnDataRow(GetOpenByReportNumberQuery(Connections, Columns, ReportNumber), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByReportNumber(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportNumber As Integer) As DataTable
        Return Connections.ReturnDataTable(GetOpenByReportNumberQuery(Connections, Columns, ReportNumber), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' For Columns "*" and ReportNumber 7, the result is "Select * From [tbReportDefinition] Where
    ''' [ReportNumber]" followed by whatever SQLIsEqualTo(7) returns. The Connections argument plays
    ''' no part in the text.
    ''' </summary>
    Public Shared Function GetOpenByReportNumberQuery(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportNumber As Integer) As String
        Return "Select " & Columns & " From [tbReportDefinition] Where [ReportNumber]" & TableRow.SQLIsEqualTo(ReportNumber) & ""
    End Function
    Public Shared Function OpenByReportID(ByVal Connections As [Connections], ByVal ReportID As String) As tbReportDefinitionDataRow
        Return FromDataRow(OpenDataRowByReportID(Connections, "*", ReportID))
    End Function
    Public Shared Function OpenDataRowByReportID(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportID As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByReportIDQuery(Connections, Columns, ReportID), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByReportID(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportID As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByReportIDQuery(Connections, Columns, ReportID), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Mirrors the ReportNumber query but filters on the string ReportID. The value is formatted
    ''' only by SQLIsEqualTo.
    ''' </summary>
    Public Shared Function GetOpenByReportIDQuery(ByVal Connections As [Connections], ByVal Columns As String, ByVal ReportID As String) As String
        Return "Select " & Columns & " From [tbReportDefinition] Where [ReportID]" & TableRow.SQLIsEqualTo(ReportID) & ""
    End Function
    Public Overridable Property ReportNumber() As Integer
        Get
            Return CInt(Common.NothingIfNull(m__Row("ReportNumber")))
        End Get
        Set(value As Integer)
            m__Row("ReportNumber") = value
        End Set
    End Property
    Public Overridable Property [Module]() As String
        Get
            ' In Visual Basic, "" & DBNull.Value yields "", so a missing value reads as an empty
            ' string, never Nothing.
            Return "" & m__Row("Module")
        End Get
        Set(value As String)
            ' Left keeps at most 15 characters, so a 17-character value loses its last two. Left
            ' also turns Nothing into "", so this setter never stores DBNull.
            m__Row("Module") = Left(value, 15)
        End Set
    End Property
    Public Overridable Property SubModule() As String
        Get
            Return "" & m__Row("SubModule")
        End Get
        Set(value As String)
            m__Row("SubModule") = Left(value, 50)
        End Set
    End Property
    Public Overridable Property ReportID() As String
        Get
            Return "" & m__Row("ReportID")
        End Get
        Set(value As String)
            m__Row("ReportID") = Left(value, 15)
        End Set
    End Property
    Public Overridable Property PermissionGroup() As String
        Get
            Return "" & m__Row("PermissionGroup")
        End Get
        Set(value As String)
            m__Row("PermissionGroup") = Left(value, 15)
        End Set
    End Property
    Public Overridable Property [Permission]() As String
        Get
            Return "" & m__Row("Permission")
        End Get
        Set(value As String)
            ' Permission keeps only its first 10 characters.
            m__Row("Permission") = Left(value, 10)
        End Set
    End Property
    Public Overridable Property Description() As String
        Get
            Return "" & m__Row("Description")
        End Get
        Set(value As String)
            m__Row("Description") = Left(value, 50)
        End Set
    End Property
    Public Overridable Property ReportFileName() As String
        Get
            Return "" & m__Row("ReportFileName")
        End Get
        Set(value As String)
            m__Row("ReportFileName") = Left(value, 50)
        End Set
    End Property
    ''' <summary>
    ''' Typed Object rather than Integer, so the getter returns whatever NothingIfNull gives for the
    ''' stored value. The setter hands the value, with table and column names, to NumericOrEmpty.
    ''' </summary>
    Public Overridable Property PaperSize() As Object
        Get
            Return Common.NothingIfNull(m__Row("PaperSize"))
        End Get
        Set(value As Object)
            m__Row("PaperSize") = TableRow.NumericOrEmpty(value, TABLE_NAME, "PaperSize")
        End Set
    End Property
    Public Overridable Property Copies() As Object
        Get
            Return Common.NothingIfNull(m__Row("Copies"))
        End Get
        Set(value As Object)
            m__Row("Copies") = TableRow.NumericOrEmpty(value, TABLE_NAME, "Copies")
        End Set
    End Property
    Public Overridable Property Collate() As Boolean
        Get
            ' The stored value passes through NothingIfNull and then CBool. New rows from NewTable
            ' start at False.
            Return CBool(Common.NothingIfNull(m__Row("Collate")))
        End Get
        Set(value As Boolean)
            m__Row("Collate") = value
        End Set
    End Property
    Public Overridable Property PaperSource() As Object
        Get
            Return Common.NothingIfNull(m__Row("PaperSource"))
        End Get
        Set(value As Object)
            m__Row("PaperSource") = TableRow.NumericOrEmpty(value, TABLE_NAME, "PaperSource")
        End Set
    End Property
    Public Overridable Property Note() As String
        Get
            Return "" & m__Row("Note")
        End Get
        Set(value As String)
            ' Unlike most string setters, Note is stored without truncation.
            m__Row("Note") = value
        End Set
    End Property
    Public Overridable Property Customized() As Boolean
        Get
            Return CBool(Common.NothingIfNull(m__Row("Customized")))
        End Get
        Set(value As Boolean)
            m__Row("Customized") = value
        End Set
    End Property
    Public Overridable Property DocumentType() As String
        Get
            Return "" & m__Row("DocumentType")
        End Get
        Set(value As String)
            m__Row("DocumentType") = Left(value, 15)
        End Set
    End Property
    Public Overridable Property ReportType() As String
        Get
            Return "" & m__Row("ReportType")
        End Get
        Set(value As String)
            ' Only the first character is kept, so "Standard" is stored as "S".
            m__Row("ReportType") = Left(value, 1)
        End Set
    End Property
    Public Overridable Property ReportDefinition() As String
        Get
            Return "" & m__Row("ReportDefinition")
        End Get
        Set(value As String)
            ' ReportDefinition, like Note, is stored at full length. It is also left out of
            ' SmallColumns.
            m__Row("ReportDefinition") = value
        End Set
    End Property
    Public Overridable Property CreatedBy() As String
        Get
            Return "" & m__Row("CreatedBy")
        End Get
        Set(value As String)
            ' CreatedBy keeps just 3 characters. UpdatedBy below is cut the same way.
            m__Row("CreatedBy") = Left(value, 3)
        End Set
    End Property
    Public Overridable Property CreatedDate() As Object
        Get
            Return Common.NothingIfNull(m__Row("CreatedDate"))
        End Get
        Set(value As Object)
            ' Dates go through DateOrEmpty with the table and column names. The stored result is
            ' whatever that helper returns.
            m__Row("CreatedDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "CreatedDate")
        End Set
    End Property
    Public Overridable Property UpdatedBy() As String
        Get
            Return "" & m__Row("UpdatedBy")
        End Get
        Set(value As String)
            m__Row("UpdatedBy") = Left(value, 3)
        End Set
    End Property
    Public Overridable Property UpdatedDate() As Object
        Get
            Return Common.NothingIfNull(m__Row("UpdatedDate"))
        End Get
        Set(value As Object)
            m__Row("UpdatedDate") = TableRow.DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property
    Public Overridable Property LegacyCSVExport() As Boolean
        Get
            Return CBool(Common.NothingIfNull(m__Row("LegacyCSVExport")))
        End Get
        Set(value As Boolean)
            ' Stored as given. NewTable gives this column a False default, so rows built locally
            ' start with it off.
            m__Row("LegacyCSVExport") = value
        End Set
    End Property
End Class
#End Region
End Namespace
