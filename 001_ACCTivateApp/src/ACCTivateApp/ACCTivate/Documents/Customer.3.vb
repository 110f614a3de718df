' Wraps one customer record as an editable document: a customer row and a customer-info row, plus
' tables and observable collections for ship-to locations and contacts, all held in memory until
' Update writes them. New customers come from the Session-only constructor, which fills defaults
' from company options. Existing ones come from LoadByGUIDCustomer, which reads the five tables
' and passes them to the table-based constructor; LoadByCustomerID and LoadByPK both route to it.
' Plain setters write straight into the two rows, while name-based setters such as TaxCode or
' BranchId first resolve a code to a GUID with a database lookup. Update collects statements from
' GenerateUpdateStatements in a fixed order and runs them in one transaction; when the company
' enables just-in-time Intacct sync, it also syncs the customer before committing. Shared helpers
' resolve customer IDs, locations, credit status and unique IDs without needing an instance.
Imports ACCTivateApp.ACCTivate.AdoHelper
Imports ACCTivateApp.ACCTivate.Log
Imports ADODB

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Represents the customer document.  Customer is an abstraction of the various dbTables that store customer data.
    ''' This is a manager for the Customer document.
    ''' </summary>
    ''' <remarks>This is the Customer manager class. This class, while being effective in allowing the access of the Customer document, will be eventually phased out for an alternate biz object</remarks>
    Public Class Customer
        Implements IBusinessLogicObject
        Implements ACCTivateAppInterfaces.ICustomer

#Region "Public constructors"
        ''' <summary>
        ''' Initialize a customer object that is not yet in the database.
        ''' </summary>
        ''' <param name="Session">The ACCTivate Session object</param>
        Public Sub New(Session As Session)
            ' Both constructors read the same two Intacct options and derive m_CanCreateCustomer
            ' in the same way. GenerateUpdateStatements checks that flag before it will write a
            ' customer that is not yet in the database.
            m_Session = Session
            m_JITSync = m_Session.Company.GetOptionBool("Intacct", "JITSync")
            m_UseIntacctCustIDs = m_Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs")
            ' Truth table: when UseIntacctCustIDs is False the result is True, whatever JITSync
            ' is. UseIntacctCustIDs True with JITSync True also gives True. Only UseIntacctCustIDs
            ' True with JITSync False gives False, because then Update never runs the sync that
            ' assigns CustId.
            m_CanCreateCustomer = Not (m_UseIntacctCustIDs AndAlso Not m_JITSync)

            m_CustomerRow = New Tables.tbCustomerDataRow
            ' Custom fields are added to the row's table before any column is written, so
            ' SetProperty can later find those columns by name through CustomerTable.
            m_Session.Company.AddCustomFields(m_CustomerRow.DataRow.Table)
            ' GetGUID supplies the identity. GUIDCustomer has no public setter, so the GUID stays
            ' fixed for the life of the object.
            m_CustomerRow.GUIDCustomer = GetGUID()
            m_CustomerInfoRow = New Tables.tbCustomerInfoDataRow
            m_Session.Company.AddCustomFields(m_CustomerInfoRow.DataRow.Table)
            ' The info row carries the same GUID as the customer row; LoadByGUIDCustomer uses it
            ' to find the info row again.
            m_CustomerInfoRow.GUIDCustomer = m_CustomerRow.GUIDCustomer
            If m_UseIntacctCustIDs Then
                ' With Intacct customer IDs, the CustId setter ignores assignments, so a value is
                ' derived here from the new GUID instead: ChrW(1) followed by the first 19
                ' characters of EncodeGUID's result, 20 characters in all. When JIT sync runs,
                ' Update overwrites it with the value SyncOneCustomerEntry returns.
                m_CustomerRow.CustId = ChrW(1) & EncodeGUID(m_CustomerRow.GUIDCustomer).Substring(0, 19)
            End If
            ' A new customer starts active, and both its created and updated fields are stamped
            ' with the current user's logon and the current time.
            m_CustomerRow.Status = True
            m_CustomerRow.CreatedBy = Session.User.LogonID
            m_CustomerRow.CreatedDate = Now()
            m_CustomerRow.UpdatedBy = Session.User.LogonID
            m_CustomerRow.UpdatedDate = Now()

            ' Defaults are applied through the public setters rather than written to the rows
            ' directly, so any logic in those setters also runs.
            GUIDTerms = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTermsCode")

            ' Currency is set before GUIDBranch on purpose. The GUIDCurrency setter clears the
            ' branch whenever the currency changes, so a branch set afterwards survives. The
            ' currency setter also runs AllowCurrencyChange, a reference count against the freshly
            ' generated GUID.
            If m_Session.Company.IsMulticurrencyEnabled Then
                GUIDCurrency = m_Session.Company.GUIDHomeCurrency.ToString
            End If

            GUIDCustomerType = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerType")
            GUIDTaxCode = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCode")

            If m_Session.User.RestrictBySalesperson Then
                Dim SQL As String
                SQL = "SELECT GUIDSalesperson FROM tbAccess WHERE ID = '" & PrepLIKEString(m_Session.User.LogonID) & "'"
                ' For users restricted by salesperson, the salesperson linked to the user's logon
                ' in tbAccess is assigned. Concatenating with an empty string gives a String even
                ' when the lookup returns Nothing.
                GUIDSalesperson = m_Session.Connections.ReturnValue(SQL) & ""
            End If

            ' In multicurrency companies, the GUIDBranch setter may replace the currency just set
            ' with the branch's own currency. In doing so it clears the branch and then restores
            ' it.
            GUIDBranch = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultBranchID")

            ' Tell the customer object to include all ShipTos from the tables & to sync up the ShipTos that we created
            m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
            ' Where builds a deferred LINQ query. CurrentCustomerShipTos therefore re-filters on
            ' every enumeration and reflects ship-tos added or marked deleted later. The contact
            ' query below behaves the same way.
            m_CurrentCustomerShipTos = m_CustomerShipTos.Where(Function(cs) Not cs.MarkedAsDeleted)
            m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
            m_CurrentCustomerContacts = m_CustomerContacts.Where(Function(cc) Not cc.MarkedAsDeleted)

            ' Here we are starating a brand new customer
            ' Both the ship/contact tables have 0 records. 
            m_CustomerShipToTable = Tables.tbCustomerShipDataRow.NewTable(Session)
            m_CustomerShipToInfoTable = Tables.tbCustomerShipToInfoDataRow.NewTable(Session)
            m_CustomerContactTable = Tables.tbCustomerContactDataRow.NewTable(Session)

            ' Create 1 ship to, mark as default, and assign "MAIN" as the code.
            'Protect against the customer specifying an empty "main locaiton id", hello intacct.
            'Seems they save out whatever is in the field in QB and does not substitute MAIN if 
            'it is empty.
            Dim MyNewShipTo As New CustomerShipTo(Me)
            ' Example: a blank option gives a ship-to whose LocationID and LocationName are both
            ' "Main". An option value of "WH1" gives "WH1" for both.
            Dim Location As String = Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerLocationID")
            If Location = "" Then Location = "Main"
            MyNewShipTo.LocationID = Location
            MyNewShipTo.LocationName = MyNewShipTo.LocationID
            ' Default is set before the ship-to is added to the collection, so no PropertyChanged
            ' handler is attached yet and no other ship-to is touched. It is the only ship-to at
            ' this point anyway.
            MyNewShipTo.Default = True

            ' Adding to m_CustomerShipTos raises CollectionChanged, which subscribes
            ' ShipTo_PropertyChanged to this ship-to. Later Default changes on it are then
            ' coordinated with the other ship-tos.
            m_CustomerShipTos.Add(MyNewShipTo)
        End Sub

        ''' <summary>
        ''' Adding the new ship-to to the collection hooks it into the single-default handling. The
        ''' caller fills in its location fields afterwards.
        ''' </summary>
        Public Function CreateCustomerShipTo() As CustomerShipTo
            Dim MyNewShipTo As New CustomerShipTo(Me)
            m_CustomerShipTos.Add(MyNewShipTo)
            Return MyNewShipTo
        End Function
        ''' <summary>
        ''' Contacts live in a plain observable collection with no change handler, unlike ship-tos,
        ''' so no rule links one contact to another.
        ''' </summary>
        Public Function CreateCustomerContact() As CustomerContact
            Dim MyNewCustomerContact As New CustomerContact(Me)
            m_CustomerContacts.Add(MyNewCustomerContact)
            Return MyNewCustomerContact
        End Function

        ''' <summary>
        ''' Matching is case-insensitive under the current culture, so "main" finds "Main". Ship-tos
        ''' marked as deleted are searched too, and the first match in collection order wins.
        ''' Nothing means no ship-to matched.
        ''' </summary>
        Public Function FindShipTo(LocationID As String) As CustomerShipTo
            For Each CurrentShipTo In Me.m_CustomerShipTos
                If String.Equals(CurrentShipTo.LocationID, LocationID, StringComparison.CurrentCultureIgnoreCase) Then
                    Return CurrentShipTo
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' This is never used by Accelerate.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal CustomerRow As DataRow, ByVal CustomerInfoRow As DataRow, ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
            ' Wraps the raw DataRows in the typed row classes, then defers to the typed
            ' constructor.
            Me.New(Session, New Tables.tbCustomerDataRow(CustomerRow), New Tables.tbCustomerInfoDataRow(CustomerInfoRow), CustomerShipTos, CustomerShipToInfos, CustomerContacts)
        End Sub
        Public Sub New(ByVal Session As Session, ByVal CustomerRow As Tables.tbCustomerDataRow, ByVal CustomerInfoRow As Tables.tbCustomerInfoDataRow, ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
            ' The view is sorted by GUIDLocation so that Find can locate each ship-to's info row
            ' by that key.
            Dim CustomerShipToInfosView As DataView = New DataView(CustomerShipToInfos, "", "GUIDLocation", DataViewRowState.CurrentRows)

            m_Session = Session
            m_JITSync = m_Session.Company.GetOptionBool("Intacct", "JITSync")
            m_UseIntacctCustIDs = m_Session.Company.GetOptionBool("Intacct", "UseIntacctCustIDs")
            m_CanCreateCustomer = Not (m_UseIntacctCustIDs AndAlso Not m_JITSync)
            ' The rows and tables are kept by reference, not copied. Edits made through this
            ' object change the tables the caller passed in.
            m_CustomerRow = CustomerRow
            m_CustomerInfoRow = CustomerInfoRow
            m_CustomerShipToTable = CustomerShipTos
            m_CustomerShipToInfoTable = CustomerShipToInfos
            m_CustomerContactTable = CustomerContacts

            ' Tell the customer object to include all ShipTos from the tables & to sync up the ShipTos that we created
            m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
            ' Each ship-to row is paired with its info row. When none exists, a new info row with
            ' the same GUIDLocation is added to CustomerShipToInfos, so every CustomerShipTo has
            ' both rows. Example: two ship-to rows and one matching info row give one found pair
            ' and one newly added info row.
            For Each CurrentCustomerShipRow As DataRow In CustomerShipTos.Rows
                Dim ShipToInfoIndex As Integer = CustomerShipToInfosView.Find(CurrentCustomerShipRow("GUIDLocation"))
                Dim ShipToInfoRow As DataRow
                If ShipToInfoIndex < 0 Then
                    ShipToInfoRow = CustomerShipToInfos.NewRow
                    ShipToInfoRow("GUIDLocation") = CurrentCustomerShipRow("GUIDLocation")
                    CustomerShipToInfos.Rows.Add(ShipToInfoRow)
                Else
                    ShipToInfoRow = CustomerShipToInfosView(ShipToInfoIndex).Row
                End If
                ' Each CustomerShipTo is added after the collection exists, so the WithEvents
                ' handler attaches the Default coordination to it.
                m_CustomerShipTos.Add(New CustomerShipTo(Me, CurrentCustomerShipRow, ShipToInfoRow))
            Next
            m_CurrentCustomerShipTos = m_CustomerShipTos.Where(Function(cs) Not cs.MarkedAsDeleted)

            ' Tell the customer object to include all Contacts from the tables & to sync up the Contacts that we created
            m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
            ' Contacts need no paired info row, so each row in the contact table maps directly to
            ' one CustomerContact.
            For Each CurrentCustomerContactRow As DataRow In CustomerContacts.Rows
                m_CustomerContacts.Add(New CustomerContact(Me, CurrentCustomerContactRow))
            Next
            m_CurrentCustomerContacts = m_CustomerContacts.Where(Function(cc) Not cc.MarkedAsDeleted)
        End Sub

#End Region
#Region "Public methods"

        ''' <summary>
        ''' A value of Nothing is ignored and leaves the property unchanged. The column is looked up
        ''' first in the customer table and then in the info table, so a name present in both
        ''' resolves to the customer table. A name found in neither is passed to Common.SetProperty
        ''' with Nothing as the column, along with the culture and date format used for conversion.
        ''' </summary>
        Public Sub SetProperty(PropertyName As String, Value As Object,
                               Optional CultureInfo As Globalization.CultureInfo = Nothing, Optional DateTimeFormat As String = "")
            Dim DocumentColumn As DataColumn
            If Value Is Nothing Then
                Return
            Else
                If CustomerTable.Columns.Contains(PropertyName) Then
                    DocumentColumn = CustomerTable.Columns(PropertyName)
                ElseIf CustomerInfoTable.Columns.Contains(PropertyName) Then
                    DocumentColumn = CustomerInfoTable.Columns(PropertyName)
                Else
                    DocumentColumn = Nothing
                End If
                Common.SetProperty(Me, PropertyName, Value, DocumentColumn, CultureInfo, DateTimeFormat)
            End If
        End Sub

        ''' <summary>
        ''' This is the full collection, including ship-tos marked as deleted.
        ''' CurrentCustomerShipTos gives the same items without those.
        ''' </summary>
        Public ReadOnly Property CustomerShipTos As ObjectModel.ObservableCollection(Of CustomerShipTo)
            Get
                Return m_CustomerShipTos
            End Get
        End Property

        Public ReadOnly Property CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
            Get
                Return m_CurrentCustomerShipTos
            End Get
        End Property

        Public ReadOnly Property CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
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
        ''' These tables are the ones the wrapped rows belong to. SetProperty uses them to decide
        ''' which row owns a column name.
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
        ''' The primary key is the customer GUID string, so this simply calls LoadByGUIDCustomer.
        ''' </summary>
        Public Shared Function LoadByPK(Session As Session, CustomerPK As String) As Customer
            Return LoadByGUIDCustomer(Session, CustomerPK)
        End Function

        ''' <summary>
        ''' Returns a Customer object by ID. NOTE: Does not check for uniqueness of ID.
        ''' </summary>
        ''' <param name="Session">The Session object for the current user</param>
        ''' <param name="CustomerID">The customer's ID</param>
        ''' <returns>Customer object</returns>
        ''' <remarks>Does not check for uniqueness of ID</remarks>
        Public Shared Function LoadByCustomerID(ByVal Session As Session, ByVal CustomerID As String) As Customer
            ' The ID is resolved through GetGUIDCustomerFromCustomerID. An ID containing a colon
            ' is matched on the full parent:child name; one without a colon must match exactly one
            ' tbCustomer row, so a CustId shared by two customers does not resolve.
            Return LoadByGUIDCustomer(Session, DBGUIDToString(GetGUIDCustomerFromCustomerID(Session, CustomerID)) & "")
        End Function

        ''' <summary>
        ''' Returns a Customer object by GUID 
        ''' </summary>
        ''' <param name="Session">The ACCTivate Session object</param>
        ''' <param name="GUIDCustomer">The string representation of the customer's GUID</param>
        ''' <returns>Customer object</returns>
        Public Shared Function LoadByGUIDCustomer(Session As Session, GUIDCustomer As String) As Customer
            ' Load the customer's data into data objects.
            If GUIDCustomer = "" Then
                ' An empty GUID is rejected before any database lookup is made.
                Throw New ACCTivateException("Cannot load customer if GUID is null")
            End If
            Dim CustomerRow As Tables.tbCustomerDataRow = Tables.tbCustomerDataRow.OpenByGUIDCustomer(Session.Connections, GUIDCustomer)
            If CustomerRow Is Nothing Then Throw New ACCTivateException("Customer identified by GUID '" & GUIDCustomer & "' is not found in database")
            Dim CustomerInfoTable As DataTable = Tables.tbCustomerInfoDataRow.OpenDataTableByGUIDCustomer(Session.Connections, "*", CustomerRow.GUIDCustomer)
            If CustomerInfoTable.Rows.Count = 0 Then
                ' If missing add a default row, might just be an existing customer with no tbCustomerInfoRecord
                Dim NewInfoRow As DataRow = CustomerInfoTable.NewRow
                NewInfoRow("GUIDCustomer") = StringToDBGUID(GUIDCustomer)
                CustomerInfoTable.Rows.Add(NewInfoRow)
            End If
            ' Only the first info row is used, even if the query returns several.
            Dim CustomerInfoRow As New Tables.tbCustomerInfoDataRow(CustomerInfoTable.Rows(0))
            ' Ship-tos and contacts are filtered by customer GUID. Ship-to infos are filtered
            ' through that customer's locations in tbCustomerShip, so the info table covers the
            ' same locations as the ship-to table at the time of this read.
            Dim CustomerShipToTable As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShip WHERE GUIDCustomer = '" & PrepLIKEString(GUIDCustomer) & "'", "tbCustomerShipTo")
            Dim CustomerShipToInfoTable As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShipToInfo WHERE GUIDLocation IN (SELECT GUIDLocation FROM tbCustomerShip WHERE GUIDCustomer = '" & PrepLIKEString(GUIDCustomer) & "')", "tbCustomerShipToInfo")
            Dim CustomerContactTable As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerContact WHERE GUIDCustomer = '" & PrepLIKEString(GUIDCustomer) & "'", "tbCustomerContact")

            Return New Customer(Session, CustomerRow, CustomerInfoRow, CustomerShipToTable, CustomerShipToInfoTable, CustomerContactTable)
        End Function
#End Region

#Region "Public properties"
        ''' <summary>
        ''' Replacing the session changes which connection later lookups and Update use. The Intacct
        ''' flags read in the constructor are not read again.
        ''' </summary>
        Public Property Session As Session
            Get
                Return m_Session
            End Get
            Set(value As Session)
                m_Session = value
            End Set
        End Property

        Public ReadOnly Property CustomerRow As Tables.tbCustomerDataRow
            Get
                Return m_CustomerRow
            End Get
        End Property

        Public ReadOnly Property CustomerInfoRow As Tables.tbCustomerInfoDataRow
            Get
                Return m_CustomerInfoRow
            End Get
        End Property

        ''' <summary>
        ''' Marks the customer row, the info row and every ship-to and contact, including any
        ''' already marked. Nothing is written to the database until Update generates and runs the
        ''' statements.
        ''' </summary>
        Public Sub Delete()
            m_CustomerRow.MarkAsDeleted()
            m_CustomerInfoRow.MarkAsDeleted()
            For Each CS In m_CustomerShipTos
                CS.Delete()
            Next
            For Each CC In m_CustomerContacts
                CC.Delete()
            Next
        End Sub

        ''' <summary>
        ''' This property is true if the customer is marked to be deleted when the document is saved
        ''' </summary>
        ''' <value>False if the document is not marked for deletion</value>
        ''' <returns>True if the document is marked for deletion</returns>
        ''' <remarks>Use Delete to mark a document for deletion.</remarks>
        Public ReadOnly Property MarkedAsDeleted As Boolean
            Get
                Return Me.m_CustomerRow.MarkedAsDeleted
            End Get
        End Property

        ''' <summary>
        ''' This property is true if the customer has already been loaded or is marked to be saved into the database.
        ''' </summary>
        ''' <value>Always false if the document hasn't been loaded and the instance hasn't been updated since being marked as deleted</value>
        ''' <returns>Boolean - True when the document is in the database</returns>
        Public ReadOnly Property InDatabase As Boolean
            Get
                Return Me.m_CustomerRow.InDatabase
            End Get
        End Property

        ''' <summary>
        ''' The guard runs before any statement is added, so a refused new customer leaves
        ''' Statements untouched. Statements are appended in this order: customer row, info row,
        ''' each ship-to, then each contact. The full collections are iterated, so ship-tos and
        ''' contacts marked as deleted also get their turn.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
            If Not InDatabase AndAlso m_CanCreateCustomer = False Then
                Throw New ACCTivateException("Intacct is configured to use a document sequence for customer IDs. Just-in-time synchronization with Intacct must be enabled in order to create customers.")
            End If
            Statements.Add(m_CustomerRow.GenerateUpdateStatement)
            Statements.Add(m_CustomerInfoRow.GenerateUpdateStatement)
            For Each CS In m_CustomerShipTos
                CS.GenerateUpdateStatements(Statements)
            Next
            For Each CC In m_CustomerContacts
                CC.GenerateUpdateStatements(Statements)
            Next
        End Sub

        ''' <summary>
        ''' Update the customer in the database
        ''' </summary>
        ''' <remarks>Calls overloaded method Update(bool) passing false so the Intacct sync is not disabled</remarks>
        Public Overridable Sub Update()
            Update(False)
        End Sub

        ''' <summary>
        ''' Update the customer in the database and Intacct
        ''' </summary>
        ''' <param name="DisableJITSync">Always run the sync when false, pass true to prevent the sync even if configured to use JIT synchronization.</param>
        Public Overridable Sub Update(ByVal DisableJITSync As Boolean)
            ' Get the update statements to write out the documents
            Dim Statements As New ArrayList
            ' Statements are built before the transaction opens, so the can't-create exception is
            ' raised without starting a transaction.
            GenerateUpdateStatements(Statements)

            ' Start the transaction that will encompass everything
            Using trn As Transaction = m_Session.Connections.BeginTransaction
                ' Run the update statements for the document lines, rows, documents
                m_Session.Connections.ExecuteADODotNetCommands(Statements, False)

                ' Synchronize the customer, if necessary
                If m_JITSync AndAlso Not DisableJITSync Then
                    Dim Qbi As New Intacct(m_Session)
                    If Not MarkedAsDeleted Then
                        ' The returned value overwrites CustId. For a new Intacct-ID customer,
                        ' this replaces the value generated in the constructor. An empty return
                        ' counts as failure and is reported with Qbi.ErrorMessage.
                        m_CustomerRow.CustId = Qbi.SyncOneCustomerEntry(If(InDatabase, Intacct.EventLogOperation.Update, Intacct.EventLogOperation.Add), New Guid(GUIDCustomer), "", True)
                        If m_CustomerRow.CustId = "" Then Throw New IntacctException("Could not sync customer with Intacct: " & Qbi.ErrorMessage)
                    End If
                End If

                ' When the sync throws, the Using block ends without committing, and the row
                ' object keeps the empty CustId the sync returned.
                trn.Commit()
            End Using
        End Sub
#End Region

#Region "ACCTivateAppInterfaces.ICustomer Public Properties"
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
                ' Once the customer is saved, or when Intacct supplies IDs, assignments are
                ' ignored silently rather than rejected.
                If InDatabase OrElse m_UseIntacctCustIDs Then
                    ' Ignore ID changes for customers using Intacct doc sequences. Intacct may not suggest a value that we would expect.
                    Return
                End If
                Dim ParentID As String = ""
                Dim ChildID As String = ""
                ' Example: "ACME:East" splits into parent "ACME" and child "East". The parent must
                ' resolve to a customer or the setter throws; its GUID goes into GUIDParent and
                ' only "East" is stored in CustId. A value with no colon stores the whole value
                ' and leaves GUIDParent unchanged.
                SplitCustomerID(Value, ParentID, ChildID)
                If ParentID <> "" Then
                    Dim GUIDParent As String = "" & DBGUIDToString(GetGUIDCustomerFromCustomerID(Me.Session, ParentID))
                    If GUIDParent = "" Then
                        Throw New ACCTivateException("Unknown parent customer ID '" & ParentID & "'")
                    Else
                        m_CustomerRow.GUIDParent = GUIDParent
                    End If
                End If
                m_CustomerRow.CustId = ChildID
            End Set
        End Property

        Public Property CustListID As String
            Get
                Return m_CustomerRow.CustListID
            End Get
            Set(value As String)
                m_CustomerRow.CustListID = value
            End Set
        End Property

        Public Property Name As String Implements ACCTivateAppInterfaces.ICustomer.Name
            Get
                Return m_CustomerRow.Name
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Name = Value
            End Set
        End Property

        Public Property CompanyName As String Implements ACCTivateAppInterfaces.ICustomer.CompanyName
            Get
                Return m_CustomerRow.CompanyName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CompanyName = Value
            End Set
        End Property

        Private Property UnimplementedStringProp As String Implements ACCTivateAppInterfaces.ICustomer.UnimplementedStringProp
            Get
                Throw New NotImplementedException
            End Get
            Set(value As String)
                Throw New NotImplementedException
            End Set
        End Property

        Private ReadOnly Property UnimplementedObjectProp As Object Implements ACCTivateAppInterfaces.ICustomer.UnimplementedObjectProp
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Private Sub UnimplementedObjectSet(value As Object)
            Throw New NotImplementedException("This method is not implemented for QuickBooks")
        End Sub

        Private Property UnimplementedIntegerProp As Integer Implements ACCTivateAppInterfaces.ICustomer.UnimplementedIntegerProp
            Get
                Throw New NotImplementedException
            End Get
            Set(value As Integer)
                Throw New NotImplementedException
            End Set
        End Property

        ''' <summary>
        ''' Every read creates a new CustomerSoldToAddress wrapper over this customer.
        ''' </summary>
        Public ReadOnly Property SoldToAddress As CustomerSoldToAddress Implements ACCTivateAppInterfaces.ICustomer.SoldToAddress
            Get
                Return New CustomerSoldToAddress(Me)
            End Get
        End Property

        Public Property Address As String Implements ACCTivateAppInterfaces.ICustomer.Address
            Get
                Return m_CustomerRow.Address
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address = Value
            End Set
        End Property

        Public Property Address2 As String Implements ACCTivateAppInterfaces.ICustomer.Address2
            Get
                Return m_CustomerRow.Address2
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address2 = Value
            End Set
        End Property

        Public Property Address3 As String Implements ACCTivateAppInterfaces.ICustomer.Address3
            Get
                Return m_CustomerRow.Address3
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address3 = Value
            End Set
        End Property

        Public Property Address4 As String Implements ACCTivateAppInterfaces.ICustomer.Address4
            Get
                Return m_CustomerRow.Address4
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address4 = Value
            End Set
        End Property

        Public Property City As String Implements ACCTivateAppInterfaces.ICustomer.City
            Get
                Return m_CustomerRow.City
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.City = Value
            End Set
        End Property

        Public Property State As String Implements ACCTivateAppInterfaces.ICustomer.State
            Get
                Return m_CustomerRow.State
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.State = Value
            End Set
        End Property

        Public Property Zip As String Implements ACCTivateAppInterfaces.ICustomer.Zip
            Get
                Return m_CustomerRow.Zip
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Zip = Value
            End Set
        End Property

        Public Property Country As String Implements ACCTivateAppInterfaces.ICustomer.Country
            Get
                Return m_CustomerRow.Country
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Country = Value
            End Set
        End Property

        Public Property Email As String Implements ACCTivateAppInterfaces.ICustomer.Email
            Get
                Return m_CustomerRow.Email
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Email = Value
            End Set
        End Property

        Public Property EmailDesc As String Implements ACCTivateAppInterfaces.ICustomer.EmailDesc
            Get
                Return m_CustomerRow.EmailDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.EmailDesc = Value
            End Set
        End Property

        Public Property Fax As String Implements ACCTivateAppInterfaces.ICustomer.Fax
            Get
                Return m_CustomerRow.Fax
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Fax = Value
            End Set
        End Property

        Public Property FaxDesc As String Implements ACCTivateAppInterfaces.ICustomer.FaxDesc
            Get
                Return m_CustomerRow.FaxDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.FaxDesc = Value
            End Set
        End Property

        Public Property Mobile As String Implements ACCTivateAppInterfaces.ICustomer.Mobile
            Get
                Return m_CustomerRow.Mobile
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Mobile = Value
            End Set
        End Property

        Public Property MobileDesc As String Implements ACCTivateAppInterfaces.ICustomer.MobileDesc
            Get
                Return m_CustomerRow.MobileDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.MobileDesc = Value
            End Set
        End Property

        Public Property Pager As String Implements ACCTivateAppInterfaces.ICustomer.Pager
            Get
                Return m_CustomerRow.Pager
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Pager = Value
            End Set
        End Property

        Public Property PagerDesc As String Implements ACCTivateAppInterfaces.ICustomer.PagerDesc
            Get
                Return m_CustomerRow.PagerDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.PagerDesc = Value
            End Set
        End Property

        Public Property AltPhone As String Implements ACCTivateAppInterfaces.ICustomer.AltPhone
            Get
                Return m_CustomerRow.AltPhone
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.AltPhone = Value
            End Set
        End Property

        Public Property AltPhoneDesc As String Implements ACCTivateAppInterfaces.ICustomer.AltPhoneDesc
            Get
                Return m_CustomerRow.AltPhoneDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.AltPhoneDesc = Value
            End Set
        End Property

        Public Property StateSalesTaxId As String Implements ACCTivateAppInterfaces.ICustomer.StateSalesTaxId
            Get
                Return m_CustomerRow.StateSalesTaxId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.StateSalesTaxId = Value
            End Set
        End Property

        Public Property CreditLimit As Object
            Get
                Return m_CustomerRow.CreditLimit
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.CreditLimit = Value
            End Set
        End Property

        ''' <summary>
        ''' The interface splits this value into a read-only property and a SetCreditLimit method.
        ''' These private members forward both to the public CreditLimit property; the other
        ''' Object-typed fields below follow the same pattern.
        ''' </summary>
        Private ReadOnly Property ICustomer_CreditLimit As Object Implements ACCTivateAppInterfaces.ICustomer.CreditLimit
            Get
                Return CreditLimit
            End Get
        End Property

        Private Sub ICustomer_SetCreditLimit(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCreditLimit
            CreditLimit = value
        End Sub

        Public Property CreditHold As Boolean Implements ACCTivateAppInterfaces.ICustomer.CreditHold
            Get
                Return m_CustomerRow.CreditHold
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.CreditHold = Value
            End Set
        End Property

        Public Property IgnoreOverdueInvoices As Boolean Implements ACCTivateAppInterfaces.ICustomer.IgnoreOverdueInvoices
            Get
                Return m_CustomerInfoRow.IgnoreOverdueInvoices
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerInfoRow.IgnoreOverdueInvoices = Value
            End Set
        End Property

        Public Property Status As Boolean Implements ACCTivateAppInterfaces.ICustomer.Status
            Get
                ' CBool converts the row's stored Status value to Boolean before it is returned.
                Return CBool(m_CustomerRow.Status)
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.Status = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns True when the sync-as link may be changed. The query returns a row, making the
        ''' result False, when the customer has an invoice or payment with a TxnID and, in addition,
        ''' either OnlyCheckIfChanged is False or the stored SyncAsGUIDCustomer differs from the
        ''' value passed. Example: OnlyCheckIfChanged False with one synced invoice returns a row,
        ''' giving False with Message set. With no synced invoice or payment there is no row, so the
        ''' result is True and Message is left as it was.
        ''' </summary>
        Public Shared Function AllowChangeToSyncAsGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As String, ByVal SyncAsGUIDCustomer As String, ByVal OnlyCheckIfChanged As Boolean, ByRef Message As String) As Boolean
            Dim Cmd As ADODB.Command
            Cmd = New ADODB.Command
            Cmd.CommandText = "SELECT 1 " &
                              "WHERE (EXISTS (SELECT * FROM tbCustomer WHERE GUIDCustomer = ? AND (SyncAsGUIDCustomer <> ? OR (? IS NULL AND NOT SyncAsGUIDCustomer IS NULL))) OR ? = 0) " &
                              "AND (EXISTS (SELECT * FROM tbInvoice WHERE GUIDCustomer=? AND TxnID IS NOT NULL) " &
                              "     OR EXISTS (SELECT * FROM tbCustomerPayment WHERE GUIDCustomer=? AND TxnID IS NOT NULL))"
            ' ADO binds the ? markers by position, so the six parameters must stay in this order.
            ' They are: the customer, the sync-as value twice (once for the comparison and once
            ' for the IS NULL test), the flag, and then the customer again for each EXISTS on
            ' tbInvoice and tbCustomerPayment.
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDCustomer))
            ' An empty sync-as string is bound as DBNull so that the IS NULL branch of the query
            ' can match.
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , IIf(SyncAsGUIDCustomer = "", DBNull.Value, SyncAsGUIDCustomer)))
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , IIf(SyncAsGUIDCustomer = "", DBNull.Value, SyncAsGUIDCustomer)))
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, , OnlyCheckIfChanged))
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDCustomer))
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDCustomer))
            With Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
                ' EOF means the query returned no row, so no blocking condition was found.
                AllowChangeToSyncAsGUIDCustomer = .EOF
                .Close()
            End With
            If Not AllowChangeToSyncAsGUIDCustomer Then
                Message = "This option cannot be changed because transactions have already synchronized for this customer."
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Checks a proposed sync-as target; an empty value passes without touching the database.
        ''' The first query fails when some customer already syncs as this customer. The second
        ''' fails when the target is unknown, or when the target itself syncs as another customer.
        ''' Together they keep sync-as links one level deep.
        ''' </summary>
        Public Shared Function IsValidSyncAsGUIDCustomerValue(ByVal Session As Session, ByVal GUIDCustomer As String, ByVal SyncAsGUIDCustomer As String, ByRef Message As String) As Boolean
            Dim Cmd As ADODB.Command
            Dim EOF As Boolean
            If SyncAsGUIDCustomer <> "" Then
                Cmd = New ADODB.Command
                Cmd.CommandText = "SELECT 1 " &
                                  "WHERE EXISTS (SELECT * FROM tbCustomer WHERE SyncAsGUIDCustomer=?)"
                ' This binds GUIDCustomer, so the EXISTS looks for customers that point at the
                ' customer being edited, not at the proposed target.
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , GUIDCustomer))
                With Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
                    EOF = .EOF
                    .Close()
                End With
                If Not EOF Then
                    Message = "This option cannot be changed because another customer has been set to synchronize as this customer."
                    Return False
                End If
            End If
            If SyncAsGUIDCustomer <> "" Then
                Dim CustID As String
                Cmd = New ADODB.Command
                Cmd.CommandText = "SELECT CustId, SyncAsGUIDCustomer " &
                                  "FROM tbCustomer " &
                                  "WHERE GUIDCustomer=?"
                Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , SyncAsGUIDCustomer))
                With Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
                    ' The Finally closes the recordset even on the early Return taken for an
                    ' unknown customer.
                    Try
                        If Not .EOF Then
                            ' EOF is reused here to mean that the target's own SyncAsGUIDCustomer
                            ' is empty.
                            EOF = DefaultIfNull(.Fields.Item("SyncAsGUIDCustomer").Value, "") = ""
                            CustID = DefaultIfNull(.Fields.Item("CustId").Value, "")
                        Else
                            Message = "Unknown customer"
                            Return False
                        End If
                    Finally
                        .Close()
                    End Try
                End With
                If Not EOF Then
                    Message = "This option cannot be changed to " & QuotedText(CustID) & " because that customer is already set to sync as another customer."
                    Return False
                End If
            End If
            Return True
        End Function

        Public Property SyncAsGUIDCustomer As String Implements ACCTivateAppInterfaces.ICustomer.SyncAsGUIDCustomer
            Get
                Return m_CustomerRow.SyncAsGUIDCustomer
            End Get
            Set(ByVal Value As String)
                Dim Message As String = ""
                ' Pointing a customer at itself is treated as clearing the link.
                If Value = GUIDCustomer Then Value = ""
                ' The currently stored value is checked with OnlyCheckIfChanged False, so any
                ' synced invoice or payment for this customer blocks every change, including
                ' clearing the link. Each failure raises a warning exception carrying Message. The
                ' row is written only when both checks pass.
                If Not AllowChangeToSyncAsGUIDCustomer(m_Session, m_CustomerRow.GUIDCustomer, m_CustomerRow.SyncAsGUIDCustomer, False, Message) Then
                    Throw New ACCTivateWarningException(Message)
                End If
                If Not IsValidSyncAsGUIDCustomerValue(m_Session, m_CustomerRow.GUIDCustomer, Value, Message) Then
                    Throw New ACCTivateWarningException(Message)
                End If
                m_CustomerRow.SyncAsGUIDCustomer = Value
            End Set
        End Property

        Public Property SyncAsCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.SyncAsCustomerID
            Get
                ' The link reads back as the target's CustId through a lookup. An empty link reads
                ' as an empty string without a query.
                If m_CustomerRow.SyncAsGUIDCustomer <> "" Then
                    Return GetCustomerIDFromGUIDCustomer(m_Session, m_CustomerRow.SyncAsGUIDCustomer)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                ' Assignment goes through SyncAsGUIDCustomer, so the same checks apply. An ID that
                ' does not resolve to a customer raises a warning before those checks run.
                If Value = "" Then
                    SyncAsGUIDCustomer = ""
                Else
                    Dim GUID As String = "" & DBGUIDToString(GetGUIDCustomerFromCustomerID(m_Session, Value))
                    If GUID = "" Then
                        Throw New ACCTivateWarningException("Unknown customer '" & Value & "'")
                    Else
                        SyncAsGUIDCustomer = GUID
                    End If
                End If
            End Set
        End Property
        Public Property Salutation As String Implements ACCTivateAppInterfaces.ICustomer.Salutation
            Get
                Return m_CustomerRow.Salutation
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Salutation = Value
            End Set
        End Property

        Public Property FirstName As String Implements ACCTivateAppInterfaces.ICustomer.FirstName
            Get
                Return m_CustomerRow.FirstName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.FirstName = Value
            End Set
        End Property

        Public Property MiddleName As String Implements ACCTivateAppInterfaces.ICustomer.MiddleName
            Get
                Return m_CustomerRow.MiddleName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.MiddleName = Value
            End Set
        End Property

        Public Property LastName As String Implements ACCTivateAppInterfaces.ICustomer.LastName
            Get
                Return m_CustomerRow.LastName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.LastName = Value
            End Set
        End Property

        Public Property Suffix As String Implements ACCTivateAppInterfaces.ICustomer.Suffix
            Get
                Return m_CustomerRow.Suffix
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Suffix = Value
            End Set
        End Property

        Public Property Comment As String Implements ACCTivateAppInterfaces.ICustomer.Comment
            Get
                Return m_CustomerRow.Comment
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Comment = Value
            End Set
        End Property

        Public Property PopupNotes As Boolean Implements ACCTivateAppInterfaces.ICustomer.PopupNotes
            Get
                Return m_CustomerRow.PopupNotes
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.PopupNotes = Value
            End Set
        End Property

        Public Property CCNumber As String Implements ACCTivateAppInterfaces.ICustomer.CCNumber
            Get
                Return m_CustomerRow.CCNumber
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CCNumber = Value
            End Set
        End Property

        Public Property CCExpMonth As Object
            Get
                Return m_CustomerRow.CCExpMonth
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.CCExpMonth = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_CCExpMonth As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpMonth
            Get
                Return CCExpMonth
            End Get
        End Property

        Private Sub ICustomer_SetCCExpMonth(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpMonth
            CCExpMonth = value
        End Sub

        Public Property CCExpYear As Object
            Get
                Return m_CustomerRow.CCExpYear
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.CCExpYear = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_CCExpYear As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpYear
            Get
                Return CCExpYear
            End Get
        End Property

        Private Sub ICustomer_SetCCExpYear(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpYear
            CCExpYear = value
        End Sub

        Public Property CCName As String Implements ACCTivateAppInterfaces.ICustomer.CCName
            Get
                Return m_CustomerRow.CCName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CCName = Value
            End Set
        End Property

        Public Property CCAddress As String Implements ACCTivateAppInterfaces.ICustomer.CCAddress
            Get
                Return m_CustomerRow.CCAddress
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CCAddress = Value
            End Set
        End Property

        Public Property CCPostalCode As String Implements ACCTivateAppInterfaces.ICustomer.CCPostalCode
            Get
                Return m_CustomerRow.CCPostalCode
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CCPostalCode = Value
            End Set
        End Property

        Public Property GUIDPaymentMethod As String Implements ACCTivateAppInterfaces.ICustomer.GUIDPaymentMethod
            Get
                Return m_CustomerRow.PreferredPaymentMethod
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.PreferredPaymentMethod = Value
            End Set
        End Property

        Public Property PaymentMethod As String
            Get
                ' The name is looked up from the stored payment-method GUID every time it is read;
                ' nothing is cached.
                Dim Cmd As New SqlClient.SqlCommand("SELECT Name FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                Cmd.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.PreferredPaymentMethod)
                Return Me.Session.Connections.ReturnValue(Cmd, "Name")
            End Get
            Set(ByVal Value As String)
                ' An empty name clears the method. An unknown name raises a warning and leaves the
                ' stored GUID unchanged.
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE Name = @Name")
                    Cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    Dim GuidPayMethT As String = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDPaymentMethod"))
                    If GuidPayMethT = "" Then
                        Throw New ACCTivateWarningException("Unknown payment method '" & Value & "'")
                    Else
                        m_CustomerRow.PreferredPaymentMethod = GuidPayMethT
                    End If
                Else
                    m_CustomerRow.PreferredPaymentMethod = ""
                End If
            End Set
        End Property

#End Region

#Region "Specifics for interface IBusinessLogicObject"

        Public Property AccountNumber As String Implements ACCTivateAppInterfaces.ICustomer.AccountNumber
            Get
                Return m_CustomerRow.AccountNumber
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.AccountNumber = Value
            End Set
        End Property

        Public Property TaxIncluded As Boolean Implements ACCTivateAppInterfaces.ICustomer.TaxIncluded
            Get
                Return m_CustomerRow.TaxIncluded
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.TaxIncluded = Value
            End Set
        End Property

        ''' <summary>
        ''' Checks to see if the type of currency can be changed on the customer.
        ''' </summary>
        Friend Shared Function AllowCurrencyChange(ByVal Session As Session, ByVal GUIDCustomer As String) As Boolean
            ' Counts references to the customer across seven tables, including other customers
            ' whose SyncAsGUIDCustomer points here. Any nonzero total forbids a currency change.
            ' Example: no orders but one tbProductPrice row gives RefCount 1, so the result is
            ' False.
            Dim SQL As String =
              "DECLARE @GUIDCustomer UNIQUEIDENTIFIER " &
              "SELECT @GUIDCustomer = '" & PrepLIKEString(GUIDCustomer) & "' " &
              "SELECT (SELECT Count(*) FROM tbCharge WHERE GUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbCustomer WHERE SyncAsGUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbCustomerPayment WHERE GUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbInvoice WHERE GUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbOrders WHERE GUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbProductPrice WHERE GUIDCustomer = @GUIDCustomer)" &
                   " + (SELECT Count(*) FROM tbShipment WHERE GUIDCustomer = @GUIDCustomer)" &
              " AS RefCount"

            If Session.Connections.ReturnValue(SQL) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Instance shortcut used by the GUIDCurrency setter.
        ''' </summary>
        Private Function AllowCurrencyChange() As Boolean
            Return AllowCurrencyChange(Me.m_Session, Me.GUIDCustomer)
        End Function

        Public Property Currency As String Implements ACCTivateAppInterfaces.ICustomer.Currency
            Get
                ' The currency code is read through the company's currency lookup. When no
                ' currency row matches the stored GUID, the code reads as an empty string.
                Dim CurrencyRow As DataRow = Me.m_Session.Company.GetCurrencyFromGUIDCurrency(Me.GUIDCurrency)
                If CurrencyRow IsNot Nothing Then
                    Return CurrencyRow("CurrencyCode") & ""
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                ' An empty code clears the currency; otherwise the code must match a currency row
                ' or a warning is raised. Either way the change goes through GUIDCurrency, which
                ' applies the reference check and clears the branch.
                If value <> "" Then
                    Dim CurrencyRow As DataRow = Me.m_Session.Company.GetCurrencyFromCurrencyCode(value)
                    If CurrencyRow Is Nothing Then
                        Throw New ACCTivateWarningException("Unknown currency '" & value & "'")
                    Else
                        Me.GUIDCurrency = DBGUIDToString(CurrencyRow("GUIDCurrency")) & ""
                    End If
                Else
                    Me.GUIDCurrency = ""
                End If
            End Set
        End Property

        Public Property GUIDCurrency As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCurrency
            Get
                Return m_CustomerRow.GUIDCurrency
            End Get
            Set(value As String)
                ' Only a real change is checked, so assigning the current value never queries the
                ' database. Example: a customer with one invoice can be set to its current
                ' currency, but any other value throws. A successful change always clears
                ' GUIDBranch, so callers must set the branch after the currency.
                If m_CustomerRow.GUIDCurrency <> value Then
                    If Not AllowCurrencyChange() Then
                        Throw New ACCTivateWarningException("Cannot change currency because one or more documents link to this customer.")
                    End If
                    m_CustomerRow.GUIDCurrency = value
                    m_CustomerInfoRow.GUIDBranch = "" ' Clear branch if currency changes.
                End If
            End Set
        End Property

        Private ReadOnly Property ICustomer_PaymentMethod As Object Implements ACCTivateAppInterfaces.ICustomer.PaymentMethod
            Get
                Return PaymentMethod
            End Get
        End Property

        Private Sub ICustomer_SetPaymentMethod(Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetPaymentMethod
            ' CStr turns Nothing into an empty string, which the PaymentMethod setter treats as
            ' clearing the method.
            PaymentMethod = CStr(Value)
        End Sub

#End Region

#Region "Public properties not exactly from QuickBooks"

        Public Property Phone As String Implements ACCTivateAppInterfaces.ICustomer.Phone
            Get
                Return m_CustomerRow.Phone
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone = Value
            End Set
        End Property

        Public Property PhoneDesc As String Implements ACCTivateAppInterfaces.ICustomer.PhoneDesc
            Get
                Return m_CustomerRow.PhoneDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.PhoneDesc = Value
            End Set
        End Property

        Public Property WebAddress As String Implements ACCTivateAppInterfaces.ICustomer.WebAddress
            Get
                ' From here on, most fields are stored on the customer-info row. GUIDSalesperson,
                ' GUIDTaxCode, GUIDCustomerType and GUIDTerms are the exceptions and live on the
                ' customer row.
                Return m_CustomerInfoRow.WebAddress
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.WebAddress = Value
            End Set
        End Property

        Public Property DateOpened As Object
            Get
                Return m_CustomerInfoRow.DateOpened
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.DateOpened = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_DateOpened As Object Implements ACCTivateAppInterfaces.ICustomer.DateOpened
            Get
                Return DateOpened
            End Get
        End Property

        Private Sub ICustomer_SetDateOpened(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetDateOpened
            DateOpened = value
        End Sub

        Public Property LastCreditReview As Object
            Get
                Return m_CustomerInfoRow.LastCreditReview
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.LastCreditReview = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_LastCreditReview As Object Implements ACCTivateAppInterfaces.ICustomer.LastCreditReview
            Get
                Return LastCreditReview
            End Get
        End Property

        Private Sub ICustomer_SetLastCreditReview(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetLastCreditReview
            LastCreditReview = value
        End Sub

        Public Property OwnershipStyle As String Implements ACCTivateAppInterfaces.ICustomer.OwnershipStyle
            Get
                Return m_CustomerInfoRow.OwnershipStyle
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.OwnershipStyle = Value
            End Set
        End Property

        Public Property AnnualSales As Object
            Get
                Return m_CustomerInfoRow.AnnualSales
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.AnnualSales = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_AnnualSales As Object Implements ACCTivateAppInterfaces.ICustomer.AnnualSales
            Get
                Return AnnualSales
            End Get
        End Property

        Private Sub ICustomer_SetAnnualSales(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetAnnualSales
            AnnualSales = value
        End Sub

        Public Property CreditRating As String Implements ACCTivateAppInterfaces.ICustomer.CreditRating
            Get
                Return m_CustomerInfoRow.CreditRating
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CreditRating = Value
            End Set
        End Property

        Public Property CreditRatingSource As String Implements ACCTivateAppInterfaces.ICustomer.CreditRatingSource
            Get
                Return m_CustomerInfoRow.CreditRatingSource
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CreditRatingSource = Value
            End Set
        End Property

        Public Property ClosingAgeHistory As String Implements ACCTivateAppInterfaces.ICustomer.ClosingAgeHistory
            Get
                Return m_CustomerInfoRow.ClosingAgeHistory
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.ClosingAgeHistory = Value
            End Set
        End Property


        Public Property PriceCode As String Implements ACCTivateAppInterfaces.ICustomer.PriceCode
            Get
                Return m_CustomerInfoRow.PriceCode
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.PriceCode = Value
            End Set
        End Property

        Public Property TradeDiscountPct As Object
            Get
                Return m_CustomerInfoRow.TradeDiscountPct
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.TradeDiscountPct = Value
            End Set
        End Property

        Private ReadOnly Property ICustomer_TradeDiscountPct As Object Implements ACCTivateAppInterfaces.ICustomer.TradeDiscountPct
            Get
                Return TradeDiscountPct
            End Get
        End Property

        Private Sub ICustomer_SetTradeDiscountPct(value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTradeDiscountPct
            TradeDiscountPct = value
        End Sub

        Public Property InvoiceText As String Implements ACCTivateAppInterfaces.ICustomer.InvoiceText
            Get
                Return m_CustomerInfoRow.InvoiceText
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.InvoiceText = Value
            End Set
        End Property

        Public Property Login As String Implements ACCTivateAppInterfaces.ICustomer.Login
            Get
                Return m_CustomerInfoRow.Login
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Login = Value
            End Set
        End Property

        Public Property Password As String Implements ACCTivateAppInterfaces.ICustomer.Password
            Get
                Return m_CustomerInfoRow.Password
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Password = Value
            End Set
        End Property

        Public Property DefaultReference As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference
            Get
                Return m_CustomerInfoRow.DefaultReference
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.DefaultReference = Value
            End Set
        End Property

        Public Property DefaultReference2 As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference2
            Get
                Return m_CustomerInfoRow.DefaultReference2
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.DefaultReference2 = Value
            End Set
        End Property

        Public Property AlternateCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.AlternateCustomerID
            Get
                Return m_CustomerInfoRow.AlternateCustomerID
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.AlternateCustomerID = Value
            End Set
        End Property

        Public Property MarketingCode As String Implements ACCTivateAppInterfaces.ICustomer.MarketingCode
            Get
                Return m_CustomerInfoRow.MarketingCode
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.MarketingCode = Value
            End Set
        End Property

        Public Property GUIDPartner As String Implements ACCTivateAppInterfaces.ICustomer.GUIDPartner
            Get
                Return m_CustomerInfoRow.GUIDPartner
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDPartner = Value
            End Set
        End Property

        Public Property TradingPartner As String Implements ACCTivateAppInterfaces.ICustomer.TradingPartner
            Get
                Dim Cmd As New SqlClient.SqlCommand("SELECT PartnerID FROM tbEDIPartner WHERE GUIDPartner = @GUIDPartner")
                Cmd.Parameters.Add("GUIDPartner", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDPartner)
                ' Reads the partner ID for the stored GUID; inactive partners still read back
                ' here. The setter, by contrast, only finds partners whose Active flag is nonzero.
                Return Me.Session.Connections.ReturnValue(Cmd, "PartnerID") & ""
            End Get
            Set(ByVal Value As String)
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDPartner FROM tbEDIPartner WHERE PartnerID = @PartnerID AND Active <> 0")
                    Cmd.Parameters.Add("PartnerID", SqlDbType.VarChar).Value = Value
                    ' No not-found check is made: whatever the lookup yields, after
                    ' DBGUIDToString, is stored. TaxCode and PaymentMethod, by contrast, raise a
                    ' warning for an unknown name.
                    m_CustomerInfoRow.GUIDPartner = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDPartner"))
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
                ' In multicurrency companies, choosing a known branch first switches the customer
                ' to that branch's currency through the GUIDCurrency setter. That switch may throw
                ' if documents reference the customer. The branch is stored only afterwards,
                ' because the currency setter clears it. Example: choosing a branch in another
                ' currency for a customer with orders throws and leaves both fields unchanged.
                If m_Session.Company.IsMulticurrencyEnabled Then
                    Dim BranchRow As DataRow = m_Session.Company.GetBranchRowFromGUIDBranch(Value)
                    If BranchRow IsNot Nothing Then
                        GUIDCurrency = DefaultIfNull(BranchRow("GUIDCurrency"), "")
                    End If
                End If
                m_CustomerInfoRow.GUIDBranch = Value
            End Set
        End Property

        Public Property BranchId As String Implements ACCTivateAppInterfaces.ICustomer.BranchId
            Get
                ' The branch ID is looked up from the stored GUID; concatenating with an empty
                ' string gives a String even when the lookup returns Nothing.
                Return "" & Session.Company.GetBranchIDFromGUIDBranch(m_CustomerInfoRow.GUIDBranch)
            End Get
            Set(value As String)
                Dim BranchGuid As String
                ' An empty ID clears the branch, and an unknown ID raises a warning. The resulting
                ' GUID is applied through GUIDBranch so its currency handling runs.
                If value = "" Then
                    BranchGuid = ""
                Else
                    BranchGuid = "" & DBGUIDToString(Session.Company.GetGUIDBranchFromBranchID(value))
                    If BranchGuid = "" Then
                        Throw New ACCTivateWarningException("Unknown branch ID '" & value & "'")
                    End If
                End If
                GUIDBranch = BranchGuid
            End Set
        End Property

        ' ReferredBy and ReferredByType are confusing. The schema has a field for both GUIDReferredBy and a field for ReferredByType (C, V, O)
        ' At the same time the task says that when you set one, you set "both". In fact, only the GUIDReferred is saved and the 
        Public Property GUIDReferredBy As String Implements ACCTivateAppInterfaces.ICustomer.GUIDReferredBy
            Get
                Return m_CustomerInfoRow.GUIDReferredBy
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDReferredBy = Value
            End Set
        End Property

        Public Property ReferredByType As String
            Get
                Return m_CustomerInfoRow.ReferredByType
            End Get
            Set(Value As String)
                ' Only C, V, O or empty are accepted; anything else throws before the row changes.
                ' This value decides which table ReferredBy searches.
                If Value <> "C" And Value <> "V" And Value <> "O" And Value <> "" Then
                    Throw New ACCTivateException("ReferredByType must be C, V, O, or empty.")
                End If
                m_CustomerInfoRow.ReferredByType = Value
            End Set
        End Property

        Public Property ReferredBy As String Implements ACCTivateAppInterfaces.ICustomer.ReferredBy
            Get
                Dim Cmd As New SqlClient.SqlCommand
                ' C, V and O select the customer full-name view, tbVendor or tbOtherName. Each
                ' query aliases its column to Name so that one read works for all three. Any other
                ' type reads as empty without a query.
                If ReferredByType = "C" Then
                    Cmd.CommandText = "SELECT FullName AS Name FROM CustomerFullName WHERE GUIDCustomer = @GUID"
                ElseIf ReferredByType = "V" Then
                    Cmd.CommandText = "SELECT VendorID AS Name FROM tbVendor WHERE GUIDVendor  = @GUID"
                ElseIf ReferredByType = "O" Then
                    Cmd.CommandText = "SELECT Name FROM tbOtherName WHERE GUIDOtherName = @GUID"
                Else
                    Return ""
                End If
                Cmd.Parameters.Add("GUID", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDReferredBy)
                Return "" & Me.Session.Connections.ReturnValue(Cmd, "Name")
            End Get
            Set(ByVal Value As String)
                ' Setting a non-empty name requires ReferredByType to be C, V or O already,
                ' otherwise it throws, so set the type first. The GUID found is stored without a
                ' not-found check, and the type is not changed here.
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand
                    If ReferredByType = "C" Then
                        Cmd.CommandText = "SELECT GUIDCustomer AS GUID FROM CustomerFullName WHERE FullName = @Name"
                    ElseIf ReferredByType = "V" Then
                        Cmd.CommandText = "SELECT GUIDVendor AS GUID FROM tbVendor WHERE VendorID = @Name"
                    ElseIf ReferredByType = "O" Then
                        Cmd.CommandText = "SELECT GUIDOtherName AS GUID FROM tbOtherName WHERE Name = @Name"
                    Else
                        Throw New ACCTivateException("ReferredByType is unset")
                    End If
                    Cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    m_CustomerInfoRow.GUIDReferredBy = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUID"))
                Else
                    m_CustomerInfoRow.GUIDReferredBy = ""
                End If
            End Set
        End Property

        Public Property GUIDSalesperson As String Implements ACCTivateAppInterfaces.ICustomer.GUIDSalesperson
            Get
                Return m_CustomerRow.GUIDSalesperson
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.GUIDSalesperson = Value
            End Set
        End Property

        Public Property SalespersonId As String Implements ACCTivateAppInterfaces.ICustomer.SalespersonId
            Get
                Dim Cmd As New SqlClient.SqlCommand("SELECT SalespersonID FROM tbSalespersonInfo WHERE GUIDSalesperson = @GUIDSalesperson")
                Cmd.Parameters.Add("GUIDSalesperson", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDSalesperson)
                Return Me.Session.Connections.ReturnValue(Cmd, "SalespersonID").ToString
            End Get
            Set(ByVal Value As String)
                ' As with TradingPartner, the lookup result is stored without a not-found check.
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDSalesperson FROM tbSalespersonInfo WHERE SalespersonID = @SalespersonID")
                    Cmd.Parameters.Add("SalespersonID", SqlDbType.VarChar).Value = Value
                    m_CustomerRow.GUIDSalesperson = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDSalesperson"))
                Else
                    m_CustomerRow.GUIDSalesperson = ""
                End If
            End Set
        End Property

        Public Property GUIDTaxCode As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTaxCode
            Get
                Return m_CustomerRow.GUIDTaxCode
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.GUIDTaxCode = Value
            End Set
        End Property

        Public Property TaxCode As String Implements ACCTivateAppInterfaces.ICustomer.TaxCode
            Get
                Dim Cmd As New SqlClient.SqlCommand("SELECT Name FROM tbTaxCode WHERE GUIDTaxCode = @GUIDTaxCode")
                Cmd.Parameters.Add("GUIDTaxCode", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTaxCode)
                Return Me.Session.Connections.ReturnValue(Cmd, "Name")
            End Get
            Set(ByVal Value As String)
                ' An unknown tax code name raises a warning and leaves the current tax code in
                ' place; an empty name clears it.
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDTaxCode FROM tbTaxCode WHERE Name = @Name")
                    Cmd.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    Dim GuidTaxCode As String = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDTaxCode"))
                    If GuidTaxCode = "" Then
                        Throw New ACCTivateWarningException("Unknown tax code '" & Value & "'")
                    Else
                        m_CustomerRow.GUIDTaxCode = GuidTaxCode
                    End If
                Else
                    m_CustomerRow.GUIDTaxCode = ""
                End If
            End Set
        End Property

        Public Property GUIDCustomerType As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCustomerType
            Get
                Return m_CustomerRow.GUIDCustomerType
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.GUIDCustomerType = Value
            End Set
        End Property

        Public Property CustomerType As String Implements ACCTivateAppInterfaces.ICustomer.CustomerType
            Get
                Dim Cmd As New SqlClient.SqlCommand("SELECT CustomerType FROM tbCustomerTypeInfo WHERE GUIDCustomerType = @GUIDCustomerType")
                Cmd.Parameters.Add("GUIDCustomerType", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDCustomerType)
                Return Me.Session.Connections.ReturnValue(Cmd, "CustomerType")
            End Get
            Set(ByVal Value As String)
                ' Customer type, like terms below, stores the lookup result without a not-found
                ' check, unlike TaxCode.
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDCustomerType FROM tbCustomerTypeInfo WHERE CustomerType = @CustomerType")
                    Cmd.Parameters.Add("CustomerType", SqlDbType.VarChar).Value = Value
                    m_CustomerRow.GUIDCustomerType = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDCustomerType"))
                Else
                    m_CustomerRow.GUIDCustomerType = ""
                End If
            End Set
        End Property

        Public Property GUIDTerms As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTerms
            Get
                Return m_CustomerRow.GUIDTerms
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.GUIDTerms = Value
            End Set
        End Property

        Public Property TermsCode As String Implements ACCTivateAppInterfaces.ICustomer.TermsCode
            Get
                Dim Cmd As New SqlClient.SqlCommand("SELECT TermsCode FROM tbTermsCode WHERE GUIDTerms = @GUIDTerms")
                Cmd.Parameters.Add("GUIDTerms", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTerms)
                Return Me.Session.Connections.ReturnValue(Cmd, "TermsCode").ToString
            End Get
            Set(ByVal Value As String)
                If Value <> "" Then
                    Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDTerms FROM tbTermsCode WHERE TermsCode = @TermsCode")
                    Cmd.Parameters.Add("TermsCode", SqlDbType.VarChar).Value = Value
                    m_CustomerRow.GUIDTerms = "" & DBGUIDToString(Me.Session.Connections.ReturnValue(Cmd, "GUIDTerms"))
                Else
                    m_CustomerRow.GUIDTerms = ""
                End If
            End Set
        End Property

#End Region

#Region "Helper functions"
        Public Shared Sub SplitCustomerID(CustomerID As String, ByRef ParentID As String, ByRef ChildID As String)
            ' InStrRev finds the last colon, so only the final segment becomes the child. Example:
            ' "A:B:C" gives ParentID "A:B" and ChildID "C". "C" gives ParentID "" and ChildID "C".
            ' ":C" also gives ParentID "" and ChildID "C".
            Dim LastColon As Integer = InStrRev(CustomerID, ":")
            If LastColon > 0 Then
                ParentID = Mid(CustomerID, 1, LastColon - 1)
                ChildID = Mid(CustomerID, LastColon + 1)
            Else
                ParentID = ""
                ChildID = CustomerID
            End If
        End Sub
        Public Shared Function GetGUIDCustomerFromCustomerID(ByVal Session As Session, ByVal FullCustomerID As String, Optional ByRef OutCustomerID As String = "", Optional ByRef ShortCustomerID As String = "") As Object
            Dim Cmd As New SqlClient.SqlCommand
            Dim ParentID As String = ""
            Dim ChildID As String = ""
            Dim ReturnVal As Object
            Dim Reader As SqlClient.SqlDataReader
            SplitCustomerID(FullCustomerID, ParentID, ChildID)
            ' A colon switches the lookup to matching FullName in the Customer view. Without one,
            ' the CustId must be unique in tbCustomer, so duplicate IDs return Nothing. The
            ' command runs on the session's ADO.NET connection and inside its current transaction,
            ' if one is open.
            If FullCustomerID.Contains(":") Then
                Cmd.CommandText = "Select GUIDCustomer, CustId From Customer Where FullName=@CustomerID"
            Else
                Cmd.CommandText = "Select GUIDCustomer, CustId From tbCustomer cust Where CustId = @CustomerID AND (SELECT Count(*) FROM tbCustomer Where CustId = cust.CustId) = 1"
            End If
            Cmd.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & FullCustomerID
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            Reader = Cmd.ExecuteReader
            Try
                If Reader.Read Then
                    ' Example: "ACME:East" matching a row whose CustId is "East" gives
                    ' OutCustomerID "ACME:East" and ShortCustomerID "East". On no match, both
                    ' outputs are set empty and Nothing is returned.
                    OutCustomerID = IIf(ParentID <> "", ParentID & ":", "") & Reader("CustId")
                    ShortCustomerID = "" & Reader("CustId")
                    ReturnVal = NothingIfNull(Reader("GUIDCustomer"))
                Else
                    OutCustomerID = ""
                    ShortCustomerID = ""
                    ReturnVal = Nothing
                End If
            Finally
                ' The reader is disposed in Finally, so it is released even if reading throws.
                If Reader IsNot Nothing Then
                    Reader.Dispose()
                End If
            End Try
            Return ReturnVal
        End Function
        Public Shared Function GetCustomerIDFromID(ByVal Session As Session, ByVal CustomerID As String) As String
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = "Select CustId From Customer Where CustId=@CustomerID"
            Cmd.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerID
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            ' ExecuteScalar gives Nothing when no row matches, and concatenating with an empty
            ' string turns that into "". The result is therefore the stored CustId or an empty
            ' string.
            Dim ReturnVal As Object = Cmd.ExecuteScalar()
            Return "" & ReturnVal
        End Function
        Public Shared Function GetCustomerIDFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Object) As String
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = "Select CustId From tbCustomer Where GUIDCustomer=@GUIDCustomer"
            ' GUIDCustomer is bound as a uniqueidentifier, so it must be a Guid or a value
            ' SqlClient can convert to one.
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            Dim ReturnVal As Object = Cmd.ExecuteScalar()
            Return NothingIfNull(ReturnVal)
        End Function
        ''' <summary>
        ''' Get GuidLocation for the ship by customer id
        ''' </summary>
        ''' <param name="Session">ACCTivate Session object</param>
        ''' <param name="CustomerID">The ID of the customer</param>
        ''' <param name="LocationID">The ship to location id</param>
        ''' <returns>The GuidLocation or nothing if not found</returns>
        Public Shared Function GetGUIDLocationFromCustomerIDAndLocationID(Session As Session, CustomerID As String, LocationID As String) As Object
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = "Select GUIDLocation From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
            ' The customer ID is resolved first. When it does not resolve, DBNull is bound; since
            ' GUIDCustomer = NULL is never true under standard SQL null comparison, no location is
            ' found.
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = If(GetGUIDCustomerFromCustomerID(Session, CustomerID), DBNull.Value)
            Cmd.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            Dim ReturnVal As Object = Cmd.ExecuteScalar()
            Return NothingIfNull(ReturnVal)
        End Function
        ''' <summary>
        ''' Get GuidLocation for the ship by customer guid
        ''' </summary>
        ''' <param name="Session">ACCTivate Session object</param>
        ''' <param name="GUIDCustomer">The guid of the customer</param>
        ''' <param name="LocationID">The ship to location id</param>
        ''' <returns>The GuidLocation or nothing if not found</returns>
        Public Shared Function GetGUIDLocationFromGUIDCustomerAndLocationID(Session As Session, GUIDCustomer As Object, LocationID As String) As Object
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = "Select GUIDLocation From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
            ' Unlike the ID-based overload, this one takes the customer GUID directly and skips
            ' the customer lookup.
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDCustomer)
            Cmd.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            Dim ReturnVal As Object = Cmd.ExecuteScalar()
            Return NothingIfNull(ReturnVal)
        End Function
        Public Shared Function GetLocationIDFromGUIDCustomerAndGUIDLocation(ByVal Session As Session, ByVal GUIDCustomer As Object, ByVal GUIDLocation As Object) As String
            Dim Cmd As New SqlClient.SqlCommand
            ' Both GUIDs must match, so a location GUID that belongs to another customer returns
            ' no LocationID.
            Cmd.CommandText = "Select LocationID From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And GUIDLocation=@GUIDLocation"
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            Cmd.Parameters.Add("@GUIDLocation", SqlDbType.UniqueIdentifier).Value = GUIDLocation
            Cmd.Connection = Session.Connections.ConnectionADODotNet
            Cmd.Transaction = Session.Connections.TransactionADODotNet
            Dim ReturnVal As Object = Cmd.ExecuteScalar()
            Return NothingIfNull(ReturnVal)
        End Function
        ''' <summary>
        ''' Open the tbCustomerInfo record in an ADODB.Recordset.
        ''' </summary>
        ''' <param name="Session">The Session object</param>
        ''' <param name="GUIDCustomer">The GUID of the customer</param>
        ''' <returns>A read-only recordset with the record or no rows if it does not exist</returns>
        <CLSCompliant(False)>
        Public Shared Function GetCustomerInfoRSFromGUIDCustomer(Session As Session, GUIDCustomer As Guid) As Recordset
            Dim Cmd As New Command
            Cmd.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=?"
            ' ADO receives the GUID as a string in braces for the adGUID parameter. The returned
            ' recordset is static, client-side and read-only, and the caller owns it.
            Cmd.Parameters.Append(Cmd.CreateParameter("GUIDCustomer", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, , "{" & GUIDCustomer.ToString & "}"))
            Return Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
        End Function
        Public Shared Function GetCustomerInfoDataSetFromGUIDCustomer(Session As Session, GUIDCustomer As Guid) As DataSet
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=@GUIDCustomer"
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            ' Runs the same query through SqlClient and returns the rows in a DataSet, with
            ' "CustomerInfo" as the table name argument.
            Dim ReturnDS As DataSet = Session.Connections.ReturnDataSet(Cmd, "CustomerInfo")
            Return ReturnDS
        End Function

#End Region
        Public Shared Function GetCustomerCreditStatus(ByVal Session As Session, ByVal IDCustomer As String, ByVal Extra As Decimal, ByVal GUIDOrderToIgnore As String) As ACCTivateAppInterfaces.CreditStatus
            ' Asks the database function fnCustomerHoldStatus for the customer's status, passing
            ' Extra through. IDCustomer must be a GUID string or New Guid throws, and an empty
            ' GUIDOrderToIgnore is bound as DBNull. The integer result is returned as the
            ' CreditStatus enum; if no row comes back, UnknownCustomer is returned.
            Dim Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT dbo.fnCustomerHoldStatus(@ID,@Extra,@GUIDOrderToIgnore) AS CreditStatus", Session.Connections.ConnectionADODotNet)
            Dim Reader As SqlClient.SqlDataReader
            Using Cmd
                Cmd.Parameters.AddWithValue("@ID", New Guid(IDCustomer))
                Cmd.Parameters.AddWithValue("@Extra", Extra)
                Cmd.Parameters.AddWithValue("@GUIDOrderToIgnore", If(Not String.IsNullOrEmpty(GUIDOrderToIgnore), New Guid(GUIDOrderToIgnore), DBNull.Value))
                Reader = Cmd.ExecuteReader
                Using Reader
                    If Reader.Read() Then
                        Return Reader.GetInt32(0)
                    End If
                End Using
            End Using
            Return ACCTivateAppInterfaces.CreditStatus.UnknownCustomer
        End Function

        Public Shared Function CreateUniqueCustomerID(ByVal Session As Session, ByVal CustomerID As String) As String
            ' IDs are capped at 41 characters. While a Customer row already has NewID, a space and
            ' a counter starting at 2 are appended to the original, which is trimmed so the total
            ' stays at 41. Example: if "ACME" is taken, "ACME 2" is tried, then "ACME 3". A taken
            ' 41-character ID becomes its first 39 characters plus " 2". The nonzero row count
            ' drives the loop.
            Dim NewID As String = Left(CustomerID, 41)
            Dim x As Integer = 1
            Do While Session.Connections.ReturnDataTable("SELECT CustId FROM Customer WHERE CustId = '" & PrepLIKEString(NewID) & "'", "Customer").Rows.Count
                x += 1
                NewID = " " & x
                NewID = Left(CustomerID, 41 - Len(NewID)) & NewID
            Loop
            Return NewID
        End Function

        Private Function ICustomer_CreateUniqueCustomerID(CustomerID As String) As String Implements ACCTivateAppInterfaces.ICustomer.CreateUniqueCustomerID
            ' Interface form that supplies this customer's session to the shared method.
            Return Customer.CreateUniqueCustomerID(Me.m_Session, CustomerID)
        End Function

        Public Property GUIDTemplate As String
            Get
                Return m_CustomerInfoRow.GUIDTemplate
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDTemplate = Value
            End Set
        End Property

        Public Property TemplateID As String
            Get
                ' An empty template GUID reads as empty without querying tbImport.
                If m_CustomerInfoRow.GUIDTemplate = "" Then
                    Return ""
                Else
                    Return Session.Connections.ReturnValue("SELECT TemplateID FROM tbImport WHERE GUIDTemplate = '" & PrepLIKEString(m_CustomerInfoRow.GUIDTemplate) & "'", "TemplateID")
                End If
            End Get
            Set(ByVal Value As String)
                ' An empty ID clears the template, and an unknown template ID raises a warning.
                If Value = "" Then
                    m_CustomerInfoRow.GUIDTemplate = ""
                Else
                    Dim GuidTemplate As String = "" & DBGUIDToString(Session.Connections.ReturnValue("SELECT GUIDTemplate FROM tbImport WHERE TemplateID = '" & PrepLIKEString(Value) & "'", "GUIDTemplate"))
                    If GuidTemplate = "" Then
                        Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                    Else
                        m_CustomerInfoRow.GUIDTemplate = GuidTemplate
                    End If
                End If
            End Set
        End Property

        Public Property WebCustomerID As String Implements ACCTivateAppInterfaces.ICustomer.WebCustomerID
            Get
                Return m_CustomerInfoRow.WebCustomerID
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.WebCustomerID = Value
            End Set
        End Property

#Region "Private data"
        ' Data tables
        Private m_CustomerRow As Tables.tbCustomerDataRow
        ''' <summary>
        ''' The info row, paired with m_CustomerRow through GUIDCustomer.
        ''' </summary>
        Private m_CustomerInfoRow As Tables.tbCustomerInfoDataRow
        ''' <summary>
        ''' Tables holding the rows behind the ship-to and contact objects; the table properties
        ''' return them as they are.
        ''' </summary>
        Private m_CustomerShipToTable As DataTable
        Private m_CustomerShipToInfoTable As DataTable
        Private m_CustomerContactTable As DataTable
        '' Items that were added as shipTos
        Private WithEvents m_CustomerShipTos As ObjectModel.ObservableCollection(Of CustomerShipTo)
        ''' <summary>
        ''' Deferred LINQ view over m_CustomerShipTos that leaves out ship-tos marked as deleted. It
        ''' is assigned once in each constructor.
        ''' </summary>
        Private m_CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)

        '' Items that were added as contacts
        Private m_CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
        Private m_CurrentCustomerContacts As IEnumerable(Of CustomerContact)

        ' Session object
        Private m_Session As Session
        Private m_JITSync As Boolean
        ''' <summary>
        ''' m_CanCreateCustomer is False only when Intacct IDs are used without JIT sync.
        ''' GenerateUpdateStatements checks it for customers not yet in the database.
        ''' </summary>
        Private m_UseIntacctCustIDs As Boolean, m_CanCreateCustomer As Boolean
        ''' <summary>
        ''' Set only through the Log property, and exposed to IBusinessLogicObject read-only.
        ''' </summary>
        Private m_Log As DataExchange.Log

#End Region

#Region "Private methods"
        ''' <summary>
        ''' Because m_CustomerShipTos is declared WithEvents, this handler follows the collection.
        ''' Removed items lose their PropertyChanged subscription and added items gain one, so only
        ''' ship-tos currently in the collection drive the default rule.
        ''' </summary>
        Private Sub m_CustomerShipTos_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles m_CustomerShipTos.CollectionChanged
            If e.OldItems IsNot Nothing Then
                For Each artItem As ComponentModel.INotifyPropertyChanged In e.OldItems
                    RemoveHandler artItem.PropertyChanged, AddressOf ShipTo_PropertyChanged
                Next
            End If

            If e.NewItems IsNot Nothing Then
                For Each artItem As ComponentModel.INotifyPropertyChanged In e.NewItems
                    AddHandler artItem.PropertyChanged, AddressOf ShipTo_PropertyChanged
                Next
            End If
        End Sub

        ''' <summary>
        ''' Keeps a single default: when a ship-to's Default becomes True, every other ship-to is
        ''' set to False. Those assignments raise PropertyChanged again with Default False, which
        ''' does nothing, so there is no loop. Example: making ship-to B the default while A is the
        ''' default leaves only B. Setting the only default to False leaves no default.
        ''' </summary>
        Private Sub ShipTo_PropertyChanged(ByVal Sender As Object, ByVal E As System.ComponentModel.PropertyChangedEventArgs)
            If TypeOf Sender Is CustomerShipTo Then
                Dim Line As CustomerShipTo = Sender
                Select Case E.PropertyName
                    Case "Default"
                        If Line.Default = True Then
                            For Each CS In m_CustomerShipTos
                                If CS IsNot Line Then
                                    CS.Default = False
                                End If
                            Next
                        End If
                End Select
            End If
        End Sub
#End Region

#Region "IBusinessLogicObject Public Properties"
        ''' <summary>
        ''' Settable log for callers. The IBusinessLogicObject members below expose Log and Session
        ''' read-only.
        ''' </summary>
        Public Property Log As DataExchange.Log
            Get
                Return m_Log
            End Get
            Set(value As DataExchange.Log)
                m_Log = value
            End Set
        End Property

        Private ReadOnly Property IBusinessLogicObject_Log As DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return Log
            End Get
        End Property

        Private ReadOnly Property IBusinessLogicObject_Session As Session Implements IBusinessLogicObject.Session
            Get
                Return Session
            End Get
        End Property
#End Region

    End Class

End Namespace
