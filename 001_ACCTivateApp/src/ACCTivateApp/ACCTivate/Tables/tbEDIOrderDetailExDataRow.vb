' Wraps one row of the tbEDIOrderDetailEx table, whose key column is GUIDOrderDetail, as a typed
' object over a DataRow held in m__Row. A row comes from one of three places: a hand-built
' in-memory table, a schema-only table read from the database, or a single-row or multi-row query
' by GUIDOrderDetail. The typed properties then read and write m__Row directly. Strings are cut to
' fixed lengths and GUIDs are converted between string and Guid forms. The update generators pass
' the row and a GUIDOrderDetail WHERE clause to SQLModifyGenerator, which turns pending edits into
' a SqlCommand.
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbEDIOrderDetailExDataRow
    Inherits TableRow

    ''' <summary>
    ''' Column list that can be passed as the Columns argument of the Open methods in place of "*";
    ''' a column left out of the query is missing from the resulting row, so its property would fail
    ''' on access.
    ''' </summary>
    Public Const SmallColumns As String = _
       "[GUIDOrderDetail], [LineNumber], [QtyOrdered], [Unit], [Price], [BuyerProductID], [VendorProductID], " & _
   "[UPCProductID], [ProductDescription], [CaseSize], [CaseUnit], [CreatedShipInfo], [CreatedShipInfoDate]"

    Private Const TABLE_NAME As String = "tbEDIOrderDetailEx"

    ''' <summary>
    ''' Builds the schema in code without a database round trip, so column names and types here must
    ''' be kept in step with the properties below.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        ' create a table with the schema that mirrors the table structure
        Dim newDataTable As DataTable = New DataTable(TABLE_NAME)

        newDataTable.Columns.Add("GUIDOrderDetail", Type.GetType("System.Guid"))
        ' A new row gets an empty Guid key rather than DBNull, so the update WHERE clause always
        ' has a key value to compare against.
        newDataTable.Columns("GUIDOrderDetail").DefaultValue = Guid.Empty
        newDataTable.Columns.Add("LineNumber", Type.GetType("System.String"))
        newDataTable.Columns.Add("QtyOrdered", Type.GetType("System.Decimal"))
        newDataTable.Columns.Add("Unit", Type.GetType("System.String"))
        newDataTable.Columns.Add("Price", Type.GetType("System.Decimal"))
        newDataTable.Columns.Add("BuyerProductID", Type.GetType("System.String"))
        newDataTable.Columns.Add("VendorProductID", Type.GetType("System.String"))
        newDataTable.Columns.Add("UPCProductID", Type.GetType("System.String"))
        newDataTable.Columns.Add("ProductDescription", Type.GetType("System.String"))
        newDataTable.Columns.Add("CaseSize", Type.GetType("System.Int32"))
        newDataTable.Columns.Add("CaseUnit", Type.GetType("System.String"))
        newDataTable.Columns.Add("CreatedShipInfo", Type.GetType("System.Boolean"))
        ' Starting the flag at False keeps the Boolean property from reading a null on a fresh
        ' row.
        newDataTable.Columns("CreatedShipInfo").DefaultValue = False
        newDataTable.Columns.Add("CreatedShipInfoDate", Type.GetType("System.DateTime"))

        Return newDataTable
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 matches no rows, so the result carries the database's own column schema with an
    ''' empty row set.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        ' Initialize the table by querying for no rows
        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIOrderDetailEx] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    Public Sub New()
        ' Initialize the table to one row
        Dim newDataTable As DataTable = NewTable()
        ' NewRow only builds a detached row; Rows.Add attaches it so its RowState becomes Added
        ' and it belongs to the one-row table it was created for.
        m__Row = newDataTable.NewRow()
        newDataTable.Rows.Add(m__Row)
    End Sub

    Public Sub New(ByVal Table As DataTable)
        ' add a row to the table, using the schema
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' No copy is made: edits through this object change the caller's DataRow and any table it
    ''' belongs to.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        ' Initialize this row as a reference to the passed in DataRow
        m__Row = Row
    End Sub

    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        ' The WHERE clause is "[GUIDOrderDetail]" followed by whatever SQLIsEqualTo returns for
        ' the row's current key value, so changing the key before generating targets the new key,
        ' not the stored one.
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetail")), AcceptChanges)
    End Function

    ''' <summary>
    ''' Shared form of GenerateUpdateStatement for a bare DataRow; the parameter named m__Row
    ''' shadows the instance field, so only the passed row is used.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDOrderDetail]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetail")), AcceptChanges)
    End Function

    Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
        Dim Row As DataRow
        Dim Statement As SqlCommand

        ' Rows are visited in table order and any row for which the generator returns Nothing adds
        ' nothing, so Statements can end up shorter than Table.Rows.
        For Each Row In Table.Rows
            Statement = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Statement IsNot Nothing Then Statements.Add(Statement)
        Next
    End Sub

    ''' <summary>
    ''' Every wrapper refers to the table's own DataRow, so edits through the collection show up in
    ''' Table.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbEDIOrderDetailExDataRow)
        Dim ReturnValue As New ObservableCollection(Of tbEDIOrderDetailExDataRow)
        For Each Row As DataRow In Table.Rows
            ReturnValue.Add(New tbEDIOrderDetailExDataRow(Row))
        Next
        Return ReturnValue
    End Function

    Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDIOrderDetailExDataRow
        ' Passes Nothing through, so a lookup that finds no row yields Nothing rather than a
        ' wrapper around a null row.
        If Row Is Nothing Then Return Nothing
        Return New tbEDIOrderDetailExDataRow(Row)
    End Function

    ''' <summary>
    ''' Builds a new one-row in-memory record keyed by GUIDOrderDetail without querying the
    ''' database; Connections plays no part in it.
    ''' </summary>
    Public Sub New(ByVal Connections As Connections, ByVal GUIDOrderDetail As String)
        Me.New()
        Me.GUIDOrderDetail = GUIDOrderDetail
    End Sub


    ''' <summary>
    ''' Selects every column, so all typed properties are usable on the result.
    ''' </summary>
    Public Shared Function OpenByGUIDOrderDetail(ByVal Connections As Connections, ByVal GUIDOrderDetail As String) As tbEDIOrderDetailExDataRow
        Return FromDataRow(OpenDataRowByGUIDOrderDetail(Connections, "*", GUIDOrderDetail))
    End Function

    Public Shared Function OpenDataRowByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataRow
        ' Initialize this row by querying for a specific row
        Return Connections.ReturnDataRow(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME)
    End Function

    Public Shared Function OpenDataTableByGUIDOrderDetail(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As DataTable
        ' Initialize this row by querying for a specific row
        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Columns is inserted verbatim into the SELECT; with Columns = "[Unit], [Price]" the text
    ''' starts "Select [Unit], [Price] From [tbEDIOrderDetailEx] Where [GUIDOrderDetail]", then the
    ''' SQLIsEqualTo output follows.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderDetailQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDOrderDetail As String) As String
        ' Initialize this row by querying for a specific row
        Return "Select " & Columns & " From [tbEDIOrderDetailEx] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""
    End Function

    Public Overridable Property GUIDOrderDetail() As String
        Get
            ' Concatenating with "" turns a DBNull or Nothing result into an empty string instead
            ' of raising an error.
            Return "" & Common.ToAdodbGuid(m__Row("GUIDOrderDetail"))
        End Get
        Set(ByVal Value As String)
            ' The string is converted to the column's Guid form before storage, so the column
            ' keeps its System.Guid type.
            m__Row("GUIDOrderDetail") = Common.ToAdoDotNetGuid(Value)
        End Set
    End Property

    Public Overridable Property LineNumber() As String
        Get
            Return "" & m__Row("LineNumber")
        End Get
        Set(ByVal Value As String)
            ' Left truncates silently to the column width: a 14-character value such as
            ' "ABCDEFGHIJKLMN" is stored as "ABCDEFGHIJK".
            m__Row("LineNumber") = Left(Value, 11)
        End Set
    End Property

    Public Overridable Property QtyOrdered() As Object
        Get
            ' Numeric properties are typed Object so a missing value can be represented rather
            ' than forced to zero.
            Return NothingIfNull(m__Row("QtyOrdered"))
        End Get
        Set(ByVal Value As Object)
            ' The table and column names are passed along so the helper can say which field
            ' received the value.
            m__Row("QtyOrdered") = NumericOrEmpty(Value, TABLE_NAME, "QtyOrdered")
        End Set
    End Property

    Public Overridable Property Unit() As String
        Get
            Return "" & m__Row("Unit")
        End Get
        Set(ByVal Value As String)
            m__Row("Unit") = Left(Value, 5)
        End Set
    End Property

    Public Overridable Property Price() As Object
        Get
            Return NothingIfNull(m__Row("Price"))
        End Get
        Set(ByVal Value As Object)
            m__Row("Price") = NumericOrEmpty(Value, TABLE_NAME, "Price")
        End Set
    End Property

    Public Overridable Property BuyerProductID() As String
        Get
            Return "" & m__Row("BuyerProductID")
        End Get
        Set(ByVal Value As String)
            m__Row("BuyerProductID") = Left(Value, 159)
        End Set
    End Property

    Public Overridable Property VendorProductID() As String
        Get
            Return "" & m__Row("VendorProductID")
        End Get
        Set(ByVal Value As String)
            m__Row("VendorProductID") = Left(Value, 159)
        End Set
    End Property

    Public Overridable Property UPCProductID() As String
        Get
            Return "" & m__Row("UPCProductID")
        End Get
        Set(ByVal Value As String)
            m__Row("UPCProductID") = Left(Value, 31)
        End Set
    End Property

    Public Overridable Property ProductDescription() As String
        Get
            Return "" & m__Row("ProductDescription")
        End Get
        Set(ByVal Value As String)
            m__Row("ProductDescription") = Left(Value, 80)
        End Set
    End Property

    Public Overridable Property CaseSize() As Object
        Get
            Return NothingIfNull(m__Row("CaseSize"))
        End Get
        Set(ByVal Value As Object)
            m__Row("CaseSize") = NumericOrEmpty(Value, TABLE_NAME, "CaseSize")
        End Set
    End Property

    Public Overridable Property CaseUnit() As String
        Get
            Return "" & m__Row("CaseUnit")
        End Get
        Set(ByVal Value As String)
            m__Row("CaseUnit") = Left(Value, 2)
        End Set
    End Property

    Public Overridable Property CreatedShipInfo() As Boolean
        Get
            ' The value from NothingIfNull is converted to the declared Boolean type on return.
            Return NothingIfNull(m__Row("CreatedShipInfo"))
        End Get
        Set(ByVal Value As Boolean)
            m__Row("CreatedShipInfo") = Value
        End Set
    End Property

    Public Overridable Property CreatedShipInfoDate() As Object
        Get
            Return NothingIfNull(m__Row("CreatedShipInfoDate"))
        End Get
        Set(ByVal Value As Object)
            ' Dates go through DateOrEmpty with the table and column names, the same way numeric
            ' fields go through NumericOrEmpty.
            m__Row("CreatedShipInfoDate") = DateOrEmpty(Value, TABLE_NAME, "CreatedShipInfoDate")
        End Set
    End Property
End Class
End Namespace
