' Wraps one row of the tbWarehouse table behind typed properties, so callers read and write a
' warehouse record through a single DataRow held in _Row. The row comes from one of three places:
' a fresh in-memory table from NewTable, a new row appended to a caller's table, or an existing
' row passed in directly. The shared Open functions build a SELECT from a column list and a key
' value and hand it to Connections, which returns a row or a table. FromDataRow turns that row
' into a wrapper. Writes stay in the DataRow until the Generate functions turn rows into
' SqlCommand objects through SQLModifyGenerator, keyed on GUIDWarehouse.
Option Explicit On

Imports System.Collections.ObjectModel

Imports ADODB

Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Fields
Imports ACCTivateApp.ACCTivate.Extensions
Imports ACCTivateApp.ACCTivate.Tables
                 
Namespace ACCTivateApp.ACCTivate.Tables
    Public Class tbWarehouseDataRow
        Inherits TableRow

        ''' <summary>
        ''' Column list for callers who pass it as the Columns argument of the Open functions
        ''' instead of "*". It holds every column NewTable adds except Layout, so a row loaded with
        ''' it has no Layout column to read or write.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDWarehouse], [WarehouseID], [Description], [AssociatedGUIDBranch], [GUIDInventoryAccount], [GUIDPurchaseAccount], [GUIDAdjustmentAccount], [GUIDAssemblyLaborAccount], [GUIDAssemblyOtherCostAccount], [GUIDIssueAccount], [GUIDNonInvOffsetAccount], [GUIDLaborOffsetAccount], [GUIDOtherChargeOffsetAccount], [GUIDShippingOffsetAccount], [GUIDLandedCostOffsetAccount], [Name], [ShipToAttentionOf], [Address1], [Address2], [Address3], [Address4], [EMail], [ShipVia], [FOB], [MaintainInventory], [LaborCost], [Active], [City], [Country], [FAX], [Phone], [State], [Zip], [GUIDGainLossAccount], [GUIDPartner], [AllowPicklists]"
        
    
        ''' <summary>
        ''' Used both as the DataTable name and as the table passed to SQLModifyGenerator and
        ''' NumericOrEmpty, so every path in this class targets the same table.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbWarehouse"

        'Table Generation
        Public Shared Function NewTable() As DataTable
            ' Builds the schema locally without touching the database, so the column types here
            ' must match the server table for generated updates to line up. Only GUIDWarehouse,
            ' MaintainInventory, Active and AllowPicklists get defaults; every other column starts
            ' as DBNull in a new row.
            Dim Result As New DataTable(TABLE_NAME)
            
            Result.Columns.Add("GUIDWarehouse", GetType(Guid))
            ' A new row therefore carries Guid.Empty as its key until GUIDWarehouse is assigned,
            ' and GenerateUpdateStatement would build its WHERE clause from that value.
            Result.Columns("GUIDWarehouse").DefaultValue = Guid.Empty
            
            Result.Columns.Add("WarehouseID", GetType(String))
            
            Result.Columns.Add("Description", GetType(String))
            
            Result.Columns.Add("AssociatedGUIDBranch", GetType(Guid))
            
            Result.Columns.Add("GUIDInventoryAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDPurchaseAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDAdjustmentAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDAssemblyLaborAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDAssemblyOtherCostAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDIssueAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDNonInvOffsetAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDLaborOffsetAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDOtherChargeOffsetAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDShippingOffsetAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDLandedCostOffsetAccount", GetType(Guid))
            
            Result.Columns.Add("Name", GetType(String))
            
            Result.Columns.Add("ShipToAttentionOf", GetType(String))
            
            Result.Columns.Add("Address1", GetType(String))
            
            Result.Columns.Add("Address2", GetType(String))
            
            Result.Columns.Add("Address3", GetType(String))
            
            Result.Columns.Add("Address4", GetType(String))
            
            Result.Columns.Add("EMail", GetType(String))
            
            Result.Columns.Add("ShipVia", GetType(String))
            
            Result.Columns.Add("FOB", GetType(String))
            
            Result.Columns.Add("MaintainInventory", GetType(Boolean))
            Result.Columns("MaintainInventory").DefaultValue = False
            
            Result.Columns.Add("LaborCost", GetType(Decimal))
            
            Result.Columns.Add("Active", GetType(Boolean))
            Result.Columns("Active").DefaultValue = False
            
            Result.Columns.Add("City", GetType(String))
            
            Result.Columns.Add("Country", GetType(String))
            
            Result.Columns.Add("FAX", GetType(String))
            
            Result.Columns.Add("Phone", GetType(String))
            
            Result.Columns.Add("State", GetType(String))
            
            Result.Columns.Add("Zip", GetType(String))
            
            Result.Columns.Add("GUIDGainLossAccount", GetType(Guid))
            
            Result.Columns.Add("GUIDPartner", GetType(Guid))
            
            Result.Columns.Add("Layout", GetType(String))
            
            Result.Columns.Add("AllowPicklists", GetType(Boolean))
            ' AllowPicklists is the only Boolean that defaults to True, so a fresh row permits
            ' picklists unless it is cleared.
            Result.Columns("AllowPicklists").DefaultValue = True
            
            Return Result
        End Function
    
        'New Table Generation
        Public Shared Function NewTable(Session As Session) As DataTable
            ' The always-false condition returns zero rows but keeps the server's column layout,
            ' so the table matches the database rather than the hand-built list above.
            Dim Result = Session.Connections.ReturnDataTable("SELECT * FROM [tbWarehouse] WHERE 1 = 0", TABLE_NAME, False)
            Return Result
        End Function

        ''' <summary>
        ''' Every property below reads and writes through this accessor. A wrapper built with
        ''' New(Row) shares that DataRow with its table, so edits through the wrapper appear in the
        ''' table and in any other wrapper on the same row.
        ''' </summary>
        Private Property _Row As DataRow
            Get
                Return m__Row
            End Get
            Set(value As DataRow)
                m__Row = value
            End Set
        End Property

        'New Row Code
        Public Sub New()
            ' Gives the row its own one-row table, so the wrapper can be used without a
            ' caller-supplied table. The row is added at once, so it is in the Added state.
            Dim Table = NewTable()
            _Row = Table.NewRow
            Table.Rows.Add(_Row)
        End Sub
        Public Sub New(Table As DataTable)
            ' The caller's table must already have the columns the properties touch, for example
            ' one from either NewTable overload. Otherwise the first property access on a missing
            ' column fails.
            _Row = Table.NewRow
            Table.Rows.Add(_Row)
        End Sub
        Public Sub New(Row As DataRow)
            ' No copy is made and the table is not checked, so the row may hold only the columns
            ' it was loaded with, for example SmallColumns.
            _Row = Row
        End Sub
    
        'Shared SQL Generation
        Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' The WHERE clause comes from the row's current GUIDWarehouse value. Changing the key
            ' before generating therefore targets the record with the new key, not the one the row
            ' was loaded as.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDWarehouse]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(_Row, "GUIDWarehouse")), AcceptChanges)
        End Function
        Public Shared Function GenerateUpdateStatementForRow(_Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' Same as the instance version but for a bare DataRow, so whole tables can be
            ' processed without wrapping each row first.
            Return SQLModifyGenerator.Generate(_Row, TABLE_NAME, "[GUIDWarehouse]" + SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(_Row, "GUIDWarehouse")), AcceptChanges)
        End Function
        Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
            For Each aRow As DataRow In Table.Rows
                Dim Statement = GenerateUpdateStatementForRow(aRow, AcceptChanges)
                ' A row for which the generator returns Nothing adds no command, so Statements can
                ' end up with fewer entries than the table has rows. A table with no rows adds
                ' nothing.
                If Not (Statement Is Nothing) Then Statements.Add(Statement)
            Next
        End Sub
    
        'Shared Collection
        Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbWarehouseDataRow)
            ' Wraps each row in table order without copying. The collection reflects the rows
            ' present at the time of the call; rows added to the table later are not included.
            Dim Result = New ObservableCollection(Of tbWarehouseDataRow)
            For Each anItem As DataRow In Table.Rows
                Result.Add(New tbWarehouseDataRow(anItem))
            Next
            Return Result
        End Function
        Public Shared Function FromDataRow(Row As DataRow) As tbWarehouseDataRow
            ' Lets the Open functions pass a missing row through. When Connections returns
            ' Nothing, the caller gets Nothing instead of a wrapper around no row.
            If Row Is Nothing Then Return Nothing
            Return New tbWarehouseDataRow(Row)
        End Function
        
    
        ' Open Constructors
        Public Sub New(Connections As Connections, GUIDWarehouse As String)
            ' Starts from a fresh in-memory row via New(), then only assigns the key. No query is
            ' run here, so every other column keeps the defaults from NewTable.
            Me.New
            Me.GUIDWarehouse = GUIDWarehouse
        End Sub
            
        'Open By GUIDWarehouse
        Public Shared Function OpenByGUIDWarehouse(Connections As Connections, GUIDWarehouse As String) As tbWarehouseDataRow
            ' Selects all columns, so the wrapped row can serve every property including Layout.
            Return FromDataRow(OpenDataRowByGUIDWarehouse(Connections, "*", GUIDWarehouse))
        End Function
        'Open By GUIDWarehouse OpenDataRowByGUIDWarehouse
        Public Shared Function OpenDataRowByGUIDWarehouse(Connections As Connections, Columns As String, GUIDWarehouse As String) As DataRow
            ' Columns is inserted into the SELECT as given, for example "*" or SmallColumns.
            ' Properties for columns left out of it will fail on that row.
            Return Connections.ReturnDataRow(GetOpenByGUIDWarehouseQuery(Connections, Columns, GUIDWarehouse), TABLE_NAME)
        End Function
        'Table OpenDataTableByGUIDWarehouse
        Public Shared Function OpenDataTableByGUIDWarehouse(Connections As Connections, Columns As String, GUIDWarehouse As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByGUIDWarehouseQuery(Connections, Columns, GUIDWarehouse), TABLE_NAME, False)
        End Function
        'Query OpenDataRowByGUIDWarehouseQuery
        Public shared Function GetOpenByGUIDWarehouseQuery(Connections As Connections, Columns As String, GUIDWarehouse As String) As String
            ' The key goes through SQLIsEqualTo, which supplies the comparison placed after the
            ' column name. The resulting text has the form Select <Columns> From [tbWarehouse]
            ' Where [GUIDWarehouse]<comparison>.
            Return "Select " & Columns & " From [tbWarehouse] Where " & "[GUIDWarehouse]" + tableRow.SQLIsEqualTo(GUIDWarehouse) & ""
        End Function
            
        'Open By WarehouseID
        Public Shared Function OpenByWarehouseID(Connections As Connections, WarehouseID As String) As tbWarehouseDataRow
            ' Looks up by the short warehouse code instead of the GUID, and like the GUID path
            ' returns Nothing when no row comes back.
            Return FromDataRow(OpenDataRowByWarehouseID(Connections, "*", WarehouseID))
        End Function
        'Open By WarehouseID OpenDataRowByWarehouseID
        Public Shared Function OpenDataRowByWarehouseID(Connections As Connections, Columns As String, WarehouseID As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByWarehouseIDQuery(Connections, Columns, WarehouseID), TABLE_NAME)
        End Function
        'Table OpenDataTableByWarehouseID
        Public Shared Function OpenDataTableByWarehouseID(Connections As Connections, Columns As String, WarehouseID As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByWarehouseIDQuery(Connections, Columns, WarehouseID), TABLE_NAME, False)
        End Function
        'Query OpenDataRowByWarehouseIDQuery
        Public shared Function GetOpenByWarehouseIDQuery(Connections As Connections, Columns As String, WarehouseID As String) As String
            ' Built the same way as the GUID query, but compares the WarehouseID column.
            Return "Select " & Columns & " From [tbWarehouse] Where " & "[WarehouseID]" + tableRow.SQLIsEqualTo(WarehouseID) & ""
        End Function
    
        Public Overridable Property GUIDWarehouse As String 
            Get
                ' The column holds a Guid, which ToAdodbGuid turns into the string form exposed
                ' here. Prefixing "" makes a DBNull cell read as an empty string.
                Return "" & ToAdodbGuid(_Row("GUIDWarehouse"))
            End Get
            Set(value As String) 
                ' The reverse of the getter: the string is converted back to a Guid value for the
                ' typed column. Every GUID property below follows this same pair of conversions.
                _Row("GUIDWarehouse") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property WarehouseID As String 
            Get
                ' Text getters prefix "" so a DBNull cell comes back as an empty string instead of
                ' raising an error.
                Return "" & _Row("WarehouseID")
            End Get
            Set(value As String) 
                ' Values longer than the limit are cut silently rather than rejected. For example,
                ' "ABCDEFGH" is stored as "ABCDEF", and reading it back gives the shortened value.
                ' The other text setters do the same with their own limits.
                _Row("WarehouseID") = Left(value, 6)
            End Set
        End Property
    
        Public Overridable Property Description As String 
            Get
                Return "" & _Row("Description")
            End Get
            Set(value As String) 
                ' Description keeps at most 50 characters, the same limit as Name and
                ' ShipToAttentionOf.
                _Row("Description") = Left(value, 50)
            End Set
        End Property
    
        Public Overridable Property AssociatedGUIDBranch As String 
            Get
                Return "" & ToAdodbGuid(_Row("AssociatedGUIDBranch"))
            End Get
            Set(value As String) 
                _Row("AssociatedGUIDBranch") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDInventoryAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDInventoryAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDInventoryAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDPurchaseAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDPurchaseAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDPurchaseAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDAdjustmentAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDAdjustmentAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDAdjustmentAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDAssemblyLaborAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDAssemblyLaborAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDAssemblyLaborAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDAssemblyOtherCostAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDAssemblyOtherCostAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDAssemblyOtherCostAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDIssueAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDIssueAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDIssueAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDNonInvOffsetAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDNonInvOffsetAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDNonInvOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDLaborOffsetAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDLaborOffsetAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDLaborOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDOtherChargeOffsetAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDOtherChargeOffsetAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDOtherChargeOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDShippingOffsetAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDShippingOffsetAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDShippingOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDLandedCostOffsetAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDLandedCostOffsetAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDLandedCostOffsetAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property Name As String 
            Get
                Return "" & _Row("Name")
            End Get
            Set(value As String) 
                _Row("Name") = Left(value, 50)
            End Set
        End Property
    
        Public Overridable Property ShipToAttentionOf As String 
            Get
                Return "" & _Row("ShipToAttentionOf")
            End Get
            Set(value As String) 
                _Row("ShipToAttentionOf") = Left(value, 50)
            End Set
        End Property
    
        Public Overridable Property Address1 As String 
            Get
                Return "" & _Row("Address1")
            End Get
            Set(value As String) 
                ' The four address lines and City each keep at most 80 characters.
                _Row("Address1") = Left(value, 80)
            End Set
        End Property
    
        Public Overridable Property Address2 As String 
            Get
                Return "" & _Row("Address2")
            End Get
            Set(value As String) 
                _Row("Address2") = Left(value, 80)
            End Set
        End Property
    
        Public Overridable Property Address3 As String 
            Get
                Return "" & _Row("Address3")
            End Get
            Set(value As String) 
                _Row("Address3") = Left(value, 80)
            End Set
        End Property
    
        Public Overridable Property Address4 As String 
            Get
                Return "" & _Row("Address4")
            End Get
            Set(value As String) 
                _Row("Address4") = Left(value, 80)
            End Set
        End Property
    
        Public Overridable Property EMail As String 
            Get
                Return "" & _Row("EMail")
            End Get
            Set(value As String) 
                ' EMail allows the longest text of any truncated column, 200 characters.
                _Row("EMail") = Left(value, 200)
            End Set
        End Property
    
        Public Overridable Property ShipVia As String 
            Get
                Return "" & _Row("ShipVia")
            End Get
            Set(value As String) 
                ' ShipVia and FOB are both cut to 25 characters.
                _Row("ShipVia") = Left(value, 25)
            End Set
        End Property
    
        Public Overridable Property FOB As String 
            Get
                Return "" & _Row("FOB")
            End Get
            Set(value As String) 
                _Row("FOB") = Left(value, 25)
            End Set
        End Property
    
        Public Overridable Property MaintainInventory As Boolean 
            Get
                ' The getter returns Boolean, so whatever NothingIfNull yields is converted on
                ' return. If it yields Nothing, the property reads as False.
                Return NothingIfNull(_Row("MaintainInventory"))
            End Get
            Set(value As Boolean) 
                _Row("MaintainInventory") = value
            End Set
        End Property
    
        ''' <summary>
        ''' Exposed as Object rather than Decimal, so an empty value can pass through the getter and
        ''' setter. The column itself is typed Decimal in NewTable.
        ''' </summary>
        Public Overridable Property LaborCost As Object 
            Get
                Return NothingIfNull(_Row("LaborCost"))
            End Get
            Set(value As Object) 
                ' The value passes through NumericOrEmpty together with the table and column names
                ' before it is stored in the Decimal column.
                _Row("LaborCost") = NumericOrEmpty(value, TABLE_NAME, "LaborCost")
            End Set
        End Property
    
        Public Overridable Property Active As Boolean 
            Get
                ' Read the same way as MaintainInventory, so a row loaded with DBNull here reads
                ' as False if NothingIfNull yields Nothing.
                Return NothingIfNull(_Row("Active"))
            End Get
            Set(value As Boolean) 
                _Row("Active") = value
            End Set
        End Property
    
        Public Overridable Property City As String 
            Get
                Return "" & _Row("City")
            End Get
            Set(value As String) 
                _Row("City") = Left(value, 80)
            End Set
        End Property
    
        Public Overridable Property Country As String 
            Get
                Return "" & _Row("Country")
            End Get
            Set(value As String) 
                ' Country keeps 60 characters and State keeps 40. FAX, Phone and Zip each keep 30.
                _Row("Country") = Left(value, 60)
            End Set
        End Property
    
        Public Overridable Property FAX As String 
            Get
                Return "" & _Row("FAX")
            End Get
            Set(value As String) 
                _Row("FAX") = Left(value, 30)
            End Set
        End Property
    
        Public Overridable Property Phone As String 
            Get
                Return "" & _Row("Phone")
            End Get
            Set(value As String) 
                _Row("Phone") = Left(value, 30)
            End Set
        End Property
    
        Public Overridable Property State As String 
            Get
                Return "" & _Row("State")
            End Get
            Set(value As String) 
                _Row("State") = Left(value, 40)
            End Set
        End Property
    
        Public Overridable Property Zip As String 
            Get
                Return "" & _Row("Zip")
            End Get
            Set(value As String) 
                _Row("Zip") = Left(value, 30)
            End Set
        End Property
    
        Public Overridable Property GUIDGainLossAccount As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDGainLossAccount"))
            End Get
            Set(value As String) 
                _Row("GUIDGainLossAccount") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property GUIDPartner As String 
            Get
                Return "" & ToAdodbGuid(_Row("GUIDPartner"))
            End Get
            Set(value As String) 
                _Row("GUIDPartner") = ToAdoDotNetGuid(value)
            End Set
        End Property
    
        Public Overridable Property Layout As String 
            Get
                Return "" & _Row("Layout")
            End Get
            Set(value As String) 
                ' Unlike the other text setters, Layout is stored without truncation. It is also
                ' absent from SmallColumns, so rows loaded with that list cannot use this
                ' property.
                _Row("Layout") = value
            End Set
        End Property
    
        Public Overridable Property AllowPicklists As Boolean 
            Get
                ' The in-memory default is True, but a row that was read from the database keeps
                ' whatever value it was loaded with.
                Return NothingIfNull(_Row("AllowPicklists"))
            End Get
            Set(value As Boolean) 
                _Row("AllowPicklists") = value
            End Set
        End Property
    
    End Class
End Namespace
