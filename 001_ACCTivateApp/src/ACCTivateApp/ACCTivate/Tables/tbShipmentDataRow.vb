' Wraps one row of the tbShipment table in typed properties and builds the SQL text and DataTables
' that move shipment rows to and from the database. Shared helpers create an empty table, either
' from a hard-coded schema or from the server's own schema. Others compose Select strings filtered
' on one column and hand them to Connections to get a DataRow or DataTable back, which FromDataRow
' and CollectionFromTable then wrap. Property getters and setters read and write the wrapped row
' directly, cutting text to fixed widths and passing GUIDs, dates and numbers through shared
' conversion helpers. Edited rows are turned into SqlCommand objects keyed on GUIDShipment by
' SQLModifyGenerator.
Option Explicit On
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Namespace ACCTivateApp.ACCTivate.Tables
	Public Class tbShipmentDataRow
		Inherits TableRow

		'Columns
		Public Const SmallColumns As String = _
			"[GUIDShipment], [GUIDCustomer], [ShipmentNumber], [ShipmentStatus], [ShipmentDate], [ScheduledDeliveryDate], " & _
			"[CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate], [ReadyToPrint], [Printed], [Exported856], [Exported856Date], " & _
			"[PackagingCode], [NumberOfPieces], [GrossWeight], [GrossWeightUnit], [Carrier], [CarrierService], [CarrierReference], " & _
			"[TransportationType], [Routing], [BillOfLading], [ShipToAttn], [ShipToAddress1], [ShipToAddress2], [ShipToAddress3], " & _
			"[ShipToAddress4], [ShipToCity], [ShipToState], [ShipToZip], [ShipToCountry], [ShipToLocation], [ContactName], " & _
			"[ContactPhoneNumber], [CODAmount], [DeclaredValue], [ShippingCharge], [HandlingCharge], [FreightCollect], [Insured], " & _
			"[GUIDInvoice], [GUIDPartner], [WarehouseShipmentNumber], [WebShipmentID], [WebSyncDate], [GUIDTemplate]"

		''' <summary>
		''' Used both as the DataTable name and, wrapped in brackets, as the table in every
		''' generated Select and update.
		''' </summary>
		Private Const TABLE_NAME As String = "tbShipment"

		'New and blank
		Public Shared Function NewTable() As DataTable
			' Builds the schema locally without touching the database, so it is available before
			' any connection exists.
			Dim Ret As New DataTable(TABLE_NAME)
			Ret.Columns.Add("GUIDShipment", GetType(Guid))
			' Only the two key GUID columns and the Boolean flags get defaults; GUIDInvoice,
			' GUIDPartner and GUIDTemplate have none, so on a fresh row they stay DBNull until
			' set.
			Ret.Columns("GUIDShipment").DefaultValue = Guid.Empty
			Ret.Columns.Add("GUIDCustomer", GetType(Guid))
			Ret.Columns("GUIDCustomer").DefaultValue = Guid.Empty
			Ret.Columns.Add("ShipmentNumber", GetType(String))
			Ret.Columns.Add("ShipmentStatus", GetType(String))
			Ret.Columns.Add("ShipmentDate", GetType(DateTime))
			Ret.Columns.Add("ScheduledDeliveryDate", GetType(DateTime))
			Ret.Columns.Add("CreatedBy", GetType(String))
			Ret.Columns.Add("CreatedDate", GetType(DateTime))
			Ret.Columns.Add("UpdatedBy", GetType(String))
			Ret.Columns.Add("UpdatedDate", GetType(DateTime))
			Ret.Columns.Add("ReadyToPrint", GetType(Boolean))
			' Boolean flags default to False so their getters on a new row read a definite value
			' instead of DBNull.
			Ret.Columns("ReadyToPrint").DefaultValue = False
			Ret.Columns.Add("Printed", GetType(Boolean))
			Ret.Columns("Printed").DefaultValue = False
			Ret.Columns.Add("Exported856", GetType(Boolean))
			Ret.Columns("Exported856").DefaultValue = False
			Ret.Columns.Add("Exported856Date", GetType(DateTime))
			Ret.Columns.Add("PackagingCode", GetType(String))
			' NumberOfPieces is Integer while the weight and money columns are Decimal; a value
			' the column cannot convert to its type raises an error when it is assigned to the
			' row.
			Ret.Columns.Add("NumberOfPieces", GetType(Integer))
			Ret.Columns.Add("GrossWeight", GetType(Decimal))
			Ret.Columns.Add("GrossWeightUnit", GetType(String))
			Ret.Columns.Add("Carrier", GetType(String))
			Ret.Columns.Add("CarrierService", GetType(String))
			Ret.Columns.Add("CarrierReference", GetType(String))
			Ret.Columns.Add("TransportationType", GetType(String))
			Ret.Columns.Add("Routing", GetType(String))
			Ret.Columns.Add("BillOfLading", GetType(String))
			Ret.Columns.Add("ShipToAttn", GetType(String))
			Ret.Columns.Add("ShipToAddress1", GetType(String))
			Ret.Columns.Add("ShipToAddress2", GetType(String))
			Ret.Columns.Add("ShipToAddress3", GetType(String))
			Ret.Columns.Add("ShipToAddress4", GetType(String))
			Ret.Columns.Add("ShipToCity", GetType(String))
			Ret.Columns.Add("ShipToState", GetType(String))
			Ret.Columns.Add("ShipToZip", GetType(String))
			Ret.Columns.Add("ShipToCountry", GetType(String))
			Ret.Columns.Add("ShipToLocation", GetType(String))
			Ret.Columns.Add("ContactName", GetType(String))
			Ret.Columns.Add("ContactPhoneNumber", GetType(String))
			Ret.Columns.Add("CODAmount", GetType(Decimal))
			Ret.Columns.Add("DeclaredValue", GetType(Decimal))
			Ret.Columns.Add("ShippingCharge", GetType(Decimal))
			Ret.Columns.Add("HandlingCharge", GetType(Decimal))
			Ret.Columns.Add("FreightCollect", GetType(Boolean))
			Ret.Columns("FreightCollect").DefaultValue = False
			Ret.Columns.Add("Insured", GetType(Boolean))
			Ret.Columns("Insured").DefaultValue = False
			Ret.Columns.Add("GUIDInvoice", GetType(Guid))
			Ret.Columns.Add("GUIDPartner", GetType(Guid))
			Ret.Columns.Add("WarehouseShipmentNumber", GetType(String))
			Ret.Columns.Add("WebShipmentID", GetType(String))
			Ret.Columns.Add("WebSyncDate", GetType(DateTime))
			Ret.Columns.Add("GUIDTemplate", GetType(Guid))
			Return Ret
		End Function
		Public Shared Function NewTable(Session As Session) As DataTable
			' The WHERE 1 = 0 filter matches no row, so the query returns only the server's column
			' schema; this overload follows the live table rather than the hard-coded list above.
			Return Session.Connections.ReturnDataTable("SELECT * FROM [" & TABLE_NAME & "] WHERE 1 = 0", TABLE_NAME, False)
		End Function
		Public Sub New()
			' The parameterless constructor owns a private one-row table, so the row is attached
			' and has RowState Added from the start.
			Dim Table As DataTable = NewTable()
			m__Row = Table.NewRow()
			Table.Rows.Add(m__Row)
		End Sub
		Public Sub New(Table As DataTable)
			' Adds the new row to the caller's table at once, so it is counted in Table.Rows and
			' is visited by GenerateUpdateStatementsForTable on that table.
			m__Row = Table.NewRow()
			Table.Rows.Add(m__Row)
		End Sub
		Public Sub New(Row As DataRow)
			' Wraps the given row without copying it; property writes land in that row and its
			' table.
			m__Row = Row
		End Sub

		'Modify
		Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
			' The key condition is built from the current GUIDShipment value in the row, so the
			' key must be set before calling; AcceptChanges is passed through unchanged.
			Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDShipment]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipment")), AcceptChanges)
		End Function
		''' <summary>
		''' Shared form for a bare DataRow; the parameter only shares the name of the wrapped-row
		''' field, and in this Shared method it is simply the argument.
		''' </summary>
		Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
			Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDShipment]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDShipment")), AcceptChanges)
		End Function
		Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
			' Every row in the table is visited in table order; rows for which the generator
			' returns Nothing are skipped, so Statements may gain fewer commands than there are
			' rows, and an empty table adds none.
			For Each Row As DataRow In Table.Rows
				Dim Cmd As SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
				If Not (Cmd Is Nothing) Then Statements.Add(Cmd)
			Next
		End Sub

		'Load from table
		Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbShipmentDataRow)
			' Each wrapper shares its row with Table, so edits through the collection change the
			' table; an empty table gives an empty collection.
			Dim Ret As New ObservableCollection(Of tbShipmentDataRow)
			For Each Row As DataRow In Table.Rows
				Ret.Add(New tbShipmentDataRow(Row))
			Next
			Return Ret
		End Function
		Public Shared Function FromDataRow(Row As DataRow) As tbShipmentDataRow
			' Passing on Nothing lets OpenByGUIDShipment return Nothing when
			' Connections.ReturnDataRow yields no row, instead of a wrapper around nothing.
			If Row Is Nothing Then Return Nothing
			Return New tbShipmentDataRow(Row)
		End Function
		Public Sub New(Connections As Connections, GUIDShipment As String)
			' Creates a blank row in its own table and only sets the key; no query is made, so the
			' other columns keep their NewTable defaults or DBNull.
			MyClass.New()
			Me.GUIDShipment = GUIDShipment
		End Sub
		Public Shared Function OpenByGUIDShipment(Connections As Connections, GUIDShipment As String) As tbShipmentDataRow
			' Reads all columns with "*", so the row carries whatever columns the server table
			' has.
			Return FromDataRow(OpenDataRowByGUIDShipment(Connections, "*", GUIDShipment))
		End Function
		Public Shared Function OpenDataRowByGUIDShipment(Connections As Connections, Columns As String, GUIDShipment As String) As DataRow
			Return Connections.ReturnDataRow(GetOpenByGUIDShipmentQuery(Connections, Columns, GUIDShipment), TABLE_NAME)
		End Function
		Public Shared Function OpenDataTableByGUIDShipment(Connections As Connections, Columns As String, GUIDShipment As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDShipmentQuery(Connections, Columns, GUIDShipment), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByGUIDShipmentQuery(Connections As Connections, Columns As String, GUIDShipment As String) As String
			' Columns goes into the text verbatim and SQLIsEqualTo supplies the comparison after
			' the column name; for example Columns "[ShipmentNumber]" gives "Select
			' [ShipmentNumber] From [tbShipment] Where [GUIDShipment]" followed by whatever
			' SQLIsEqualTo returns for the key.
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [GUIDShipment]" & SQLIsEqualTo(GUIDShipment) & ""
		End Function

		''' <summary>
		''' The customer, status, date and invoice lookups follow one pattern: a Get...Query method
		''' builds the Select text and an OpenDataTable method runs it, so more than one row may
		''' come back.
		''' </summary>
		Public Shared Function OpenDataTableByGUIDCustomer(Connections As Connections, Columns As String, GUIDCustomer As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDCustomerQuery(Connections, Columns, GUIDCustomer), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByGUIDCustomerQuery(Connections As Connections, Columns As String, GUIDCustomer As String) As String
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [GUIDCustomer]" & SQLIsEqualTo(GUIDCustomer) & ""
		End Function
		Public Shared Function OpenDataTableByShipmentStatus(Connections As Connections, Columns As String, ShipmentStatus As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByShipmentStatusQuery(Connections, Columns, ShipmentStatus), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByShipmentStatusQuery(Connections As Connections, Columns As String, ShipmentStatus As String) As String
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [ShipmentStatus]" & SQLIsEqualTo(ShipmentStatus) & ""
		End Function
		''' <summary>
		''' The date parameters are Object, so the value reaches SQLIsEqualTo as given, with no
		''' conversion in this class.
		''' </summary>
		Public Shared Function OpenDataTableByShipmentDate(Connections As Connections, Columns As String, ShipmentDate As Object) As DataTable
			Return Connections.ReturnDataTable(GetOpenByShipmentDateQuery(Connections, Columns, ShipmentDate), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByShipmentDateQuery(Connections As Connections, Columns As String, ShipmentDate As Object) As String
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [ShipmentDate]" & SQLIsEqualTo(ShipmentDate) & ""
		End Function
		Public Shared Function OpenDataTableByScheduledDeliveryDate(Connections As Connections, Columns As String, ScheduledDeliveryDate As Object) As DataTable
			Return Connections.ReturnDataTable(GetOpenByScheduledDeliveryDateQuery(Connections, Columns, ScheduledDeliveryDate), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByScheduledDeliveryDateQuery(Connections As Connections, Columns As String, ScheduledDeliveryDate As Object) As String
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [ScheduledDeliveryDate]" & SQLIsEqualTo(ScheduledDeliveryDate) & ""
		End Function
		Public Shared Function OpenDataTableByGUIDInvoice(Connections As Connections, Columns As String, GUIDInvoice As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDInvoiceQuery(Connections, Columns, GUIDInvoice), TABLE_NAME, False)
		End Function
		Public Shared Function GetOpenByGUIDInvoiceQuery(Connections As Connections, Columns As String, GUIDInvoice As String) As String
			Return "Select " & Columns & " From [" & TABLE_NAME & "] Where [GUIDInvoice]" & SQLIsEqualTo(GUIDInvoice) & ""
		End Function

		'Properties
		Public Overridable Property GUIDShipment As String
			Get
				' The stored Guid goes through ToAdodbGuid and is concatenated onto "", so callers
				' receive a String and a Nothing result becomes an empty string.
				Return "" & ToAdodbGuid(m__Row("GUIDShipment"))
			End Get
			Set(value As String)
				' The text is converted with ToAdoDotNetGuid before storing, so the Guid column
				' receives the converted value rather than the raw string.
				m__Row("GUIDShipment") = ToAdoDotNetGuid(value)
			End Set
		End Property
		Public Overridable Property GUIDCustomer As String
			Get
				Return "" & ToAdodbGuid(m__Row("GUIDCustomer"))
			End Get
			Set(value As String)
				m__Row("GUIDCustomer") = ToAdoDotNetGuid(value)
			End Set
		End Property
		Public Overridable Property ShipmentNumber As String
			Get
				' Concatenating onto "" turns a DBNull column into an empty string, so text
				' getters return a String even for empty columns.
				Return "" & m__Row("ShipmentNumber")
			End Get
			Set(value As String)
				' Left cuts the value to at most 30 characters without error; the cut happens only
				' in this setter, so writes made straight to the DataRow skip it.
				m__Row("ShipmentNumber") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property ShipmentStatus As String
			Get
				Return "" & m__Row("ShipmentStatus")
			End Get
			Set(value As String)
				' ShipmentStatus keeps a single character, so setting "Open" stores "O".
				m__Row("ShipmentStatus") = Left(value, 1)
			End Set
		End Property
		Public Overridable Property ShipmentDate As Object
			Get
				' Date properties are Object, so the getter returns NothingIfNull's result as is
				' and callers must check it before treating it as a DateTime.
				Return NothingIfNull(m__Row("ShipmentDate"))
			End Get
			Set(value As Object)
				' Table and column names go to DateOrEmpty along with the value; its result, not
				' the raw value, is what the column stores.
				m__Row("ShipmentDate") = DateOrEmpty(value, TABLE_NAME, "ShipmentDate")
			End Set
		End Property
		Public Overridable Property ScheduledDeliveryDate As Object
			Get
				Return NothingIfNull(m__Row("ScheduledDeliveryDate"))
			End Get
			Set(value As Object)
				m__Row("ScheduledDeliveryDate") = DateOrEmpty(value, TABLE_NAME, "ScheduledDeliveryDate")
			End Set
		End Property
		Public Overridable Property CreatedBy As String
			Get
				Return "" & m__Row("CreatedBy")
			End Get
			Set(value As String)
				' CreatedBy and UpdatedBy keep three characters, so "ABCD" is stored as "ABC".
				m__Row("CreatedBy") = Left(value, 3)
			End Set
		End Property
		Public Overridable Property CreatedDate As Object
			Get
				Return NothingIfNull(m__Row("CreatedDate"))
			End Get
			Set(value As Object)
				m__Row("CreatedDate") = DateOrEmpty(value, TABLE_NAME, "CreatedDate")
			End Set
		End Property
		Public Overridable Property UpdatedBy As String
			Get
				Return "" & m__Row("UpdatedBy")
			End Get
			Set(value As String)
				m__Row("UpdatedBy") = Left(value, 3)
			End Set
		End Property
		Public Overridable Property UpdatedDate As Object
			Get
				Return NothingIfNull(m__Row("UpdatedDate"))
			End Get
			Set(value As Object)
				m__Row("UpdatedDate") = DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
			End Set
		End Property
		Public Overridable Property ReadyToPrint As Boolean
			Get
				' The Object from NothingIfNull is converted to Boolean on return; the False
				' defaults from NewTable keep a fresh row from holding DBNull here.
				Return NothingIfNull(m__Row("ReadyToPrint"))
			End Get
			Set(value As Boolean)
				' Boolean setters store the value directly, with no conversion helper.
				m__Row("ReadyToPrint") = value
			End Set
		End Property
		Public Overridable Property Printed As Boolean
			Get
				Return NothingIfNull(m__Row("Printed"))
			End Get
			Set(value As Boolean)
				m__Row("Printed") = value
			End Set
		End Property
		Public Overridable Property Exported856 As Boolean
			Get
				Return NothingIfNull(m__Row("Exported856"))
			End Get
			Set(value As Boolean)
				m__Row("Exported856") = value
			End Set
		End Property
		Public Overridable Property Exported856Date As Object
			Get
				Return NothingIfNull(m__Row("Exported856Date"))
			End Get
			Set(value As Object)
				m__Row("Exported856Date") = DateOrEmpty(value, TABLE_NAME, "Exported856Date")
			End Set
		End Property
		Public Overridable Property PackagingCode As String
			Get
				Return "" & m__Row("PackagingCode")
			End Get
			Set(value As String)
				m__Row("PackagingCode") = Left(value, 12)
			End Set
		End Property
		Public Overridable Property NumberOfPieces As Object
			Get
				Return NothingIfNull(m__Row("NumberOfPieces"))
			End Get
			Set(value As Object)
				' NumberOfPieces goes through NumericOrEmpty with the table and column names, and
				' the DataRow then converts the result to the Integer column type.
				m__Row("NumberOfPieces") = NumericOrEmpty(value, TABLE_NAME, "NumberOfPieces")
			End Set
		End Property
		Public Overridable Property GrossWeight As Object
			Get
				Return NothingIfNull(m__Row("GrossWeight"))
			End Get
			Set(value As Object)
				m__Row("GrossWeight") = NumericOrEmpty(value, TABLE_NAME, "GrossWeight")
			End Set
		End Property
		Public Overridable Property GrossWeightUnit As String
			Get
				Return "" & m__Row("GrossWeightUnit")
			End Get
			Set(value As String)
				m__Row("GrossWeightUnit") = Left(value, 5)
			End Set
		End Property
		Public Overridable Property Carrier As String
			Get
				Return "" & m__Row("Carrier")
			End Get
			Set(value As String)
				m__Row("Carrier") = Left(value, 25)
			End Set
		End Property
		Public Overridable Property CarrierService As String
			Get
				Return "" & m__Row("CarrierService")
			End Get
			Set(value As String)
				m__Row("CarrierService") = Left(value, 25)
			End Set
		End Property
		Public Overridable Property CarrierReference As String
			Get
				Return "" & m__Row("CarrierReference")
			End Get
			Set(value As String)
				m__Row("CarrierReference") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property TransportationType As String
			Get
				Return "" & m__Row("TransportationType")
			End Get
			Set(value As String)
				m__Row("TransportationType") = Left(value, 2)
			End Set
		End Property
		Public Overridable Property Routing As String
			Get
				Return "" & m__Row("Routing")
			End Get
			Set(value As String)
				m__Row("Routing") = Left(value, 35)
			End Set
		End Property
		Public Overridable Property BillOfLading As String
			Get
				Return "" & m__Row("BillOfLading")
			End Get
			Set(value As String)
				m__Row("BillOfLading") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property ShipToAttn As String
			Get
				Return "" & m__Row("ShipToAttn")
			End Get
			Set(value As String)
				m__Row("ShipToAttn") = Left(value, 50)
			End Set
		End Property
		Public Overridable Property ShipToAddress1 As String
			Get
				Return "" & m__Row("ShipToAddress1")
			End Get
			Set(value As String)
				m__Row("ShipToAddress1") = Left(value, 80)
			End Set
		End Property
		Public Overridable Property ShipToAddress2 As String
			Get
				Return "" & m__Row("ShipToAddress2")
			End Get
			Set(value As String)
				m__Row("ShipToAddress2") = Left(value, 80)
			End Set
		End Property
		Public Overridable Property ShipToAddress3 As String
			Get
				Return "" & m__Row("ShipToAddress3")
			End Get
			Set(value As String)
				m__Row("ShipToAddress3") = Left(value, 80)
			End Set
		End Property
		Public Overridable Property ShipToAddress4 As String
			Get
				Return "" & m__Row("ShipToAddress4")
			End Get
			Set(value As String)
				m__Row("ShipToAddress4") = Left(value, 80)
			End Set
		End Property
		Public Overridable Property ShipToCity As String
			Get
				Return "" & m__Row("ShipToCity")
			End Get
			Set(value As String)
				m__Row("ShipToCity") = Left(value, 80)
			End Set
		End Property
		Public Overridable Property ShipToState As String
			Get
				Return "" & m__Row("ShipToState")
			End Get
			Set(value As String)
				m__Row("ShipToState") = Left(value, 40)
			End Set
		End Property
		Public Overridable Property ShipToZip As String
			Get
				Return "" & m__Row("ShipToZip")
			End Get
			Set(value As String)
				m__Row("ShipToZip") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property ShipToCountry As String
			Get
				Return "" & m__Row("ShipToCountry")
			End Get
			Set(value As String)
				m__Row("ShipToCountry") = Left(value, 60)
			End Set
		End Property
		Public Overridable Property ShipToLocation As String
			Get
				Return "" & m__Row("ShipToLocation")
			End Get
			Set(value As String)
				' ShipToLocation is cut at 41 characters, unlike 80 for the address and city lines
				' and 40 for the state; each width is a separate literal, so changing a column
				' size means editing its setter.
				m__Row("ShipToLocation") = Left(value, 41)
			End Set
		End Property
		Public Overridable Property ContactName As String
			Get
				Return "" & m__Row("ContactName")
			End Get
			Set(value As String)
				m__Row("ContactName") = Left(value, 50)
			End Set
		End Property
		Public Overridable Property ContactPhoneNumber As String
			Get
				Return "" & m__Row("ContactPhoneNumber")
			End Get
			Set(value As String)
				m__Row("ContactPhoneNumber") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property CODAmount As Object
			Get
				Return NothingIfNull(m__Row("CODAmount"))
			End Get
			Set(value As Object)
				' The four money columns share one pattern: NumericOrEmpty on write, NothingIfNull
				' on read, and Decimal storage in NewTable.
				m__Row("CODAmount") = NumericOrEmpty(value, TABLE_NAME, "CODAmount")
			End Set
		End Property
		Public Overridable Property DeclaredValue As Object
			Get
				Return NothingIfNull(m__Row("DeclaredValue"))
			End Get
			Set(value As Object)
				m__Row("DeclaredValue") = NumericOrEmpty(value, TABLE_NAME, "DeclaredValue")
			End Set
		End Property
		Public Overridable Property ShippingCharge As Object
			Get
				Return NothingIfNull(m__Row("ShippingCharge"))
			End Get
			Set(value As Object)
				m__Row("ShippingCharge") = NumericOrEmpty(value, TABLE_NAME, "ShippingCharge")
			End Set
		End Property
		Public Overridable Property HandlingCharge As Object
			Get
				Return NothingIfNull(m__Row("HandlingCharge"))
			End Get
			Set(value As Object)
				m__Row("HandlingCharge") = NumericOrEmpty(value, TABLE_NAME, "HandlingCharge")
			End Set
		End Property
		Public Overridable Property FreightCollect As Boolean
			Get
				Return NothingIfNull(m__Row("FreightCollect"))
			End Get
			Set(value As Boolean)
				m__Row("FreightCollect") = value
			End Set
		End Property
		Public Overridable Property Insured As Boolean
			Get
				Return NothingIfNull(m__Row("Insured"))
			End Get
			Set(value As Boolean)
				m__Row("Insured") = value
			End Set
		End Property
		Public Overridable Property GUIDInvoice As String
			Get
				' GUIDInvoice has no default in NewTable, so on a new row this getter works on
				' DBNull until the property is set.
				Return "" & ToAdodbGuid(m__Row("GUIDInvoice"))
			End Get
			Set(value As String)
				m__Row("GUIDInvoice") = ToAdoDotNetGuid(value)
			End Set
		End Property
		Public Overridable Property GUIDPartner As String
			Get
				Return "" & ToAdodbGuid(m__Row("GUIDPartner"))
			End Get
			Set(value As String)
				m__Row("GUIDPartner") = ToAdoDotNetGuid(value)
			End Set
		End Property
		Public Overridable Property WarehouseShipmentNumber As String
			Get
				Return "" & m__Row("WarehouseShipmentNumber")
			End Get
			Set(value As String)
				m__Row("WarehouseShipmentNumber") = Left(value, 30)
			End Set
		End Property
		Public Overridable Property WebShipmentID As String
			Get
				Return "" & m__Row("WebShipmentID")
			End Get
			Set(value As String)
				m__Row("WebShipmentID") = Left(value, 40)
			End Set
		End Property
		Public Overridable Property WebSyncDate As Object
			Get
				Return NothingIfNull(m__Row("WebSyncDate"))
			End Get
			Set(value As Object)
				' WebSyncDate follows the other date setters, passing the table and column names
				' to DateOrEmpty.
				m__Row("WebSyncDate") = DateOrEmpty(value, TABLE_NAME, "WebSyncDate")
			End Set
		End Property
		Public Overridable Property GUIDTemplate As String
			Get
				Return "" & ToAdodbGuid(m__Row("GUIDTemplate"))
			End Get
			Set(value As String)
				' GUIDTemplate stores through ToAdoDotNetGuid like the other GUID setters; it is
				' the last column in both NewTable and SmallColumns.
				m__Row("GUIDTemplate") = ToAdoDotNetGuid(value)
			End Set
		End Property

	End Class
End Namespace
