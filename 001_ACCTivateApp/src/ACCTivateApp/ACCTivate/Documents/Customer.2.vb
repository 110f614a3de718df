' Keeps one customer as a main row, an info row sharing its GUID, and tables of ship-to,
' ship-to-info and contact rows, with CustomerShipTo and CustomerContact objects wrapping the
' child rows. The first constructor builds a new customer from company and user defaults plus one
' default ship-to. The other constructors wrap rows that LoadByGUIDCustomer reads from the
' database. Most properties read or write those rows directly; the name-based properties look up
' the GUID for a name with a query and store the GUID. Update collects statements from the rows
' and children and runs them inside one transaction, and the shared functions offer lookups and
' checks that need no loaded customer.
Imports ADODB
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
''' <summary>
''' Both interfaces are partly met by private members that forward to the public properties, so
''' ICustomer callers reach the same row values through the Set… methods.
''' </summary>
Public Class Customer
    Implements IBusinessLogicObject
    Implements ICustomer

    ''' <summary>
    ''' Builds an unsaved customer. m_Session must be assigned before any property setter runs,
    ''' because the setters for currency, branch and tax code read company options through it.
    ''' </summary>
    Public Sub New(ByVal Session As Session)
        m_Session = Session 'set first as is used by other properties
        m_CustomerRow = New Tables.tbCustomerDataRow 'creates from scratch all NEW fields prebuilt based on defaults
        ' Company custom columns are added to the fresh row's table with an empty second argument.
        ' SetProperty later checks CustomerTable.Columns, which is this same table.
        m_Session.Company.AddCustomFields(m_CustomerRow.DataRow.Table, "")
        ' The GUID is made on the client, so the info row and the child objects can be keyed to
        ' this customer before anything is written.
        m_CustomerRow.GUIDCustomer = Common.GetGUID
        m_CustomerInfoRow = New Tables.tbCustomerInfoDataRow

        m_Session.Company.AddCustomFields(m_CustomerInfoRow.DataRow.Table, "")
        ' The info row is linked one-to-one to the customer by copying the same GUID, not by
        ' generating a second one.
        m_CustomerInfoRow.GUIDCustomer = m_CustomerRow.GUIDCustomer

        'setting these to True on a new customer so they will default to active when customer is created
        m_CustomerRow.Status = True
        ' Created and updated stamps start out equal: same logon ID and the current time, read
        ' twice by Now.
        m_CustomerRow.CreatedBy = Session.User.LogonID
        m_CustomerRow.CreatedDate = Now
        m_CustomerRow.UpdatedBy = Session.User.LogonID
        m_CustomerRow.UpdatedDate = Now

        'based on user/company options, add defaults to new customer fields that can be overridden
        'set these based on prev cust option/company options
        Dim strSQL, strLocation As String, newShipTo As CustomerShipTo
        ' Assigned through the GUIDTerms property, which stores the option string as it is with no
        ' lookup or check.
        GUIDTerms = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTermsCode")
        ' Goes through the GUIDCurrency setter. The GUID is new, so AllowCurrencyChange counts
        ' zero linked rows and permits the change. As a side effect the setter clears the info
        ' row's GUIDBranch, which is why the branch default is applied afterwards.
        If m_Session.Company.IsMulticurrencyEnabled Then GUIDCurrency = CStr(m_Session.Company.GUIDHomeCurrency.ToString)
        GUIDCustomerType = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerType")
        ' Only one of the two tax defaults is applied. GUIDTaxCode throws NotImplementedException
        ' in VAT companies, so VAT companies get the tax-included flag instead.
        If m_Session.Company.IsVAT = True Then
            TaxIncluded = m_Session.Company.GetOptionBool("CustomerInfo", "DefaultTaxIncluded")
        Else
            GUIDTaxCode = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCode")
        End If
        If m_Session.User.RestrictBySalesperson = True Then
            ' The logon ID is spliced into the SQL after passing through PrepLIKEString.
            strSQL = "SELECT GUIDSalesperson FROM tbAccess WHERE ID = '" & PrepLIKEString(m_Session.User.LogonID) & "'"
            ' A missing tbAccess row or a null GUIDSalesperson leaves the salesperson as "".
            GUIDSalesperson = DefaultIfNull(Session.Connections.ReturnValue(strSQL, Nothing), "")
        End If
        ' Must come after the currency default. In a multicurrency company the GUIDBranch setter
        ' may overwrite GUIDCurrency from the branch row, and that in turn blanks the branch
        ' before this value is stored.
        GUIDBranch = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultBranchID")

        'create/add an empty shipto (sms-150)
        m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
        ' LINQ queries are deferred, so this query runs again on every enumeration against the
        ' live collection. Ship-tos added or marked deleted later show up or disappear without
        ' rebuilding it.
        m_CurrentCustomerShipTos = From cs In m_CustomerShipTos Where Not cs.MarkedAsDeleted
        m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
        m_CurrentCustomerContacts = From cc In m_CustomerContacts Where Not cc.MarkedAsDeleted
        ' A new customer starts with empty child tables from the typed row classes. The same
        ' fields hold the loaded tables in the other constructor.
        m_CustomerShipToTable = Tables.tbCustomerShipDataRow.NewTable(Session)
        m_CustomerShipToInfoTable = Tables.tbCustomerShipToInfoDataRow.NewTable(Session)
        m_CustomerContactTable = Tables.tbCustomerContactDataRow.NewTable(Session)
        ' The customer always starts with exactly one ship-to, created after the tables above are
        ' in place and given this customer as its owner.
        newShipTo = New CustomerShipTo(Me)
        strLocation = Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerLocationID")
        ' With no company default location, "Main" is used, so LocationID is never blank here;
        ' LocationName copies it on the next line.
        If strLocation = "" Then strLocation = "Main"
        newShipTo.LocationID = strLocation
        newShipTo.LocationName = newShipTo.LocationID
        ' Default is set before the Add. The ship-to is not yet hooked to ShipTo_PropertyChanged
        ' at this point, and there are no other ship-tos to clear anyway.
        newShipTo.Default = True
        ' Adding raises CollectionChanged, which attaches ShipTo_PropertyChanged to this ship-to.
        ' Later Default changes on it then clear the flag on the others.
        m_CustomerShipTos.Add(newShipTo)
    End Sub
    ''' <summary>
    ''' Callers should use this rather than constructing a CustomerShipTo themselves. Only members
    ''' of m_CustomerShipTos get the Default handler and are included by GenerateUpdateStatements.
    ''' </summary>
    Public Function CreateCustomerShipTo() As CustomerShipTo
        Dim cs As New CustomerShipTo(Me)
        m_CustomerShipTos.Add(cs)
        Return cs
    End Function
    ''' <summary>
    ''' Contacts added here are written out by GenerateUpdateStatements. m_CustomerContacts is not
    ''' declared WithEvents, so no property handler is attached.
    ''' </summary>
    Public Function CreateCustomerContact() As CustomerContact
        Dim cc As New CustomerContact(Me)
        m_CustomerContacts.Add(cc)
        Return cc
    End Function
    ''' <summary>
    ''' Linear scan with a current-culture, case-insensitive comparison. It returns the first match,
    ''' or Nothing when none matches; for example "main" finds a ship-to whose LocationID is "Main".
    ''' The scan covers the full collection, so ship-tos marked as deleted can still be returned.
    ''' </summary>
    Public Function FindShipTo(ByVal LocationID As String) As CustomerShipTo
        For Each shipTo As CustomerShipTo In m_CustomerShipTos
            If String.Equals(shipTo.LocationID, LocationID, StringComparison.CurrentCultureIgnoreCase) Then Return shipTo
        Next
        Return Nothing
    End Function
#Region "Constructor used when loading existing customer"
    ''' <summary>
    ''' Wraps the plain DataRows in the typed row classes and hands off to the overload below, which
    ''' does the work.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal CustomerRow As DataRow, ByVal CustomerInfoRow As Data.DataRow, ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
        Me.New(Session, New Tables.tbCustomerDataRow(CustomerRow), New Tables.tbCustomerInfoDataRow(CustomerInfoRow), CustomerShipTos, CustomerShipToInfos, CustomerContacts)
    End Sub
    ''' <summary>
    ''' Builds a customer around rows that are already loaded. Each ship-to row is paired with its
    ''' ship-to-info row, and one is created if it is missing, so every CustomerShipTo has an info
    ''' row to work with.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal CustomerRow As Tables.tbCustomerDataRow, ByVal CustomerInfoRow As Tables.tbCustomerInfoDataRow, ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
        ' A view sorted on GUIDLocation lets Find look up a location by key instead of scanning
        ' CustomerShipToInfos for every ship-to.
        Dim customerShipToInfoDataView As DataView = New DataView(CustomerShipToInfos, "", "GUIDLocation", DataViewRowState.CurrentRows)
        m_Session = Session
        m_CustomerRow = CustomerRow
        m_CustomerInfoRow = CustomerInfoRow
        m_CustomerShipToTable = CustomerShipTos
        m_CustomerShipToInfoTable = CustomerShipToInfos
        m_CustomerContactTable = CustomerContacts
        m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
        Dim customerShipToInfoRow As DataRow
        For Each row As DataRow In CustomerShipTos.Rows
            ' Find returns the position within the sorted view, or -1 when no info row carries
            ' that GUIDLocation.
            Dim recordNumber As Integer = customerShipToInfoDataView.Find(row("GUIDLocation"))
            If recordNumber < 0 Then
                ' A missing info row is made in memory with only its GUIDLocation set and added to
                ' the table, so it is included with the other info rows; the view picks it up as
                ' well.
                customerShipToInfoRow = CustomerShipToInfos.NewRow
                customerShipToInfoRow("GUIDLocation") = row("GUIDLocation")
                CustomerShipToInfos.Rows.Add(customerShipToInfoRow)
            Else
                ' The view index is turned back into the underlying DataRow, which is the object
                ' the ship-to edits.
                customerShipToInfoRow = customerShipToInfoDataView.Item(recordNumber).Row
            End If
            ' Adding each ship-to raises CollectionChanged, so loaded ship-tos get the same
            ' Default handler as new ones.
            m_CustomerShipTos.Add(New CustomerShipTo(Me, row, customerShipToInfoRow))
        Next
        m_CurrentCustomerShipTos = From cs In m_CustomerShipTos Where Not cs.MarkedAsDeleted
        m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
        ' Contacts need no second table; each contact row becomes one CustomerContact, in table
        ' order.
        For Each row As DataRow In CustomerContacts.Rows
            m_CustomerContacts.Add(New CustomerContact(Me, row))
        Next
        m_CurrentCustomerContacts = From cc In m_CustomerContacts Where Not cc.MarkedAsDeleted
    End Sub
