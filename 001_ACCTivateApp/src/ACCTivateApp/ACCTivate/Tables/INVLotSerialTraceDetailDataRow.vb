' Wraps one row of the INVLotSerialTraceDetail table as a read-only object whose properties all
' read from the DataRow held in m__Row. A table comes either from a schema built column by column
' in memory or from an empty query against the database. The constructors either add a fresh row
' to such a table or wrap a row that already exists. CollectionFromTable and FromDataRow turn
' query results into wrappers, and because each property reads the shared row on every call, a
' change to that DataRow shows up in the wrapper at once.
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
Public Class INVLotSerialTraceDetailDataRow
     Inherits TableRow
    ''' <summary>
    ''' Lists nineteen bracketed column names for a SELECT; Note, which NewTable does create, is not
    ''' among them.
    ''' </summary>
    Public Const SmallColumns As String = "[GUIDINVLotSerialTraceDetail], [GUIDINVLotSerialTrace], [LineNumber], [RecordType], [GUIDRecord], [LineType], [DocType], [DocID], [DocDate], [DocLineNumber], [Qty], [GUIDWarehouse], [WarehouseID], [GUIDWHLocation], [Location], [GUIDProduct], [ProductID], [GUIDINVLotSerial], [LotNumber]"
    Const TABLE_NAME As String = "INVLotSerialTraceDetail"

    ''' <summary>
    ''' Builds the schema without touching the database. Only GUIDINVLotSerialTraceDetail,
    ''' GUIDINVLotSerialTrace, GUIDRecord and LineNumber get defaults, so a freshly added row reads
    ''' Guid.Empty or 0 there and DBNull in every other column.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As New DataTable(TABLE_NAME)

        Table.Columns.Add("GUIDINVLotSerialTraceDetail", GetType(Guid))
	    Table.Columns("GUIDINVLotSerialTraceDetail").DefaultValue = Guid.Empty
	    Table.Columns.Add("GUIDINVLotSerialTrace", GetType(Guid))
	    Table.Columns("GUIDINVLotSerialTrace").DefaultValue = Guid.Empty
	    Table.Columns.Add("LineNumber", GetType(Int32))
	    Table.Columns("LineNumber").DefaultValue = 0
	    Table.Columns.Add("RecordType", GetType(String))
	    Table.Columns.Add("GUIDRecord", GetType(Guid))
	    Table.Columns("GUIDRecord").DefaultValue = Guid.Empty
        Table.Columns.Add("Note", GetType(String))
        Table.Columns.Add("LineType", GetType(String))
	    Table.Columns.Add("DocType", GetType(String))
	    Table.Columns.Add("DocID", GetType(String))
	    Table.Columns.Add("DocDate", GetType(Date))
	    Table.Columns.Add("DocLineNumber", GetType(Int32))
	    Table.Columns.Add("Qty", GetType(Decimal))
	    Table.Columns.Add("GUIDWarehouse", GetType(Guid))
	    Table.Columns.Add("WarehouseID", GetType(String))
	    Table.Columns.Add("GUIDWHLocation", GetType(Guid))
	    Table.Columns.Add("Location", GetType(String))
	    Table.Columns.Add("GUIDProduct", GetType(Guid))
	    Table.Columns.Add("ProductID", GetType(String))
	    Table.Columns.Add("GUIDINVLotSerial", GetType(Guid))
	    Table.Columns.Add("LotNumber", GetType(String))

        Return Table
    End Function

    ''' <summary>
    ''' Takes the schema from the live table instead: WHERE 1 = 0 is never true, so the query
    ''' returns the column definitions with no rows, and these can differ from the in-memory
    ''' NewTable if the database table has other columns or types.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [INVLotSerialTraceDetail] " & _
                                                   "WHERE 1 = 0", TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' Creates a private one-row table so the wrapper has a row to read even when no table is
    ''' supplied.
    ''' </summary>
    Public Sub New()
        Dim Table As DataTable = NewTable()
        Me.m__Row = Table.NewRow()
        Table.Rows.Add(Me.m__Row)
    End Sub

    ''' <summary>
    ''' Appends a new row to the caller's table, so the row takes that table's column defaults and
    ''' appears in its Rows.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        Me.m__Row = Table.NewRow()
        Table.Rows.Add(Me.m__Row)
    End Sub
    ''' <summary>
    ''' Wraps an existing row without adding it anywhere, so the caller and the wrapper share one
    ''' DataRow.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        Me.m__Row = Row
    End Sub


    ''' <summary>
    ''' Produces one wrapper per row, in the order of Table.Rows. An empty table gives an empty
    ''' collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of INVLotSerialTraceDetailDataRow)
        Dim Collection As New ObservableCollection(Of INVLotSerialTraceDetailDataRow)
        Dim R As DataRow

        For Each R In Table.Rows
             Collection.Add( New INVLotSerialTraceDetailDataRow(R) )
        Next

        Return Collection
    End Function

    ''' <summary>
    ''' Passes Nothing through, so a lookup that found no row yields Nothing instead of a wrapper
    ''' around a null row.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As INVLotSerialTraceDetailDataRow
        If (Row Is Nothing) Then : Return Nothing : End If
        Return New INVLotSerialTraceDetailDataRow(Row)
    End Function

    Public Overridable ReadOnly Property GUIDINVLotSerialTraceDetail() As String
        Get
            ' Concatenating with an empty string turns whatever ToAdodbGuid returns into the
            ' String that each GUID property is declared to return.
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDINVLotSerialTraceDetail"))
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDINVLotSerialTrace() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDINVLotSerialTrace"))
        End Get
    End Property
    Public Overridable ReadOnly Property LineNumber() As Int32
        Get
            Return Common.NothingIfNull(m__Row.Item("LineNumber"))
        End Get
    End Property
    Public Overridable ReadOnly Property RecordType() As String
        Get
            ' In VB, concatenating DBNull with a string yields just the string, so a null text
            ' column reads as an empty string.
            Return "" & m__Row.Item("RecordType")
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDRecord() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDRecord"))
        End Get
    End Property
    Public Overridable ReadOnly Property Note() As String
        Get
            Return "" & m__Row.Item("Note")
        End Get
    End Property
    Public Overridable ReadOnly Property LineType As String
        Get
            Return "" & m__Row.Item("LineType")
        End Get
    End Property
    Public Overridable ReadOnly Property DocType() As String
        Get
            Return "" & m__Row.Item("DocType")
        End Get
    End Property
    Public Overridable ReadOnly Property DocID() As String
        Get
            Return "" & m__Row.Item("DocID")
        End Get
    End Property
    ''' <summary>
    ''' DocDate, DocLineNumber and Qty are typed Object, so the value from NothingIfNull comes back
    ''' unconverted and the caller must handle its type.
    ''' </summary>
    Public Overridable ReadOnly Property DocDate() As Object
        Get
            Return Common.NothingIfNull(m__Row.Item("DocDate"))
        End Get
    End Property
    Public Overridable ReadOnly Property DocLineNumber() As Object
        Get
            Return Common.NothingIfNull(m__Row.Item("DocLineNumber"))
        End Get
    End Property
    Public Overridable ReadOnly Property Qty() As Object
        Get
            Return Common.NothingIfNull(m__Row.Item("Qty"))
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDWarehouse() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDWarehouse"))
        End Get
    End Property
    Public Overridable ReadOnly Property WarehouseID() As String
        Get
            Return "" & m__Row.Item("WarehouseID")
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDWHLocation() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDWHLocation"))
        End Get
    End Property
    Public Overridable ReadOnly Property Location() As String
        Get
            Return "" & m__Row.Item("Location")
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDProduct() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDProduct"))
        End Get
    End Property
    Public Overridable ReadOnly Property ProductID() As String
        Get
            Return "" & m__Row.Item("ProductID")
        End Get
    End Property
    Public Overridable ReadOnly Property GUIDINVLotSerial() As String
        Get
            Return "" & Common.ToAdodbGuid(m__Row.Item("GUIDINVLotSerial"))
        End Get
    End Property
    Public Overridable ReadOnly Property LotNumber() As String
        Get
            Return "" & m__Row.Item("LotNumber")
        End Get
    End Property

End Class

End Namespace
