' Wraps one row of the tbOrderDetailLot table, keeping it in the inherited m__Row field and
' exposing each column as a typed property. Rows come from a schema built in memory, from an empty
' query that returns the database schema, or from lookup queries keyed on GUIDOrderDetailLot or on
' any of the other GUID columns. Reads and writes go straight to the underlying DataRow, so
' wrappers made over a shared table edit that table. Changes go back to the database as SqlCommand
' objects built one per row, with the GUIDOrderDetailLot value forming the WHERE condition.
Imports SysCacheTools
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbOrderDetailLotDataRow

    Inherits TableRow

    ''' <summary>
    ''' Names every column that NewTable() adds, in the same order, so callers can pass it as the
    ''' Columns argument of the Open... methods instead of "*".
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDInvoiceDetail], [Location], [GUIDINVLotSerial], [GUIDOrderDetail], [GUIDProduct], [Quantity], [GUIDOrderDetailLot], [Weight], [Length], [GUIDWHLocation]"

    Private Const TABLE_NAME As String = "tbOrderDetailLot"

    ''' <summary>
    ''' Builds the schema without touching the database. A column added here also needs adding to
    ''' SmallColumns and as a property, or it cannot be read or set through this class.
    ''' </summary>
    Public Shared Function NewTable() As DataTable

        NewTable = New DataTable(TABLE_NAME)

        With NewTable.Columns

            .Add("GUIDInvoiceDetail", GetType(System.Guid))

            .Add("Location", GetType(System.String))

            .Add("GUIDINVLotSerial", GetType(System.Guid))

            .Add("GUIDOrderDetail", GetType(System.Guid))

            .Add("GUIDProduct", GetType(System.Guid))

            .Add("Quantity", GetType(System.Decimal))

            .Add("GUIDOrderDetailLot", GetType(System.Guid))

            ' A new row starts with Guid.Empty as its key rather than DBNull, so
            ' GenerateUpdateStatement has a key value to read even if the caller never sets one.
            .Item("GUIDOrderDetailLot").DefaultValue = System.Guid.Empty

            .Add("Weight", GetType(System.Decimal))

            .Add("Length", GetType(System.Decimal))

            .Add("GUIDWHLocation", GetType(System.Guid))

        End With

    End Function


    ''' <summary>
    ''' Takes the schema from the live table instead. WHERE 1 = 0 matches no rows, so the result has
    ''' the database's columns but zero rows.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable

        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbOrderDetailLot] WHERE 1 = 0", TABLE_NAME, False)

    End Function


    ''' <summary>
    ''' Gives the wrapper a private one-row table. Adding the row places it in that table in the
    ''' Added state rather than leaving it Detached.
    ''' </summary>
    Public Sub New()

        Dim t As DataTable = NewTable()
        m__Row = t.NewRow
        t.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Appends a new row to the caller's table, so that table grows by one row for each wrapper
    ''' built this way.
    ''' </summary>
    Public Sub New(Table As DataTable)

        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Wraps an existing row without copying it or adding it anywhere, so property writes change
    ''' that row in place.
    ''' </summary>
    Public Sub New(Row As DataRow)

        m__Row = Row

    End Sub

    ''' <summary>
    ''' The WHERE condition is "[GUIDOrderDetailLot]" joined to SQLIsEqualTo's output for the key,
    ''' read through GetDataRowValue. AcceptChanges is passed through unchanged.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand

        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDOrderDetailLot]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetailLot")), AcceptChanges)

    End Function

    ''' <summary>
    ''' Does the same job as GenerateUpdateStatement, but for a bare DataRow, so the rows of a table
    ''' can be processed without wrapping each one. The parameter is a local DataRow, not the
    ''' inherited field.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand

        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDOrderDetailLot]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDOrderDetailLot")), AcceptChanges)

    End Function

    ''' <summary>
    ''' Adds to the caller's list rather than replacing it, so statements for several tables can be
    ''' gathered in one list. A row for which no command comes back is skipped, so the list can gain
    ''' fewer entries than the table has rows.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)

        For Each Row As DataRow In Table.Rows
            Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Not Statement Is Nothing Then Statements.Add(Statement)
        Next

    End Sub

    ''' <summary>
    ''' Each wrapper shares its DataRow with Table, so edits made through the collection show up in
    ''' Table. An empty table gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbOrderDetailLotDataRow)

        Dim l As New ObjectModel.ObservableCollection(Of tbOrderDetailLotDataRow)
        For Each Row As DataRow In Table.Rows
            l.Add(New tbOrderDetailLotDataRow(Row))
        Next
        Return l

    End Function

    ''' <summary>
    ''' Passes Nothing through instead of wrapping it, so a caller of OpenByGUIDOrderDetailLot can
    ''' test the result for Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbOrderDetailLotDataRow

        If Row Is Nothing Then

            Return Nothing

        Else

            Return New tbOrderDetailLotDataRow(Row)

        End If

    End Function

    ''' <summary>
    ''' Builds a new one-row table and sets the given key on it through the property. The database
    ''' is not queried, so this does not load an existing record.
    ''' </summary>
    Public Sub New(Connections As Connections,
                             GUIDOrderDetailLot As String)

        Me.New()
        Me.GUIDOrderDetailLot = GUIDOrderDetailLot

    End Sub

    ''' <summary>
    ''' Selects every column ("*") of the row with the matching key and wraps the row through
    ''' FromDataRow.
    ''' </summary>
    Public Shared Function OpenByGUIDOrderDetailLot(Connections As Connections,
                             GUIDOrderDetailLot As String) As tbOrderDetailLotDataRow

        Return FromDataRow(OpenDataRowByGUIDOrderDetailLot(Connections, "*", GUIDOrderDetailLot))

    End Function

    ''' <summary>
    ''' Columns is inserted into the SQL text exactly as given, for example SmallColumns or
    ''' "[Quantity], [Weight]".
    ''' </summary>
    Public Shared Function OpenDataRowByGUIDOrderDetailLot(Connections As Connections,
                                                           Columns As String,
                                                           GUIDOrderDetailLot As String) As DataRow

        Return Connections.ReturnDataRow(GetOpenByGUIDOrderDetailLotQuery(Connections, Columns, GUIDOrderDetailLot), TABLE_NAME)

    End Function

    Public Shared Function OpenDataTableByGUIDOrderDetailLot(Connections As Connections,
                                                           Columns As String,
                                                           GUIDOrderDetailLot As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailLotQuery(Connections, Columns, GUIDOrderDetailLot), TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' For example, Columns "[Quantity]" gives "Select [Quantity] From [tbOrderDetailLot] Where
    ''' [GUIDOrderDetailLot]" followed by SQLIsEqualTo's output for the key. The trailing &amp; ""
    ''' adds nothing. The other Get...Query methods below follow the same pattern.
    ''' </summary>
    Public Shared Function GetOpenByGUIDOrderDetailLotQuery(Connections As Connections,
                                                           Columns As String,
                                                           GUIDOrderDetailLot As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDOrderDetailLot]" & SQLIsEqualTo(GUIDOrderDetailLot) & ""

    End Function
    ''' <summary>
    ''' Returns a table rather than a single row, since several lot rows can share one
    ''' GUIDOrderDetail.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDOrderDetail(Connections As Connections, Columns As String, GUIDOrderDetail As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDOrderDetailQuery(Connections, Columns, GUIDOrderDetail), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByGUIDOrderDetailQuery(Connections As Connections, Columns As String, GUIDOrderDetail As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDOrderDetail]" & SQLIsEqualTo(GUIDOrderDetail) & ""

    End Function

    ''' <summary>
    ''' Finds lot rows by the GUIDInvoiceDetail column, again returning a table because there can be
    ''' more than one match.
    ''' </summary>
    Public Shared Function OpenDataTableByGUIDInvoiceDetail(Connections As Connections, Columns As String, GUIDInvoiceDetail As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceDetailQuery(Connections, Columns, GUIDInvoiceDetail), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByGUIDInvoiceDetailQuery(Connections As Connections, Columns As String, GUIDInvoiceDetail As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDInvoiceDetail]" & SQLIsEqualTo(GUIDInvoiceDetail) & ""

    End Function

    Public Shared Function OpenDataTableByGUIDINVLotSerial(Connections As Connections, Columns As String, GUIDINVLotSerial As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDINVLotSerialQuery(Connections, Columns, GUIDINVLotSerial), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByGUIDINVLotSerialQuery(Connections As Connections, Columns As String, GUIDINVLotSerial As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDINVLotSerial]" & SQLIsEqualTo(GUIDINVLotSerial) & ""

    End Function

    Public Shared Function OpenDataTableByGUIDProduct(Connections As Connections, Columns As String, GUIDProduct As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDProductQuery(Connections, Columns, GUIDProduct), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByGUIDProductQuery(Connections As Connections, Columns As String, GUIDProduct As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & ""

    End Function

    Public Shared Function OpenDataTableByGUIDWHLocation(Connections As Connections, Columns As String, GUIDWHLocation As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByGUIDWHLocationQuery(Connections, Columns, GUIDWHLocation), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByGUIDWHLocationQuery(Connections As Connections, Columns As String, GUIDWHLocation As String) As String

        Return "Select " & Columns & " From [tbOrderDetailLot] Where [GUIDWHLocation]" & SQLIsEqualTo(GUIDWHLocation) & ""

    End Function

    ''' <summary>
    ''' The GUID properties convert between the Guid stored in the DataRow and a String, using
    ''' ToAdodbGuid when reading and ToAdoDotNetGuid when writing. Concatenating with "" makes the
    ''' getter return a String.
    ''' </summary>
    Public Overridable Property GUIDInvoiceDetail As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDInvoiceDetail"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDInvoiceDetail") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property Location As String
        Get
            Return "" & m__Row.Item("Location")
        End Get
        Set(value As String)
            ' Longer values are cut to 80 characters; a 100-character location keeps only its
            ' first 80.
            m__Row.Item("Location") = Left(value, 80)
        End Set
    End Property

    Public Overridable Property GUIDINVLotSerial As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDINVLotSerial"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDINVLotSerial") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property GUIDOrderDetail As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrderDetail"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDOrderDetail") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property GUIDProduct As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDProduct"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDProduct") = ToAdoDotNetGuid(value)
        End Set
    End Property

    ''' <summary>
    ''' Quantity, Weight and Length are untyped. The getter passes the column through NothingIfNull,
    ''' and the setter stores what NumericOrEmpty returns, giving it the table and column names
    ''' along with the value.
    ''' </summary>
    Public Overridable Property Quantity
        Get
            Return NothingIfNull(m__Row.Item("Quantity"))
        End Get
        Set(value)
            m__Row.Item("Quantity") = NumericOrEmpty(value, TABLE_NAME, "Quantity")
        End Set
    End Property

    ''' <summary>
    ''' This is the column that GenerateUpdateStatement reads to build its WHERE condition.
    ''' </summary>
    Public Overridable Property GUIDOrderDetailLot As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDOrderDetailLot"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDOrderDetailLot") = ToAdoDotNetGuid(value)
        End Set
    End Property

    Public Overridable Property Weight
        Get
            Return NothingIfNull(m__Row.Item("Weight"))
        End Get
        Set(value)
            m__Row.Item("Weight") = NumericOrEmpty(value, TABLE_NAME, "Weight")
        End Set
    End Property

    Public Overridable Property Length
        Get
            Return NothingIfNull(m__Row.Item("Length"))
        End Get
        Set(value)
            m__Row.Item("Length") = NumericOrEmpty(value, TABLE_NAME, "Length")
        End Set
    End Property

    ''' <summary>
    ''' Written through the same ToAdoDotNetGuid conversion as the other GUID columns.
    ''' </summary>
    Public Overridable Property GUIDWHLocation As String
        Get
            Return "" & ToAdodbGuid(m__Row.Item("GUIDWHLocation"))
        End Get
        Set(value As String)
            m__Row.Item("GUIDWHLocation") = ToAdoDotNetGuid(value)
        End Set
    End Property

End Class
End Namespace
