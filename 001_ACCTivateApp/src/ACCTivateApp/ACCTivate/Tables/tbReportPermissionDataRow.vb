' Gives typed access to one row of tbReportPermission and builds the SQL that reads and saves such
' rows. An instance owns one DataRow in the inherited m__Row field. The row is taken from a blank
' NewTable table, added to a caller's table, or wrapped from a row the Open... methods fetch
' through Connections. Rows are found either by GUIDReportPermission, which is also the key in
' save statements from SQLModifyGenerator, or by the pair ReportID and GUIDAccess. Setters write
' into the row directly and trim ReportID and Option to their column widths.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbReportPermissionDataRow

        Inherits TableRow

        ''' <summary>
        ''' Lists all four columns NewTable defines, in the bracketed form the Columns argument
        ''' below expects.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDReportPermission], [ReportID], [GUIDAccess], [Option]"

#Region "  Definitions  "
        Private Const TABLE_NAME As String = "tbReportPermission"
#End Region

#Region "  Table  "
        Public Shared Function NewTable() As DataTable

            Dim Table As New DataTable(TABLE_NAME)

            ' Option has no default, so new rows hold DBNull there; its getter still returns an
            ' empty string because "" & DBNull gives "".
            With Table.Columns
                .Add("GUIDReportPermission", GetType(Guid))
                .Item("GUIDReportPermission").DefaultValue = Guid.Empty
                .Add("ReportID", GetType(String))
                .Item("ReportID").DefaultValue = ""
                .Add("GUIDAccess", GetType(Guid))
                .Item("GUIDAccess").DefaultValue = Guid.Empty
                .Add("Option", GetType(String))
            End With

            Return Table

        End Function

        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            ' The always-false filter returns an empty table shaped like the database table.
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbReportPermission] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' The fresh row is added to its own table, so its RowState is Added.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The caller's table must contain the four column names the properties index.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The wrapper uses the caller's row itself, not a copy.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            ' Saves match only GUIDReportPermission, not ReportID and GUIDAccess, even though that
            ' pair can also locate a row.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDReportPermission]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDReportPermission")), AcceptChanges)
        End Function

        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDReportPermission]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDReportPermission")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Rows whose Generate result is Nothing add nothing to Statements.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each r As DataRow In Table.Rows
                Dim s As SqlCommand = GenerateUpdateStatementForRow(r, AcceptChanges)
                If s IsNot Nothing Then Statements.Add(s)
            Next
        End Sub

        ''' <summary>
        ''' Wrappers share rows with Table; an empty table yields an empty collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbReportPermissionDataRow)
            Dim Collection As New ObservableCollection(Of tbReportPermissionDataRow)
            For Each r As DataRow In Table.Rows
                Collection.Add(New tbReportPermissionDataRow(r))
            Next
            Return Collection
        End Function

        Public Shared Function FromDataRow(Row As DataRow) As tbReportPermissionDataRow
            If Row Is Nothing Then Return Nothing
            Return New tbReportPermissionDataRow(Row)
        End Function

        ''' <summary>
        ''' Sets only the key; ReportID keeps its default "" and GUIDAccess keeps Guid.Empty until
        ''' assigned.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections,
                       ByVal GUIDReportPermission As String)
            Me.New()
            Me.GUIDReportPermission = GUIDReportPermission
        End Sub
#End Region

#Region "  Opens  "
        Public Shared Function OpenByGUIDReportPermission(Connections As Connections, GUIDReportPermission As String) As tbReportPermissionDataRow
            Return FromDataRow(OpenDataRowByGUIDReportPermission(Connections, "*", GUIDReportPermission))
        End Function

        Public Shared Function OpenDataRowByGUIDReportPermission(Connections As Connections, Columns As String, ByVal GUIDReportPermission As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDReportPermissionQuery(Connections, Columns, GUIDReportPermission), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDReportPermission(Connections As Connections, Columns As String, ByVal GUIDReportPermission As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDReportPermissionQuery(Connections, Columns, GUIDReportPermission), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDReportPermissionQuery(Connections As Connections, Columns As String, ByVal GUIDReportPermission As String) As String
            Return "Select " & Columns & " From [tbReportPermission] Where [GUIDReportPermission]" & SQLIsEqualTo(GUIDReportPermission) & ""
        End Function

        ''' <summary>
        ''' Second lookup path by the report and access pair; it yields Nothing through FromDataRow
        ''' when ReturnDataRow gives Nothing.
        ''' </summary>
        Public Shared Function OpenByReportIDGUIDAccess(Connections As Connections, ReportID As String, GUIDAccess As String) As tbReportPermissionDataRow
            Return FromDataRow(OpenDataRowByReportIDGUIDAccess(Connections, "*", ReportID, GUIDAccess))
        End Function

        Public Shared Function OpenDataRowByReportIDGUIDAccess(Connections As Connections, Columns As String, ByVal ReportID As String, ByVal GUIDAccess As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByReportIDGUIDAccessQuery(Connections, Columns, ReportID, GUIDAccess), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByReportIDGUIDAccess(Connections As Connections, Columns As String, ByVal ReportID As String, ByVal GUIDAccess As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByReportIDGUIDAccessQuery(Connections, Columns, ReportID, GUIDAccess), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByReportIDGUIDAccessQuery(Connections As Connections, Columns As String, ByVal ReportID As String, ByVal GUIDAccess As String) As String
            ' Both values are rendered by SQLIsEqualTo; ReportID is used as given, without the
            ' 15-character cut the property applies.
            Return "Select " & Columns & " From [tbReportPermission] Where [ReportID]" & SQLIsEqualTo(ReportID) & " And [GUIDAccess]" & SQLIsEqualTo(GUIDAccess) & ""
        End Function

#End Region

#Region "  Properties  "

        Public Overridable Property GUIDReportPermission As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDReportPermission"))
            End Get
            Set(value As String)
                m__Row("GUIDReportPermission") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property ReportID As String
            Get
                Return "" & m__Row("ReportID")
            End Get
            Set(value As String)
                ' Cut to 15 characters, so a 20-character ID keeps its first 15.
                m__Row("ReportID") = Left(value, 15)
            End Set
        End Property

        Public Overridable Property GUIDAccess As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDAccess"))
            End Get
            Set(value As String)
                m__Row("GUIDAccess") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ''' <summary>
        ''' The brackets let the keyword Option serve as a property name.
        ''' </summary>
        Public Overridable Property [Option] As String
            Get
                Return "" & m__Row("Option")
            End Get
            Set(value As String)
                ' Only the first character is stored, so "RW" becomes "R".
                m__Row("Option") = Left(value, 1)
            End Set
        End Property

#End Region

    End Class
End Namespace
