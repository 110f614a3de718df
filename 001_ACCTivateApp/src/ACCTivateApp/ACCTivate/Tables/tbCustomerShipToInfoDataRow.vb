' Wraps one DataRow of the tbCustomerShipToInfo table in typed properties, keyed by GUIDLocation.
' The row comes from one of three places: a new in-memory table built by NewTable, a table the
' caller supplies, or an existing DataRow such as one returned by the OpenBy helpers, which build
' a Select text and run it through Connections. Every property reads and writes the wrapped row
' directly, converting GUID text, cutting strings to fixed lengths and passing numbers and dates
' through NumericOrEmpty and DateOrEmpty. Pending edits become SQL commands through
' SQLModifyGenerator, with a WHERE clause on the row's current GUIDLocation.
Imports System.Windows

Namespace ACCTivateApp.ACCTivate.Tables

    Public Class tbCustomerShipToInfoDataRow

        Inherits TableRow

        ''' <summary>
        ''' Column list for a narrower Select, shadowing the base class constant; it leaves out
        ''' SpecialInstructions and ShippingInstructions, so a row loaded with this list lacks those
        ''' two columns, and their properties then fail with the usual DataRow error for a missing
        ''' column.
        ''' </summary>
        Public Shadows Const SmallColumns = "[GUIDLocation], [MapReference], [Distance], [Routing], [HoldShipments], [HoldFromDate], [HoldToDate], [Comment], [ShipVia], [FOB], [DefaultJobNumber], [IsDistributionCenter], [GUIDDistributionCenter], [GUIDWarehouse], [GUIDRoute], [StopNumber]"


        Private Const TABLE_NAME = "tbCustomerShipToInfo"

        ''' <summary>
        ''' Builds the schema in memory without a database round trip; only the key and the two
        ''' flags get defaults, so every other column of a new row starts as DBNull.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            NewTable = New DataTable(TABLE_NAME)

            NewTable.Columns.Add("GUIDLocation", GetType(System.Guid))
            NewTable.Columns("GUIDLocation").DefaultValue = System.Guid.Empty
            NewTable.Columns.Add("MapReference", GetType(String))
            NewTable.Columns.Add("Distance", GetType(Decimal))
            NewTable.Columns.Add("Routing", GetType(String))
            NewTable.Columns.Add("SpecialInstructions", GetType(String))
            NewTable.Columns.Add("ShippingInstructions", GetType(String))
            NewTable.Columns.Add("HoldShipments", GetType(Boolean))
            NewTable.Columns("HoldShipments").DefaultValue = False
            NewTable.Columns.Add("HoldFromDate", GetType(DateTime))
            NewTable.Columns.Add("HoldToDate", GetType(DateTime))
            NewTable.Columns.Add("Comment", GetType(String))
            NewTable.Columns.Add("ShipVia", GetType(String))
            NewTable.Columns.Add("FOB", GetType(String))
            NewTable.Columns.Add("DefaultJobNumber", GetType(String))
            NewTable.Columns.Add("IsDistributionCenter", GetType(Boolean))
            NewTable.Columns("IsDistributionCenter").DefaultValue = False
            NewTable.Columns.Add("GUIDDistributionCenter", GetType(System.Guid))
            NewTable.Columns.Add("GUIDWarehouse", GetType(System.Guid))
            NewTable.Columns.Add("GUIDRoute", GetType(System.Guid))
            NewTable.Columns.Add("StopNumber", GetType(Decimal))

        End Function

        ''' <summary>
        ''' Takes the schema from the database instead: the always-false WHERE 1 = 0 returns the
        ''' column layout with no rows.
        ''' </summary>
        Public Shared Function NewTable(Session As Session) As DataTable
            NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbCustomerShipToInfo] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Builds a standalone one-row table so the wrapped row is attached to a table from the
        ''' start rather than left detached.
        ''' </summary>
        Public Sub New()
            Dim MyTable As DataTable = NewTable()
            m__Row = MyTable.NewRow
            MyTable.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Adds a new row to the caller's table, so several wrappers can share one table that is
        ''' later passed to GenerateUpdateStatementsForTable.
        ''' </summary>
        Public Sub New(Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row itself, so property setters change that row in its own table.
        ''' </summary>
        Public Sub New(Row As DataRow)
            m__Row = Row
        End Sub


        ''' <summary>
        ''' Keys the command on the row's current GUIDLocation value; changing GUIDLocation before
        ''' this call changes which database row the WHERE clause matches. AcceptChanges is passed
        ''' straight to the generator.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDLocation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDLocation")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Shared form for a bare DataRow, with the same key rule as the instance method, so rows
        ''' can be handled without wrapping them.
        ''' </summary>
        Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDLocation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDLocation")), AcceptChanges)
        End Function

        ''' <summary>
        ''' Appends one command per row, in table order, to the caller's list; a row for which the
        ''' generator returns Nothing adds nothing, so the list can end up shorter than the table.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            Dim MyCommand As SqlClient.SqlCommand
            For Each m__Row As DataRow In Table.Rows
                MyCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
                If MyCommand IsNot Nothing Then
                    Statements.Add(MyCommand)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Wraps each row in place, with no copying, so the collection and the table stay in step
        ''' for edits made through the properties; rows added to the table later are not added to
        ''' the collection.
        ''' </summary>
        Public Shared Function CollectionFromTable(Table As DataTable) As Collections.ObjectModel.ObservableCollection(Of tbCustomerShipToInfoDataRow)
            CollectionFromTable = New Collections.ObjectModel.ObservableCollection(Of tbCustomerShipToInfoDataRow)
            For Each m__Row As DataRow In Table.Rows
                CollectionFromTable.Add(New tbCustomerShipToInfoDataRow(m__Row))
            Next
        End Function

        ''' <summary>
        ''' Passes Nothing through, so a lookup that finds no row gives Nothing instead of a wrapper
        ''' around a null row.
        ''' </summary>
        Public Shared Function FromDataRow(Row As DataRow) As tbCustomerShipToInfoDataRow
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New tbCustomerShipToInfoDataRow(Row)
            End If

        End Function

        ''' <summary>
        ''' Starts a standalone row as the parameterless constructor does, then sets its key through
        ''' the GUIDLocation setter so the text is converted to the column's Guid type.
        ''' </summary>
        Public Sub New(Connections As Connections, GUIDLocation As String)
            MyClass.New()
            Me.GUIDLocation = GUIDLocation
        End Sub

        ''' <summary>
        ''' Selects all columns, so the returned wrapper can use every property.
        ''' </summary>
        Public Shared Function OpenByGUIDLocation(Connections As Connections, GUIDLocation As String) As tbCustomerShipToInfoDataRow
            Return FromDataRow(OpenDataRowByGUIDLocation(Connections, "*", GUIDLocation))
        End Function

        Public Shared Function OpenDataRowByGUIDLocation(Connections As Connections, Columns As String, GUIDLocation As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME)
        End Function

        Public Shared Function OpenDataTableByGUIDLocation(Connections As Connections, Columns As String, GUIDLocation As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDLocationQuery(Connections, Columns, GUIDLocation), TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Splices Columns into the text exactly as given, for example "*" or SmallColumns, and
        ''' adds the key test built by SQLIsEqualTo.
        ''' </summary>
        Public Shared Function GetOpenByGUIDLocationQuery(Connections As Connections, Columns As String, GUIDLocation As String) As String
            Return "Select " & Columns & " From [tbCustomerShipToInfo] Where [GUIDLocation]" & SQLIsEqualTo(GUIDLocation) & ""
        End Function

        '''''''''''''''''''''''''''
        'BEGIN Field definitions:


        ''' <summary>guid
        ''' </summary>
        Public Overridable Property GUIDLocation() As String
            Get
                ' Concatenating with "" gives an empty string rather than Nothing when the
                ' conversion returns Nothing or DBNull.
                Return "" & Common.ToAdodbGuid(m__Row("GUIDLocation"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDLocation") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property MapReference() As String
            Get
                Return "" & m__Row("MapReference")
            End Get
            Set(ByVal Value As String)
                ' Keeps at most the first 15 characters, so a 20-character reference is stored as
                ' its first 15; the other string setters follow the same pattern with their own
                ' limits.
                m__Row("MapReference") = Left(Value, 15)
            End Set
        End Property

        Public Overridable Property Distance() As Object
            Get
                Return Common.NothingIfNull(m__Row("Distance"))
            End Get
            Set(ByVal Value As Object)
                ' The value passes through NumericOrEmpty, which is given the table and column
                ' names, instead of going into the Decimal column directly.
                m__Row("Distance") = NumericOrEmpty(Value, TABLE_NAME, "Distance")
            End Set
        End Property

        Public Overridable Property Routing() As String
            Get
                Return "" & m__Row("Routing")
            End Get
            Set(ByVal Value As String)
                m__Row("Routing") = Left(Value, 50)
            End Set
        End Property

    ''' <summary>
    ''' No length limit is applied here, unlike most string setters, so the whole value is stored.
    ''' </summary>
    Public Overridable Property SpecialInstructions() As String

            Get

                Return "" & m__Row("SpecialInstructions")

            End Get

            Set(ByVal Value As String)

                m__Row("SpecialInstructions") = Value

            End Set

        End Property

        Public Overridable Property ShippingInstructions() As String

            Get

                Return "" & m__Row("ShippingInstructions")

            End Get

            Set(ByVal Value As String)

                m__Row("ShippingInstructions") = Value

            End Set

        End Property

        ''' <summary>bit
        ''' </summary>
        Public Overridable Property HoldShipments() As Boolean
            Get
                ' When NothingIfNull yields Nothing for a DBNull column, CBool turns it into
                ' False; rows built by NewTable already default this column to False.
                Return CBool(Common.NothingIfNull(m__Row("HoldShipments")))
            End Get
            Set(ByVal Value As Boolean)
                m__Row("HoldShipments") = Value
            End Set
        End Property

        Public Overridable Property HoldFromDate() As Object
            Get
                Return Common.NothingIfNull(m__Row("HoldFromDate"))
            End Get
            Set(ByVal Value As Object)
                ' Declared as Object so a date can also be left empty; DateOrEmpty decides what is
                ' written, using the table and column names it is given.
                m__Row("HoldFromDate") = DateOrEmpty(Value, TABLE_NAME, "HoldFromDate")
            End Set
        End Property

        Public Overridable Property HoldToDate() As Object
            Get
                Return Common.NothingIfNull(m__Row("HoldToDate"))
            End Get
            Set(ByVal Value As Object)
                m__Row("HoldToDate") = DateOrEmpty(Value, TABLE_NAME, "HoldToDate")
            End Set
        End Property

        Public Overridable Property Comment() As String
            Get
                Return "" & m__Row("Comment")
            End Get
            Set(ByVal Value As String)
                m__Row("Comment") = Left(Value, 50)
            End Set
        End Property

        Public Overridable Property ShipVia() As String
            Get
                Return "" & m__Row("ShipVia")
            End Get
            Set(ByVal Value As String)
                m__Row("ShipVia") = Left(Value, 25)
            End Set
        End Property

        Public Overridable Property FOB() As String
            Get
                Return "" & m__Row("FOB")
            End Get
            Set(ByVal Value As String)
                m__Row("FOB") = Left(Value, 25)
            End Set
        End Property

        Public Overridable Property DefaultJobNumber() As String
            Get
                Return "" & m__Row("DefaultJobNumber")
            End Get
            Set(ByVal Value As String)
                m__Row("DefaultJobNumber") = Left(Value, 20)
            End Set
        End Property

        ''' <summary>bit
        ''' </summary>
        Public Overridable Property IsDistributionCenter() As Boolean
            Get
                Return CBool(Common.NothingIfNull(m__Row("IsDistributionCenter")))
            End Get
            Set(ByVal Value As Boolean)
                m__Row("IsDistributionCenter") = Value
            End Set
        End Property


        ''' <summary>guid
        ''' </summary>
        Public Overridable Property GUIDDistributionCenter() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDDistributionCenter"))
            End Get
            Set(ByVal Value As String)
                ' Same text-to-Guid conversion as GUIDLocation; this value only points at another
                ' location and plays no part in the update key.
                m__Row("GUIDDistributionCenter") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        ''' <summary>guid
        ''' </summary>
        Public Overridable Property GUIDWarehouse() As String
            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDWarehouse"))
            End Get
            Set(ByVal Value As String)
                m__Row("GUIDWarehouse") = Common.ToAdoDotNetGuid(Value)
            End Set
        End Property


        ''' <summary>guid
        ''' </summary>
        Public Overridable Property GUIDRoute() As String

            Get
                Return "" & Common.ToAdodbGuid(m__Row("GUIDRoute"))
            End Get

            Set(value As String)
                m__Row("GUIDRoute") = Common.ToAdoDotNetGuid(value)
            End Set

        End Property

        Public Overridable Property StopNumber() As Object

            Get
                ' Returned as Object rather than Decimal so that a missing stop number can come
                ' back as Nothing instead of zero.
                Return Common.NothingIfNull(m__Row("StopNumber"))

            End Get
            Set(ByVal Value As Object)
                m__Row("StopNumber") = NumericOrEmpty(Value, TABLE_NAME, "StopNumber")
            End Set
        End Property


        'END Field definitions:
        '''''''''''''''''''''''''


    End Class

End Namespace
