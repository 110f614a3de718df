' Wraps one row of the tbEDIOrdersEx table, keyed by GUIDOrder, as a typed object over the DataRow
' held in m__Row. Rows come from a hand-built table, a schema-only database query, a lookup by
' GUIDOrder, or a lookup by GUIDPartner and PONumber together. The partner and PO lookup can
' return several rows, which is why it returns a DataTable and not a single row. The properties
' convert GUID columns to and from strings and trim text to fixed widths. The update generators
' build a WHERE clause on GUIDOrder and hand it, with the row, to SQLModifyGenerator.
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbEDIOrdersExDataRow
    Inherits TableRow

    ''' <summary>
    ''' Column subset for the Columns argument of the Open methods; properties for columns left out
    ''' of it cannot be read from rows loaded that way.
    ''' </summary>
    Public Const SmallColumns As String = _
       "[GUIDOrder], [GUIDPartner], [PONumber], [PODate], [BuyerName], [StoreLocation], [RequestedShipDate], " & _
   "[Exported855], [Exported855Date], [GUIDTransactionSet]"

    Private Const TABLE_NAME As String = "tbEDIOrdersEx"

    Public Shared Function NewTable() As DataTable
        ' create a table with the schema that mirrors the table structure
        Dim newDataTable As DataTable = New DataTable(TABLE_NAME)

        newDataTable.Columns.Add("GUIDOrder", Type.GetType("System.Guid"))
        ' Only GUIDOrder gets an empty-Guid default; GUIDPartner and GUIDTransactionSet start as
        ' DBNull, and their getters return "" for that.
        newDataTable.Columns("GUIDOrder").DefaultValue = Guid.Empty
        newDataTable.Columns.Add("GUIDPartner", Type.GetType("System.Guid"))
        newDataTable.Columns.Add("PONumber", Type.GetType("System.String"))
        newDataTable.Columns.Add("PODate", Type.GetType("System.DateTime"))
        newDataTable.Columns.Add("BuyerName", Type.GetType("System.String"))
        newDataTable.Columns.Add("StoreLocation", Type.GetType("System.String"))
        newDataTable.Columns.Add("RequestedShipDate", Type.GetType("System.DateTime"))
        newDataTable.Columns.Add("Exported855", Type.GetType("System.Boolean"))
        ' The False default keeps the Exported855 flag from reading as null on a freshly added
        ' row.
        newDataTable.Columns("Exported855").DefaultValue = False
        newDataTable.Columns.Add("Exported855Date", Type.GetType("System.DateTime"))
        newDataTable.Columns.Add("GUIDTransactionSet", Type.GetType("System.Guid"))

        Return newDataTable
    End Function

    ''' <summary>
    ''' The query can never match a row, so only the schema as defined in the database comes back.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' Initialize the table by querying for no rows
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIOrdersEx] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    Public Sub New()
        ' Initialize the table to one row
        Dim newDataTable As DataTable = NewTable()
        ' Adding the row to its table moves it from Detached to Added, so it is treated as a new
        ' row.
        m__Row = newDataTable.NewRow()
        newDataTable.Rows.Add(m__Row)
    End Sub

    Public Sub New(ByVal Table As DataTable)
        ' add a row to the table, using the schema
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The wrapper and the caller share the same DataRow instance.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        ' Initialize this row as a reference to the passed in DataRow
        m__Row = Row
    End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        ' The key is read from the row at call time, so the statement targets whatever GUIDOrder
        ' currently holds.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")), AcceptChanges)
    End Function

    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDOrder]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrder")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Appends to the caller's list instead of returning a new one, so statements for several
    ''' tables can be collected in one ArrayList.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        Dim Row As DataRow
        Dim Statement As SqlCommand

        For Each Row In Table.Rows
            Statement = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Statement IsNot Nothing Then Statements.Add(Statement)
        Next
    End Sub

    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbEDIOrdersExDataRow)
        Dim ReturnValue As New ObservableCollection(Of tbEDIOrdersExDataRow)
        For Each Row As DataRow In Table.Rows
            ReturnValue.Add(New tbEDIOrdersExDataRow(Row))
        Next
        Return ReturnValue
    End Function

    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDIOrdersExDataRow
        ' Returning Nothing here is what makes OpenByGUIDOrder return Nothing when no order is
        ' found.
        If Row Is Nothing Then Return Nothing
        Return New tbEDIOrdersExDataRow(Row)
    End Function

    ''' <summary>
    ''' Creates the row in memory and sets only its key; nothing is read from the database.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDOrder As String)
        Me.New()
        Me.GUIDOrder = GUIDOrder
    End Sub


    ''' <summary>
    ''' Loads all columns via "*", then wraps the single returned DataRow.
    ''' </summary>
    Public Shared Function OpenByGUIDOrder(ByVal Connections As Connections, ByVal GUIDOrder As String) As tbEDIOrdersExDataRow
        Return FromDataRow(OpenDataRowByGUIDOrder(Connections, "*", GUIDOrder))
    End Function

    Public Shared Function OpenDataRowByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataRow
        ' Initialize this row by querying for a specific row
        Return Connections.ReturnDataRow(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDOrder(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As DataTable
        ' Initialize this row by querying for a specific row
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderQuery(Connections, Columns, GUIDOrder), TABLE_NAME, False)
    End Function

    Public Shared Function GetOpenByGUIDOrderQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrder As String) As String
        ' Initialize this row by querying for a specific row
        Return "Select " & Columns & " From [tbEDIOrdersEx] Where [GUIDOrder]" & SQLIsEqualTo(GUIDOrder) & ""
    End Function



    ''' <summary>
    ''' A partner can have more than one row with the same PO number, so all matches come back as a
    ''' table and can be wrapped with CollectionFromTable.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDPartnerPONumber(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPartner As String,  ByVal PONumber As String ) As DataTable
        ' Initialize this table by querying 
        Return Connections.ReturnDataTable(GetOpenByGUIDPartnerPONumberQuery(Connections, Columns, GUIDPartner, PONumber), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Both conditions must hold: for Columns "*" the text is "Select * From [tbEDIOrdersEx] Where
    ''' [GUIDPartner]", the SQLIsEqualTo output for the partner, " And [PONumber]", then the
    ''' SQLIsEqualTo output for the PO number.
    ''' </summary>
    Public Shared Function GetOpenByGUIDPartnerPONumberQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDPartner As String,  ByVal PONumber As String ) As String
        ' Initialize this row by querying for a specific row
                Return "Select " & Columns & " From [tbEDIOrdersEx] Where [GUIDPartner]" & SQLIsEqualTo(GUIDPartner) & " And [PONumber]" & SQLIsEqualTo(PONumber) & ""
    End Function


    Public Overridable Property GUIDOrder() As String
        Get
            ' A null key reads back as "" because of the concatenation with "".
            Return "" & Common.ToAdodbGuid(m__Row("GUIDOrder"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDOrder") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property GUIDPartner() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row("GUIDPartner"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDPartner") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property PONumber() As String
        Get
            Return "" & m__Row("PONumber")
        End Get
        Set(ByVal Value As String)
            ' PO numbers longer than 40 characters are cut to their first 40, so two long PO
            ' numbers that share a 40-character prefix are stored identically.
            m__Row("PONumber") = Left(Value, 40)
        End Set
    End Property

    Public Overridable Property PODate() As Object
        Get
            ' Date properties are typed Object so an unset date can be returned instead of a
            ' default DateTime.
            Return NothingIfNull(m__Row("PODate"))
        End Get
        Set(ByVal Value As Object)
            m__Row("PODate") = DateOrEmpty(Value, TABLE_NAME, "PODate")
        End Set
    End Property

    Public Overridable Property BuyerName() As String
        Get
            Return "" & m__Row("BuyerName")
        End Get
        Set(ByVal Value As String)
            ' Names over 35 characters keep only their first 35.
            m__Row("BuyerName") = Left(Value, 35)
        End Set
    End Property

    Public Overridable Property StoreLocation() As String
        Get
            Return "" & m__Row("StoreLocation")
        End Get
        Set(ByVal Value As String)
            ' Truncated to 41 characters to fit the column.
            m__Row("StoreLocation") = Left(Value, 41)
        End Set
    End Property

    Public Overridable Property RequestedShipDate() As Object
        Get
            Return NothingIfNull(m__Row("RequestedShipDate"))
        End Get
        Set(ByVal Value As Object)
            m__Row("RequestedShipDate") = DateOrEmpty(Value, TABLE_NAME, "RequestedShipDate")
        End Set
    End Property

    Public Overridable Property Exported855() As Boolean
        Get
            ' The flag is read through NothingIfNull and converted to the Boolean return type.
            Return NothingIfNull(m__Row("Exported855"))
        End Get
        Set(ByVal Value As Boolean)
            m__Row("Exported855") = Value
        End Set
    End Property

    Public Overridable Property Exported855Date() As Object
        Get
            Return NothingIfNull(m__Row("Exported855Date"))
        End Get
        Set(ByVal Value As Object)
            ' The table and column names go to DateOrEmpty along with the value being stored.
            m__Row("Exported855Date") = DateOrEmpty(Value, TABLE_NAME, "Exported855Date")
        End Set
    End Property

    Public Overridable Property GUIDTransactionSet() As String
        Get
            ' The same string-to-Guid round trip as the other GUID columns, so an empty string is
            ' returned when the column is null.
            Return "" & Common.ToAdodbGuid(m__Row("GUIDTransactionSet"))
        End Get
        Set(ByVal Value As String)
            m__Row("GUIDTransactionSet") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property
End Class
End Namespace
