' Maps the tbImportSku table, whose three string columns TemplateID, SKU and WebProductID together
' identify a row in every lookup and update the class builds. Rows are created or wrapped through
' the constructors and edited through setters that cut each value to a fixed length. Lookups run
' as a chain: GetOpenByTemplateIDSKUWebProductIDQuery builds the SELECT text, the OpenDataRow and
' OpenDataTable functions run it, and OpenByTemplateIDSKUWebProductID wraps the result. Update
' commands are produced for one row or a whole table by passing the same three-column condition to
' SQLModifyGenerator.
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbImportSkuDataRow
     Inherits TableRow
    Public Const SmallColumns As String = "[TemplateID], [SKU], [WebProductID]"
    Const TABLE_NAME As String = "tbImportSku"

    ''' <summary>
    ''' All three columns default to an empty string, so a new row holds DBNull only if one is
    ''' stored explicitly.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As New DataTable(TABLE_NAME)

        Table.Columns.Add("TemplateID", GetType(String))
        Table.Columns("TemplateID").DefaultValue = ""
        Table.Columns.Add("SKU", GetType(String))
        Table.Columns("SKU").DefaultValue = ""
        Table.Columns.Add("WebProductID", GetType(String))
        Table.Columns("WebProductID").DefaultValue = ""

        Return Table
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 matches nothing, so only the database's column layout comes back.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbImportSku] " & _
                                                   "WHERE 1 = 0", TABLE_NAME, False)

    End Function

    Public Sub New()
        Dim Table As DataTable = NewTable()
        Me.m__Row = Table.NewRow()
        Table.Rows.Add(Me.m__Row)
    End Sub

    Public Sub New(ByVal Table As DataTable)
        Me.m__Row = Table.NewRow()
        Table.Rows.Add(Me.m__Row)
    End Sub
    Public Sub New(ByVal Row As DataRow)
        Me.m__Row = Row
    End Sub

    ''' <summary>
    ''' The WHERE condition names every column of the table, so the row is located by its full set
    ''' of values. GenerateUpdateStatementForRow builds the same condition for callers that hold
    ''' only a DataRow.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, _
                                           "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SKU]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SKU")) + " AND [WebProductID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "WebProductID")), AcceptChanges)
    End Function

    ''' <summary>
    ''' The parameter carries the same name as the field m__Row, so the condition here reads from
    ''' the row passed in.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, _
                                           "[TemplateID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "TemplateID")) + " AND [SKU]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "SKU")) + " AND [WebProductID]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "WebProductID")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Appends one command per row to Statements in table order and skips rows for which the
    ''' generator returns Nothing. The list is changed in place, and nothing is returned.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional AcceptChanges As Boolean = False)
        Dim Row As DataRow

        For Each Row In Table.Rows
            Dim Statement As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)

            If (Not Statement Is Nothing) Then
                Statements.Add(Statement)
            End If
        Next
    End Sub

    Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbImportSkuDataRow)
        Dim Collection As New ObservableCollection(Of tbImportSkuDataRow)
        Dim R As DataRow

        For Each R In Table.Rows
             Collection.Add( New tbImportSkuDataRow(R) )
        Next

        Return Collection
    End Function

    Public Shared Function FromDataRow(Row As DataRow) As tbImportSkuDataRow
        If (Row Is Nothing) Then : Return Nothing : End If
        Return New tbImportSkuDataRow(Row)
    End Function

    ''' <summary>
    ''' Calls Me.New() first, so a standalone row exists before the setters write into it. Each
    ''' value then passes through its setter and is truncated.
    ''' </summary>
    Public Sub New(Connections As Connections, TemplateID As String, SKU As String, WebProductID As String)
    Me.New()
    Me.TemplateID = TemplateID
    Me.SKU = SKU
    Me.WebProductID = WebProductID
    End Sub

    ''' <summary>
    ''' Always selects every column with "*" and wraps the row returned by ReturnDataRow through
    ''' FromDataRow.
    ''' </summary>
    Public Shared Function OpenByTemplateIDSKUWebProductID(Connections As Connections, TemplateID As String, SKU As String, WebProductID As String) As tbImportSkuDataRow
        Return FromDataRow(OpenDataRowByTemplateIDSKUWebProductID(Connections, "*", TemplateID, SKU, WebProductID))
    End Function
    Public Shared Function OpenDataRowByTemplateIDSKUWebProductID(Connections As Connections, Columns As String, TemplateID As String, SKU As String, WebProductID As String) As DataRow
        Return Connections.ReturnDataRow(GetOpenByTemplateIDSKUWebProductIDQuery(Connections, Columns, TemplateID, SKU, WebProductID), TABLE_NAME)
    End Function
    Public Shared Function OpenDataTableByTemplateIDSKUWebProductID(Connections As Connections, Columns As String, TemplateID As String, SKU As String, WebProductID As String) As DataTable
        Return Connections.ReturnDataTable(GetOpenByTemplateIDSKUWebProductIDQuery(Connections, Columns, TemplateID, SKU, WebProductID), TABLE_NAME, False)
    End Function
    ''' <summary>
    ''' Columns is inserted into the SELECT text verbatim, so it must be a valid column list such as
    ''' "*" or SmallColumns. Each key value goes through SQLIsEqualTo, and the trailing &amp; ""
    ''' leaves the text unchanged.
    ''' </summary>
    Public Shared Function GetOpenByTemplateIDSKUWebProductIDQuery(Connections As Connections, Columns As String, TemplateID As String, SKU As String, WebProductID As String) As String
        Dim q As String = "Select " + Columns +  " From [tbImportSku] Where [TemplateID]" + SQLIsEqualTo(TemplateID) + " And [SKU]" + SQLIsEqualTo(SKU) + " And [WebProductID]" + SQLIsEqualTo(WebProductID) & ""
	    Return q
    End Function
		Public Overridable Property TemplateID() As String
            Get
                Return "" & m__Row.Item("TemplateID")
            End Get
            Set(Value As String)
                ' Left keeps at most 15 characters, so a 20-character template ID is stored as its
                ' first 15. SKU and WebProductID are capped the same way at 159 and 64.
                m__Row.Item("TemplateID") = Left(Value, 15)
            End Set
        End Property
		Public Overridable Property SKU() As String
            Get
                Return "" & m__Row.Item("SKU")
            End Get
            Set(Value As String)
                m__Row.Item("SKU") = Left(Value, 159)
            End Set
        End Property
		Public Overridable Property WebProductID() As String
            Get
                Return "" & m__Row.Item("WebProductID")
            End Get
            Set(Value As String)
                m__Row.Item("WebProductID") = Left(Value, 64)
            End Set
        End Property

End Class


End Namespace
