' Represents one customer as an editable business object wrapping a tbCustomer row, its
' tbCustomerInfo companion row, and child collections of ship-to locations and contacts, each
' backed by its own DataTable. A fresh customer comes from the New(Session) constructor, which
' applies company defaults. An existing one comes from LoadByPK, LoadByCustomerID or
' LoadByGUIDCustomer, which read the rows and pass them to the table-based constructor. Properties
' write straight into the wrapped rows, and many ID-style properties translate between display
' codes and GUIDs with a database lookup. Nothing reaches the database until
' GenerateUpdateStatements collects statements for the customer, info row, ship-tos and contacts,
' and Update runs them in one transaction with optional Intacct synchronization.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.DataExchange

Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents

  Partial Public Class Customer
    Implements IBusinessLogicObject, ACCTivateAppInterfaces.ICustomer

    ''' <summary>
    ''' Declared WithEvents so that m_CustomerShipTos_CollectionChanged runs on every add or remove.
    ''' That handler wires each ship-to's PropertyChanged so that setting one location Default
    ''' clears the others. Assigning a new collection to this field in either constructor moves the
    ''' event hookup to that collection.
    ''' </summary>
    Private WithEvents m_CustomerShipTos As ObservableCollection(Of CustomerShipTo)
    Private m_CustomerRow As Tables.tbCustomerDataRow
    Private m_CustomerInfoRow As Tables.tbCustomerInfoDataRow
    ''' <summary>
    ''' Child tables: empty ones from NewTable for a new customer, or the loaded tables for an
    ''' existing one. They are exposed unchanged through the matching read-only properties.
    ''' </summary>
    Private m_CustomerShipToTable As DataTable
    Private m_CustomerShipToInfoTable As DataTable
    Private m_CustomerContactTable As DataTable
    ''' <summary>
    ''' Deferred LINQ views over the two collections that skip items whose MarkedAsDeleted is True.
    ''' Because they are re-evaluated on each enumeration, they reflect later adds and deletion
    ''' marks without being rebuilt.
    ''' </summary>
    Private m_CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
    Private m_CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
    Private m_CurrentCustomerContacts As IEnumerable(Of CustomerContact)
    Private m_Session As Session
    ''' <summary>
    ''' Read once per instance from company options. m_CanCreateCustomer is False only when
    ''' UseIntacctCustIDs is on and JITSync is off, which is exactly the case
    ''' GenerateUpdateStatements refuses for a customer not yet in the database.
    ''' </summary>
    Private m_JITSync As Boolean
    Private m_UseIntacctCustIDs As Boolean, m_CanCreateCustomer As Boolean
    Private m_Log As DataExchange.Log

    ''' <summary>
    ''' Builds a new, unsaved customer. The row GUID is generated first because the info row and any
    ''' placeholder CustId derive from it; then audit fields, company defaults and one default
    ''' ship-to are filled in. Defaults go through the public property setters, so their side
    ''' effects apply here too: the currency check, the branch clearing and the branch-driven
    ''' currency.
    ''' </summary>
    Public Sub New(Session As Session)
      Me.m_Session = Session
      m_JITSync = m_Session.Company.GetOptionBool("Intacct", "JITSync")
      m_UseIntacctCustIDs = m_Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs")
      m_CanCreateCustomer = Not m_UseIntacctCustIDs OrElse m_JITSync

      m_CustomerRow = New tbCustomerDataRow()
      ' AddCustomFields extends the row's table with the company's custom columns, so SetProperty
      ' can later find them by name in CustomerTable or CustomerInfoTable.
      m_Session.Company.AddCustomFields(m_CustomerRow.DataRow.Table, "")
      m_CustomerRow.GUIDCustomer = GetGUID()
      m_CustomerInfoRow = New tbCustomerInfoDataRow
      m_Session.Company.AddCustomFields(m_CustomerInfoRow.DataRow.Table, "")
      ' Both rows carry the same GUIDCustomer, the same key LoadByGUIDCustomer uses to read the
      ' info row back.
      m_CustomerInfoRow.GUIDCustomer = m_CustomerRow.GUIDCustomer
      If m_UseIntacctCustIDs Then
        ' Use the hash of the GUID that we store temporarily until we commit the customer
        m_CustomerRow.CustId = ChrW(1) & EncodeGUID(m_CustomerRow.GUIDCustomer).Substring(0, 19)
      End If
      ' New customers start active, with the session user recorded as both creator and last
      ' updater.
      m_CustomerRow.Status = True
      m_CustomerRow.CreatedBy = Session.User.LogonID
      m_CustomerRow.CreatedDate = Now()
      m_CustomerRow.UpdatedBy = Session.User.LogonID
      m_CustomerRow.UpdatedDate = Now()

      ' Set defaults
      Me.GUIDTerms = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTermsCode")
      ' The home currency is assigned only with multicurrency on. It goes through the GUIDCurrency
      ' setter, which on a real change runs AllowCurrencyChange and clears the info row's branch.
      ' For a freshly generated GUID every reference count is zero, so the change is allowed.
      If m_Session.Company.IsMulticurrencyEnabled Then
        Me.GUIDCurrency = m_Session.Company.GUIDHomeCurrency.ToString
      End If
      Me.GUIDCustomerType = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerType")
      ' GUIDTaxCode throws NotImplementedException in VAT companies. The VAT branch therefore sets
      ' TaxIncluded instead, and the tax code default applies only to non-VAT companies.
      If m_Session.Company.IsVAT Then
        Me.TaxIncluded = m_Session.Company.GetOptionBool("CustomerInfo", "DefaultTaxIncluded")
      Else
        Me.GUIDTaxCode = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCode")
      End If
      If m_Session.User.RestrictBySalesperson Then
        ' Restrict to my salesperson. Find out who that is
        Dim sSQL As String
        ' Reads the salesperson linked to the logged-on user in tbAccess. When there is none,
        ' DefaultIfNull turns the null result into an empty GUIDSalesperson.
        sSQL = "SELECT GUIDSalesperson FROM tbAccess WHERE ID = '" & PrepLIKEString(m_Session.User.LogonID) & "'"
        Me.GUIDSalesperson = DefaultIfNull(m_Session.Connections.ReturnValue(sSQL, Nothing), "")
      End If
      ' The branch must come after the currency. With multicurrency on, the GUIDBranch setter
      ' copies the branch's currency through GUIDCurrency, which clears the branch, and only then
      ' stores the new branch. Setting the currency after the branch would blank the branch again.
      Me.GUIDBranch = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultBranchID")

      m_CustomerShipTos = New ObservableCollection(Of CustomerShipTo)()
      m_CurrentCustomerShipTos = m_CustomerShipTos.Where(Function(cs) Not cs.MarkedAsDeleted)
      m_CustomerContacts = New ObservableCollection(Of CustomerContact)
      m_CurrentCustomerContacts = m_CustomerContacts.Where(Function(cc) Not cc.MarkedAsDeleted)
      ' The child tables start empty for a new customer and are exposed through
      ' CustomerShipToTable, CustomerShipToInfoTable and CustomerContactTable.
      m_CustomerShipToTable = tbCustomerShipDataRow.NewTable(Session)
      m_CustomerShipToInfoTable = tbCustomerShipToInfoDataRow.NewTable(Session)
      m_CustomerContactTable = tbCustomerContactDataRow.NewTable(Session)

      ' Add a location.  Use the default location if it isn't ""
      Dim cst As CustomerShipTo = New CustomerShipTo(Me)
      Dim sDefaultLoc As String = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerLocationID")
      ' An unset company option yields the location ID Main, which doubles as the location name.
      ' Default is set before the add, while no handler is attached yet and the collection is
      ' still empty, so this location becomes the only default.
      If sDefaultLoc = "" Then sDefaultLoc = "Main"
      cst.LocationID = sDefaultLoc
      cst.LocationName = cst.LocationID
      cst.Default = True
      m_CustomerShipTos.Add(cst)
    End Sub

    ''' <summary>
    ''' Adds a blank ship-to bound to this customer. Adding it to the collection attaches the
    ''' handler that clears Default on the others whenever this one is set True.
    ''' </summary>
    Public Function CreateCustomerShipTo() As CustomerShipTo
      Dim cst As New CustomerShipTo(Me)
      m_CustomerShipTos.Add(cst)
      Return cst
    End Function

    ''' <summary>
    ''' Contacts go into a plain collection with no change handler, so no cross-item rule like the
    ''' ship-to Default rule applies to them here.
    ''' </summary>
    Public Function CreateCustomerContact() As CustomerContact
      Dim cct As New CustomerContact(Me)
      m_CustomerContacts.Add(cct)
      Return cct
    End Function

    ''' <summary>
    ''' Case-insensitive search by location ID over every ship-to, including ones marked deleted.
    ''' The first match wins, and Nothing is returned when none matches. Example: LocationID main
    ''' finds the default Main location.
    ''' </summary>
    Public Function FindShipTo(LocationID As String) As CustomerShipTo
      For Each cst As CustomerShipTo In m_CustomerShipTos
        If String.Equals(cst.LocationID, LocationID, StringComparison.CurrentCultureIgnoreCase) Then
          Return cst
        End If
      Next

      Return Nothing
    End Function

    ''' <summary>
    ''' Wraps the raw DataRows in their typed row classes and delegates to the typed constructor.
    ''' </summary>
    Public Sub New(
      Session As Session,
      CustomerRow As DataRow,
      CustomerInfoRow As DataRow,
      CustomerShipTos As DataTable,
      CustomerShipToInfos As DataTable,
      CustomerContacts As DataTable
    )
      Me.New(Session, New tbCustomerDataRow(CustomerRow), New tbCustomerInfoDataRow(CustomerInfoRow), CustomerShipTos, CustomerShipToInfos, CustomerContacts)
    End Sub

    ''' <summary>
    ''' Rebuilds a customer from loaded tables. Each ship-to row is paired with its
    ''' tbCustomerShipToInfo row through GUIDLocation, and a ship-to with no info row gets a new one
    ''' added to the info table, so every CustomerShipTo built here has both rows. The option flags
    ''' are read as in New(Session), but no defaults are applied and no custom fields are added.
    ''' </summary>
    Public Sub New(
      Session As Session,
      CustomerRow As tbCustomerDataRow,
      CustomerInfoRow As tbCustomerInfoDataRow,
      CustomerShipTos As DataTable,
      CustomerShipToInfos As DataTable,
      CustomerContacts As DataTable
    )
      ' The view is sorted on GUIDLocation because DataView.Find searches on the sort key.
      ' CurrentRows leaves out deleted rows.
      Dim drvShipToInfos As New DataView(CustomerShipToInfos, "", "GUIDLocation", DataViewRowState.CurrentRows)

      Me.m_Session = Session
      m_JITSync = m_Session.Company.GetOptionBool("Intacct", "JITSync")
      m_UseIntacctCustIDs = m_Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs")
      m_CanCreateCustomer = Not m_UseIntacctCustIDs OrElse m_JITSync
      Me.m_CustomerRow = CustomerRow
      Me.m_CustomerInfoRow = CustomerInfoRow
      Me.m_CustomerShipToTable = CustomerShipTos
      Me.m_CustomerShipToInfoTable = CustomerShipToInfos
      Me.m_CustomerContactTable = CustomerContacts

      Dim Index As Integer
      Dim drShipTo As DataRow
      m_CustomerShipTos = New ObservableCollection(Of CustomerShipTo)
      For Each drCustomerShipTo As DataRow In CustomerShipTos.Rows
        ' Find returns the index within the sorted view, or -1 when no info row has this
        ' GUIDLocation.
        Index = drvShipToInfos.Find(drCustomerShipTo.Item("GUIDLocation"))
        If Index < 0 Then
          ' The new row is added to the CustomerShipToInfos table passed in, so that
          ' caller-visible table gains a row.
          drShipTo = CustomerShipToInfos.NewRow
          drShipTo.Item("GUIDLocation") = drCustomerShipTo.Item("GUIDLocation")
          CustomerShipToInfos.Rows.Add(drShipTo)
        Else
          drShipTo = drvShipToInfos.Item(Index).Row
        End If
        Me.m_CustomerShipTos.Add(New CustomerShipTo(Me, drCustomerShipTo, drShipTo))
      Next

      m_CurrentCustomerShipTos = m_CustomerShipTos.Where(Function(cs) Not cs.MarkedAsDeleted)

      m_CustomerContacts = New ObservableCollection(Of CustomerContact)
      For Each Row As DataRow In CustomerContacts.Rows
        Me.m_CustomerContacts.Add(New CustomerContact(Me, Row))
      Next
      m_CurrentCustomerContacts = m_CustomerContacts.Where(Function(cc) Not cc.MarkedAsDeleted)
    End Sub

    ''' <summary>
    ''' Generic setter used through IBusinessLogicObject, and a Nothing value is ignored outright.
    ''' The matching column is looked up first in the customer table and then in the info table, so
    ''' a name present in both resolves to the customer column. With no match, Common.SetProperty
    ''' receives Nothing as the column.
    ''' </summary>
    Public Sub SetProperty(PropertyName As String, Value As Object,
                          Converter As IConvert) Implements IBusinessLogicObject.SetProperty

      If Value Is Nothing Then Exit Sub

      Dim dc As DataColumn
      If CustomerTable.Columns.Contains(PropertyName) Then
        dc = CustomerTable.Columns.Item(PropertyName)
      ElseIf CustomerInfoTable.Columns.Contains(PropertyName) Then
        dc = CustomerInfoTable.Columns.Item(PropertyName)
      Else
        dc = Nothing
      End If
      Common.SetProperty(Me, PropertyName, Value, dc, Converter)
    End Sub

    Public ReadOnly Property CustomerShipTos As ObservableCollection(Of CustomerShipTo)
      Get
        Return m_CustomerShipTos
      End Get
    End Property

    Public ReadOnly Property CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
      Get
        Return m_CurrentCustomerShipTos
      End Get
    End Property

    Public ReadOnly Property CustomerContacts As ObservableCollection(Of CustomerContact)
      Get
        Return m_CustomerContacts
      End Get
    End Property

    Public ReadOnly Property CurrentCustomerContacts As IEnumerable(Of CustomerContact)
      Get
        Return m_CurrentCustomerContacts
      End Get
    End Property

    ''' <summary>
    ''' Returns the table behind the wrapped row, which for a new customer includes the custom
    ''' columns added in the constructor.
    ''' </summary>
    Public ReadOnly Property CustomerTable As DataTable
      Get
        Return m_CustomerRow.DataRow.Table
      End Get
    End Property

    Public ReadOnly Property CustomerInfoTable As DataTable
      Get
        Return m_CustomerInfoRow.DataRow.Table
      End Get
    End Property

    Public ReadOnly Property CustomerShipToTable As DataTable
      Get
        Return m_CustomerShipToTable
      End Get
    End Property

    Public ReadOnly Property CustomerShipToInfoTable As DataTable
      Get
        Return m_CustomerShipToInfoTable
      End Get
    End Property

    Public ReadOnly Property CustomerContactTable As DataTable
      Get
        Return m_CustomerContactTable
      End Get
    End Property

    ''' <summary>
    ''' The primary key is the GUIDCustomer string, so this just forwards.
    ''' </summary>
    Public Shared Function LoadByPK(Session As Session, CustomerPK As String) As Customer
      Return LoadByGUIDCustomer(Session, CustomerPK)
    End Function

    Public Shared Function LoadByCustomerID(Session As Session, CustomerID As String) As Customer
      ' An unknown or ambiguous ID yields an empty GUID, which makes LoadByGUIDCustomer throw its
      ' Cannot load customer error rather than return Nothing.
      Return LoadByGUIDCustomer(Session, DefaultIfNull(DBGUIDToString(GetGUIDCustomerFromCustomerID(Session, CustomerID)), ""))
    End Function

    ''' <summary>
    ''' Loads the customer row, then the info row, ship-tos, their info rows and contacts, and
    ''' passes all of them to the typed constructor. Throws when the GUID is empty or no customer
    ''' row exists.
    ''' </summary>
    Public Shared Function LoadByGUIDCustomer(Session As Session, GUIDCustomer As String) As Customer

      If GUIDCustomer = "" Then Throw New ACCTivateException("Cannot load customer if GUID is null")

      Dim CustomerRow As tbCustomerDataRow = tbCustomerDataRow.OpenByGUIDCustomer(Session.Connections, GUIDCustomer)
      If CustomerRow Is Nothing Then Throw New ACCTivateException("Customer identified by GUID '" & GUIDCustomer & "' is not found in database")

      Dim tbCustomerInfo As DataTable = tbCustomerInfoDataRow.OpenDataTableByGUIDCustomer(Session.Connections, "*", CustomerRow.GUIDCustomer)
      Dim tbCustomerInfoRow As tbCustomerInfoDataRow
      ' A customer without an info row gets a new one in memory keyed to the same GUID, so
      ' CustomerInfoRow is never missing. If several info rows come back, only the first is used.
      If tbCustomerInfo.Rows.Count = 0 Then
        Dim drNew As DataRow = tbCustomerInfo.NewRow
        drNew.Item("GUIDCustomer") = StringToDBGUID(GUIDCustomer)
        tbCustomerInfo.Rows.Add(drNew)
      End If
      tbCustomerInfoRow = New tbCustomerInfoDataRow(tbCustomerInfo.Rows(0))

      ' Single quotes are doubled before the GUID is placed inside the quoted SQL literals below.
      Dim sGUIDCustomer As String = Replace(GUIDCustomer, "'", "''")
      Dim tbCustomerShipTo As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShip WHERE GUIDCustomer = '" & sGUIDCustomer & "'", "tbCustomerShipTo", False)
      ' Info rows are selected by GUIDLocation through a subquery on tbCustomerShip, so they match
      ' exactly the ship-tos loaded just above.
      Dim tbCustomerShipToInfo As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShipToInfo WHERE GUIDLocation IN (SELECT GUIDLocation FROM tbCustomerShip WHERE GUIDCustomer = '" & sGUIDCustomer & "')", "tbCustomerShipToInfo", False)
      Dim tbCustomerContact As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerContact WHERE GUIDCustomer = '" & sGUIDCustomer & "'", "tbCustomerContact", False)

      Dim cust As New Customer(Session,
                            CustomerRow,
                            tbCustomerInfoRow,
                            tbCustomerShipTo,
                            tbCustomerShipToInfo,
                            tbCustomerContact)

      Return cust

    End Function

    Public Property Session As Session
      Get
        Return m_Session
      End Get
      Set(value As Session)
        m_Session = value
      End Set
    End Property

    Public ReadOnly Property CustomerRow As tbCustomerDataRow
      Get
        Return Me.m_CustomerRow
      End Get
    End Property

    Public ReadOnly Property CustomerInfoRow As tbCustomerInfoDataRow
      Get
        Return Me.m_CustomerInfoRow
      End Get
    End Property

    ''' <summary>
    ''' This marks the customer, its info row, every ship-to and every contact. Nothing is written
    ''' until the update statements run.
    ''' </summary>
    Public Sub Delete() Implements IBusinessLogicObject.Delete
      m_CustomerRow.MarkAsDeleted()
      m_CustomerInfoRow.MarkAsDeleted()
      For Each Row As CustomerShipTo In m_CustomerShipTos
        Row.Delete()
      Next
      For Each Row As CustomerContact In m_CustomerContacts
        Row.Delete()
      Next
    End Sub

    ''' <summary>
    ''' Only the customer row's mark is checked; Delete marks the children at the same time.
    ''' </summary>
    Public ReadOnly Property MarkedAsDeleted As Boolean Implements ACCTivateAppInterfaces.ICustomer.MarkedAsDeleted, IBusinessLogicObject.MarkedAsDeleted
      Get
        Return m_CustomerRow.MarkedAsDeleted
      End Get
    End Property

    ''' <summary>
    ''' Explicit IBusinessLogicObject members like this one are private and forward to the customer
    ''' row or to public properties, so callers using the interface see the same data.
    ''' </summary>
    Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
      Get
        Return m_CustomerRow.DataRow
      End Get
    End Property
    ''' <summary>
    ''' Tells GenerateUpdateStatements and Update whether the customer row already exists in the
    ''' database. The CustId setter also refuses changes once it is True.
    ''' </summary>
    Public ReadOnly Property InDatabase As Boolean Implements ACCTivateAppInterfaces.ICustomer.InDatabase, IBusinessLogicObject.InDatabase
      Get
        Return m_CustomerRow.InDatabase
      End Get
    End Property

    ''' <summary>
    ''' Appends statements in a fixed order: customer row, info row, then each ship-to and each
    ''' contact, each child adding its own. For a customer not yet in the database, the option check
    ''' runs before anything is added, so a refused creation leaves Statements untouched. The loops
    ''' walk the full collections, so children marked deleted also contribute statements.
    ''' </summary>
    Public Overridable Sub GenerateUpdateStatements(Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements

      If Not InDatabase AndAlso Not m_CanCreateCustomer Then
        Throw New ACCTivateException("Intacct is configured to use a document sequence for customer IDs. Just-in-time synchronization with Intacct " &
                                     "must be enabled in order to create customers.")
      End If
      Statements.Add(m_CustomerRow.GenerateUpdateStatement(False))
      Statements.Add(m_CustomerInfoRow.GenerateUpdateStatement(False))

      For Each cta As CustomerShipTo In m_CustomerShipTos
        cta.GenerateUpdateStatements(Statements)
      Next

      For Each cct As CustomerContact In m_CustomerContacts
        cct.GenerateUpdateStatements(Statements)
      Next

      Return

    End Sub

    ''' <summary>
    ''' Runs the full save with synchronization as the company options configure it.
    ''' </summary>
    Public Overridable Sub Update() Implements IBusinessLogicObject.Update
      Update(False)
    End Sub

    ''' <summary>
    ''' All statements are built before the transaction opens, so a creation error at
    ''' GenerateUpdateStatements leaves no transaction behind. Commit is called only when the
    ''' optional Intacct sync returns a non-empty customer ID; an empty one throws IntacctException
    ''' and the transaction rolls back. A deleted customer is never sent to Intacct.
    ''' </summary>
    Public Overridable Sub Update(DisableJITSync As Boolean)

      Dim Statements As New ArrayList
      GenerateUpdateStatements(Statements)

      Using Transaction As Transaction = m_Session.Connections.BeginTransaction
        Me.Session.Connections.ExecuteADODotNetCommands(Statements, False)

        ' Assign the Customer ID
        If m_JITSync AndAlso Not DisableJITSync Then
          Dim intacct As New Intacct(m_Session)

          If Not Me.MarkedAsDeleted Then
            ' The returned ID is written into the in-memory customer row only; the statements
            ' already executed were built before this assignment.
            m_CustomerRow.CustId = intacct.SyncOneCustomerEntry(If(InDatabase, Intacct.EventLogOperation.eloUpdate, Intacct.EventLogOperation.eloInsert), New Guid(Me.GUIDCustomer), "", True)
            If m_CustomerRow.CustId = "" Then
              Throw New IntacctException("Could not sync customer with Intacct: " & intacct.ErrorMessage)
            End If
          End If
        End If

        Transaction.Commit()
      End Using

      Return

    End Sub

    Public ReadOnly Property GUIDCustomer As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCustomer
      Get
        Return m_CustomerRow.GUIDCustomer
      End Get
    End Property

    Public Property CustId As String Implements ACCTivateAppInterfaces.ICustomer.CustId
      Get
        Return m_CustomerRow.CustId
      End Get
      Set(Value As String)
        ' Writes are silently ignored, not rejected, once the customer is saved or while
        ' UseIntacctCustIDs is on. Otherwise the value is split at its last colon. The part before
        ' must name an existing customer, whose GUID becomes GUIDParent, and the part after is
        ' stored as CustId. Example: ACME:East sets GUIDParent to ACME's GUID and CustId to East;
        ' a plain East leaves GUIDParent as it was.
        If InDatabase OrElse m_UseIntacctCustIDs Then
          'Don't change the customer ID after its been created
          'Also, don't let the user change the customer ID if its in use in Intacct JIT mode because that blows away the KeyValueMap record for the Intacct key
          Exit Property
        End If
        Dim ParentID As String = ""
        Dim ChildID As String = ""
        Customer.SplitCustomerID(Value, ParentID, ChildID)
        If ParentID <> "" Then
          ' The parent is resolved with the rules of GetGUIDCustomerFromCustomerID, so a plain
          ' parent ID shared by several customers counts as unknown.
          Dim ParentGUID As String = DefaultIfNull(DBGUIDToString(GetGUIDCustomerFromCustomerID(Me.Session, ParentID)), "")
          If ParentGUID = "" Then
            Throw New ACCTivateException("Unknown parent customer ID '" & ParentID & "'")
          End If
          m_CustomerRow.GUIDParent = ParentGUID
        End If
        m_CustomerRow.CustId = ChildID
      End Set
    End Property

    Public Property CustListID As String
      Get
        Return CStr(m_CustomerRow.CustListID)
      End Get
      Set(Value As String)
        m_CustomerRow.CustListID = Value
      End Set
    End Property

    Public Property Name As String Implements ACCTivateAppInterfaces.ICustomer.Name
      Get
        Return m_CustomerRow.Name
      End Get
      Set(Value As String)
        m_CustomerRow.Name = Value
      End Set
    End Property

    Public Property CompanyName As String Implements ACCTivateAppInterfaces.ICustomer.CompanyName
      Get
        Return m_CustomerRow.CompanyName
      End Get
      Set(Value As String)
        m_CustomerRow.CompanyName = Value
      End Set
    End Property

    Private Property UnimplementedStringProp As String
      Get
        Throw New NotImplementedException()
      End Get
      Set(value As String)
        Throw New NotImplementedException()
      End Set
    End Property

    Private ReadOnly Property UnimplementedObjectProp As Object
      Get
        Throw New NotImplementedException()
      End Get
    End Property

    Private Sub UnimplementedObjectSet(value As Object)
      Throw New NotImplementedException("This method is not implemented for QuickBooks")
    End Sub

    Private Property UnimplementedIntegerProp As Integer
      Get
        Throw New NotImplementedException()
      End Get
      Set(value As Integer)
        Throw New NotImplementedException()
      End Set
    End Property

    ''' <summary>
    ''' A new CustomerSoldToAddress wrapper is created on each read, so two reads give different
    ''' objects over the same customer.
    ''' </summary>
    Public ReadOnly Property SoldToAddress As CustomerSoldToAddress
      Get
        Return New CustomerSoldToAddress(Me)
      End Get
    End Property

    ''' <summary>
    ''' The address and contact properties from here through StateSalesTaxId pass values straight to
    ''' and from the customer row with no checks.
    ''' </summary>
    Public Property Address As String Implements ACCTivateAppInterfaces.ICustomer.Address
      Get
        Return m_CustomerRow.Address
      End Get
      Set(Value As String)
        m_CustomerRow.Address = Value
      End Set
    End Property

    Public Property Address2 As String Implements ACCTivateAppInterfaces.ICustomer.Address2
      Get
        Return m_CustomerRow.Address2
      End Get
      Set(Value As String)
        m_CustomerRow.Address2 = Value
      End Set
    End Property

    Public Property Address3 As String Implements ACCTivateAppInterfaces.ICustomer.Address3
      Get
        Return m_CustomerRow.Address3
      End Get
      Set(Value As String)
        m_CustomerRow.Address3 = Value
      End Set
    End Property

    Public Property Address4 As String Implements ACCTivateAppInterfaces.ICustomer.Address4
      Get
        Return m_CustomerRow.Address4
      End Get
      Set(Value As String)
        m_CustomerRow.Address4 = Value
      End Set
    End Property

    Public Property City As String Implements ACCTivateAppInterfaces.ICustomer.City
      Get
        Return m_CustomerRow.City
      End Get
      Set(Value As String)
        m_CustomerRow.City = Value
      End Set
    End Property

    Public Property State As String Implements ACCTivateAppInterfaces.ICustomer.State
      Get
        Return m_CustomerRow.State
      End Get
      Set(Value As String)
        m_CustomerRow.State = Value
      End Set
    End Property

    Public Property Zip As String Implements ACCTivateAppInterfaces.ICustomer.Zip
      Get
        Return m_CustomerRow.Zip
      End Get
      Set(Value As String)
        m_CustomerRow.Zip = Value
      End Set
    End Property

    Public Property Country As String Implements ACCTivateAppInterfaces.ICustomer.Country
      Get
        Return m_CustomerRow.Country
      End Get
      Set(Value As String)
        m_CustomerRow.Country = Value
      End Set
    End Property

    Public Property Email As String Implements ACCTivateAppInterfaces.ICustomer.Email
      Get
        Return m_CustomerRow.Email
      End Get
      Set(Value As String)
        m_CustomerRow.Email = Value
      End Set
    End Property

    Public Property EmailDesc As String Implements ACCTivateAppInterfaces.ICustomer.EmailDesc
      Get
        Return m_CustomerRow.EmailDesc
      End Get
      Set(Value As String)
        m_CustomerRow.EmailDesc = Value
      End Set
    End Property

    Public Property Fax As String Implements ACCTivateAppInterfaces.ICustomer.Fax
      Get
        Return m_CustomerRow.Fax
      End Get
      Set(Value As String)
        m_CustomerRow.Fax = Value
      End Set
    End Property

    Public Property FaxDesc As String Implements ACCTivateAppInterfaces.ICustomer.FaxDesc
      Get
        Return m_CustomerRow.FaxDesc
      End Get
      Set(Value As String)
        m_CustomerRow.FaxDesc = Value
      End Set
    End Property

    Public Property Mobile As String Implements ACCTivateAppInterfaces.ICustomer.Mobile
      Get
        Return m_CustomerRow.Mobile
      End Get
      Set(Value As String)
        m_CustomerRow.Mobile = Value
      End Set
    End Property

    Public Property MobileDesc As String Implements ACCTivateAppInterfaces.ICustomer.MobileDesc
      Get
        Return m_CustomerRow.MobileDesc
      End Get
      Set(Value As String)
        m_CustomerRow.MobileDesc = Value
      End Set
    End Property

    Public Property Pager As String Implements ACCTivateAppInterfaces.ICustomer.Pager
      Get
        Return m_CustomerRow.Pager
      End Get
      Set(Value As String)
        m_CustomerRow.Pager = Value
      End Set
    End Property

    Public Property PagerDesc As String Implements ACCTivateAppInterfaces.ICustomer.PagerDesc
      Get
        Return m_CustomerRow.PagerDesc
      End Get
      Set(Value As String)
        m_CustomerRow.PagerDesc = Value
      End Set
    End Property

    Public Property AltPhone As String Implements ACCTivateAppInterfaces.ICustomer.AltPhone
      Get
        Return m_CustomerRow.AltPhone
      End Get
      Set(Value As String)
        m_CustomerRow.AltPhone = Value
      End Set
    End Property

    Public Property AltPhoneDesc As String Implements ACCTivateAppInterfaces.ICustomer.AltPhoneDesc
      Get
        Return m_CustomerRow.AltPhoneDesc
      End Get
      Set(Value As String)
        m_CustomerRow.AltPhoneDesc = Value
      End Set
    End Property

    Public Property StateSalesTaxId As String Implements ACCTivateAppInterfaces.ICustomer.StateSalesTaxId
      Get
        Return m_CustomerRow.StateSalesTaxId
      End Get
      Set(Value As String)
        m_CustomerRow.StateSalesTaxId = Value
      End Set
    End Property

    ''' <summary>
    ''' Typed as Object, so the row value passes through unconverted in both directions.
    ''' </summary>
    Public Property CreditLimit As Object
      Get
        Return m_CustomerRow.CreditLimit
      End Get
      Set(Value As Object)
        m_CustomerRow.CreditLimit = Value
      End Set
    End Property

    ''' <summary>
    ''' The ICustomer interface reads CreditLimit through this private read-only member and writes
    ''' it through SetCreditLimit. The same getter-plus-Set-method pair serves the other
    ''' Object-typed fields below.
    ''' </summary>
    Private ReadOnly Property UnhiddenCreditLimit As Object Implements ACCTivateAppInterfaces.ICustomer.CreditLimit
      Get
        Return CreditLimit
      End Get
    End Property

    Private Sub SetCreditLimit(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCreditLimit
      CreditLimit = value
    End Sub

    ''' <summary>
    ''' FalseIfNull turns a null flag in the row into False, so callers always get a Boolean; Status
    ''' below does the same.
    ''' </summary>
    Public Property CreditHold As Boolean Implements ACCTivateAppInterfaces.ICustomer.CreditHold
      Get
        Return FalseIfNull(m_CustomerRow.CreditHold)
      End Get
      Set(Value As Boolean)
        m_CustomerRow.CreditHold = Value
      End Set
    End Property

    ''' <summary>
    ''' Stored in the info row, unlike the customer-row flags around it.
    ''' </summary>
    Public Property IgnoreOverdueInvoices As Boolean Implements ACCTivateAppInterfaces.ICustomer.IgnoreOverdueInvoices
      Get
        Return m_CustomerInfoRow.IgnoreOverdueInvoices
      End Get
      Set(Value As Boolean)
        m_CustomerInfoRow.IgnoreOverdueInvoices = Value
      End Set
    End Property

    Public Property Status As Boolean Implements ACCTivateAppInterfaces.ICustomer.Status
      Get
        Return FalseIfNull(m_CustomerRow.Status)
      End Get
      Set(Value As Boolean)
        m_CustomerRow.Status = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns False, with a message, when the customer already has an invoice or customer payment
    ''' with a TxnID. The six ? markers bind by position: GUIDCustomer, the sync-as value twice, the
    ''' OnlyCheckIfChanged flag, then GUIDCustomer twice. When OnlyCheckIfChanged is True, the check
    ''' applies only if the stored SyncAsGUIDCustomer differs from the given value; a null given
    ''' value against a non-null stored one counts as different. When it is False, the ? = 0 test
    ''' makes the first clause true.
    ''' </summary>
    Public Shared Function AllowChangeToSyncAsGUIDCustomer(Session As Session,
                                                           GUIDCustomer As String,
                                                           ByVal SyncAsGUIDCustomer As String,
                                                           OnlyCheckIfChanged As Boolean,
                                                           ByRef Message As String) As Boolean
      Dim cmd As New ADODB.Command

      cmd.CommandText = "SELECT 1 " &
        "WHERE (EXISTS (SELECT * FROM tbCustomer WHERE GUIDCustomer = ? AND (SyncAsGUIDCustomer <> ? OR (? IS NULL AND NOT SyncAsGUIDCustomer IS NULL))) OR ? = 0) AND " &
          "(EXISTS (SELECT * FROM tbInvoice WHERE GUIDCustomer=? AND TxnID IS NOT NULL) " &
          "     OR EXISTS (SELECT * FROM tbCustomerPayment WHERE GUIDCustomer=? AND TxnID IS NOT NULL))"
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, , GUIDCustomer))

      ' An empty SyncAsGUIDCustomer is bound as DBNull so the SQL IS NULL test can see it.
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, ,
                                                IIf(SyncAsGUIDCustomer = "", DBNull.Value, SyncAsGUIDCustomer)))
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, ,
                                                IIf(SyncAsGUIDCustomer = "", DBNull.Value, SyncAsGUIDCustomer)))
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adBoolean,
                                                ADODB.ParameterDirectionEnum.adParamInput, , OnlyCheckIfChanged))

      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, ,
                                                GUIDCustomer))
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, ,
                                                GUIDCustomer))

      Dim rs As ADODB.Recordset = Session.Connections.ReturnRS(cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient,
                                                               ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
      ' No row back means nothing blocks the change.
      Dim newRecord As Boolean = rs.EOF
      rs.Close()

      If Not newRecord Then
        Message = "This option cannot be changed because transactions have already synchronized " &
                  "for this customer."
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Two checks, each run only when a sync-as target is given. First, no other customer may
    ''' already sync as this customer. Second, the target must exist and must not itself sync as
    ''' another customer. Example: if B syncs as C, setting A to sync as B fails the second check;
    ''' if D already syncs as A, any non-empty value for A fails the first.
    ''' </summary>
    Public Shared Function IsValidSyncAsGUIDCustomerValue(Session As Session,
                                                          GUIDCustomer As String,
                                                          ByVal SyncAsGUIDCustomer As String,
                                                          ByRef Message As String) As Boolean
      Dim cmd As ADODB.Command
      Dim rs As ADODB.Recordset
      Dim newRecord As Boolean

      'If we're setting to a customer, make sure that customer isn't set to a different customer
      If SyncAsGUIDCustomer <> "" Then
        cmd = New ADODB.Command
        cmd.CommandText = "SELECT 1 " &
                          "WHERE EXISTS (SELECT * FROM tbCustomer WHERE SyncAsGUIDCustomer=?)"
        ' This binds GUIDCustomer, not the target, so it looks for customers that sync as this
        ' one.
        cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                  ADODB.ParameterDirectionEnum.adParamInput, ,
                                                  GUIDCustomer))
        rs = Session.Connections.ReturnRS(cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient,
                                          ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
        newRecord = rs.EOF
        rs.Close()
        If Not newRecord Then
          Message = "This option cannot be changed because another customer has been set to synchronize as this customer."
          Return False
        End If
      End If

      If SyncAsGUIDCustomer <> "" Then
        cmd = New ADODB.Command
        cmd.CommandText = "SELECT CustId, SyncAsGUIDCustomer " &
          "FROM tbCustomer " &
          "WHERE GUIDCustomer=?"
        cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                      ADODB.ParameterDirectionEnum.adParamInput, ,
                                                      SyncAsGUIDCustomer))


        rs = Session.Connections.ReturnRS(cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient,
                                          ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
        Dim customerID As String
        Try
          If Not rs.EOF Then
            ' newRecord is reused here to mean that the target has no sync-as value of its own.
            newRecord = DefaultIfNull(rs.Fields.Item("SyncAsGUIDCustomer").Value, "") = ""
            customerID = DefaultIfNull(rs.Fields.Item("CustId").Value, "")
          Else
            Message = "Unknown customer"
            Return False
          End If
        Finally
          rs.Close()
        End Try
        If Not newRecord Then
          Message = "This option cannot be changed to " & QuotedText(customerID, """", False, False) &
                    " because that customer is already set to sync as another customer."
          Return False
        End If
      End If

      Return True

    End Function

    Public Property SyncAsGUIDCustomer As String Implements ACCTivateAppInterfaces.ICustomer.SyncAsGUIDCustomer
      Get
        Return m_CustomerRow.SyncAsGUIDCustomer
      End Get
      Set(Value As String)
        Dim Message As String = ""

        ' Pointing a customer at itself is stored as empty, meaning no sync-as link.
        If Value = GUIDCustomer Then Value = ""

        ' The current stored value is passed with OnlyCheckIfChanged False, so any synced invoice
        ' or payment blocks every change, including clearing the link.
        If Not AllowChangeToSyncAsGUIDCustomer(m_Session, m_CustomerRow.GUIDCustomer,
                                               m_CustomerRow.SyncAsGUIDCustomer, False,
                                               Message) Then
          Throw New ACCTivateWarningException(Message)
        End If

        If Not IsValidSyncAsGUIDCustomerValue(m_Session, m_CustomerRow.GUIDCustomer, Value,
                                              Message) Then
          Throw New ACCTivateWarningException(Message)
        End If

        m_CustomerRow.SyncAsGUIDCustomer = Value
      End Set
    End Property

    ''' <summary>
    ''' Shows and accepts the full customer name as CustomerFullName gives it. Writes are routed
    ''' through SyncAsGUIDCustomer, so both validation checks still run.
    ''' </summary>
    Public Property SyncAsCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.SyncAsCustomerID
      Get
        If m_CustomerRow.SyncAsGUIDCustomer <> "" Then
          Return GetCustomerIDFromGUIDCustomer(m_Session, m_CustomerRow.SyncAsGUIDCustomer)
        Else
          Return ""
        End If
      End Get
      Set(Value As String)
        If Value = "" Then
          SyncAsGUIDCustomer = ""
        Else
          ' An unknown or shared plain ID resolves to empty and raises a warning instead of
          ' clearing the link.
          Dim GUIDCustomer As String = DefaultIfNull(DBGUIDToString(GetGUIDCustomerFromCustomerID(m_Session, Value)), "")
          If GUIDCustomer = "" Then
            Throw New ACCTivateWarningException("Unknown customer '" & Value & "'")
          End If
          SyncAsGUIDCustomer = GUIDCustomer
        End If
      End Set
    End Property


    Public Property Salutation As String Implements ACCTivateAppInterfaces.ICustomer.Salutation
      Get
        Return m_CustomerRow.Salutation
      End Get
      Set(Value As String)
        m_CustomerRow.Salutation = Value
      End Set
    End Property

    Public Property FirstName As String Implements ACCTivateAppInterfaces.ICustomer.FirstName
      Get
        Return m_CustomerRow.FirstName
      End Get
      Set(Value As String)
        m_CustomerRow.FirstName = Value
      End Set
    End Property

    Public Property MiddleName As String Implements ACCTivateAppInterfaces.ICustomer.MiddleName
      Get
        Return m_CustomerRow.MiddleName
      End Get
      Set(Value As String)
        m_CustomerRow.MiddleName = Value
      End Set
    End Property

    Public Property LastName As String Implements ACCTivateAppInterfaces.ICustomer.LastName
      Get
        Return m_CustomerRow.LastName
      End Get
      Set(Value As String)
        m_CustomerRow.LastName = Value
      End Set
    End Property

    Public Property Suffix As String Implements ACCTivateAppInterfaces.ICustomer.Suffix
      Get
        Return m_CustomerRow.Suffix
      End Get
      Set(Value As String)
        m_CustomerRow.Suffix = Value
      End Set
    End Property

    Public Property Comment As String Implements ACCTivateAppInterfaces.ICustomer.Comment
      Get
        Return m_CustomerRow.Comment
      End Get
      Set(Value As String)
        m_CustomerRow.Comment = Value
      End Set
    End Property

    Public Property PopupNotes As Boolean Implements ACCTivateAppInterfaces.ICustomer.PopupNotes
      Get
        Return m_CustomerRow.PopupNotes
      End Get
      Set(Value As Boolean)
        m_CustomerRow.PopupNotes = Value
      End Set
    End Property

    Public Property CCNumber As String Implements ACCTivateAppInterfaces.ICustomer.CCNumber
      Get
        Return m_CustomerRow.CCNumber
      End Get
      Set(Value As String)
        m_CustomerRow.CCNumber = Value
      End Set
    End Property

    Public Property CCExpMonth As Object
      Get
        Return m_CustomerRow.CCExpMonth
      End Get
      Set(Value As Object)
        m_CustomerRow.CCExpMonth = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenCCExpMonth As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpMonth
      Get
        Return CCExpMonth
      End Get
    End Property

    Private Sub SetCCExpMonth(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpMonth
      CCExpMonth = value
    End Sub

    Public Property CCExpYear As Object
      Get
        Return m_CustomerRow.CCExpYear
      End Get
      Set(Value As Object)
        m_CustomerRow.CCExpYear = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenCCExpYear As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpYear
      Get
        Return CCExpYear
      End Get
    End Property

    Private Sub SetCCExpYear(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpYear
      CCExpYear = value
    End Sub

    Public Property CCName As String Implements ACCTivateAppInterfaces.ICustomer.CCName
      Get
        Return m_CustomerRow.CCName
      End Get
      Set(Value As String)
        m_CustomerRow.CCName = Value
      End Set
    End Property

    Public Property CCAddress As String Implements ACCTivateAppInterfaces.ICustomer.CCAddress
      Get
        Return m_CustomerRow.CCAddress
      End Get
      Set(Value As String)
        m_CustomerRow.CCAddress = Value
      End Set
    End Property

    Public Property CCPostalCode As String Implements ACCTivateAppInterfaces.ICustomer.CCPostalCode
      Get
        Return m_CustomerRow.CCPostalCode
      End Get
      Set(Value As String)
        m_CustomerRow.CCPostalCode = Value
      End Set
    End Property

    Public Property GUIDPaymentMethod As String Implements ACCTivateAppInterfaces.ICustomer.GUIDPaymentMethod
      Get
        Return m_CustomerRow.PreferredPaymentMethod
      End Get
      Set(Value As String)
        m_CustomerRow.PreferredPaymentMethod = Value
      End Set
    End Property

    ''' <summary>
    ''' The getter maps the stored GUID to its tbPaymentMethod name, empty when none matches. The
    ''' setter does the reverse by name and throws a warning for an unknown name, while an empty
    ''' value clears the preference.
    ''' </summary>
    Public Property PaymentMethod As String
      Get
        Using cmd As New SqlCommand("SELECT Name FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
          cmd.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.PreferredPaymentMethod)
          Return DefaultIfNull(Session.Connections.ReturnValue(cmd, "Name"), "")
        End Using
      End Get
      Set(Value As String)
        If Value = "" Then
          m_CustomerRow.PreferredPaymentMethod = ""
        Else
          Dim GUIDPaymentMethod As String
          Using cmd As New SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE Name = @Name")
            cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
            GUIDPaymentMethod = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDPaymentMethod")), "")
          End Using
          If GUIDPaymentMethod = "" Then
            Throw New ACCTivateWarningException("Unknown payment method '" & Value & "'")
          End If
          m_CustomerRow.PreferredPaymentMethod = GUIDPaymentMethod
        End If
      End Set
    End Property

    Public Property AccountNumber As String Implements ACCTivateAppInterfaces.ICustomer.AccountNumber
      Get
        Return m_CustomerRow.AccountNumber
      End Get
      Set(Value As String)
        m_CustomerRow.AccountNumber = Value
      End Set
    End Property

    ''' <summary>
    ''' Settable in any edition, though only the VAT branch of the new-customer constructor fills it
    ''' from a default.
    ''' </summary>
    Public Property TaxIncluded As Boolean Implements ACCTivateAppInterfaces.ICustomer.TaxIncluded
      Get
        Return m_CustomerRow.TaxIncluded
      End Get
      Set(Value As Boolean)
        m_CustomerRow.TaxIncluded = Value
      End Set
    End Property

    ''' <summary>
    ''' Adds up references to the customer across seven tables: charges, customers that sync as it,
    ''' payments, invoices, orders, product prices and shipments. The change is allowed only when
    ''' the total is zero. Example: one invoice plus two orders gives 3, so the result is False.
    ''' Result starts False and becomes True only for zero.
    ''' </summary>
    Friend Shared Function AllowCurrencyChange(Session As Session, GUIDCustomer As String) As Boolean
      Dim Result As Boolean
      Dim RefCount As Integer
      Dim sSQL As String = "DECLARE @GUIDCustomer UNIQUEIDENTIFIER " &
                           "SELECT @GUIDCustomer = '" & Replace(GUIDCustomer, "'", "''") & "' " &
                           "SELECT " &
                             "(SELECT Count(*) FROM tbCharge WHERE GUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbCustomer WHERE SyncAsGUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbCustomerPayment WHERE GUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbInvoice WHERE GUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbOrders WHERE GUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbProductPrice WHERE GUIDCustomer = @GUIDCustomer) + " &
                             "(SELECT Count(*) FROM tbShipment WHERE GUIDCustomer = @GUIDCustomer) AS RefCount"
      RefCount = CInt(Session.Connections.ReturnValue(sSQL, Nothing))

      If RefCount = 0 Then
        Result = True
      End If
      Return Result
    End Function


    ''' <summary>
    ''' Instance shortcut used by the GUIDCurrency setter for this customer's GUID.
    ''' </summary>
    Private Function AllowCurrencyChange() As Boolean
      Return AllowCurrencyChange(m_Session, Me.GUIDCustomer)
    End Function

    ''' <summary>
    ''' Works by currency code. The getter returns empty when the GUID has no currency row, and the
    ''' setter looks the code up, throwing a warning for an unknown code. Both a found code and an
    ''' empty value go through GUIDCurrency, so its reference check and branch clearing apply.
    ''' </summary>
    Public Property Currency As String Implements ACCTivateAppInterfaces.ICustomer.Currency
      Get
        Dim drCurrency As DataRow = m_Session.Company.GetCurrencyFromGUIDCurrency(Me.GUIDCurrency)
        If Not drCurrency Is Nothing Then
          Return DefaultIfNull(drCurrency.Item("CurrencyCode"), "")
        Else
          Return ""
        End If
      End Get
      Set(Value As String)
        If Value <> "" Then
          Dim drCurr As DataRow = m_Session.Company.GetCurrencyFromCurrencyCode(Value)
          If drCurr Is Nothing Then
            Throw New ACCTivateWarningException("Unknown currency '" & Value & "'")
          End If
          Me.GUIDCurrency = DefaultIfNull(DBGUIDToString(drCurr.Item("GUIDCurrency")), "")
        Else
          Me.GUIDCurrency = ""
        End If
      End Set
    End Property

    Public Property GUIDCurrency As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCurrency
      Get
        Return m_CustomerRow.GUIDCurrency
      End Get
      Set(Value As String)
        ' An unchanged value does nothing, so reassigning the same currency neither queries the
        ' database nor clears the branch. A changed value is refused with a warning while any
        ' document references the customer.
        If m_CustomerRow.GUIDCurrency <> Value Then
          If Not AllowCurrencyChange() Then
            Throw New ACCTivateWarningException("Cannot change currency because one or more documents link to this customer.")
          End If
          m_CustomerRow.GUIDCurrency = Value
          m_CustomerInfoRow.GUIDBranch = "" 'changing the currency breaks the branch (only for multi currency customers)
        End If
      End Set
    End Property

    ''' <summary>
    ''' ICustomer exposes PaymentMethod as Object; reads return the name from the lookup above.
    ''' </summary>
    Private ReadOnly Property UnhiddenPaymentMethod As Object Implements ACCTivateAppInterfaces.ICustomer.PaymentMethod
      Get
        Return PaymentMethod
      End Get
    End Property

    ''' <summary>
    ''' CStr turns the interface's Object argument into the name PaymentMethod expects, including
    ''' its unknown-name warning.
    ''' </summary>
    Private Sub SetPaymentMethod(Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetPaymentMethod
      PaymentMethod = CStr(Value)
    End Sub

    Public Property Phone As String Implements ACCTivateAppInterfaces.ICustomer.Phone
      Get
        Return m_CustomerRow.Phone
      End Get
      Set(Value As String)
        m_CustomerRow.Phone = Value
      End Set
    End Property

    Public Property PhoneDesc As String Implements ACCTivateAppInterfaces.ICustomer.PhoneDesc
      Get
        Return m_CustomerRow.PhoneDesc
      End Get
      Set(Value As String)
        m_CustomerRow.PhoneDesc = Value
      End Set
    End Property

    ''' <summary>
    ''' From here on, most fields live in the info row instead of the customer row.
    ''' </summary>
    Public Property WebAddress As String Implements ACCTivateAppInterfaces.ICustomer.WebAddress
      Get
        Return m_CustomerInfoRow.WebAddress
      End Get
      Set(Value As String)
        m_CustomerInfoRow.WebAddress = Value
      End Set
    End Property

    Public Property DateOpened As Object
      Get
        Return m_CustomerInfoRow.DateOpened
      End Get
      Set(Value As Object)
        m_CustomerInfoRow.DateOpened = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenDateOpened As Object Implements ACCTivateAppInterfaces.ICustomer.DateOpened
      Get
        Return DateOpened
      End Get
    End Property

    Private Sub SetDateOpened(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetDateOpened
      DateOpened = value
    End Sub

    Public Property LastCreditReview As Object
      Get
        Return m_CustomerInfoRow.LastCreditReview
      End Get
      Set(Value As Object)
        m_CustomerInfoRow.LastCreditReview = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenLastCreditReview As Object Implements ACCTivateAppInterfaces.ICustomer.LastCreditReview
      Get
        Return LastCreditReview
      End Get
    End Property

    Private Sub SetLastCreditReview(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetLastCreditReview
      LastCreditReview = value
    End Sub

    Public Property OwnershipStyle As String Implements ACCTivateAppInterfaces.ICustomer.OwnershipStyle
      Get
        Return m_CustomerInfoRow.OwnershipStyle
      End Get
      Set(Value As String)
        m_CustomerInfoRow.OwnershipStyle = Value
      End Set
    End Property

    Public Property AnnualSales As Object
      Get
        Return m_CustomerInfoRow.AnnualSales
      End Get
      Set(Value As Object)
        m_CustomerInfoRow.AnnualSales = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenAnnualSales As Object Implements ACCTivateAppInterfaces.ICustomer.AnnualSales
      Get
        Return AnnualSales
      End Get
    End Property

    Private Sub SetAnnualSales(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetAnnualSales
      AnnualSales = value
    End Sub

    Public Property CreditRating As String Implements ACCTivateAppInterfaces.ICustomer.CreditRating
      Get
        Return m_CustomerInfoRow.CreditRating
      End Get
      Set(Value As String)
        m_CustomerInfoRow.CreditRating = Value
      End Set
    End Property

    Public Property CreditRatingSource As String Implements ACCTivateAppInterfaces.ICustomer.CreditRatingSource
      Get
        Return m_CustomerInfoRow.CreditRatingSource
      End Get
      Set(Value As String)
        m_CustomerInfoRow.CreditRatingSource = Value
      End Set
    End Property


    Public Property ClosingAgeHistory As String Implements ACCTivateAppInterfaces.ICustomer.ClosingAgeHistory
      Get
        Return m_CustomerInfoRow.ClosingAgeHistory
      End Get
      Set(Value As String)
        m_CustomerInfoRow.ClosingAgeHistory = Value
      End Set
    End Property

    Public Property PriceCode As String Implements ACCTivateAppInterfaces.ICustomer.PriceCode
      Get
        Return m_CustomerInfoRow.PriceCode
      End Get
      Set(Value As String)
        m_CustomerInfoRow.PriceCode = Value
      End Set
    End Property

    Public Property TradeDiscountPct As Object
      Get
        Return m_CustomerInfoRow.TradeDiscountPct
      End Get
      Set(Value As Object)
        m_CustomerInfoRow.TradeDiscountPct = Value
      End Set
    End Property

    Private ReadOnly Property UnhiddenTradeDiscountPct As Object Implements ACCTivateAppInterfaces.ICustomer.TradeDiscountPct
      Get
        Return TradeDiscountPct
      End Get
    End Property

    Private Sub SetTradeDiscountPct(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTradeDiscountPct
      TradeDiscountPct = value
    End Sub

    Public Property InvoiceText As String Implements ACCTivateAppInterfaces.ICustomer.InvoiceText
      Get
        Return m_CustomerInfoRow.InvoiceText
      End Get
      Set(Value As String)
        m_CustomerInfoRow.InvoiceText = Value
      End Set
    End Property

    Public Property Login As String Implements ACCTivateAppInterfaces.ICustomer.Login
      Get
        Return m_CustomerInfoRow.Login
      End Get
      Set(Value As String)
        m_CustomerInfoRow.Login = Value
      End Set
    End Property

    Public Property Password As String Implements ACCTivateAppInterfaces.ICustomer.Password
      Get
        Return m_CustomerInfoRow.Password
      End Get
      Set(Value As String)
        m_CustomerInfoRow.Password = Value
      End Set
    End Property

    Public Property DefaultReference As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference
      Get
        Return m_CustomerInfoRow.DefaultReference
      End Get
      Set(Value As String)
        m_CustomerInfoRow.DefaultReference = Value
      End Set
    End Property

    Public Property DefaultReference2 As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference2
      Get
        Return m_CustomerInfoRow.DefaultReference2
      End Get
      Set(Value As String)
        m_CustomerInfoRow.DefaultReference2 = Value
      End Set
    End Property

    Public Property AlternateCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.AlternateCustomerID
      Get
        Return m_CustomerInfoRow.AlternateCustomerID
      End Get
      Set(Value As String)
        m_CustomerInfoRow.AlternateCustomerID = Value
      End Set
    End Property

    Public Property MarketingCode As String Implements ACCTivateAppInterfaces.ICustomer.MarketingCode
      Get
        Return m_CustomerInfoRow.MarketingCode
      End Get
      Set(Value As String)
        m_CustomerInfoRow.MarketingCode = Value
      End Set
    End Property

    Public Property GUIDPartner As String Implements ACCTivateAppInterfaces.ICustomer.GUIDPartner
      Get
        Return m_CustomerInfoRow.GUIDPartner
      End Get
      Set(Value As String)
        m_CustomerInfoRow.GUIDPartner = Value
      End Set
    End Property

    ''' <summary>
    ''' Only active partners can be chosen. Unlike PaymentMethod, an unknown or inactive PartnerID
    ''' does not throw: the GUID becomes empty, clearing any previous partner.
    ''' </summary>
    Public Property TradingPartner As String Implements ACCTivateAppInterfaces.ICustomer.TradingPartner

      Get
        Using cmd As New SqlCommand("SELECT PartnerID FROM tbEDIPartner WHERE GUIDPartner = @GUIDPartner")
          cmd.Parameters.Add("GUIDPartner", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDPartner)
          Return DefaultIfNull(Session.Connections.ReturnValue(cmd, "PartnerID"), "")
        End Using
      End Get

      Set(Value As String)
        If Value <> "" Then

          Using cmd As New SqlCommand("SELECT GUIDPartner FROM tbEDIPartner WHERE PartnerID = @PartnerID AND Active <> 0")
            cmd.Parameters.Add("PartnerID", SqlDbType.VarChar).Value = Value
            m_CustomerInfoRow.GUIDPartner = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDPartner")), "")
          End Using

        Else
          m_CustomerInfoRow.GUIDPartner = ""
        End If
      End Set
    End Property

    Public Property GUIDBranch As String Implements ACCTivateAppInterfaces.ICustomer.GUIDBranch
      Get
        Return m_CustomerInfoRow.GUIDBranch
      End Get
      Set(Value As String)
        ' with branches, the customer should follow the currency on the branch.
        If m_Session.Company.IsMulticurrencyEnabled Then
          ' GUIDCurrency is assigned before the branch is stored because its setter clears
          ' GUIDBranch on a real change, and storing the branch last keeps it. When the branch row
          ' is not found, the currency is left alone. If the customer has documents and the branch
          ' currency differs, the currency setter throws and the branch stays unchanged.
          Dim row = m_Session.Company.GetBranchRowFromGUIDBranch(Value)
          If row IsNot Nothing Then
            Me.GUIDCurrency = DefaultIfNull(row("GUIDCurrency"), "")
          End If
        End If
        m_CustomerInfoRow.GUIDBranch = Value
      End Set
    End Property

    ''' <summary>
    ''' Translates branch IDs. An unknown ID throws a warning, and every accepted value ends up in
    ''' the GUIDBranch setter, so the branch currency rule applies.
    ''' </summary>
    Public Property BranchId As String Implements ACCTivateAppInterfaces.ICustomer.BranchId
      Get
        Return If(Session.Company.GetBranchIDFromGUIDBranch(m_CustomerInfoRow.GUIDBranch), "")
      End Get
      Set(Value As String)
        Dim GUIDBranch As String
        If Value = "" Then
          GUIDBranch = ""
        Else
          GUIDBranch = DefaultIfNull(Common.DBGUIDToString(Session.Company.GetGUIDBranchFromBranchID(Value)), "")
          If GUIDBranch = "" Then
            Throw New ACCTivateWarningException("Unknown branch ID '" & Value & "'")
          End If
        End If
        Me.GUIDBranch = GUIDBranch
      End Set
    End Property

    Public Property GUIDReferredBy As String Implements ACCTivateAppInterfaces.ICustomer.GUIDReferredBy
      Get
        Return m_CustomerInfoRow.GUIDReferredBy
      End Get
      Set(Value As String)
        m_CustomerInfoRow.GUIDReferredBy = Value
      End Set
    End Property

    Public Property ReferredByType As String Implements ACCTivateAppInterfaces.ICustomer.ReferredByType

      Get
        Return m_CustomerInfoRow.ReferredByType
      End Get
      Set(value As String)
        ' Accepts only C, V, O or empty. The code chooses which table ReferredBy searches:
        ' customer full names, vendors or other names. Changing the type leaves GUIDReferredBy as
        ' it was.
        If value <> "C" And value <> "V" And value <> "O" And value <> "" Then
          Throw New ACCTivateException("ReferredByType must be C, V, O, or empty.")
        End If

        m_CustomerInfoRow.ReferredByType = value
      End Set

    End Property

    ''' <summary>
    ''' Depends on ReferredByType being set first. The getter returns empty for an empty type. The
    ''' setter throws when the type is empty, and for a name with no match it stores an empty GUID
    ''' without a warning.
    ''' </summary>
    Public Property ReferredBy As String Implements ACCTivateAppInterfaces.ICustomer.ReferredBy

      Get
        Using cmd As New SqlCommand
          If ReferredByType = "C" Then
            cmd.CommandText = "SELECT FullName AS Name FROM CustomerFullName WHERE GUIDCustomer = @GUID"
          ElseIf ReferredByType = "V" Then
            cmd.CommandText = "SELECT VendorID AS Name FROM tbVendor WHERE GUIDVendor  = @GUID"
          ElseIf ReferredByType = "O" Then
            cmd.CommandText = "SELECT Name FROM tbOtherName WHERE GUIDOtherName = @GUID"
          Else
            Return ""
          End If
          cmd.Parameters.Add("GUID", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDReferredBy)
          Return DefaultIfNull(Session.Connections.ReturnValue(cmd, "Name"), "")
        End Using
      End Get

      Set(value As String)
        If value = "" Then
          m_CustomerInfoRow.GUIDReferredBy = ""
        Else
          Using cmd As New SqlCommand
            If ReferredByType = "C" Then
              cmd.CommandText = "SELECT GUIDCustomer AS GUID FROM CustomerFullName WHERE FullName = @Name"
            ElseIf ReferredByType = "V" Then
              cmd.CommandText = "SELECT GUIDVendor AS GUID FROM tbVendor WHERE VendorID = @Name"
            ElseIf ReferredByType = "O" Then
              cmd.CommandText = "SELECT GUIDOtherName AS GUID FROM tbOtherName WHERE Name = @Name"
            Else
              Throw New ACCTivateException("ReferredByType is unset")
            End If
            cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = value
            m_CustomerInfoRow.GUIDReferredBy = DefaultIfNull(Common.DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUID")), "")
          End Using
        End If
      End Set

    End Property

    Public Property GUIDSalesperson As String Implements ACCTivateAppInterfaces.ICustomer.GUIDSalesperson
      Get
        Return m_CustomerRow.GUIDSalesperson
      End Get
      Set(Value As String)
        m_CustomerRow.GUIDSalesperson = Value
      End Set
    End Property

    ''' <summary>
    ''' The setter stores an empty GUID, without a warning, when the ID is not found.
    ''' </summary>
    Public Property SalespersonId As String Implements ACCTivateAppInterfaces.ICustomer.SalespersonId
      Get
        Using cmd As New SqlCommand("SELECT SalespersonID FROM tbSalespersonInfo WHERE GUIDSalesperson = @GUIDSalesperson")
          cmd.Parameters.Add("GUIDSalesperson", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDSalesperson)
          Return Session.Connections.ReturnValue(cmd, "SalespersonID").ToString
        End Using
      End Get
      Set(Value As String)
        If Value = "" Then
          m_CustomerRow.GUIDSalesperson = ""
        Else
          Using cmd As New SqlCommand("SELECT GUIDSalesperson FROM tbSalespersonInfo WHERE SalespersonID = @SalespersonID")
            cmd.Parameters.Add("SalespersonID", SqlDbType.VarChar).Value = Value
            m_CustomerRow.GUIDSalesperson = DefaultIfNull(Common.DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDSalesperson")), "")
          End Using
        End If
      End Set
    End Property

    ''' <summary>
    ''' In VAT companies the tax code lives on each ship-to, so both accessors throw here and
    ''' callers must check IsVAT first.
    ''' </summary>
    Public Property GUIDTaxCode As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTaxCode
      Get
        If Not m_Session.Company.IsVAT Then
          Return m_CustomerRow.GUIDTaxCode
        Else
          Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
        End If
      End Get
      Set(Value As String)
        If Not m_Session.Company.IsVAT Then
          m_CustomerRow.GUIDTaxCode = Value
        Else
          Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
        End If
      End Set
    End Property

    ''' <summary>
    ''' The setter throws a warning for an unknown name, unlike CustomerType and TermsCode, which
    ''' silently store an empty GUID.
    ''' </summary>
    Public Property TaxCode As String Implements ACCTivateAppInterfaces.ICustomer.TaxCode
      Get
        If Not m_Session.Company.IsVAT Then
          Using cmd As New SqlCommand("SELECT Name FROM tbTaxCode WHERE GUIDTaxCode = @GUIDTaxCode")
            cmd.Parameters.Add("GUIDTaxCode", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTaxCode)
            Return DefaultIfNull(Session.Connections.ReturnValue(cmd, "Name"), "")
          End Using
        Else
          Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
        End If
      End Get
      Set(Value As String)
        If Not m_Session.Company.IsVAT Then
          If Value <> "" Then
            Dim GUIDTaxCode As String
            Using cmd As New SqlCommand("SELECT GUIDTaxCode FROM tbTaxCode WHERE Name = @Name")
              cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
              GUIDTaxCode = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDTaxCode")), "")
            End Using
            If GUIDTaxCode = "" Then
              Throw New ACCTivateWarningException("Unknown tax code '" & Value & "'")
            End If
            m_CustomerRow.GUIDTaxCode = GUIDTaxCode
          Else
            m_CustomerRow.GUIDTaxCode = ""
          End If
        Else
          Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
        End If
      End Set
    End Property

    Public Property GUIDCustomerType As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCustomerType
      Get
        Return m_CustomerRow.GUIDCustomerType
      End Get
      Set(Value As String)
        m_CustomerRow.GUIDCustomerType = Value
      End Set
    End Property

    ''' <summary>
    ''' An unknown type name leaves GUIDCustomerType empty.
    ''' </summary>
    Public Property CustomerType As String Implements ACCTivateAppInterfaces.ICustomer.CustomerType
      Get
        Using cmd As New SqlCommand("SELECT CustomerType FROM tbCustomerTypeInfo WHERE GUIDCustomerType = @GUIDCustomerType")
          cmd.Parameters.Add("GUIDCustomerType", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDCustomerType)
          Return DefaultIfNull(Session.Connections.ReturnValue(cmd, "CustomerType"), "")
        End Using
      End Get
      Set(Value As String)
        If Value <> "" Then
          Using cmd As New SqlCommand("SELECT GUIDCustomerType FROM tbCustomerTypeInfo WHERE CustomerType = @CustomerType")
            cmd.Parameters.Add("CustomerType", SqlDbType.VarChar).Value = Value
            m_CustomerRow.GUIDCustomerType = DefaultIfNull(Common.DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDCustomerType")), "")
          End Using
        Else
          m_CustomerRow.GUIDCustomerType = ""
        End If
      End Set
    End Property


    Public Property GUIDTerms As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTerms
      Get
        Return m_CustomerRow.GUIDTerms
      End Get
      Set(Value As String)
        m_CustomerRow.GUIDTerms = Value
      End Set
    End Property

    ''' <summary>
    ''' An unknown terms code leaves GUIDTerms empty; an empty value clears it directly.
    ''' </summary>
    Public Property TermsCode As String Implements ACCTivateAppInterfaces.ICustomer.TermsCode
      Get
        Using cmd As New SqlCommand("SELECT TermsCode FROM tbTermsCode WHERE GUIDTerms = @GUIDTerms")
          cmd.Parameters.Add("GUIDTerms", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTerms)
          Return Session.Connections.ReturnValue(cmd, "TermsCode").ToString
        End Using
      End Get
      Set(Value As String)
        If Value <> "" Then
          Using cmd As New SqlCommand("SELECT GUIDTerms FROM tbTermsCode WHERE TermsCode = @TermsCode")
            cmd.Parameters.Add("TermsCode", SqlDbType.VarChar).Value = Value
            m_CustomerRow.GUIDTerms = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(cmd, "GUIDTerms")), "")
          End Using
        Else
          m_CustomerRow.GUIDTerms = ""
        End If
      End Set
    End Property

    ''' <summary>
    ''' Splits at the last colon. Examples: A:B:C gives ParentID A:B and ChildID C; ABC gives an
    ''' empty ParentID and ChildID ABC; A: gives ParentID A and an empty ChildID.
    ''' </summary>
    Public Shared Sub SplitCustomerID(CustomerID As String,
                                ByRef ParentID As String,
                                ByRef ChildID As String)
      Dim Pos As Integer = InStrRev(CustomerID, ":")
      If Pos > 0 Then
        ParentID = Mid(CustomerID, 1, Pos - 1)
        ChildID = Mid(CustomerID, Pos + 1)
      Else
        ParentID = ""
        ChildID = CustomerID
      End If
    End Sub

    ''' <summary>
    ''' Returns the GUID as an Object, or Nothing when no unique match exists. ParentID only
    ''' rebuilds OutCustomerID as the parent prefix plus the stored CustId, while ShortCustomerID
    ''' gets the stored CustId alone; both are reset to empty on a miss. The command joins the
    ''' session's current connection and transaction, so it sees rows written earlier in an open
    ''' transaction.
    ''' </summary>
    Public Shared Function GetGUIDCustomerFromCustomerID(Session As Session, FullCustomerID As String,
                                               Optional ByRef OutCustomerID As String = "",
                                               Optional ByRef ShortCustomerID As String = "") As Object
      'Return the GUIDCustomer for the customer with the specified CustomerID
      Using cmd As New SqlCommand
        Dim ParentID As String = ""
        Dim ChildID As String = ""

        Customer.SplitCustomerID(FullCustomerID, ParentID, ChildID)
        ' A colon means a full parent:child name, matched against FullName in the Customer view. A
        ' plain ID is matched against CustId in tbCustomer, and only when no other customer shares it.
        If FullCustomerID.Contains(":") Then
          cmd.CommandText = "Select GUIDCustomer, CustId " &
            "From Customer " &
            "Where FullName=@CustomerID"
        Else
          ' The subquery count makes a plain ID shared by two customers, such as two children with
          ' the same short ID under different parents, return no row at all.
          cmd.CommandText = "Select GUIDCustomer, CustId " &
            "From tbCustomer cust " &
            "Where CustId = @CustomerID AND (SELECT Count(*) FROM tbCustomer Where CustId = cust.CustId) = 1"
        End If
        cmd.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = If(FullCustomerID, "")
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet

        Using rd As SqlDataReader = cmd.ExecuteReader
          If rd.Read Then
            ShortCustomerID = DefaultIfNull(rd.Item("CustId"), "")
            OutCustomerID = (If(ParentID <> "", ParentID & ":", "") & ShortCustomerID)
            Return NothingIfNull(rd.Item("GUIDCustomer"))
          End If
        End Using
      End Using

      OutCustomerID = ""
      ShortCustomerID = ""
      Return Nothing
    End Function


    ''' <summary>
    ''' Existence check: returns the ID as stored in the Customer view, or empty when no row has
    ''' that CustId.
    ''' </summary>
    Public Shared Function GetCustomerIDFromID(Session As Session,
                                      CustomerID As String) As String
      Dim objResult As Object

      Using cmd As New SqlCommand
        cmd.CommandText = "Select CustId " &
          "From Customer " &
          "Where CustId=@CustomerID"
        cmd.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = If(CustomerID, "")
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        objResult = cmd.ExecuteScalar
      End Using

      Return DefaultIfNull(objResult, "")

    End Function

    ''' <summary>
    ''' Returns the full name, including any parent prefix, from CustomerFullName; empty when the
    ''' GUID is unknown.
    ''' </summary>
    Public Shared Function GetCustomerIDFromGUIDCustomer(Session As Session,
                                                         GUIDCustomer As Object) As String
      Dim objResult As Object

      Using cmd As New SqlCommand
        cmd.CommandText = "Select FullName " &
          "From CustomerFullName " &
          "Where GUIDCustomer=@GUIDCustomer"
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        objResult = cmd.ExecuteScalar
      End Using

      Return DefaultIfNull(objResult, "")

    End Function

    Public Shared Function GetGUIDLocationFromCustomerIDAndLocationID(Session As Session,
                                                                      CustomerID As String,
                                                                      LocationID As String) As Object
      Dim objResult As Object

      Using cmd As New SqlCommand
        cmd.CommandText = "Select GUIDLocation " &
          "From tbCustomerShip " &
          "Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
        ' When the customer ID does not resolve, DBNull is bound, and since GUIDCustomer = NULL
        ' never matches in SQL, the result is Nothing.
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = If(GetGUIDCustomerFromCustomerID(Session, CustomerID), DBNull.Value)
        cmd.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        objResult = cmd.ExecuteScalar()
      End Using

      Return NothingIfNull(objResult)

    End Function

    ''' <summary>
    ''' Same lookup keyed by the customer GUID; returns Nothing when no location matches.
    ''' </summary>
    Public Shared Function GetGUIDLocationFromGUIDCustomerAndLocationID(Session As Session,
                                                                        GUIDCustomer As Object,
                                                                        LocationID As String) As Object
      Dim objResult As Object

      Using cmd As New SqlCommand
        cmd.CommandText = "Select GUIDLocation " &
          "From tbCustomerShip " &
          "Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDCustomer)
        cmd.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        objResult = cmd.ExecuteScalar()
      End Using

      Return NothingIfNull(objResult)

    End Function

    ''' <summary>
    ''' Both GUIDs are bound as given; returns empty when the pair does not match a ship-to.
    ''' </summary>
    Public Shared Function GetLocationIDFromGUIDCustomerAndGUIDLocation(Session As Session,
                                                                        GUIDCustomer As Object,
                                                                        GUIDLocation As Object) As String
      Dim objResult As Object

      Using cmd As New SqlCommand
        cmd.CommandText = "Select LocationID " &
          "From tbCustomerShip " &
          "Where GUIDCustomer=@GUIDCustomer And GUIDLocation=@GUIDLocation"
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
        cmd.Parameters.Add("@GUIDLocation", SqlDbType.UniqueIdentifier).Value = GUIDLocation
        cmd.Connection = Session.Connections.ConnectionADODotNet
        cmd.Transaction = Session.Connections.TransactionADODotNet
        objResult = cmd.ExecuteScalar
      End Using

      Return DefaultIfNull(objResult, "")

    End Function


    <CLSCompliant(False)>
    Public Shared Function GetCustomerInfoRSFromGUIDCustomer(Session As Session,
                                                             GUIDCustomer As Guid) As ADODB.Recordset
      Dim cmd As New ADODB.Command
      cmd.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=?"
      ' The GUID is bound as a braced string for the ADODB adGUID parameter.
      cmd.Parameters.Append(cmd.CreateParameter("GUIDCustomer", ADODB.DataTypeEnum.adGUID, , , "{" & GUIDCustomer.ToString & "}"))
      Return Session.Connections.ReturnRS(cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient,
                                          ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)

    End Function

    ''' <summary>
    ''' ADO.NET counterpart that returns the rows in a DataSet table named CustomerInfo.
    ''' </summary>
    Public Shared Function GetCustomerInfoDataSetFromGUIDCustomer(Session As Session,
                                                                  GUIDCustomer As Guid) As DataSet

      Using cmd As New SqlCommand
        cmd.CommandText = "Select * " &
          "From tbCustomerInfo " &
          "Where GUIDCustomer=@GUIDCustomer"
        cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
        Return Session.Connections.ReturnDataSet(cmd, "CustomerInfo", False)
      End Using

    End Function

    ''' <summary>
    ''' Asks the database function fnCustomerHoldStatus for the status, given an extra amount and an
    ''' optional order to leave out. IDCustomer, and GUIDOrderToIgnore when it is not empty, must
    ''' parse as GUIDs, or New Guid throws. With no row, -1 is returned cast to CreditStatus. The
    ''' command uses the session connection without its transaction.
    ''' </summary>
    Public Shared Function GetCustomerCreditStatus(Session As Session, IDCustomer As String, Extra As Decimal, GUIDOrderToIgnore As String) As ACCTivateAppInterfaces.CreditStatus
      Using cmd As New SqlClient.SqlCommand("SELECT dbo.fnCustomerHoldStatus(@ID,@Extra,@GUIDOrderToIgnore) AS CreditStatus", Session.Connections.ConnectionADODotNet)
        cmd.Parameters.AddWithValue("@ID", New Guid(IDCustomer))
        cmd.Parameters.AddWithValue("@Extra", Extra)
        cmd.Parameters.AddWithValue("@GUIDOrderToIgnore", If(String.IsNullOrEmpty(GUIDOrderToIgnore), DBNull.Value, CType(New Guid(GUIDOrderToIgnore), Object)))
        Using rd As SqlClient.SqlDataReader = cmd.ExecuteReader
          If rd.Read Then
            Return CType(rd.GetInt32(0), ACCTivateAppInterfaces.CreditStatus)
          End If
          Return CType(-1, ACCTivateAppInterfaces.CreditStatus)
        End Using
      End Using
    End Function

    ''' <summary>
    ''' Tries the ID cut to 41 characters, then appends a space and a counter from 2 upward,
    ''' trimming the base so the total stays within 41. Example: if ACME exists, ACME 2 is tried
    ''' next, then ACME 3. For a 45-character ID, the first try is its first 41 characters and the
    ''' second is its first 39 plus a space and 2. Each try is a separate query, and the loop ends
    ''' only at a free ID.
    ''' </summary>
    Public Shared Function CreateUniqueCustomerID(Session As Session,
                                                  CustomerID As String) As String
      Dim CustId As String
      Dim sSQL As String
      Dim NewCustId As String
      Dim count As Integer

      NewCustId = Left(CustomerID, 41)

      count = 1
      Do
        sSQL = "SELECT CustId" &
               " FROM Customer" &
               " WHERE CustId = '" & PrepLIKEString(NewCustId) & "'"
        If Session.Connections.ReturnDataTable(sSQL, "Customer", False).Rows.Count = 0 Then
          CustId = NewCustId
          Exit Do
        End If
        count = count + 1
        NewCustId = " " & count
        NewCustId = Left(CustomerID, 41 - Len(NewCustId)) & NewCustId
      Loop

      Return CustId

    End Function


    Private Function CreateUniqueCustomerID(CustomerID As String) As String Implements ACCTivateAppInterfaces.ICustomer.CreateUniqueCustomerID
      Return CreateUniqueCustomerID(m_Session, CustomerID)
    End Function


    ''' <summary>
    ''' TemplateID below maps this GUID to a tbImport TemplateID.
    ''' </summary>
    Public Property GUIDTemplate As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTemplate
      Get
        Return m_CustomerInfoRow.GUIDTemplate
      End Get
      Set(Value As String)
        m_CustomerInfoRow.GUIDTemplate = Value
      End Set
    End Property

    Public Property TemplateID As String Implements ACCTivateAppInterfaces.ICustomer.TemplateID
      Get
        ' An empty GUIDTemplate returns empty without a query. On write, an unknown TemplateID
        ' throws a warning and an empty value clears the link.
        If m_CustomerInfoRow.GUIDTemplate = "" Then
          Return ""
        Else
          Return DefaultIfNull(Session.Connections.ReturnValue("SELECT TemplateID FROM tbImport " &
                                                               "WHERE GUIDTemplate = '" & PrepLIKEString(m_CustomerInfoRow.GUIDTemplate) & "'",
                                                               "TemplateID"),
                               "")
        End If
      End Get
      Set(Value As String)
        Dim GUIDTemplate As String
        If Value = "" Then
          m_CustomerInfoRow.GUIDTemplate = ""
        Else
          GUIDTemplate = DefaultIfNull(
            Common.DBGUIDToString(
              Session.Connections.ReturnValue(
                "SELECT GUIDTemplate FROM tbImport " &
                "WHERE TemplateID = '" & PrepLIKEString(Value) & "'",
                "GUIDTemplate")),
            "")
          If GUIDTemplate = "" Then
            Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
          End If
          m_CustomerInfoRow.GUIDTemplate = GUIDTemplate
        End If
      End Set
    End Property

    Public Property WebCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.WebCustomerID
      Get
        Return m_CustomerInfoRow.WebCustomerID
      End Get
      Set(Value As String)
        m_CustomerInfoRow.WebCustomerID = Value
      End Set
    End Property

    ''' <summary>
    ''' Keeps PropertyChanged subscriptions in step with the collection: removed items lose the
    ''' handler and added ones gain it.
    ''' </summary>
    Private Sub m_CustomerShipTos_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles m_CustomerShipTos.CollectionChanged
      If e.OldItems IsNot Nothing Then
        For Each old As INotifyPropertyChanged In e.OldItems
          RemoveHandler old.PropertyChanged, AddressOf ShipTo_PropertyChanged
        Next
      End If

      If e.NewItems IsNot Nothing Then
        For Each nw As INotifyPropertyChanged In e.NewItems
          AddHandler nw.PropertyChanged, AddressOf ShipTo_PropertyChanged
        Next
      End If

    End Sub

    ''' <summary>
    ''' Keeps a single default ship-to. When one is set Default True, every other ship-to, including
    ''' those marked deleted, is set False. Any notification raised by those writes carries Default
    ''' False and stops at the If, so the loop goes no deeper.
    ''' </summary>
    Private Sub ShipTo_PropertyChanged(Sender As Object, E As PropertyChangedEventArgs)
      If Not TypeOf Sender Is CustomerShipTo Then
        Exit Sub
      End If

      Dim cs As CustomerShipTo = DirectCast(Sender, CustomerShipTo)
      Select Case E.PropertyName

        Case "Default"
          If cs.Default = True Then
            ' Ensure all other ship tos are not the default.
            For Each cs2 In m_CustomerShipTos
              If cs2 IsNot cs Then
                cs2.Default = False
              End If
            Next
          End If

      End Select
    End Sub

    ''' <summary>
    ''' Settable log, exposed to IBusinessLogicObject through the private read-only member below.
    ''' </summary>
    Public Property Log As DataExchange.Log
      Get
        Return m_Log
      End Get
      Set(value As DataExchange.Log)
        m_Log = value
      End Set
    End Property

    Private ReadOnly Property BusinessLogicObjectLog As DataExchange.Log Implements IBusinessLogicObject.Log
      Get
        Return Log
      End Get
    End Property

    Private ReadOnly Property BusinessLogicObjectSession As Session Implements IBusinessLogicObject.Session
      Get
        Return Me.Session
      End Get
    End Property

    ''' <summary>
    ''' Lists the customer's open credits from the CustomerStatement view: rows with a negative
    ''' ForeignBalanceWithVoided, negated to show as positive amounts, oldest first. When the
    ''' order's invoice was voided, each credit also carries the amount already applied to that
    ''' invoice from tbCustomerPaymentInvoice. Otherwise those columns are a null and a zero money
    ''' value.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function GetAvailableCredits(Session As Session, IDCustomer As String, GUIDOrder As Guid) As ADODB.Recordset
      Dim cmd As New ADODB.Command

      Dim guidVoidedInvoice As Guid? = GetVoidedInvoiceForOrder(Session, GUIDOrder)

      cmd.CommandText = "SELECT GUIDTransaction,DocumentTypeID,TransactionDate,DocumentID,DocumentType," & _
                               "-cs.ForeignBalanceWithVoided AS ForeignBalance," & _
                               "COALESCE(cp.RefNumber,i.Reference,'') AS Reference,COALESCE(cp.Memo,i.Note,'') AS Memo," & _
                               If(guidVoidedInvoice.HasValue, "cpi.GUIDCustomerPaymentInvoice,COALESCE(cpi.PaymentAmount,0) AS PaymentAmount", "NULL AS GUIDCustomerPaymentInvoice,CAST(0 AS money) AS PaymentAmount") & _
                        " FROM CustomerStatement AS cs" & _
                        " LEFT JOIN tbCustomerPayment AS cp ON cs.GUIDTransaction=cp.GUIDCustomerPayment" & _
                        " LEFT JOIN tbInvoice AS i ON cs.GUIDTransaction=i.GUIDInvoice " & _
                        If(guidVoidedInvoice.HasValue, " LEFT JOIN tbCustomerPaymentInvoice AS cpi ON cpi.GUIDCustomerPayment=cp.GUIDCustomerPayment AND cpi.GUIDInvoice=?", "") & _
                        " WHERE cs.GUIDCustomer=? AND cs.ForeignBalanceWithVoided<0 ORDER BY TransactionDate"

      ' Positional ? markers bind in text order. The invoice marker in the JOIN comes before the
      ' customer marker in WHERE, so this parameter must be appended first.
      If guidVoidedInvoice.HasValue Then
        cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adGUID,
                                                ADODB.ParameterDirectionEnum.adParamInput, , guidVoidedInvoice.Value.ToString("B")))
      End If
      ' IDCustomer is bound as varchar, sized one past its length, and compared with
      ' cs.GUIDCustomer.
      cmd.Parameters.Append(cmd.CreateParameter(, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Len(IDCustomer) + 1, IDCustomer))

      Dim rs As ADODB.Recordset = Session.Connections.ReturnRS(cmd, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient,
                                                               ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
      Return rs

    End Function

    ''' <summary>
    ''' Total already applied to the order's voided invoice. It is 0 when the order has no such
    ''' invoice, and COALESCE gives 0 when no applications exist.
    ''' </summary>
    Public Shared Function GetPendingCreditApplicationAmount(Session As Session, GUIDOrder As Guid) As Decimal
      Dim guidVoidedInvoice As Guid? = GetVoidedInvoiceForOrder(Session, GUIDOrder)
      If Not guidVoidedInvoice.HasValue Then Return 0

      Using cmd As New SqlClient.SqlCommand("SELECT COALESCE(SUM(PaymentAmount),0) AS PaymentAmount FROM tbCustomerPaymentInvoice WHERE GUIDInvoice=@GUIDInvoice",
                                     Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        cmd.Parameters.AddWithValue("@GUIDInvoice", guidVoidedInvoice.Value)
        Return CDec(cmd.ExecuteScalar)
      End Using
    End Function

    ''' <summary>
    ''' Finds the invoice whose number equals the order's NextInvoiceNumber and whose Type is R or
    ''' V, skipping orders with an empty NextInvoiceNumber. ExecuteScalar returns Nothing when no
    ''' row matches, which converts to a Guid? without a value.
    ''' </summary>
    Private Shared Function GetVoidedInvoiceForOrder(Session As Session, GUIDOrder As Guid) As Guid?
      Using cmd As New SqlClient.SqlCommand("SELECT i.GUIDInvoice" & _
                                            " FROM tbInvoice AS i" & _
                                            " INNER JOIN tbOrders AS o ON o.NextInvoiceNumber=i.InvoiceNumber AND o.NextInvoiceNumber<>''" & _
                                            " AND i.Type IN ('R','V')" & _
                                            " WHERE o.GUIDOrder=@GUIDOrder",
                                     Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        cmd.Parameters.AddWithValue("@GUIDOrder", GUIDOrder)
        Return CType(cmd.ExecuteScalar, Guid?)
      End Using
    End Function

  End Class

End Namespace
