' Wraps one row of the tbCreditCardAuthorization table in typed properties and supplies the SQL to
' load or save such rows. A wrapper holds one DataRow in the inherited m__Row field. That row
' comes from a blank table built by NewTable, from a caller's table, or from a row returned by the
' Open... methods. Properties read and write that row directly and trim strings to column widths.
' Save statements come from SQLModifyGenerator, keyed on the pair GUIDOrder plus CCAuthTime, which
' is also the pair the Open... queries filter on.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbCreditCardAuthorizationDataRow

        Inherits TableRow

        ''' <summary>
        ''' Can be passed as the Columns argument of the query builders below, since they splice
        ''' that text verbatim after Select; it names every column NewTable defines.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDOrder], [CCAuthTime], [CCAuthAmount], [CCTransID], [CCAuthorizationCode], [Status]"

#Region "  Definitions  "
        Private Const TABLE_NAME As String = "tbCreditCardAuthorization"
#End Region

#Region "  Table  "
        Public Shared Function NewTable() As DataTable

            Dim Table As New DataTable(TABLE_NAME)

            ' Defaults apply to rows created from this table; CCAuthorizationCode has none, so a
            ' new row holds DBNull there until set, which its getter turns into an empty string
            ' because "" & DBNull gives "".
            With Table.Columns
                .Add("GUIDOrder", GetType(Guid))
                .Item("GUIDOrder").DefaultValue = Guid.Empty
                .Add("CCAuthTime", GetType(Date))
                .Item("CCAuthTime").DefaultValue = Date.MinValue
                .Add("CCAuthAmount", GetType(Decimal))
                .Item("CCAuthAmount").DefaultValue = 0
                .Add("CCTransID", GetType(String))
                .Item("CCTransID").DefaultValue = ""
                .Add("CCAuthorizationCode", GetType(String))
                .Add("Status", GetType(Integer))
                .Item("Status").DefaultValue = 1
            End With

            Return Table

        End Function

        ''' <summary>
        ''' The WHERE 1 = 0 filter matches no rows, so the result carries the database's own column
        ''' schema with no data.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbCreditCardAuthorization] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' The row is added to its table so it is attached with RowState Added rather than left
        ''' detached.
        ''' </summary>
        Public Sub New()
            Dim Table As DataTable = NewTable()
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Table must contain the columns the properties index by name; a missing column raises an
        ''' error only when that property is used.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow()
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' The row is not copied, so property writes change the caller's row in place.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' The WHERE text combines both key columns, so a row is matched only when GUIDOrder and
        ''' CCAuthTime both agree.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")) & " AND [CCAuthTime]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "CCAuthTime")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Shared form of the same statement for a bare DataRow; the parameter named m__Row is what
        ''' is read here.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")) & " AND [CCAuthTime]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "CCAuthTime")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Adds one statement per row to the caller's list and skips rows for which Generate
        ''' returns Nothing, so the list can grow by fewer items than the row count.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each r As DataRow In Table.Rows
                Dim s As SqlCommand = GenerateUpdateStatementForRow(r, AcceptChanges)
                If s IsNot Nothing Then Statements.Add(s)
            Next
        End Sub

        ''' <summary>
        ''' Each wrapper shares its DataRow with Table; an empty table gives an empty collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbCreditCardAuthorizationDataRow)
            Dim Collection As New ObservableCollection(Of tbCreditCardAuthorizationDataRow)
            For Each r As DataRow In Table.Rows
                Collection.Add(New tbCreditCardAuthorizationDataRow(r))
            Next
            Return Collection
        End Function

        ''' <summary>
        ''' Returning Nothing for Nothing lets the Open... methods pass a missing result through
        ''' instead of wrapping it.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbCreditCardAuthorizationDataRow
            If Row Is Nothing Then Return Nothing
            Return New tbCreditCardAuthorizationDataRow(Row)
        End Function

        Public Sub New(ByVal Connections As Connections,
                       ByVal GUIDOrder As String,
                       ByVal CCAuthTime As Date)
            Me.New()
            Me.GUIDOrder = GUIDOrder
            Me.CCAuthTime = CCAuthTime
        End Sub
#End Region

#Region "  Opens  "
        Public Shared Function OpenByGUIDOrderCCAuthTime(Connections As Connections, GUIDOrder As String, CCAuthTime As Date) As tbCreditCardAuthorizationDataRow
            Return FromDataRow(OpenDataRowByGUIDOrderCCAuthTime(Connections, "*", GUIDOrder, CCAuthTime))
        End Function

        Public Shared Function OpenDataRowByGUIDOrderCCAuthTime(Connections As Connections, Columns As String, ByVal GUIDOrder As String, ByVal CCAuthTime As Date) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDOrderCCAuthTimeQuery(Connections, Columns, GUIDOrder, CCAuthTime), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDOrderCCAuthTime(Connections As Connections, Columns As String, ByVal GUIDOrder As String, ByVal CCAuthTime As Date) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDOrderCCAuthTimeQuery(Connections, Columns, GUIDOrder, CCAuthTime), TABLE_NAME, False)
        End Function

        Public Shared Function GetOpenByGUIDOrderCCAuthTimeQuery(Connections As Connections, Columns As String, ByVal GUIDOrder As String, ByVal CCAuthTime As Date) As String
            ' Columns goes in unchanged, so pass "*" or SmallColumns; both key values are rendered
            ' through SQLIsEqualTo.
            Return "Select " & Columns & " From [tbCreditCardAuthorization] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & " And [CCAuthTime]" & SQLIsEqualTo(CCAuthTime) & ""
        End Function

#End Region

#Region "  Properties  "

        Public Overridable Property GUIDOrder As String
            Get
                ' The column holds a Guid; the getter and setter convert through ToAdodbGuid and
                ' ToAdoDotNetGuid so callers only handle a string.
                Return "" & ToAdodbGuid(m__Row("GUIDOrder"))
            End Get
            Set(value As String)
                m__Row("GUIDOrder") = ToAdoDotNetGuid(value)
            End Set
        End Property

        Public Overridable Property CCAuthTime As Date
            Get
                ' If NothingIfNull yields Nothing, CDate returns Date's default value instead of
                ' failing; CCAuthAmount and Status behave the same way and give 0.
                Return CDate(NothingIfNull(m__Row("CCAuthTime")))
            End Get
            Set(value As Date)
                m__Row("CCAuthTime") = value
            End Set
        End Property

        Public Overridable Property CCAuthAmount As Decimal
            Get
                Return CDec(NothingIfNull(m__Row("CCAuthAmount")))
            End Get
            Set(value As Decimal)
                m__Row("CCAuthAmount") = value
            End Set
        End Property

        Public Overridable Property CCTransID As String
            Get
                Return "" & m__Row("CCTransID")
            End Get
            Set(value As String)
                ' Left keeps the first 20 characters, so a 25-character ID loses its last 5;
                ' Nothing is stored as an empty string.
                m__Row("CCTransID") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property CCAuthorizationCode As String
            Get
                Return "" & m__Row("CCAuthorizationCode")
            End Get
            Set(value As String)
                ' Cut to 6 characters, so "ABC12345" is stored as "ABC123".
                m__Row("CCAuthorizationCode") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property Status As Integer
            Get
                Return CInt(NothingIfNull(m__Row("Status")))
            End Get
            Set(value As Integer)
                m__Row("Status") = value
            End Set
        End Property

#End Region

    End Class
End Namespace