#End Region

    ''' <summary>
    ''' Sets a value by property name, for import-style callers. A Nothing value is ignored
    ''' outright.
    ''' </summary>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, Optional ByVal Converter As ACCTivate.DataExchange.IConvert = Nothing)
        If Value Is Nothing Then Exit Sub
        Dim [Chrome] As DataColumn
        ' The column is looked up in the customer table first and then in the info table, so a
        ' name present in both resolves to the customer column. A name in neither is passed on
        ' with a Nothing column.
        If CustomerTable.Columns.Contains(PropertyName) Then
            Chrome = CustomerTable.Columns(PropertyName)
        ElseIf CustomerInfoTable.Columns.Contains(PropertyName) Then
            Chrome = CustomerInfoTable.Columns(PropertyName)
        Else
            Chrome = Nothing
        End If
        ACCTivate.Common.SetProperty(Me, PropertyName, Value, Chrome, Converter)
    End Sub
    ''' <summary>
    ''' WithEvents is what lets m_CustomerShipTos_CollectionChanged bind with a Handles clause.
    ''' </summary>
    Private WithEvents m_CustomerShipTos As ObjectModel.ObservableCollection(Of CustomerShipTo)
    Public ReadOnly Property CustomerShipTos As ObjectModel.ObservableCollection(Of CustomerShipTo)
        Get
            Return m_CustomerShipTos
        End Get
    End Property
    Private m_CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
    Public ReadOnly Property CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
        Get
            Return m_CurrentCustomerShipTos
        End Get
    End Property
    Private m_CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
    Public ReadOnly Property CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
        Get
            Return m_CustomerContacts
        End Get
    End Property
    Private m_CurrentCustomerContacts As IEnumerable(Of CustomerContact)
    Public ReadOnly Property CurrentCustomerContacts As IEnumerable(Of CustomerContact)
        Get
            Return m_CurrentCustomerContacts
        End Get
    End Property
    ''' <summary>
    ''' Not stored separately: this is the table the customer row belongs to. For a new customer it
    ''' is the table the custom fields were added to.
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
    Private m_CustomerShipToTable As DataTable
    Public ReadOnly Property CustomerShipToTable As DataTable
        Get
            Return m_CustomerShipToTable
        End Get
    End Property
    Private m_CustomerShipToInfoTable As DataTable
    Public ReadOnly Property CustomerShipToInfoTable As DataTable
        Get
            Return m_CustomerShipToInfoTable
        End Get
    End Property
    Private m_CustomerContactTable As DataTable
    Public ReadOnly Property CustomerContactTable As DataTable
        Get
            Return m_CustomerContactTable
        End Get
    End Property
    ''' <summary>
    ''' The primary key of a customer is its GUID, so this is only another name for
    ''' LoadByGUIDCustomer.
    ''' </summary>
    Public Shared Function LoadByPK(ByVal Session As Session, ByVal CustomerPK As String) As Customer
        Return LoadByGUIDCustomer(Session, CustomerPK)
    End Function
    Public Shared Function LoadByCustomerID(ByVal Session As Session, ByVal CustomerID As String) As Customer
        ' An unknown or ambiguous customer ID resolves to "". LoadByGUIDCustomer then throws its
        ' empty-GUID exception, not a "not found" message.
        Return LoadByGUIDCustomer(Session, DefaultIfNull(DBGUIDToString(Customer.GetGUIDCustomerFromCustomerID(Session, CustomerID)), ""))
    End Function
    ''' <summary>
    ''' Loads the customer row, its info row, its ship-tos with their info rows, and its contacts,
    ''' then builds a Customer from them. It throws ACCTivateException for an empty GUID or when no
    ''' customer row exists.
    ''' </summary>
    Public Shared Function LoadByGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As String) As Customer
        If GUIDCustomer = "" Then Throw New ACCTivateException("Cannot load customer if GUID is null")
        Dim row As Tables.tbCustomerDataRow
        row = Tables.tbCustomerDataRow.OpenByGUIDCustomer(Session.Connections, GUIDCustomer)
        If row Is Nothing Then Throw New ACCTivateException("Customer identified by GUID '" & GUIDCustomer & "' is not found in database")
        Dim CustomerInfodt As DataTable = ACCTivateApp.ACCTivate.Tables.tbCustomerInfoDataRow.OpenDataTableByGUIDCustomer(Session.Connections, "*", row.GUIDCustomer)
        ' When the info row is missing it is created in memory holding only GUIDCustomer, so
        ' callers always get a usable info row. Later statements decide whether that row is
        ' inserted.
        If CustomerInfodt.Rows.Count = 0 Then
            Dim newRow As DataRow = CustomerInfodt.NewRow
            newRow("GUIDCustomer") = Common.StringToDBGUID(GUIDCustomer)
            CustomerInfodt.Rows.Add(newRow)
        End If
        ' Only the first info row is used if the query returns more than one.
        Dim infoRow As New Tables.tbCustomerInfoDataRow(CustomerInfodt.Rows(0))
        ' Single quotes are doubled because the GUID is embedded as a SQL string literal in the
        ' three queries below. For example, O'x becomes O''x.
        Dim quotedGUIDCustomer As String = Replace(GUIDCustomer, "'", "''")
        Dim CustomerShipTodt As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShip WHERE GUIDCustomer = '" & quotedGUIDCustomer & "'", "tbCustomerShipTo", False)
        ' The subquery limits ship-to-info rows to locations belonging to this customer, matching
        ' the pairing done by GUIDLocation in the constructor.
        Dim CustomerShipToInfodt As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerShipToInfo WHERE GUIDLocation IN (SELECT GUIDLocation FROM tbCustomerShip WHERE GUIDCustomer = '" & quotedGUIDCustomer & "')", "tbCustomerShipToInfo", False)
        Dim CustomerContactdt As DataTable = Session.Connections.ReturnDataTable("SELECT * FROM tbCustomerContact WHERE GUIDCustomer = '" & quotedGUIDCustomer & "'", "tbCustomerContact", False)
        Return New Customer(Session, row, infoRow, CustomerShipTodt, CustomerShipToInfodt, CustomerContactdt)
    End Function
    Private m_Session As Session
    Public Property Session As Session
        Get
            Return m_Session
        End Get
        Set(ByVal value As Session)
            m_Session = value
        End Set
    End Property
    Private m_CustomerRow As Tables.tbCustomerDataRow
    'Retured Tables.tbCustomerDataRow not a DataRow to expose additional properties
    'Warning: this could be risky for the future if trying to replace columns, as that will then impact code that references it
    Public ReadOnly Property CustomerRow As Tables.tbCustomerDataRow
        Get
            Return m_CustomerRow
        End Get
    End Property
    Private m_CustomerInfoRow As Tables.tbCustomerInfoDataRow
    Public ReadOnly Property CustomerInfoRow As Tables.tbCustomerInfoDataRow
        Get
            Return m_CustomerInfoRow
        End Get
    End Property
    ''' <summary>
    ''' Marks the customer row, the info row and every ship-to currently in the collection. The
    ''' effect on the database comes through the later statement generation.
    ''' </summary>
    Public Sub Delete()
        m_CustomerRow.MarkAsDeleted()
        m_CustomerInfoRow.MarkAsDeleted()
        For Each s As CustomerShipTo In m_CustomerShipTos
            s.Delete()
        Next
    End Sub
    ''' <summary>
    ''' Reflects only the main customer row, not the info row or any child.
    ''' </summary>
    Public ReadOnly Property MarkedAsDeleted As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
        Get
            Return m_CustomerRow.MarkedAsDeleted()
        End Get
    End Property
    Public ReadOnly Property InDatabase As Boolean Implements IBusinessLogicObject.InDatabase
        Get
            Return m_CustomerRow.InDatabase()
        End Get
    End Property
    ''' <summary>
    ''' Statements are appended in a fixed order: customer row, info row, then each ship-to and each
    ''' contact in collection order. Overrides that add statements should keep the parent rows
    ''' first.
    ''' </summary>
    Public Overridable Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
        Statements.Add(m_CustomerRow.GenerateUpdateStatement(True))
        Statements.Add(m_CustomerInfoRow.GenerateUpdateStatement(True))
        For Each cs As CustomerShipTo In m_CustomerShipTos
            cs.GenerateUpdateStatements(Statements)
        Next
        For Each cc As CustomerContact In m_CustomerContacts
            cc.GenerateUpdateStatements(Statements)
        Next
    End Sub
    Public Overridable Sub Update() Implements IBusinessLogicObject.Update
        Update(False)
    End Sub
    ''' <summary>
    ''' All statements are generated before the transaction opens. They then run on the session's
    ''' connection, and the transaction is committed inside the Using. An exception from
    ''' ExecuteADODotNetCommands skips the Commit, and the Using disposes the transaction.
    ''' </summary>
    Public Overridable Sub Update(ByVal DisableJITSync As Boolean) Implements IBusinessLogicObject.Update
        Dim commands As New ArrayList
        GenerateUpdateStatements(commands)
        Using tx As Transaction = m_Session.Connections.BeginTransaction
            Dim success As Boolean = True
            Me.Session.Connections.ExecuteADODotNetCommands(commands, False)
            If success Then tx.Commit()
        End Using
    End Sub
    Public ReadOnly Property GUIDCustomer As String ' sms-86 stays public
        Get
            Return m_CustomerRow.GUIDCustomer
        End Get
    End Property
    ''' <summary>
    ''' Accepts either a short ID or a "parent:child" ID.
    ''' </summary>
    Public Property CustId As String Implements ICustomer.CustId
        Get
            Return m_CustomerRow.CustId
        End Get
        Set(ByVal Value As String)
            Dim parent As String = "", shortID As String = "", GUIDParent As String
            ' The split is at the last colon, so "ACME:EAST" gives parent "ACME" and stored ID
            ' "EAST". With no colon, GUIDParent is left unchanged.
            Customer.SplitCustomerID(Value, parent, shortID)
            If parent <> "" Then
                GUIDParent = DefaultIfNull(DBGUIDToString(Customer.GetGUIDCustomerFromCustomerID(Session, parent)), "")
                ' An unknown or ambiguous parent ID throws before anything is changed, so CustId
                ' keeps its old value.
                If GUIDParent = "" Then Throw New ACCTivateException("Unknown parent customer ID '" & parent & "'")
                m_CustomerRow.GUIDParent = GUIDParent
            End If
            m_CustomerRow.CustId = shortID
        End Set
    End Property
    Public Property CustListID As String Implements ICustomer.CustListID
        Get
            Return m_CustomerRow.CustListID
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.CustListID = Value
        End Set
    End Property
    Public Property Name As String Implements ICustomer.Name
        Get
            Return m_CustomerRow.Name
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Name = Value
        End Set
    End Property
    Public Property CompanyName As String Implements ICustomer.CompanyName
        Get
            Return m_CustomerRow.CompanyName
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.CompanyName = Value
        End Set
    End Property
    Private Property UnimplementedStringProp As String Implements ICustomer.BillingRate
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException
        End Set
    End Property
    Private ReadOnly Property UnimplementedObjectProp As Object Implements ICustomer.ExtraFieldsArray
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Private Sub UnimplementedObjectSet(ByVal value As Object) Implements ICustomer.SetExtraFieldsArray
        Throw New NotImplementedException("This method is not implemented for QuickBooks")
    End Sub
    Private Property UnimplementedIntegerProp As Integer Implements ICustomer.DunningSet
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException
        End Set
    End Property
    ''' <summary>
    ''' A new address object is built on each read, wrapping this customer.
    ''' </summary>
    Public ReadOnly Property SoldToAddress As CustomerSoldToAddress
        Get
            Return New CustomerSoldToAddress(Me)
        End Get
    End Property
    Public Property Address As String
        Get
            Return m_CustomerRow.Address
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Address = Value
        End Set
    End Property
    Public Property Address2 As String
        Get
            Return m_CustomerRow.Address2
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Address2 = Value
        End Set
    End Property
    Public Property Address3 As String
        Get
            Return m_CustomerRow.Address3
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Address3 = Value
        End Set
    End Property
    Public Property Address4 As String
        Get
            Return m_CustomerRow.Address4
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Address4 = Value
        End Set
    End Property
    Public Property City As String
        Get
            Return m_CustomerRow.City
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.City = Value
        End Set
    End Property
    Public Property State As String
        Get
            Return m_CustomerRow.State
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.State = Value
        End Set
    End Property
    Public Property Zip As String
        Get
            Return m_CustomerRow.Zip
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Zip = Value
        End Set
    End Property
    Public Property Country As String
        Get
            Return m_CustomerRow.Country
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Country = Value
        End Set
    End Property
    Public Property Email As String
        Get
            Return m_CustomerRow.Email
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Email = Value
        End Set
    End Property
    Public Property EmailDesc As String
        Get
            Return m_CustomerRow.EmailDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.EmailDesc = Value
        End Set
    End Property
    Public Property Fax As String
        Get
            Return m_CustomerRow.Fax
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Fax = Value
        End Set
    End Property
    Public Property FaxDesc As String
        Get
            Return m_CustomerRow.FaxDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.FaxDesc = Value
        End Set
    End Property
    Public Property Mobile As String
        Get
            Return m_CustomerRow.Mobile
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Mobile = Value
        End Set
    End Property
    Public Property MobileDesc As String
        Get
            Return m_CustomerRow.MobileDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.MobileDesc = Value
        End Set
    End Property
    Public Property Pager As String
        Get
            Return m_CustomerRow.Pager
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Pager = Value
        End Set
    End Property
    Public Property PagerDesc As String
        Get
            Return m_CustomerRow.PagerDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.PagerDesc = Value
        End Set
    End Property
    Public Property AltPhone As String
        Get
            Return m_CustomerRow.AltPhone
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.AltPhone = Value
        End Set
    End Property
    Public Property AltPhoneDesc As String
        Get
            Return m_CustomerRow.AltPhoneDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.AltPhoneDesc = Value
        End Set
    End Property
    Public Property StateSalesTaxId As String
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
    ''' ICustomer exposes the credit limit as a read-only value plus a separate SetCreditLimit
    ''' method; both go through the public property.
    ''' </summary>
    Private ReadOnly Property CreditLimitICustomer As Object Implements ICustomer.CreditLimit
        Get
            Return CreditLimit
        End Get
    End Property
    Private Sub SetCreditLimitICustomer(ByVal value As Object) Implements ICustomer.SetCreditLimit
        CreditLimit = value
    End Sub
    Public Property CreditHold As Boolean
        Get
            ' A null CreditHold in the row reads as False.
            Return FalseIfNull(m_CustomerRow.CreditHold)
        End Get
        Set(ByVal Value As Boolean)
            m_CustomerRow.CreditHold = Value
        End Set
    End Property
    Public Property IgnoreOverdueInvoices As Boolean
        Get
            ' Stored on the info row rather than the main customer row.
            Return m_CustomerInfoRow.IgnoreOverdueInvoices
        End Get
        Set(ByVal Value As Boolean)
            m_CustomerInfoRow.IgnoreOverdueInvoices = Value
        End Set
    End Property
    Public Property Status As Boolean
        Get
            ' A null status reads as inactive (False). New customers start True from the
            ' constructor.
            Return FalseIfNull(m_CustomerRow.Status)
        End Get
        Set(ByVal Value As Boolean)
            m_CustomerRow.Status = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns False and sets Message when transactions for this customer have already
    ''' synchronized, under the conditions below. It returns True when the query finds no row.
    ''' </summary>
    Public Shared Function AllowChangeToSyncAsGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As String, ByVal SyncAsGUIDCustomer As String, ByVal OnlyCheckIfChanged As Boolean, ByRef Message As String) As Boolean
        Dim Cmd As New ADODB.Command, Ret As Boolean, rs As ADODB.Recordset

        ' Positional ? markers. The first three test whether the stored SyncAsGUIDCustomer differs
        ' from the given value, including the case where the given value is null and the stored
        ' one is not. The fourth lets a zero OnlyCheckIfChanged skip that test. The last two look
        ' for invoices or payments with a TxnID.
        Cmd.CommandText = "SELECT 1 WHERE (EXISTS (SELECT * FROM tbCustomer WHERE GUIDCustomer = ? AND (SyncAsGUIDCustomer <> ? OR (? IS NULL AND NOT SyncAsGUIDCustomer IS NULL))) OR ? = 0) AND " & _
          "(EXISTS (SELECT * FROM tbInvoice WHERE GUIDCustomer=? AND TxnID IS NOT NULL) " & _
          "     OR EXISTS (SELECT * FROM tbCustomerPayment WHERE GUIDCustomer=? AND TxnID IS NOT NULL))"
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDCustomer))
        ' An empty sync value is sent as DBNull, so the null branch of the query applies. The
        ' value is appended twice because it fills two separate markers.
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, IIf(SyncAsGUIDCustomer = "", DBNull.Value, CObj(SyncAsGUIDCustomer))))
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, IIf(SyncAsGUIDCustomer = "", DBNull.Value, CObj(SyncAsGUIDCustomer))))
        ' With OnlyCheckIfChanged False, "? = 0" holds, so any synchronized invoice or payment
        ' alone is enough to block the change.
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, OnlyCheckIfChanged))
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDCustomer))
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDCustomer))
        rs = Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
        ' EOF means the SELECT 1 returned nothing, so the change is allowed.
        Ret = rs.EOF
        rs.Close()
        If Ret = False Then
            Message = "This option cannot be changed because transactions have already synchronized for this customer."
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs two checks only when a sync target is given; an empty SyncAsGUIDCustomer always returns
    ''' True. The first check looks for any customer whose SyncAsGUIDCustomer equals the
    ''' GUIDCustomer parameter. The second reads the target customer itself.
    ''' </summary>
    Public Shared Function IsValidSyncAsGUIDCustomerValue(ByVal Session As Session, ByVal GUIDCustomer As String, ByVal SyncAsGUIDCustomer As String, ByRef Message As String) As Boolean

        If SyncAsGUIDCustomer <> "" Then
            Dim Cmd As New ADODB.Command, Ret As Boolean, rs As ADODB.Recordset
            Cmd.CommandText = "SELECT 1 WHERE EXISTS (SELECT * FROM tbCustomer WHERE SyncAsGUIDCustomer=?)"
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, GUIDCustomer))
            rs = Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
            Ret = rs.EOF
            rs.Close()
            If Ret = False Then
                Message = "This option cannot be changed because another customer has been set to synchronize as this customer."
                Return False
            End If

        End If

        ' The target must exist and must have no sync target of its own. For example, if C already
        ' syncs as D, choosing C as a target is refused.
        If SyncAsGUIDCustomer <> "" Then

            Dim CustId As String, Ret As Boolean
            Dim Cmd As New ADODB.Command, rs As ADODB.Recordset
            Cmd.CommandText = "SELECT CustId, SyncAsGUIDCustomer FROM tbCustomer WHERE GUIDCustomer=?"
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, SyncAsGUIDCustomer))
            rs = Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
            Try
                If rs.EOF = False Then
                    ' A null or empty SyncAsGUIDCustomer on the target counts as free; CustId is
                    ' kept for the message.
                    Ret = (DefaultIfNull(rs.Fields("SyncAsGUIDCustomer").Value, "") = "")
                    CustId = DefaultIfNull(rs.Fields("CustId").Value, "")
                Else
                    Message = ("Unknown customer")
                    ' The Finally still closes the recordset on this early return.
                    Return False
                End If
            Finally
                rs.Close()
            End Try
            If Ret = False Then
                ' QuotedText wraps the target's CustId in double quotes for the message.
                Message = "This option cannot be changed to " & QuotedText(CustId, """", False, False) & " because that customer is already set to sync as another customer."
                Return False
            End If
        End If
        Return True
    End Function
    Public Property SyncAsGUIDCustomer As String
        Get
            Return m_CustomerRow.SyncAsGUIDCustomer
        End Get
        Set(ByVal Value As String)
            Dim Message As String = ""
            ' Naming the customer itself as its own target is treated as clearing the setting. For
            ' example, setting a customer's own GUID stores "".
            If Value = GUIDCustomer Then Value = ""
            ' Both checks run before the row changes, and each failure throws
            ' ACCTivateWarningException with the Message filled in by the check.
            If Not AllowChangeToSyncAsGUIDCustomer(m_Session, m_CustomerRow.GUIDCustomer, m_CustomerRow.SyncAsGUIDCustomer, False, Message) Then Throw New ACCTivateWarningException(Message)
            If Not IsValidSyncAsGUIDCustomerValue(m_Session, m_CustomerRow.GUIDCustomer, Value, Message) Then Throw New ACCTivateWarningException(Message)
            m_CustomerRow.SyncAsGUIDCustomer = Value
        End Set
    End Property
    Public Property SyncAsCustomerID As String
        Get
            If m_CustomerRow.SyncAsGUIDCustomer <> "" Then
                ' Returns the target's short CustId from tbCustomer, without any parent prefix.
                Return Customer.GetCustomerIDFromGUIDCustomer(m_Session, m_CustomerRow.SyncAsGUIDCustomer)
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' Both branches go through SyncAsGUIDCustomer, so an ID change gets the same checks as
            ' a GUID change.
            If Value = "" Then
                SyncAsGUIDCustomer = ""
            Else
                Dim GUIDString As String = DefaultIfNull(DBGUIDToString(GetGUIDCustomerFromCustomerID(m_Session, Value)), "")
                ' An unknown or ambiguous ID throws before the GUID setter is reached.
                If GUIDString = "" Then Throw New ACCTivateWarningException("Unknown customer '" & Value & "'")
                SyncAsGUIDCustomer = GUIDString
            End If
        End Set
    End Property

    Public Property Salutation As String
        Get
            Return m_CustomerRow.Salutation
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Salutation = Value
        End Set
    End Property
    Public Property FirstName As String
        Get
            Return m_CustomerRow.FirstName
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.FirstName = Value
        End Set
    End Property
    Public Property MiddleName As String
        Get
            Return m_CustomerRow.MiddleName
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.MiddleName = Value
        End Set
    End Property
    Public Property LastName As String
        Get
            Return m_CustomerRow.LastName
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.LastName = Value
        End Set
    End Property
    Public Property Suffix As String
        Get
            Return m_CustomerRow.Suffix
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Suffix = Value
        End Set
    End Property
    Public Property Comment As String
        Get
            Return m_CustomerRow.Comment
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Comment = Value
        End Set
    End Property
    Public Property PopupNotes As Boolean
        Get
            Return m_CustomerRow.PopupNotes
        End Get
        Set(ByVal Value As Boolean)
            m_CustomerRow.PopupNotes = Value
        End Set
    End Property
    Public Property CCNumber As String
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
    Private ReadOnly Property CCExpMonthICustomer As Object Implements ICustomer.CCExpMonth
        Get
            Return CCExpMonth
        End Get
    End Property
    Private Sub SetCCExpMonthICustomer(ByVal value As Object) Implements ICustomer.SetCCExpMonth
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
    Private ReadOnly Property CCExpYearICustomer As Object Implements ICustomer.CCExpYear
        Get
            Return CCExpYear
        End Get
    End Property
    Private Sub SetCCExpYearICustomer(ByVal value As Object) Implements ICustomer.SetCCExpYear
        CCExpYear = value
    End Sub

    Public Property CCName As String
        Get
            Return m_CustomerRow.CCName
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.CCName = Value
        End Set
    End Property
    Public Property CCAddress As String
        Get
            Return m_CustomerRow.CCAddress
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.CCAddress = Value
        End Set
    End Property
    Public Property CCPostalCode As String
        Get
            Return m_CustomerRow.CCPostalCode
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.CCPostalCode = Value
        End Set
    End Property
    ''' <summary>
    ''' The row column is named PreferredPaymentMethod; it holds a payment method GUID as a string.
    ''' </summary>
    Public Property GUIDPaymentMethod As String
        Get
            Return m_CustomerRow.PreferredPaymentMethod
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.PreferredPaymentMethod = Value
        End Set
    End Property
    Public Property PaymentMethod As String
        Get
            ' Reads the name for the stored GUID; when no row matches, the result is "".
            Using selectCommand As New SqlClient.SqlCommand("SELECT Name FROM tbPaymentMethod WHERE GUIDPaymentMethod = @GUIDPaymentMethod")
                selectCommand.Parameters.Add("GUIDPaymentMethod", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.PreferredPaymentMethod)
                Return DefaultIfNull(Session.Connections.ReturnValue(selectCommand, "Name"), "")
            End Using
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDPaymentMethod FROM tbPaymentMethod WHERE Name = @Name")
                Dim GUIDString As String
                Try
                    findCommand.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDPaymentMethod")), "")
                Finally
                    If findCommand IsNot Nothing Then findCommand.Dispose()
                End Try
                ' Unknown names throw, unlike SalespersonId, CustomerType and TermsCode, which
                ' quietly store "".
                If GUIDString = "" Then Throw New ACCTivateWarningException("Unknown payment method '" & Value & "'")
                m_CustomerRow.PreferredPaymentMethod = GUIDString
            Else
                m_CustomerRow.PreferredPaymentMethod = ""
            End If
        End Set
    End Property
    Public Property AccountNumber As String
        Get
            Return m_CustomerRow.AccountNumber
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.AccountNumber = Value
        End Set
    End Property
    Public Property TaxIncluded As Boolean
        Get
            Return m_CustomerRow.TaxIncluded
        End Get
        Set(ByVal Value As Boolean)
            m_CustomerRow.TaxIncluded = Value
        End Set
    End Property
    ''' <summary>
    ''' Adds up rows in seven tables that point at this customer, including customers that sync as
    ''' it. Any total above zero forbids a currency change. For example, one order and no other rows
    ''' gives RefCount 1, so the result is False.
    ''' </summary>
    Friend Shared Function AllowCurrencyChange(ByVal Session As Session, ByVal GUIDCustomer As String) As Boolean
        Dim strSQL As String, iTest As Integer
        ' The GUID is embedded as a doubled-quote literal and assigned to a T-SQL variable, so
        ' each subquery reuses that one value.
        strSQL = "DECLARE @GUIDCustomer UNIQUEIDENTIFIER " &
            "SELECT @GUIDCustomer = '" & Replace(GUIDCustomer, "'", "''") & "' " &
            "SELECT (SELECT Count(*) FROM tbCharge WHERE GUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbCustomer WHERE SyncAsGUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbCustomerPayment WHERE GUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbInvoice WHERE GUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbOrders WHERE GUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbProductPrice WHERE GUIDCustomer = @GUIDCustomer) " &
            "+ (SELECT Count(*) FROM tbShipment WHERE GUIDCustomer = @GUIDCustomer) AS RefCount"
        ' The value returned by ReturnValue is converted to Integer on assignment.
        iTest = Session.Connections.ReturnValue(strSQL, Nothing)
        If iTest = 0 Then
            Return True
        Else
            'added to not enable change in multi currency if prev set 
            Return False
        End If
    End Function

    Private Function AllowCurrencyChange() As Boolean
        Return AllowCurrencyChange(m_Session, GUIDCustomer)
    End Function
#Region "Foreign fields"
    Public Property Currency As String
        Get
            ' Converts the stored GUID to its code through company lookups; an unknown GUID reads
            ' as "".
            Dim curr As DataRow = m_Session.Company.GetCurrencyFromGUIDCurrency(GUIDCurrency)

            If curr IsNot Nothing Then
                Return CStr(DefaultIfNull(curr("CurrencyCode"), ""))
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If value <> "" Then
                Dim currencyRow As DataRow = m_Session.Company.GetCurrencyFromCurrencyCode(value)
                ' An unknown code throws. A known code goes through GUIDCurrency, so the
                ' linked-document check and the branch reset still apply.
                If currencyRow Is Nothing Then Throw New ACCTivateWarningException("Unknown currency '" & value & "'")
                GUIDCurrency = CStr(DefaultIfNull(DBGUIDToString(currencyRow("GUIDCurrency")), ""))
            Else
                GUIDCurrency = ""
            End If
        End Set
    End Property
    Public Property GUIDCurrency As String
        Get
            Return m_CustomerRow.GUIDCurrency
        End Get
        Set(ByVal Value As String)
            ' Setting the same value is a no-op, so it neither runs the linked-document query nor
            ' clears the branch.
            If m_CustomerRow.GUIDCurrency <> Value Then
                If AllowCurrencyChange = False Then
                    Throw New ACCTivateWarningException("Cannot change currency because one or more documents link to this customer.")
                Else
                    ' The branch is cleared on the info row directly, not through GUIDBranch, so
                    ' the branch setter cannot set the currency again and recurse back here.
                    m_CustomerRow.GUIDCurrency = Value
                    'they can also change home currency within branch so we need to clear the branch; reset
                    m_CustomerInfoRow.GUIDBranch = ""
                End If
            End If
        End Set
    End Property

#End Region
    Private ReadOnly Property PaymentMethodICustomer As Object Implements ICustomer.PaymentMethod
        Get
            Return PaymentMethod
        End Get
    End Property
    Private Sub SetPaymentMethodICustomer(ByVal Value As Object) Implements ICustomer.SetPaymentMethod
        ' CStr turns a Nothing value into "", which clears the payment method through the
        ' PaymentMethod setter.
        PaymentMethod = CStr(Value)
    End Sub
    Public Property Phone As String
        Get
            Return m_CustomerRow.Phone
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.Phone = Value
        End Set
    End Property
    Public Property PhoneDesc As String
        Get
            Return m_CustomerRow.PhoneDesc
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.PhoneDesc = Value
        End Set
    End Property
    Public Property WebAddress As String
        Get
            Return m_CustomerInfoRow.WebAddress
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.WebAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Typed as Object and passed through to the info row as given. The ICustomer bridge below
    ''' keeps the same type.
    ''' </summary>
    Public Property DateOpened As Object
        Get
            Return m_CustomerInfoRow.DateOpened
        End Get
        Set(ByVal Value As Object)
            m_CustomerInfoRow.DateOpened = Value
        End Set
    End Property
    Private ReadOnly Property DateOpenediCustomer As Object Implements ICustomer.DateOpened
        Get
            Return DateOpened
        End Get
    End Property
    Private Sub SetDateOpenediCustomer(ByVal value As Object) Implements ICustomer.SetDateOpened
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
    Private ReadOnly Property LastCreditReviewICustomer As Object Implements ICustomer.LastCreditReview
        Get
            Return LastCreditReview
        End Get
    End Property
    Private Sub SetLastCreditReviewICustomer(ByVal value As Object) Implements ICustomer.SetLastCreditReview
        LastCreditReview = value
    End Sub
    Public Property OwnershipStyle As String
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
    Private ReadOnly Property AnnualSalesICustomer As Object Implements ICustomer.AnnualSales
        Get
            Return AnnualSales
        End Get
    End Property
    Private Sub SetAnnualSalesICustomer(ByVal value As Object) Implements ICustomer.SetAnnualSales
        AnnualSales = value
    End Sub
    Public Property CreditRating As String
        Get
            Return m_CustomerInfoRow.CreditRating
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.CreditRating = Value
        End Set
    End Property
    Public Property CreditRatingSource As String
        Get
            Return m_CustomerInfoRow.CreditRatingSource
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.CreditRatingSource = Value
        End Set
    End Property
    Public Property ClosingAgeHistory As String
        Get
            Return m_CustomerInfoRow.ClosingAgeHistory
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.ClosingAgeHistory = Value
        End Set
    End Property
    Public Property PriceCode As String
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
    Private ReadOnly Property TradeDiscountPctICustomer As Object Implements ICustomer.TradeDiscountPct
        Get
            Return TradeDiscountPct
        End Get
    End Property
    Private Sub SetTradeDiscountPctICustomer(ByVal value As Object) Implements ICustomer.SetTradeDiscountPct
        TradeDiscountPct = value
    End Sub
    Public Property InvoiceText As String
        Get
            Return m_CustomerInfoRow.InvoiceText
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.InvoiceText = Value
        End Set
    End Property
    Public Property Login As String
        Get
            Return m_CustomerInfoRow.Login
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.Login = Value
        End Set
    End Property
    Public Property Password As String
        Get
            Return m_CustomerInfoRow.Password
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.Password = Value
        End Set
    End Property
    Public Property DefaultReference As String
        Get
            Return m_CustomerInfoRow.DefaultReference
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.DefaultReference = Value
        End Set
    End Property
    Public Property DefaultReference2 As String
        Get
            Return m_CustomerInfoRow.DefaultReference2
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.DefaultReference2 = Value
        End Set
    End Property
    Public Property AlternateCustomerID As String
        Get
            Return m_CustomerInfoRow.AlternateCustomerID
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.AlternateCustomerID = Value
        End Set
    End Property
    Public Property MarketingCode As String
        Get
            Return m_CustomerInfoRow.MarketingCode
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.MarketingCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the EDI partner GUID; TradingPartner is the ID-based view of this same field.
    ''' </summary>
    Public Property GUIDPartner As String
        Get
            Return m_CustomerInfoRow.GUIDPartner
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.GUIDPartner = Value
        End Set
    End Property
    Public Property TradingPartner As String
        Get
            ' Reads the PartnerID for the stored GUID, with "" when nothing matches.
            Using selectCommand As New SqlClient.SqlCommand("SELECT PartnerID FROM tbEDIPartner WHERE GUIDPartner = @GUIDPartner")
                selectCommand.Parameters.Add("GUIDPartner", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDPartner)
                Return DefaultIfNull(Session.Connections.ReturnValue(selectCommand, "PartnerID"), "")
            End Using
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                ' Only active partners are matched. An unknown or inactive PartnerID stores ""
                ' rather than throwing.
                Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDPartner FROM tbEDIPartner WHERE PartnerID = @PartnerID AND Active <> 0")
                Dim GUIDString As String
                Try
                    findCommand.Parameters.Add("PartnerID", SqlDbType.VarChar).Value = Value
                    GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDPartner")), "")
                Finally
                    If findCommand IsNot Nothing Then findCommand.Dispose()
                End Try
                m_CustomerInfoRow.GUIDPartner = GUIDString
            Else
                m_CustomerInfoRow.GUIDPartner = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' In a multicurrency company, choosing a branch also sets the customer's currency to the
    ''' branch's currency when the branch row is found.
    ''' </summary>
    Public Property GUIDBranch As String
        Get
            Return m_CustomerInfoRow.GUIDBranch
        End Get
        Set(ByVal Value As String)
            If m_Session.Company.IsMulticurrencyEnabled Then 'set currency if needed 
                Dim branchRow As DataRow = m_Session.Company.GetBranchRowFromGUIDBranch(Value)
                ' This runs first because the GUIDCurrency setter blanks GUIDBranch when the
                ' currency changes. If the change is refused for linked documents, the exception
                ' also leaves the branch unchanged.
                If branchRow IsNot Nothing Then GUIDCurrency = DefaultIfNull(branchRow("GUIDCurrency"), "")
            End If
            ' Stored last, after any currency change, so the new branch survives the reset.
            m_CustomerInfoRow.GUIDBranch = Value
        End Set
    End Property
    Public Property BranchId As String
        Get
            ' Appending "" turns a Nothing from the lookup into an empty string.
            Return Me.Session.Company.GetBranchIDFromGUIDBranch(m_CustomerInfoRow.GUIDBranch) & ""
        End Get
        Set(ByVal Value As String)
            Dim GUIDBranchStr As String
            If Value = "" Then
                GUIDBranchStr = ""
            Else
                GUIDBranchStr = DefaultIfNull(DBGUIDToString(Me.Session.Company.GetGUIDBranchFromBranchID(Value)), "")
                ' An unknown branch ID throws; "" clears the branch through the same setter.
                If GUIDBranchStr = "" Then Throw New ACCTivateWarningException("Unknown branch ID '" & Value & "'")
            End If
            GUIDBranch = GUIDBranchStr
        End Set
    End Property
    Public Property GUIDReferredBy As String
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
        Set(ByVal Value As String)
            ' Only "C", "V", "O" or "" are accepted; anything else throws before the row changes.
            If Value <> "C" And Value <> "V" And Value <> "O" And Value <> "" Then Throw New ACCTivateException("ReferredByType must be C, V, O, or empty.")
            m_CustomerInfoRow.ReferredByType = Value
        End Set
    End Property
    ''' <summary>
    ''' Resolves the referrer by ReferredByType. "C" uses the CustomerFullName view, "V" uses
    ''' tbVendor, and "O" uses tbOtherName.
    ''' </summary>
    Public Property ReferredBy As String
        Get
            Dim selectCommand As New SqlClient.SqlCommand
            Try
                If ReferredByType = "C" Then
                    selectCommand.CommandText = "SELECT FullName AS Name FROM CustomerFullName WHERE GUIDCustomer = @GUID"
                ElseIf ReferredByType = "V" Then
                    selectCommand.CommandText = "SELECT VendorID AS Name FROM tbVendor WHERE GUIDVendor  = @GUID"
                ElseIf ReferredByType = "O" Then
                    selectCommand.CommandText = "SELECT Name FROM tbOtherName WHERE GUIDOtherName = @GUID"
                Else
                    ' An empty type reads as "" without any query; the Finally still disposes the
                    ' command.
                    Return ""
                End If
                ' The stored GUID string is converted to a database GUID for the parameter value.
                selectCommand.Parameters.Add("GUID", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerInfoRow.GUIDReferredBy)
                Return DefaultIfNull(Session.Connections.ReturnValue(selectCommand, "Name"), "")
            Finally
                If selectCommand IsNot Nothing Then selectCommand.Dispose()
            End Try
        End Get
        Set(ByVal Value As String)
            ' ReferredByType must be set before a non-empty name, or the setter throws. A name
            ' that matches nothing stores "".
            If Value <> "" Then
                Dim selectCommand As New SqlClient.SqlCommand
                Try
                    If ReferredByType = "C" Then
                        selectCommand.CommandText = "SELECT GUIDCustomer AS GUID FROM CustomerFullName WHERE FullName = @Name"
                    ElseIf ReferredByType = "V" Then
                        selectCommand.CommandText = "SELECT GUIDVendor AS GUID FROM tbVendor WHERE VendorID = @Name"
                    ElseIf ReferredByType = "O" Then
                        selectCommand.CommandText = "SELECT GUIDOtherName AS GUID FROM tbOtherName WHERE Name = @Name"
                    Else
                        Throw New ACCTivateException("ReferredByType is unset")
                    End If
                    selectCommand.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    m_CustomerInfoRow.GUIDReferredBy = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(selectCommand, "GUID")), "")
                Finally
                    If selectCommand IsNot Nothing Then selectCommand.Dispose()
                End Try
            Else
                m_CustomerInfoRow.GUIDReferredBy = ""
            End If
        End Set
    End Property
    Public Property GUIDSalesperson As String
        Get
            Return m_CustomerRow.GUIDSalesperson
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.GUIDSalesperson = Value
        End Set
    End Property
    ''' <summary>
    ''' The lookup runs on the session connection; the setter stores "" for an unknown
    ''' SalespersonID.
    ''' </summary>
    Public Property SalespersonId As String
        Get
            Using selectCommand As New SqlClient.SqlCommand("SELECT SalespersonID FROM tbSalespersonInfo WHERE GUIDSalesperson = @GUIDSalesperson")
                selectCommand.Parameters.Add("GUIDSalesperson", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDSalesperson)
                Return Session.Connections.ReturnValue(selectCommand, "SalespersonID").ToString()
            End Using
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDSalesperson FROM tbSalespersonInfo WHERE SalespersonID = @SalespersonID")
                Dim GUIDString As String
                Try
                    findCommand.Parameters.Add("SalespersonID", SqlDbType.VarChar).Value = Value
                    GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDSalesperson")), "")
                Finally
                    If findCommand IsNot Nothing Then findCommand.Dispose()
                End Try
                m_CustomerRow.GUIDSalesperson = GUIDString
            Else
                m_CustomerRow.GUIDSalesperson = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only non-VAT companies keep the tax code on the customer; in VAT companies both get and set
    ''' throw.
    ''' </summary>
    Public Property GUIDTaxCode As String
        Get
            If Not m_Session.Company.IsVAT Then
                Return m_CustomerRow.GUIDTaxCode
            End If
            Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
        End Get
        Set(ByVal Value As String)
            If Not m_Session.Company.IsVAT Then
                m_CustomerRow.GUIDTaxCode = Value
            Else
                Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same VAT rule as GUIDTaxCode. An unknown tax code name throws, and "" clears the tax code.
    ''' </summary>
    Public Property TaxCode As String
        Get
            If Not m_Session.Company.IsVAT Then
                Dim selectCommand As New SqlClient.SqlCommand("SELECT Name FROM tbTaxCode WHERE GUIDTaxCode = @GUIDTaxCode")
                Try
                    selectCommand.Parameters.Add("GUIDTaxCode", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTaxCode)
                    Return DefaultIfNull(Session.Connections.ReturnValue(selectCommand, "Name"), "")
                Finally
                    If selectCommand IsNot Nothing Then selectCommand.Dispose()
                End Try
            Else
                Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
            End If
        End Get
        Set(ByVal Value As String)
            If Not m_Session.Company.IsVAT Then
                If Value <> "" Then
                    Dim GUIDString As String
                    Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDTaxCode FROM tbTaxCode WHERE Name = @Name")
                    Try
                        findCommand.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                        GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDTaxCode")), "")
                    Finally
                        If findCommand IsNot Nothing Then findCommand.Dispose()
                    End Try
                    If GUIDString = "" Then Throw New ACCTivateWarningException("Unknown tax code '" & Value & "'")
                    m_CustomerRow.GUIDTaxCode = GUIDString
                Else
                    m_CustomerRow.GUIDTaxCode = ""
                End If
            Else
                Throw New NotImplementedException("Tax code is at customer ship-to in VAT editions")
            End If
        End Set
    End Property
    Public Property GUIDCustomerType As String
        Get
            Return m_CustomerRow.GUIDCustomerType
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.GUIDCustomerType = Value
        End Set
    End Property
    ''' <summary>
    ''' An unknown customer type name stores "" rather than throwing.
    ''' </summary>
    Public Property CustomerType As String
        Get
            Using selectCommand As New SqlClient.SqlCommand("SELECT CustomerType FROM tbCustomerTypeInfo WHERE GUIDCustomerType = @GUIDCustomerType")
                selectCommand.Parameters.Add("GUIDCustomerType", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDCustomerType)
                Return DefaultIfNull(Session.Connections.ReturnValue(selectCommand, "CustomerType"), "")
            End Using
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDCustomerType FROM tbCustomerTypeInfo WHERE CustomerType = @CustomerType")
                Dim GUIDString As String
                Try
                    findCommand.Parameters.Add("CustomerType", SqlDbType.VarChar).Value = Value
                    GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDCustomerType")), "")
                Finally
                    If findCommand IsNot Nothing Then findCommand.Dispose()
                End Try
                m_CustomerRow.GUIDCustomerType = GUIDString
            Else
                m_CustomerRow.GUIDCustomerType = ""
            End If
        End Set
    End Property
    Public Property GUIDTerms As String
        Get
            Return m_CustomerRow.GUIDTerms
        End Get
        Set(ByVal Value As String)
            m_CustomerRow.GUIDTerms = Value
        End Set
    End Property
    ''' <summary>
    ''' An unknown terms code stores "" rather than throwing; "" also clears the terms.
    ''' </summary>
    Public Property TermsCode As String
        Get
            Using selectCommand As New SqlClient.SqlCommand("SELECT TermsCode FROM tbTermsCode WHERE GUIDTerms = @GUIDTerms")
                selectCommand.Parameters.Add("GUIDTerms", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(CustomerRow.GUIDTerms)
                Return Session.Connections.ReturnValue(selectCommand, "TermsCode").ToString()
            End Using
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                Dim findCommand As New SqlClient.SqlCommand("SELECT GUIDTerms FROM tbTermsCode WHERE TermsCode = @TermsCode")
                Dim GUIDString As String
                Try
                    findCommand.Parameters.Add("TermsCode", SqlDbType.VarChar).Value = Value
                    GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue(findCommand, "GUIDTerms")), "")
                Finally
                    If findCommand IsNot Nothing Then findCommand.Dispose()
                End Try
                m_CustomerRow.GUIDTerms = GUIDString
            Else
                m_CustomerRow.GUIDTerms = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' Splits at the last colon. "A:B:C" gives parent "A:B" and child "C", while "A:" gives parent
    ''' "A" and an empty child. With no colon the parent is "" and the child is the whole ID.
    ''' </summary>
    Public Shared Sub SplitCustomerID(ByVal CustomerID As String, ByRef ParentID As String, ByRef ChildID As String)
        Dim StartOfChild As Integer = InStrRev(CustomerID, ":")

        If StartOfChild > 0 Then
            ParentID = Mid(CustomerID, 1, StartOfChild - 1)
            ChildID = Mid(CustomerID, StartOfChild + 1)
        Else
            ParentID = ""
            ChildID = CustomerID
        End If
    End Sub
    ''' <summary>
    ''' Returns the customer GUID as an object, or Nothing when no row matches. On a match it also
    ''' fills OutCustomerID with the parent prefix and the stored CustId, and ShortCustomerID with
    ''' the CustId alone.
    ''' </summary>
    Public Shared Function GetGUIDCustomerFromCustomerID(ByVal Session As Session, ByVal FullCustomerID As String, Optional ByRef OutCustomerID As String = "", Optional ByRef ShortCustomerID As String = "") As [Object]
        Dim selectCommand As New SqlClient.SqlCommand, parentID As String, myCustID As String
        Try
            Dim reader As SqlClient.SqlDataReader
            parentID = ""
            myCustID = "" 'recid
            Customer.SplitCustomerID(FullCustomerID, parentID, myCustID)
            ' A colon means a full path, matched against FullName in the Customer view. A bare ID
            ' matches only when exactly one tbCustomer row has that CustId. For example, "EAST"
            ' under two parents returns Nothing, while "ACME:EAST" matches.
            If FullCustomerID.Contains(":") Then 'query parent combinations
                selectCommand.CommandText = "Select GUIDCustomer, CustId From Customer Where FullName=@CustomerID"
            Else 'query non parents only to ensure not unique child for wrong parent
                selectCommand.CommandText = "Select GUIDCustomer, CustId From tbCustomer cust Where CustId = @CustomerID AND (SELECT Count(*) FROM tbCustomer Where CustId = cust.CustId) = 1"
            End If
            ' Prefixing "" turns a Nothing ID into an empty string for the parameter.
            selectCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & FullCustomerID
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            ' Using the session's transaction lets the lookup see rows written earlier in an open
            ' transaction.
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            reader = selectCommand.ExecuteReader
            Try
                If reader.Read = True Then
                    ShortCustomerID = CStr(DefaultIfNull(reader("CustId"), ""))
                    ' Rebuilt from the split parent and the CustId read back, for example "ACME" &
                    ' ":" & "EAST".
                    OutCustomerID = If(parentID <> "", parentID & ":", "") & ShortCustomerID
                    Return NothingIfNull(reader("GUIDCustomer"))
                End If
            Finally
                If reader IsNot Nothing Then reader.Dispose()
            End Try
        Finally
            If selectCommand IsNot Nothing Then selectCommand.Dispose()
        End Try
        ' Reached only when no row was read; the ByRef outputs are reset so callers never see
        ' stale values.
        OutCustomerID = ""
        ShortCustomerID = ""
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the CustId found in the Customer view, or "", which lets callers test whether a
    ''' CustId exists.
    ''' </summary>
    Public Shared Function GetCustomerIDFromID(ByVal Session As Session, ByVal CustomerID As String) As String
        Dim result As [Object]
        Using selectCommand As New SqlClient.SqlCommand
            selectCommand.CommandText = "Select CustId From Customer Where CustId=@CustomerID"
            selectCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerID
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            result = selectCommand.ExecuteScalar
        End Using
        Return DefaultIfNull(result, "")
    End Function
    ''' <summary>
    ''' Returns the short CustId for a GUID, or "" when no row matches.
    ''' </summary>
    Public Shared Function GetCustomerIDFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As [Object]) As String
        Dim result As [Object]
        Using selectCommand As New SqlClient.SqlCommand()
            selectCommand.CommandText = "Select CustId From tbCustomer Where GUIDCustomer=@GUIDCustomer"
            selectCommand.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            result = selectCommand.ExecuteScalar
        End Using
        Return DefaultIfNull(result, "")
    End Function
    Public Shared Function GetGUIDLocationFromCustomerIDAndLocationID(ByVal Session As Session, ByVal CustomerID As String, ByVal LocationID As String) As [Object]
        Dim result As [Object]
        Using selectCommand As New SqlClient.SqlCommand
            selectCommand.CommandText = "Select GUIDLocation From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
            ' The customer ID is resolved first; an unknown ID becomes DBNull, so the location
            ' query matches nothing and the result is Nothing.
            selectCommand.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = If(Customer.GetGUIDCustomerFromCustomerID(Session, CustomerID), DBNull.Value)
            selectCommand.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            result = selectCommand.ExecuteScalar
        End Using
        Return NothingIfNull(result)
    End Function
    Public Shared Function GetGUIDLocationFromGUIDCustomerAndLocationID(ByVal Session As Session, ByVal GUIDCustomer As [Object], ByVal LocationID As String) As [Object]
        Dim result As [Object]
        Using selectCommand As New SqlClient.SqlCommand
            selectCommand.CommandText = "Select GUIDLocation From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And LocationID=@LocationID"
            ' Unlike the overload above, the GUID is supplied by the caller and converted with
            ' ToAdoDotNetGuid before binding.
            selectCommand.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDCustomer)
            selectCommand.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            result = selectCommand.ExecuteScalar
        End Using
        Return NothingIfNull(result)
    End Function
    ''' <summary>
    ''' Both GUIDs are bound as given; a missing ship-to returns "".
    ''' </summary>
    Public Shared Function GetLocationIDFromGUIDCustomerAndGUIDLocation(ByVal Session As Session, ByVal GUIDCustomer As [Object], ByVal GUIDLocation As [Object]) As String
        Dim result As [Object]
        Using selectCommand As New SqlClient.SqlCommand
            selectCommand.CommandText = "Select LocationID From tbCustomerShip Where GUIDCustomer=@GUIDCustomer And GUIDLocation=@GUIDLocation"
            selectCommand.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            selectCommand.Parameters.Add("@GUIDLocation", SqlDbType.UniqueIdentifier).Value = GUIDLocation
            selectCommand.Connection = Session.Connections.ConnectionADODotNet
            selectCommand.Transaction = Session.Connections.TransactionADODotNet
            result = selectCommand.ExecuteScalar
        End Using
        Return DefaultIfNull(result, "")
    End Function
    <System.CLSCompliant(False)> _
    Public Shared Function GetCustomerInfoRSFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Guid) As Recordset
        Dim Cmd As New Command
        Cmd.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=?"
        ' The GUID is formatted in braces as a string for the ADODB GUID parameter.
        Cmd.Parameters.Append(Cmd.CreateParameter("GUIDCustomer", DataTypeEnum.adGUID, ParameterDirectionEnum.adParamInput, 0, "{" & GUIDCustomer.ToString & "}"))
        Return Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
    End Function
    ''' <summary>
    ''' Same query as the recordset version, returned as a DataSet with its table named
    ''' "CustomerInfo".
    ''' </summary>
    Public Shared Function GetCustomerInfoDataSetFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Guid) As DataSet
        Using selectCommand As New SqlClient.SqlCommand
            selectCommand.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=@GUIDCustomer"
            selectCommand.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            Return Session.Connections.ReturnDataSet(selectCommand, "CustomerInfo", False)
        End Using
    End Function
    ''' <summary>
    ''' Calls fnCustomerHoldStatus with the customer GUID, an extra amount and an optional order to
    ''' leave out. It returns the integer as a CreditStatus, or -1 when no row comes back.
    ''' </summary>
    Public Shared Function GetCustomerCreditStatus(ByVal Session As Session, ByVal IDCustomer As String, ByVal Extra As Decimal, ByVal GUIDOrderToIgnore As String) As CreditStatus
        Dim Cmd As New SqlClient.SqlCommand("SELECT dbo.fnCustomerHoldStatus(@ID,@Extra,@GUIDOrderToIgnore) AS CreditStatus", Session.Connections.ConnectionADODotNet)
        Try
            ' IDCustomer must be a valid GUID string, because New Guid is called on it before any
            ' query runs.
            Cmd.Parameters.AddWithValue("@ID", New Guid(IDCustomer))
            Cmd.Parameters.AddWithValue("@Extra", Extra)
            ' An empty or null order GUID is sent as DBNull; otherwise it too must parse as a
            ' GUID.
            Cmd.Parameters.AddWithValue("@GUIDOrderToIgnore", If(String.IsNullOrEmpty(GUIDOrderToIgnore), DBNull.Value, CObj(New Guid(GUIDOrderToIgnore))))
            Dim rd As SqlClient.SqlDataReader = Cmd.ExecuteReader
            Try
                If rd.Read Then
                    Return rd.GetInt32(0)
                Else
                    Return -1
                End If
            Finally
                If rd IsNot Nothing Then rd.Dispose()
            End Try
        Finally
            If Cmd IsNot Nothing Then Cmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Finds a CustId not yet in the Customer view, at most 41 characters long. It tries the
    ''' truncated ID first, then appends " 2", " 3" and so on, cutting the original to fit. For
    ''' example, if "ACME" exists, "ACME 2" is tried; a 41-character ID becomes its first 39
    ''' characters plus " 2".
    ''' </summary>
    Public Shared Function CreateUniqueCustomerID(ByVal Session As Session, ByVal CustomerID As String) As String
        Dim NewCustomerID As String, fRet As String, Base As String, Counter As Integer
        Base = Left(CustomerID, 41)
        Counter = 1
        Do
            fRet = "SELECT CustId FROM Customer WHERE CustId = '" & PrepLIKEString(Base) & "'"
            NewCustomerID = Base
            If Session.Connections.ReturnDataTable(fRet, "Customer", False).Rows.Count = 0 Then
                Exit Do
            End If
            Counter = Counter + 1
            ' The suffix length grows with the counter, so " 10" leaves 38 characters of the
            ' original.
            Base = " " & Counter
            Base = Left(CustomerID, 41 - Len(Base)) & Base
        Loop
        CreateUniqueCustomerID = NewCustomerID
    End Function
    Private Function CreateUniqueCustomerIDICustomer(ByVal CustomerID As String) As String Implements ICustomer.CreateUniqueCustomerID
        Return CreateUniqueCustomerID(m_Session, CustomerID)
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
            If m_CustomerInfoRow.GUIDTemplate = "" Then
                Return ""
            Else
                ' The template GUID is embedded in the SQL after PrepLIKEString; an unknown
                ' template reads as "".
                Return DefaultIfNull(Session.Connections.ReturnValue("SELECT TemplateID FROM tbImport WHERE GUIDTemplate = '" & PrepLIKEString(m_CustomerInfoRow.GUIDTemplate) & "'", "TemplateID"), "")
            End If
        End Get
        Set(ByVal Value As String)
            Dim GUIDString As String
            If Value = "" Then
                m_CustomerInfoRow.GUIDTemplate = ""
            Else
                GUIDString = DefaultIfNull(DBGUIDToString(Session.Connections.ReturnValue("SELECT GUIDTemplate FROM tbImport WHERE TemplateID = '" & PrepLIKEString(Value) & "'", "GUIDTemplate")), "")
                ' An unknown TemplateID throws; "" clears the template.
                If GUIDString = "" Then Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                m_CustomerInfoRow.GUIDTemplate = GUIDString
            End If
        End Set
    End Property
    Public Property WebCustomerID As String
        Get
            Return m_CustomerInfoRow.WebCustomerID
        End Get
        Set(ByVal Value As String)
            m_CustomerInfoRow.WebCustomerID = Value
        End Set
    End Property
    ''' <summary>
    ''' Keeps PropertyChanged subscriptions in step with membership. Removed ship-tos are unhooked
    ''' and added ones are hooked, which is what makes the Default rule in ShipTo_PropertyChanged
    ''' work.
    ''' </summary>
    Private Sub m_CustomerShipTos_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles m_CustomerShipTos.CollectionChanged
        If Not e.OldItems Is Nothing Then
            For Each item As ComponentModel.INotifyPropertyChanged In e.OldItems
                RemoveHandler item.PropertyChanged, AddressOf ShipTo_PropertyChanged
            Next
        End If
        If Not e.NewItems Is Nothing Then
            For Each item As ComponentModel.INotifyPropertyChanged In e.NewItems
                AddHandler item.PropertyChanged, AddressOf ShipTo_PropertyChanged
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps at most one default ship-to. When a ship-to turns Default on, every other ship-to is
    ''' set to False. Those False changes raise the event again but do nothing, because cs.Default
    ''' is False for them. For example, with A default, setting B default clears A and leaves C as
    ''' it was.
    ''' </summary>
    Private Sub ShipTo_PropertyChanged(ByVal Sender As Object, ByVal E As System.ComponentModel.PropertyChangedEventArgs)
        If TypeOf Sender Is CustomerShipTo Then
            Dim cs As CustomerShipTo = Sender
            Select Case E.PropertyName
                Case "Default"
                    If cs.Default Then
                        For Each zed As CustomerShipTo In m_CustomerShipTos
                            If zed IsNot cs Then zed.Default = False
                        Next
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Exposed publicly for callers to set and read, and also through IBusinessLogicObject.Log via
    ''' the private bridge below.
    ''' </summary>
    Private m_Log As DataExchange.Log
    Public Property Log As DataExchange.Log
        Get
            Return m_Log
        End Get
        Set(ByVal value As DataExchange.Log)
            m_Log = value
        End Set
    End Property
    Private ReadOnly Property ILog As DataExchange.Log Implements IBusinessLogicObject.Log
        Get
            Return Log
        End Get
    End Property
    Private ReadOnly Property ISession As Session Implements IBusinessLogicObject.Session
        Get
            Return Session
        End Get
    End Property

    ''' <summary>
    ''' Lists this customer's statement entries with a negative ForeignBalanceWithVoided, oldest
    ''' first. Each balance is negated so the credit shows as positive. Reference and memo come from
    ''' the matching payment or invoice, or "" when neither joins.
    ''' </summary>
    <System.CLSCompliant(False)>
    Public Shared Function GetUnappliedCredits(Session As Session, IDCustomer As String) As Recordset
        Dim Cmd As New Command
        Cmd.CommandText = "SELECT GUIDTransaction,DocumentTypeID,TransactionDate,DocumentID,DocumentType,-cs.ForeignBalanceWithVoided AS ForeignBalance," & _
          "COALESCE(cp.RefNumber,i.Reference,'') AS Reference,COALESCE(cp.Memo,i.Note,'') AS Memo FROM CustomerStatement AS cs " & _
          "LEFT JOIN tbCustomerPayment AS cp ON cs.GUIDTransaction=cp.GUIDCustomerPayment " & _
          "LEFT JOIN tbInvoice AS i ON cs.GUIDTransaction=i.GUIDInvoice " & _
          " WHERE cs.GUIDCustomer=? AND cs.ForeignBalanceWithVoided<0 ORDER BY TransactionDate"
        ' The customer ID is bound as a varchar one character longer than its length.
        Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Len(IDCustomer) + 1, IDCustomer))
        Return Session.Connections.ReturnRS(Cmd, CursorTypeEnum.adOpenStatic, CursorLocationEnum.adUseClient, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdText, True)
    End Function
    ''' <summary>
    ''' Finds the invoice whose number equals the order's NextInvoiceNumber, with type R or V and a
    ''' non-empty number. It returns the total already applied to that invoice, or 0 when there is
    ''' no such invoice or no applications.
    ''' </summary>
    Public Shared Function GetPendingCreditApplicationAmount(ByVal Session As Session, ByVal GUIDOrder As Guid) As Decimal
        Dim GUIDInvoice As Guid, Result As [Object]
        Using selectCommand As New SqlClient.SqlCommand("SELECT i.GUIDInvoice FROM tbInvoice AS i INNER JOIN tbOrders AS o ON o.NextInvoiceNumber=i.InvoiceNumber AND o.NextInvoiceNumber<>'' AND i.Type IN ('R','V') WHERE o.GUIDOrder=@GUIDOrder", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            selectCommand.Parameters.AddWithValue("@GUIDOrder", GUIDOrder)
            Result = selectCommand.ExecuteScalar
            ' No matching invoice returns 0 before the second query runs.
            If Result Is Nothing Then Return 0
            GUIDInvoice = CType(Result, Guid)
        End Using
        Using selectCommand As New SqlClient.SqlCommand("SELECT COALESCE(SUM(PaymentAmount),0) AS PaymentAmount FROM tbCustomerPaymentInvoice WHERE GUIDInvoice=@GUIDInvoice", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
            selectCommand.Parameters.AddWithValue("@GUIDInvoice", GUIDInvoice)
            ' COALESCE makes the sum 0 rather than null when the invoice has no applied payments.
            Return CType(selectCommand.ExecuteScalar, Decimal)
        End Using
    End Function
End Class
End Namespace
