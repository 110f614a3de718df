' Keeps an inventory register session (one tbINVRegister row) in memory together with its
' transactions and detail lines, held as DataTables and wrapped in business objects. An
' InventorySession is built empty, loaded from the database by register number, or filled from
' ADODB recordsets. Every constructor ends in the same Init, which creates one
' InventoryTransaction per transaction row. Each transaction then pulls its own detail rows
' through the session's sorted DataView. Edits are written straight into the wrapped DataRows.
' Update first gives the session a register number, then collects SQL from lot serials, the
' register row, transactions and details in that order, and runs the whole list in a single call.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
	Public Class InventoryTransaction
		Implements IBusinessLogicObject

#Region "Protected member variables"
		Protected m_InvSession As InventorySession
		Protected m_InvTransactionRow As Tables.tbINVTransactionDataRow

		''' <summary>
		''' m_Details holds every detail object, including ones marked deleted; m_CurrentDetails is
		''' a deferred Where query over it, so it tracks later adds and deletions without being
		''' rebuilt.
		''' </summary>
		Protected m_Details As ObjectModel.ObservableCollection(Of InventoryDetail)
		Protected m_CurrentDetails As IEnumerable(Of InventoryDetail)
#End Region


#Region "Friend functions"
		''' <summary>
		''' Creates a brand-new transaction row; its number is one more than the highest
		''' TransactionNumber in the session's table view, e.g. existing 1 and 3 give 4, and an
		''' empty table gives 1; deleted rows, hidden by DefaultView's default row-state filter, are
		''' not counted.
		''' </summary>
		Protected Friend Sub New(ByVal InvSession As InventorySession)
			m_InvSession = InvSession

			Dim Row As DataRow = Nothing

			' Create a new transaction record in the data table.

			Dim TransactionNumber As Integer = 1
			For Each rowView As DataRowView In InvSession.TransactionTable.DefaultView
				Dim currentNumber As Integer = rowView("TransactionNumber")
				If currentNumber >= TransactionNumber Then
					TransactionNumber = currentNumber + 1
				End If
			Next

			Row = InvSession.TransactionTable.NewRow()
			m_InvTransactionRow = New Tables.tbINVTransactionDataRow(Row)
			m_InvTransactionRow.GUIDINVTransaction = GetGUID()
			m_InvTransactionRow.DocumentType = InvSession.TransactionType
			m_InvTransactionRow.DocumentDate = Today()
			m_InvTransactionRow.RegNumber = InvSession.RegNumber
			m_InvTransactionRow.TransactionNumber = TransactionNumber
			m_InvTransactionRow.ExchangeRate = 1
			m_InvTransactionRow.GUIDWarehouse = Global.ACCTivateApp.ACCTivate.Warehouse.GetDefaultPOGUIDWarehouse(Session)
			' Falls back to the first row of the company Warehouse table when there is no default
			' PO warehouse, so at least one warehouse row must exist.
			If m_InvTransactionRow.GUIDWarehouse = "" Then m_InvTransactionRow.GUIDWarehouse = DBGUIDToString(Me.Session.Company.Warehouse.Rows(0)("GUIDWarehouse")) & ""

			' Adding the row to TransactionTable lets the next transaction created in this session
			' count this number.
			InvSession.TransactionTable.Rows.Add(Row)

			Init()
		End Sub

		''' <summary>
		''' Wraps an existing row without adding it to the table; the session's Init uses this for
		''' each loaded transaction row.
		''' </summary>
		Protected Friend Sub New(ByVal InvSession As InventorySession, ByVal TransactionRow As DataRow)
			m_InvSession = InvSession
			m_InvTransactionRow = New Tables.tbINVTransactionDataRow(TransactionRow)
			Init()
		End Sub

		Private Sub Init()
			m_Details = New ObjectModel.ObservableCollection(Of InventoryDetail)
			m_CurrentDetails = m_Details.Where(Function(d) Not d.MarkedAsDeleted)

			' The session's lookup view includes deleted detail rows, so details already deleted
			' in the table also become objects here.
			Dim details As DataRowView() = InvSession.GetAllDetailsByRegNumberTransactionNumber(InvSession.RegNumber, Me.TransactionNumber)

			If Not details Is Nothing Then
				' In "P" sessions only detail rows with TransactionType "C" become objects; other
				' rows for the same transaction stay in DetailTable without a wrapper.
				If InvSession.TransactionType = "P" Then
					For Each dtl As DataRowView In details
						If dtl("TransactionType") = "C" Then
							m_Details.Add(CreateDetailInternal(dtl.Row))
						End If
					Next
				Else
					For Each dtl As DataRowView In details
						m_Details.Add(CreateDetailInternal(dtl.Row))
					Next
				End If
			End If
		End Sub

#End Region
		''' <summary>
		''' Returns the default PO warehouse ID, falling back to the WarehouseID of the first
		''' company warehouse row, as the constructor does for the GUID.
		''' </summary>
		Friend Shared Function DefaultWarehouseID(Session As Session) As String
			Dim WarehouseID As String = Global.ACCTivateApp.ACCTivate.Warehouse.GetDefaultPOWarehouseID(Session)
			If WarehouseID = "" Then WarehouseID = DBGUIDToString(Session.Company.Warehouse.Rows(0)("WarehouseID")) & ""
			Return WarehouseID
		End Function

#Region "Friend properties"
		Friend ReadOnly Property InvSession() As InventorySession
			Get
				Return m_InvSession
			End Get
		End Property

		Friend ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
			Get
				Return InvSession.Session
			End Get
		End Property

		Friend ReadOnly Property Log() As DataExchange.Log Implements IBusinessLogicObject.Log
			Get
				Return InvSession.Log
			End Get
		End Property

		Public ReadOnly Property Details() As ObjectModel.ObservableCollection(Of InventoryDetail)
			Get
				Return m_Details
			End Get
		End Property

		Friend ReadOnly Property DetailTable() As DataTable
			Get
				Return InvSession.DetailTable
			End Get
		End Property
#End Region

#Region "IBusinessLogicObject interface"
		Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
			Get
				Return m_InvTransactionRow.DataRow
			End Get
		End Property
		''' <summary>
		''' Executes statements for this transaction and its details only; the register row and lot
		''' serials are not included, unlike InventorySession.Update.
		''' </summary>
		Public Sub Update() Implements IBusinessLogicObject.Update
			Dim Statements As New ArrayList
			GenerateUpdateStatements(Statements)
			Session.Connections.ExecuteADODotNetCommands(Statements, True)
		End Sub
		Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
			Get
				Return m_InvTransactionRow.InDatabase
			End Get
		End Property

		Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
			Get
				Return m_InvTransactionRow.MarkedAsDeleted
			End Get
		End Property

		''' <summary>
		''' A transaction never saved is removed from the session's Transactions collection; in both
		''' cases its row is marked deleted and every detail is deleted as well.
		''' </summary>
		Public Sub Delete() Implements IBusinessLogicObject.Delete
			If Not InDatabase Then InvSession.Transactions.Remove(Me)
			m_InvTransactionRow.MarkAsDeleted()

			' i advances only after deleting a detail that is in the database; for any other
			' detail the loop re-reads slot i, so it ends only once such details have left
			' m_Details.
			Dim i As Integer = 0
			While i < m_Details.Count
				If m_Details(i).InDatabase Then
					m_Details(i).Delete()
					i += 1
				Else
					m_Details(i).Delete()
				End If
			End While
		End Sub

		Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
			' The column is looked up by PropertyName; DataColumnCollection returns Nothing for an
			' unknown name, and that Nothing is what Common.SetProperty receives.
			Common.SetProperty(Me, PropertyName, Value, m_InvTransactionRow.DataRow.Table.Columns(PropertyName), Converter)
		End Sub

		''' <summary>
		''' Emits the header statement first and then walks all of m_Details, not m_CurrentDetails,
		''' so details marked deleted also generate statements.
		''' </summary>
		Public Overridable Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
			Statements.Add(m_InvTransactionRow.GenerateUpdateStatement(False))
			For Each Detail As InventoryDetail In m_Details
				Detail.GenerateUpdateStatements(Statements)
			Next
		End Sub
#End Region

#Region "Details collection"
		''' <summary>
		''' Overridable factories let subclasses supply their own detail type; Init uses the row
		''' overload and CreateDetail uses the parameterless one.
		''' </summary>
		Protected Overridable Function CreateDetailInternal(ByVal Row As DataRow) As InventoryDetail
			Return New InventoryDetail(Me, Row)
		End Function

		Protected Overridable Function CreateDetailInternal() As InventoryDetail
			Return New InventoryDetail(Me)
		End Function

		''' <summary>
		''' Once a detail has been added, the GUIDWarehouse and GUIDToWarehouse setters refuse any
		''' change of value.
		''' </summary>
		Public Function CreateDetail() As InventoryDetail
			Dim Dtl As InventoryDetail = CreateDetailInternal()
			m_Details.Add(Dtl)

			Return Dtl
		End Function
#End Region

#Region "Public properties"
		Public ReadOnly Property RegNumber() As Integer
			Get
				Return m_InvTransactionRow.RegNumber
			End Get
		End Property

		''' <summary>
		''' Copies the new number into every detail as well, so detail rows keep matching their
		''' header when the session receives its number in Verify.
		''' </summary>
		Protected Friend Overridable Sub SetRegNumber(ByVal NewRegNumber As Integer)
			m_InvTransactionRow.RegNumber = NewRegNumber
			For Each Detail As InventoryDetail In m_Details
				Detail.SetRegNumber(NewRegNumber)
			Next
		End Sub

		Public ReadOnly Property TransactionNumber() As Integer
			Get
				Return m_InvTransactionRow.TransactionNumber
			End Get
		End Property

		''' <summary>
		''' In this class the setter always throws, so only an overriding subclass can assign a PO
		''' number.
		''' </summary>
		Public Overridable Property PONumber() As String
			Get
				Return m_InvTransactionRow.PONumber
			End Get
			Set(ByVal Value As String)
				Throw New ACCTivateException("PO Number can only be set on an inventory receipt.")
			End Set
		End Property

		Public Property GUIDWarehouse() As String
			Get
				Return m_InvTransactionRow.GUIDWarehouse
			End Get
			Set(ByVal Value As String)
				' Returning early on an unchanged value means reassigning the same warehouse does
				' not throw, even after details exist.
				If Value = m_InvTransactionRow.GUIDWarehouse Then Exit Property
				If m_Details.Count > 0 Then Throw New ACCTivateException("Cannot change warehouse after adding details to transaction")
				m_InvTransactionRow.GUIDWarehouse = Value
			End Set
		End Property

		Public Property Warehouse() As String
			Get
				Return Session.Company.GetWarehouseIDFromGUIDWarehouse(m_InvTransactionRow.GUIDWarehouse)
			End Get
			Set(ByVal Value As String)
				' An unknown warehouse ID gives an empty GUID and leaves the warehouse unchanged.
				' Changing it after details exist throws, as in GUIDWarehouse.
				Dim GUIDWarehouse As String = Common.ToStringGuid(Session.Company.GetGUIDWarehouseFromWarehouseID(Value))
				If GUIDWarehouse <> "" Then Me.GUIDWarehouse = GUIDWarehouse
			End Set
		End Property

		Public Property GUIDToWarehouse() As String
			Get
				Return m_InvTransactionRow.GUIDToWarehouse
			End Get
			Set(ByVal Value As String)
				' Same rules as GUIDWarehouse: an unchanged value is accepted, and a change after
				' details exist throws.
				If Value = m_InvTransactionRow.GUIDToWarehouse Then Exit Property
				If m_Details.Count > 0 Then Throw New ACCTivateException("Cannot change warehouse after adding details to transaction")
				m_InvTransactionRow.GUIDToWarehouse = Value
			End Set
		End Property

		Public Property ToWarehouse() As String
			Get
				Return Session.Company.GetWarehouseIDFromGUIDWarehouse(m_InvTransactionRow.GUIDToWarehouse)
			End Get
			Set(ByVal Value As String)
				' Maps the warehouse ID to a GUID and applies it only when the lookup gives a
				' non-empty GUID.
				Dim GUIDWarehouse As String = Common.ToStringGuid(Session.Company.GetGUIDWarehouseFromWarehouseID(Value))
				If GUIDWarehouse <> "" Then Me.GUIDToWarehouse = GUIDWarehouse
			End Set
		End Property

		Public Property GUIDVendor() As String
			Get
				Return m_InvTransactionRow.GUIDVendor
			End Get
			Set(ByVal Value As String)
				' The vendor name is reread from the vendor record each time, so VendorName always
				' follows the GUID just set.
				m_InvTransactionRow.GUIDVendor = Value
				'Need to make sure the vendor name is correct no matter what

				Using VendorRS As SqlClient.SqlDataReader = FindVendorByGUID(InvSession.Session, Value)
					m_InvTransactionRow.GUIDVendor = Value
					m_InvTransactionRow.VendorName = VendorRS("Name")
				End Using
			End Set
		End Property

		Public Property VendorID() As String
			Get
				' An empty vendor GUID gives "" without querying the database.
				If m_InvTransactionRow.GUIDVendor <> "" Then
					Using VendorAccountRS As SqlClient.SqlDataReader = FindVendorByGUID(InvSession.Session, m_InvTransactionRow.GUIDVendor)
						Return VendorAccountRS("VendorID")
					End Using
				Else
					Return ""
				End If
			End Get
			Set(ByVal Value As String)
				' Looks the vendor up by ID and stores the GUID and the name from the same record.
				Using VendorAccountRS As SqlClient.SqlDataReader = FindVendorByID(Session, Value)
					m_InvTransactionRow.GUIDVendor = DBGUIDToString(VendorAccountRS("GUIDVendor")) & ""
					m_InvTransactionRow.VendorName = VendorAccountRS("Name")
				End Using
			End Set
		End Property

		Public ReadOnly Property DocumentType() As String
			Get
				Return m_InvTransactionRow.DocumentType
			End Get
		End Property

		Public Property TaxIncluded() As Boolean
			Get
				Return m_InvTransactionRow.TaxIncluded
			End Get
			Set(ByVal Value As Boolean)
				m_InvTransactionRow.TaxIncluded = Value
			End Set
		End Property


		Public Property ExchangeRate() As Decimal
			Get
				' 1D is passed to Common.IfNull as the value for a null ExchangeRate column.
				Return Common.IfNull(m_InvTransactionRow.ExchangeRate, 1D, Nothing)
			End Get
			Set(ByVal value As Decimal)
				m_InvTransactionRow.ExchangeRate = value
			End Set
		End Property

		Public Property DocumentDate() As Object
			Get
				Return m_InvTransactionRow.DocumentDate
			End Get
			Set(ByVal Value As Object)
				m_InvTransactionRow.DocumentDate = Value
			End Set
		End Property

		Public Property Description() As String
			Get
				Return m_InvTransactionRow.Description
			End Get
			Set(ByVal Value As String)
				m_InvTransactionRow.Description = Value
			End Set
		End Property

		Public Property Reference() As String
			Get
				Return m_InvTransactionRow.Reference
			End Get
			Set(ByVal Value As String)
				m_InvTransactionRow.Reference = Value
			End Set
		End Property

		Public Property Document() As String
			Get
				Return m_InvTransactionRow.Document
			End Get
			Set(ByVal Value As String)
				m_InvTransactionRow.Document = Value
			End Set
		End Property
#End Region

	End Class


	''' <summary>
	''' Owns the register row, the transaction and detail DataTables, and the lot serials for one
	''' inventory register; subclasses choose the transaction type and the transaction object type.
	''' </summary>
	Public Class InventorySession
		Implements IBusinessLogicObject
		Implements IInventorySession

#Region "Protected member variables"
		Protected m_Session As Session
		Protected m_InvSessionRow As Tables.tbINVRegisterDataRow
		Protected m_TransactionTable As DataTable
		Protected m_DetailTable As DataTable
		''' <summary>
		''' Views over m_DetailTable sorted by register and transaction number; the "All" view also
		''' keeps deleted rows, which GetAllDetailsByRegNumberTransactionNumber depends on.
		''' </summary>
		Protected m_DetailsByRegNumber As DataView
		Protected m_DetailsByRegNumberTransactionNumber As DataView
		Protected m_AllDetailsByRegNumberTransactionNumber As DataView
		Protected m_Log As DataExchange.Log
		''' <summary>
		''' Cached from Inventory.MultipleBinLocationsEnabled when the session is built; later
		''' changes to that setting are not seen.
		''' </summary>
		Protected m_MultipleBinLocations As Boolean

		Protected m_Transactions As ObjectModel.ObservableCollection(Of InventoryTransaction)
		Protected m_CurrentTransactions As IEnumerable(Of InventoryTransaction)

		Protected m_LotSerials As InventoryLotSerials
#End Region

#Region "Friend constructors"
		''' <summary>
		''' Builds an unsaved session with empty tables; the register number stays unset until
		''' Verify assigns one during GenerateUpdateStatements.
		''' </summary>
		Protected Friend Sub New(ByVal Session As Session)
			m_Session = Session

			m_InvSessionRow = New Tables.tbINVRegisterDataRow
			m_TransactionTable = Tables.tbINVTransactionDataRow.NewTable()
			m_DetailTable = Tables.tbINVTransactionDetailDataRow.NewTable()
			' m_Session must already be set here, because the TransactionDate setter uses
			' Session.Company to find the accounting period.
			RegDate = Now()
			TransactionDate = RegDate
			OpenedBy = Session.User.LogonID
			' Source is taken from the overridable TransactionType, which is "" in this base
			' class.
			m_InvSessionRow.Source = TransactionType
			m_MultipleBinLocations = Inventory.MultipleBinLocationsEnabled(m_Session)
			' Do the init stuff

			Init(Session, m_InvSessionRow.DataRow, m_TransactionTable, Tables.tbINVTransactionDetailDataRow.NewTable(), Tables.tbINVLotSerialDataRow.NewTable())
		End Sub

		''' <summary>
		''' Loads an existing register with its transactions, details and lot serials in one batch.
		''' </summary>
		Protected Friend Sub New(ByVal Session As Session, ByVal RegNumber As Integer)
			Dim Comm As New SqlClient.SqlCommand
			Dim Detailselect As String
			' For "P" sessions the detail select also brings a VariableQuantity column; otherwise
			' Init adds that column empty.
			If TransactionType = "P" Then
				' The LEFT JOIN keeps every detail. Only component lines get a VariableQuantity,
				' from the component row of their own transaction's product; the rest get NULL.
				Detailselect = " SELECT td.*, pc.VariableQuantity FROM tbINVTransactionDetail td LEFT JOIN tbProductComponent pc ON pc.ComponentGUIDProduct = td.GUIDProduct AND td.TransactionType = 'C' AND pc.GUIDProduct IN (SELECT ap.GUIDProduct FROM tbINVTransactionDetail ap WHERE ap.RegNumber = td.RegNumber AND ap.TransactionNumber = td.TransactionNumber AND ap.TransactionType = 'P') WHERE RegNumber=@RegNumber"
			Else
				Detailselect = " SELECT * FROM tbINVTransactionDetail WHERE RegNumber=@RegNumber"
			End If
			' The four SELECTs return four result sets, mapped in order to the table names given
			' to ReturnDataSet; lot serials are limited to those referenced by this register's
			' details.
			Comm.CommandText = "SELECT * FROM tbINVRegister WHERE RegNumber=@RegNumber" _
				& " SELECT * FROM tbINVTransaction WHERE RegNumber=@RegNumber" _
				& Detailselect _
				& " SELECT * FROM tbINVLotSerial WHERE GUIDINVLotSerial IN (SELECT GUIDINVLotSerial FROM tbINVTransactionDetail WHERE RegNumber=@RegNumber AND NOT GUIDINVLotSerial IS NULL)"
			Comm.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
			Dim SessionDS As DataSet = Session.Connections.ReturnDataSet(Comm, New String() {"INVRegister", "INVTransaction", "INVTransactionDetail", "INVLotSerial"}, False)
			' A missing register row throws before any state is built.
			If SessionDS.Tables("INVRegister").Rows.Count = 0 Then Throw New ACCTivateException("Inventory session " & RegNumber & " not found.")

			' Do the init stuff

			Init(Session, SessionDS.Tables("INVRegister").Rows(0), SessionDS.Tables("INVTransaction"), SessionDS.Tables("INVTransactionDetail"), SessionDS.Tables("INVLotSerial"))
		End Sub

		''' <summary>
		''' Links each detail record to a lot serial object, creating or finding it by product and
		''' lot number, and writes its GUID back into the record's GUIDINVLotSerial field.
		''' </summary>
		Private Shared Sub GenerateLotSerialRecords(ByVal LotSerials As InventoryLotSerials, ByVal InvDetailRS As ADODB.Recordset)
			' Walks an ADO clone; a clone shares its records with the original, so the GUIDs
			' written here are also visible through the caller's recordset.
			InvDetailRS = InvDetailRS.Clone(ADODB.LockTypeEnum.adLockUnspecified)
			' Generate lotserial records

			If InvDetailRS.HasRecords(True, False) Then
				Dim HasExpirationDate As Boolean = InvDetailRS.HasField("ExpirationDate")
				While Not InvDetailRS.EOF
					' A record with an empty lot number gets a NULL lot serial GUID.
					If InvDetailRS.Fields("LotNumber").AsString(-1) = "" Then
						InvDetailRS.Fields("GUIDINVLotSerial").Value = DBNull.Value
					Else
						Dim LotSerialNumber As InventoryLotSerial

						LotSerialNumber = LotSerials.FindByNumber(InvDetailRS.Fields("GUIDProduct").Value, InvDetailRS.Fields("LotNumber").Value, True, True)
						' Expiration date, reference and specification are copied only when the
						' recordset has an ExpirationDate field.
						If HasExpirationDate Then
							LotSerialNumber.ExpirationDate = InvDetailRS.Fields("ExpirationDate").Value
							LotSerialNumber.Reference = InvDetailRS.Fields("Reference").Value & ""
							LotSerialNumber.Specification = InvDetailRS.Fields("Specification").Value & ""
						End If

						InvDetailRS.Fields("GUIDINVLotSerial").SetValueTo(LotSerialNumber.GUIDINVLotSerial)
					End If
					InvDetailRS.MoveNext()
				End While

				InvDetailRS.MoveFirst()
			End If
		End Sub

		''' <summary>
		''' Builds a session from ADODB recordsets; the component recordset is optional.
		''' </summary>
		Friend Sub New(ByVal Session As Session, ByVal InvSessionRS As ADODB.Recordset, ByVal InvTransactionRS As ADODB.Recordset, ByVal InvDetailRS As ADODB.Recordset, ByVal InvComponentsRS As ADODB.Recordset)
			m_Session = Session

			Dim SessionTable As DataTable = Tables.tbINVRegisterDataRow.NewTable()
			Dim TransactionTable As DataTable = Tables.tbINVTransactionDataRow.NewTable()
			Dim DetailTable As DataTable = Tables.tbINVTransactionDetailDataRow.NewTable()
			Dim LotSerialTable As DataTable = Tables.tbINVLotSerialDataRow.NewTable()
			Dim LotSerials As New InventoryLotSerials(m_Session)
			' Lot serial GUIDs are written into the recordsets before copying, so the copied
			' detail rows already carry them.
			GenerateLotSerialRecords(LotSerials, InvDetailRS)
			If Not InvComponentsRS Is Nothing Then GenerateLotSerialRecords(LotSerials, InvComponentsRS)

			CopyRecordsetToDataTable(InvSessionRS, SessionTable, True, Nothing, Nothing, Nothing)
			CopyRecordsetToDataTable(InvTransactionRS, TransactionTable, True, Nothing, Nothing, Nothing)
			CopyRecordsetToDataTable(InvDetailRS, DetailTable, True, Nothing, Nothing, Nothing)
			' Component records are appended to the same DetailTable, with False passed where the
			' earlier copies pass True.
			If Not InvComponentsRS Is Nothing Then CopyRecordsetToDataTable(InvComponentsRS, DetailTable, False, Nothing, Nothing, Nothing)

			' Do the init stuff

			Init(m_Session, SessionTable.Rows(0), TransactionTable, DetailTable, LotSerials)
		End Sub
#End Region

#Region "Private functions"
		''' <summary>
		''' Shared setup for every constructor; the session row must already exist, since each one
		''' passes a row to this method.
		''' </summary>
		Private Sub Init(ByVal Session As Session, ByVal SessionRow As DataRow, ByVal TransactionTable As DataTable, ByVal DetailTable As DataTable, ByVal LotSerials As InventoryLotSerials)
			m_Session = Session
			m_MultipleBinLocations = Inventory.MultipleBinLocationsEnabled(m_Session)
			m_InvSessionRow = New Tables.tbINVRegisterDataRow(SessionRow)
			m_TransactionTable = TransactionTable
			m_Transactions = New ObjectModel.ObservableCollection(Of InventoryTransaction)
			m_CurrentTransactions = m_Transactions.Where(Function(t) Not t.MarkedAsDeleted)

			' VariableQuantity always exists on the detail table and is marked not in the
			' database, so this joined or added column has no database counterpart.
			If Not DetailTable.Columns.Contains("VariableQuantity") Then DetailTable.Columns.Add("VariableQuantity", GetType(Boolean))
			DetailTable.MarkNotInDatabase("VariableQuantity")
			m_DetailTable = DetailTable
			' The sort columns are what let FindRows look up details by register and transaction
			' number.
			m_DetailsByRegNumber = New DataView(m_DetailTable, "", "RegNumber", DataViewRowState.CurrentRows)
			m_DetailsByRegNumberTransactionNumber = New DataView(m_DetailTable, "", "RegNumber, TransactionNumber", DataViewRowState.CurrentRows)
			m_AllDetailsByRegNumberTransactionNumber = New DataView(m_DetailTable, "", "RegNumber, TransactionNumber", DataViewRowState.CurrentRows Or DataViewRowState.Deleted)

			' Transactions are built only after the views exist, because each transaction's Init
			' looks up its details through GetAllDetailsByRegNumberTransactionNumber.
			For Each TransactionRow As DataRow In TransactionTable.Rows
				m_Transactions.Add(CreateTransactionInternal(TransactionRow))
			Next

			m_LotSerials = LotSerials
		End Sub

		''' <summary>
		''' Overload for a plain lot serial table, wrapping it in an InventoryLotSerials before the
		''' shared Init.
		''' </summary>
		Private Sub Init(ByVal Session As Session, ByVal SessionRow As DataRow, ByVal TransactionTable As DataTable, ByVal DetailTable As DataTable, ByVal LotSerialTable As DataTable)
			Init(Session, SessionRow, TransactionTable, DetailTable, New InventoryLotSerials(Session, LotSerialTable))
		End Sub
#End Region

#Region "Friend properties"
		Friend ReadOnly Property MultipleBinLocations() As Boolean
			Get
				Return m_MultipleBinLocations
			End Get
		End Property

		Friend ReadOnly Property LotSerials() As InventoryLotSerials
			Get
				Return m_LotSerials
			End Get
		End Property
#End Region

#Region "Protected functions"
		''' <summary>
		''' Makes sure an undeleted session has a register number; a deleted session is left as it
		''' is.
		''' </summary>
		Protected Overridable Sub Verify()
			If MarkedAsDeleted Then Exit Sub

			If m_InvSessionRow.RegNumber Is Nothing Then
				' The next "Inventory" number is taken through the session's ADO.NET connection
				' and transaction.
				Dim NewRegNumber As Integer = GetNextNumber(Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet, "Inventory", True)

				m_InvSessionRow.RegNumber = NewRegNumber
				' Only transactions not marked deleted receive the new number.
				For Each Transaction As InventoryTransaction In m_CurrentTransactions
					Transaction.SetRegNumber(NewRegNumber)
				Next
			End If
		End Sub
#End Region

#Region "IBusinessLogicObject interface"
		Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
			Get
				Return m_InvSessionRow.DataRow
			End Get
		End Property
		Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
			Get
				Return m_InvSessionRow.InDatabase
			End Get
		End Property

		Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
			Get
				Return m_InvSessionRow.MarkedAsDeleted
			End Get
		End Property

		''' <summary>
		''' Marks the register row deleted, then deletes every transaction; a transaction not in the
		''' database removes itself from m_Transactions in its Delete, so i stays put and the next
		''' one moves into slot i.
		''' </summary>
		Public Sub Delete() Implements IBusinessLogicObject.Delete
			m_InvSessionRow.MarkAsDeleted()

			Dim i As Integer = 0
			While i < m_Transactions.Count
				If m_Transactions(i).InDatabase Then
					m_Transactions(i).Delete()
					i += 1
				Else
					m_Transactions(i).Delete()
				End If
			End While
		End Sub

		Private ReadOnly Property IBusinessLogicObject_Log() As DataExchange.Log Implements IBusinessLogicObject.Log
			Get
				Return Log
			End Get
		End Property

		Public ReadOnly Property Transactions() As ObjectModel.ObservableCollection(Of InventoryTransaction)
			Get
				Return m_Transactions
			End Get
		End Property

		Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
			Common.SetProperty(Me, PropertyName, Value, m_InvSessionRow.DataRow.Table.Columns(PropertyName), Converter)
		End Sub

		Public Property Session() As Session
			Get
				Return m_Session
			End Get
			Set(ByVal Value As Session)
				m_Session = Value
			End Set
		End Property

		Public Property Log() As DataExchange.Log Implements IInventorySession.Log
			Get
				Return m_Log
			End Get
			Set(ByVal value As DataExchange.Log)
				m_Log = value
			End Set
		End Property

		''' <summary>
		''' Statements are appended in order: lot serials, register row, then each transaction with
		''' its details, including transactions marked deleted.
		''' </summary>
		Public Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements, IInventorySession.GenerateUpdateStatements
			'Verify we have a reg number - will need for lot serial generation
			Verify()
			m_LotSerials.GenerateUpdateStatements(Statements)
			Statements.Add(m_InvSessionRow.GenerateUpdateStatement(False))
			For Each Transaction As InventoryTransaction In m_Transactions
				Transaction.GenerateUpdateStatements(Statements)
			Next
		End Sub

		''' <summary>
		''' Builds the full statement list and executes it in one call to ExecuteADODotNetCommands.
		''' </summary>
		Public Sub Update() Implements IBusinessLogicObject.Update
			Dim m_UpdateStatements As New System.Collections.ArrayList
			GenerateUpdateStatements(m_UpdateStatements)
			Me.Session.Connections.ExecuteADODotNetCommands(m_UpdateStatements, True)
		End Sub
#End Region

		Protected Overridable Function CreateTransactionInternal() As InventoryTransaction
			Return New InventoryTransaction(Me)
		End Function

		Protected Overridable Function CreateTransactionInternal(ByVal Row As DataRow) As InventoryTransaction
			Return New InventoryTransaction(Me, Row)
		End Function


#Region "Public functions"
		''' <summary>
		''' Creates a new transaction with the next free transaction number and adds it to
		''' Transactions.
		''' </summary>
		Public Function CreateTransaction() As InventoryTransaction
			Dim Tran As InventoryTransaction = CreateTransactionInternal()
			m_Transactions.Add(Tran)
			Return Tran
		End Function

		Friend ReadOnly Property TransactionTable() As DataTable
			Get
				Return m_TransactionTable
			End Get
		End Property

		Friend ReadOnly Property DetailTable() As DataTable
			Get
				Return m_DetailTable
			End Get
		End Property

		''' <summary>
		''' Returns all detail rows, deleted ones included, that match both keys; DataView.FindRows
		''' returns an empty array when none match.
		''' </summary>
		Public Function GetAllDetailsByRegNumberTransactionNumber(ByVal RegNumber As Integer, ByVal TransactionNumber As Integer) As DataRowView()
			Return m_AllDetailsByRegNumberTransactionNumber.FindRows(New Object() {RegNumber, TransactionNumber})
		End Function
#End Region

#Region "IInventorySession interface"
		Public Property TransactionDate() As Date Implements IInventorySession.TransactionDate
			Get
				Return m_InvSessionRow.TransactionDate
			End Get
			Set(ByVal Value As Date)
				' Stores only the date part, e.g. a value at 14:30 is stored at midnight, and
				' takes the accounting year and period for that date from the company.
				Dim TransactionYear As Integer, TransactionPeriod As Integer
				Dim TransactionDescription As String = ""

				Session.Company.GetAccountingPeriod(Value.Date, TransactionYear, TransactionPeriod, TransactionDescription)
				m_InvSessionRow.TransactionDate = Value.Date
				m_InvSessionRow.TransactionYear = TransactionYear
				m_InvSessionRow.TransactionPeriod = TransactionPeriod
			End Set
		End Property

		Public Property RegDate() As Date Implements IInventorySession.RegDate
			Get
				Return m_InvSessionRow.RegDate
			End Get
			Set(ByVal Value As Date)
				m_InvSessionRow.RegDate = Value
			End Set
		End Property

		''' <summary>
		''' Base sessions report "" as the type; subclasses override it, and "P" changes both the
		''' detail query and which details become objects.
		''' </summary>
		Public Overridable ReadOnly Property TransactionType() As String Implements IInventorySession.TransactionType
			Get
				Return ""
			End Get
		End Property

		Public ReadOnly Property Source() As String Implements IInventorySession.Source
			Get
				Return m_InvSessionRow.Source
			End Get
		End Property

		Public Property OpenedBy() As String Implements IInventorySession.OpenedBy
			Get
				Return m_InvSessionRow.OpenedBy
			End Get
			Set(ByVal Value As String)
				m_InvSessionRow.OpenedBy = Value
			End Set
		End Property

		Public ReadOnly Property RegNumber() As Integer Implements IInventorySession.RegNumber
			Get
				Return m_InvSessionRow.RegNumber
			End Get
		End Property
#End Region

		Private ReadOnly Property IBusinessLogicObject_Session() As Session Implements IBusinessLogicObject.Session
			Get
				Return Me.Session
			End Get
		End Property

	End Class
End Namespace
