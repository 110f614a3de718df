' Represents one customer as an editable object that is backed by an Ar_Customer row and a
' tbCustomerInfo row, with observable collections of ship-to locations and contacts built over
' their own DataTables. An object comes from one of two places: the one-argument constructor,
' which fills in defaults and a single default ship-to, or LoadByCustomerID, which reads every
' table and passes them to the table-based constructor. Most properties read and write straight
' through to one of the two rows, while a few turn user-facing codes into GUIDs by querying the
' database. Update gathers statements from the rows and every child and runs them together, and
' shared helpers cover ID lookups, credit checks and unique ID generation.
Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Implements both interfaces on one object. Some ICustomer members pair an Object-typed
    ''' read-only property with a separate setter method. Private members further down meet these by
    ''' forwarding to the public properties, so the interface route and the public route share the
    ''' same row storage.
    ''' </summary>
    Public Class Customer
        Implements IBusinessLogicObject
        Implements ACCTivateAppInterfaces.ICustomer

#Region "Member Variables"
        ''' <summary>
        ''' Supplies the current user, the company options and the database connections. Every
        ''' lookup property, the phone-type helpers called from instances, and Update go through it.
        ''' </summary>
        Private m_Session As Session
        ''' <summary>
        ''' Main customer row. Most scalar properties read and write here, and SetProperty looks for
        ''' a column name in this row's table first.
        ''' </summary>
        Private m_CustomerRow As Tables.Ar_CustomerDataRow
        ''' <summary>
        ''' Companion info row that holds GUIDCustomer and the extended fields. The CustId setter
        ''' keeps this row's CustomerID equal to the main row's CustId.
        ''' </summary>
        Private m_CustomerInfoRow As Tables.tbCustomerInfoDataRow
        ''' <summary>
        ''' Backing tables for ship-to rows and their info rows, exposed through CustomerShipToTable
        ''' and CustomerShipToInfoTable. The loading constructor may append info rows to the second
        ''' table.
        ''' </summary>
        Private m_CustomerShipToTable As DataTable
        Private m_CustomerShipToInfoTable As DataTable
        ''' <summary>
        ''' Declared WithEvents so that m_CustomerShipTos_CollectionChanged runs on every add or
        ''' removal. That handler subscribes each ship-to's PropertyChanged to
        ''' ShipTo_PropertyChanged, which clears Default on the other ship-tos when one is set.
        ''' Assigning a new collection to this field moves the Handles wiring to the new instance.
        ''' </summary>
        Private WithEvents m_CustomerShipTos As ObjectModel.ObservableCollection(Of CustomerShipTo)
        ''' <summary>
        ''' Deferred LINQ query over m_CustomerShipTos that skips ship-tos marked deleted. It is
        ''' evaluated again on each enumeration, so it reflects later adds and Delete calls without
        ''' being rebuilt.
        ''' </summary>
        Private m_CurrentCustomerShipTos As IEnumerable(Of CustomerShipTo)
        Private m_CustomerContactTable As DataTable
        ''' <summary>
        ''' Contact list. Unlike the ship-to collection it is not WithEvents, so no change handlers
        ''' are attached to contacts.
        ''' </summary>
        Private m_CustomerContacts As ObjectModel.ObservableCollection(Of CustomerContact)
        ''' <summary>
        ''' Deferred query over m_CustomerContacts that leaves out contacts marked deleted. It is
        ''' evaluated again each time it is enumerated.
        ''' </summary>
        Private m_CurrentCustomerContacts As IEnumerable(Of CustomerContact)
        Private m_Log As DataExchange.Log
#End Region 'Member Variables

#Region "New"
        ''' <summary>
        ''' Builds a customer that is not yet in the database. It creates fresh rows, a new
        ''' GUIDCustomer and active status, and stamps creator and updater with the session user's
        ''' logon and the current time. It also applies the company default terms and branch,
        ''' creates empty child tables, and adds one default ship-to.
        ''' </summary>
        Public Sub New(ByVal Session As Session)
            m_Session = Session
            m_CustomerRow = New Tables.Ar_CustomerDataRow
            m_CustomerInfoRow = New Tables.tbCustomerInfoDataRow
            m_CustomerInfoRow.GUIDCustomer = Common.GetGUID
            m_CustomerRow.Status = True
            m_CustomerRow.CreatedBy = Session.User.LogonID
            m_CustomerRow.CreatedDate = Now
            m_CustomerRow.UpdatedBy = Session.User.LogonID
            m_CustomerRow.UpdatedDate = Now

            ' These assignments go through the TermsCode and GUIDBranch property setters, so both
            ' rows must already exist at this point. The option values are stored as GetOptionStr
            ' returns them, with no check.
            TermsCode = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultTermsCode")
            GUIDBranch = m_Session.Company.GetOptionStr("CustomerInfo", "DefaultBranchID")

            ' The collection is assigned before any ship-to is added, so the WithEvents handler is
            ' already attached when the default ship-to joins below. The filtered query is built
            ' once and stays live.
            m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
            m_CurrentCustomerShipTos = From cs In m_CustomerShipTos Where Not cs.MarkedAsDeleted

            m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
            m_CurrentCustomerContacts = From cc In m_CustomerContacts Where Not cc.MarkedAsDeleted

            ' Child tables are created from the row classes' NewTable helpers for this session.
            ' This gives new ship-tos and contacts the same table schema that a loaded customer
            ' would have.
            m_CustomerShipToTable = Tables.Ar_CustShipDataRow.NewTable(Session)
            m_CustomerShipToInfoTable = Tables.tbCustomerShipToInfoDataRow.NewTable(Session)
            m_CustomerContactTable = Tables.Ar_CustContactDataRow.NewTable(Session)

            Dim TempShipTo As CustomerShipTo
            TempShipTo = New CustomerShipTo(Me)
            Dim ShiptToID As String
            ' The location ID of the initial ship-to comes from the company option, with Main as
            ' the fallback when the option is empty. The location name copies the ID, so an empty
            ' option gives LocationID Main and LocationName Main.
            ShiptToID = Session.Company.GetOptionStr("CustomerInfo", "DefaultCustomerLocationID")
            If ShiptToID = "" Then ShiptToID = "Main"
            TempShipTo.LocationID = ShiptToID
            TempShipTo.LocationName = TempShipTo.LocationID
            ' Default is set before the ship-to joins the collection, so ShipTo_PropertyChanged is
            ' not yet subscribed to it. Because this is the only ship-to, there is nothing else to
            ' clear.
            TempShipTo.Default = True
            m_CustomerShipTos.Add(TempShipTo)
        End Sub

        ''' <summary>
        ''' Creates a ship-to bound to this customer and appends it. The add raises
        ''' CollectionChanged, which subscribes to the new ship-to's PropertyChanged, so setting
        ''' Default on it later clears the flag on the others. The ship-to is returned for the
        ''' caller to fill in.
        ''' </summary>
        Public Function CreateCustomerShipTo() As CustomerShipTo
            Dim CS As CustomerShipTo

            CS = New CustomerShipTo(Me)
            m_CustomerShipTos.Add(CS)

            Return CS
        End Function

        ''' <summary>
        ''' Creates a contact bound to this customer and appends it to the contact list. It is
        ''' returned so the caller can set its fields; no change handling is attached.
        ''' </summary>
        Public Function CreateCustomerContact() As CustomerContact
            Dim CC As CustomerContact

            CC = New CustomerContact(Me)
            m_CustomerContacts.Add(CC)

            Return CC
        End Function

        ''' <summary>
        ''' Linear search over every ship-to, including those marked deleted. LocationID is compared
        ''' case-insensitively under the current culture, and the first match is returned, or
        ''' Nothing when none matches. For example, FindShipTo("main") returns a ship-to whose
        ''' LocationID is Main.
        ''' </summary>
        Public Function FindShipTo(ByVal LocationID As String) As CustomerShipTo
            Dim CS As CustomerShipTo
            For Each CS In m_CustomerShipTos
                If String.Equals(CS.LocationID, LocationID, StringComparison.CurrentCultureIgnoreCase) Then
                    Return CS
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Wraps plain DataRows in the typed row classes and hands off to the typed constructor, so
        ''' both entry points share one loading routine.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal CustomerRow As DataRow, ByVal CustomerInfoRow As DataRow, _
                       ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
            Me.New(Session, New Tables.Ar_CustomerDataRow(CustomerRow), New Tables.tbCustomerInfoDataRow(CustomerInfoRow), CustomerShipTos, CustomerShipToInfos, CustomerContacts)
        End Sub

        ''' <summary>
        ''' Adopts the given rows and tables as this customer's storage, keeping references to the
        ''' passed objects. It builds one CustomerShipTo for each row in CustomerShipTos, paired
        ''' with its info row, and then one CustomerContact for each contact row. LoadByCustomerID
        ''' calls it with data it has just read.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal CustomerRow As Tables.Ar_CustomerDataRow, ByVal CustomerInfoRow As Tables.tbCustomerInfoDataRow, _
                       ByVal CustomerShipTos As DataTable, ByVal CustomerShipToInfos As DataTable, ByVal CustomerContacts As DataTable)
            ' Sorted view keyed on CustomerId and then LocationID, so Find can locate a ship-to's
            ' info row by those two values in that order. The empty filter and the CurrentRows
            ' state keep every current row.
            Dim DVShipToInfo As New DataView(CustomerShipToInfos, "", "CustomerId, LocationID", DataViewRowState.CurrentRows)

            m_Session = Session
            m_CustomerRow = CustomerRow
            m_CustomerInfoRow = CustomerInfoRow
            m_CustomerShipToTable = CustomerShipTos
            m_CustomerShipToInfoTable = CustomerShipToInfos
            m_CustomerContactTable = CustomerContacts

            m_CustomerShipTos = New ObjectModel.ObservableCollection(Of CustomerShipTo)
            Dim Index As Integer
            Dim ShipToInfoRow As DataRow
            For Each ShipToRow As DataRow In CustomerShipTos.Rows
                ' The key array must follow the sort order: the ship-to's CustId is matched
                ' against CustomerId, and LocationID against LocationID. Find returns -1 when no
                ' info row matches.
                Index = DVShipToInfo.Find(New Object() {ShipToRow("CustId"), ShipToRow("LocationID")})
                ' A ship-to without an info row gets one here, with a new GUIDLocation and the
                ' same customer and location keys. It is added to CustomerShipToInfos, the table
                ' this object keeps, so the live view over that table includes it as well.
                If Index < 0 Then
                    ShipToInfoRow = CustomerShipToInfos.NewRow
                    ShipToInfoRow.Item("GUIDLocation") = Guid.NewGuid
                    ShipToInfoRow.Item("CustomerId") = ShipToRow("CustId")
                    ShipToInfoRow.Item("LocationID") = ShipToRow("LocationID")
                    CustomerShipToInfos.Rows.Add(ShipToInfoRow)
                Else
                    ShipToInfoRow = DVShipToInfo(Index).Row
                End If
                ' Adding to the WithEvents collection raises CollectionChanged, so each loaded
                ' ship-to is subscribed for Default changes as it arrives.
                m_CustomerShipTos.Add(New CustomerShipTo(Me, ShipToRow, ShipToInfoRow))
            Next
            ' Built after the loop, but because the query is deferred it would see every item
            ' either way.
            m_CurrentCustomerShipTos = From cs In m_CustomerShipTos Where Not cs.MarkedAsDeleted

            m_CustomerContacts = New ObjectModel.ObservableCollection(Of CustomerContact)
            ' Each contact row becomes a CustomerContact in the order the rows appear in the
            ' table. No filtering happens here; rows are taken as the caller supplied them.
            For Each CustomerContactRow As DataRow In CustomerContacts.Rows
                m_CustomerContacts.Add(New CustomerContact(Me, CustomerContactRow))
            Next
            m_CurrentCustomerContacts = From cc In m_CustomerContacts Where Not cc.MarkedAsDeleted
        End Sub


        ''' <summary>
        ''' Generic setter by column name, for callers that hold the name as text. A Nothing value
        ''' returns without changing anything. The column is looked up in the Ar_Customer table
        ''' first and then in tbCustomerInfo, so a name found in both resolves to the customer
        ''' table. A name found in neither passes Nothing as the column to Common.SetProperty,
        ''' together with the culture and the date format.
        ''' </summary>
        Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, Optional ByVal CultureInfo As System.Globalization.CultureInfo = Nothing, Optional ByVal DateTimeFormat As String = "")
            Dim DataColumn As DataColumn
            If Value Is Nothing Then
                Exit Sub
            Else
                If CustomerTable.Columns.Contains(PropertyName) Then
                    DataColumn = CustomerTable.Columns(PropertyName)
                ElseIf CustomerInfoTable.Columns.Contains(PropertyName) Then
                    DataColumn = CustomerInfoTable.Columns(PropertyName)
                Else
                    DataColumn = Nothing
                End If
                Common.SetProperty(Me, PropertyName, Value, DataColumn, CultureInfo, DateTimeFormat)
            End If
        End Sub
#End Region 'New

#Region "Properties"

        ''' <summary>
        ''' The live collection, which still holds ship-tos marked deleted. CurrentCustomerShipTos
        ''' shows only the ones not marked.
        ''' </summary>
        Public ReadOnly Property CustomerShipTos() As ObjectModel.ObservableCollection(Of CustomerShipTo)
            Get
                Return m_CustomerShipTos
            End Get
        End Property

        Public ReadOnly Property CurrentCustomerShipTos() As IEnumerable(Of CustomerShipTo)
            Get
                Return m_CurrentCustomerShipTos
            End Get
        End Property

        ''' <summary>
        ''' The live contact collection, including contacts marked deleted. CurrentCustomerContacts
        ''' filters those out.
        ''' </summary>
        Public ReadOnly Property CustomerContacts() As ObjectModel.ObservableCollection(Of CustomerContact)
            Get
                Return m_CustomerContacts
            End Get
        End Property

        Public ReadOnly Property CurrentCustomerContacts() As IEnumerable(Of CustomerContact)
            Get
                Return m_CurrentCustomerContacts
            End Get
        End Property


        ''' <summary>
        ''' Taken from the row's parent table, so it depends on the wrapped DataRow belonging to a
        ''' table. SetProperty uses it to look up columns.
        ''' </summary>
        Public ReadOnly Property CustomerTable() As DataTable
            Get
                Return m_CustomerRow.DataRow.Table
            End Get
        End Property


        ''' <summary>
        ''' Parent table of the info row. It is the second place SetProperty searches for a column
        ''' name.
        ''' </summary>
        Public ReadOnly Property CustomerInfoTable() As DataTable
            Get
                Return m_CustomerInfoRow.DataRow.Table
            End Get
        End Property


        Public ReadOnly Property CustomerShipToTable() As DataTable
            Get
                Return m_CustomerShipToTable
            End Get
        End Property

        Public ReadOnly Property CustomerShipToInfoTable() As DataTable
            Get
                Return m_CustomerShipToInfoTable
            End Get
        End Property


        Public ReadOnly Property CustomerContactTable() As DataTable
            Get
                Return m_CustomerContactTable
            End Get
        End Property

#End Region 'Properties

#Region "LoadByPK"

        ''' <summary>
        ''' The primary key is the customer ID, so this simply delegates to LoadByCustomerID.
        ''' </summary>
        Public Overloads Shared Function LoadByPK(ByVal Session As Session, ByVal CustomerPK As String) As Customer
            Return LoadByCustomerID(Session, CustomerPK)
        End Function

        ''' <summary>
        ''' Reads the customer, its info row, its ship-tos, the ship-to info rows and its contacts
        ''' with separate parameterized queries, then passes them all to the typed constructor. A
        ''' missing customer raises an exception, and a missing info row is created in memory. The
        ''' child queries use CustId from the loaded row rather than the argument, so they match the
        ''' stored value exactly.
        ''' </summary>
        Public Shared Function LoadByCustomerID(ByVal Session As Session, ByVal CustomerID As String) As Customer
            Dim CustomerTable, CustomerInfoTable, CustomerShipToTable, CustomerShipToInfoTable, CustomerContactTable As DataTable
            Dim CustomerRow As Tables.Ar_CustomerDataRow
            Dim CustomerInfoRow As Tables.tbCustomerInfoDataRow
            Dim newRow As DataRow

            ' The stored CustId must equal the argument. Only the first returned row is used when
            ' more than one row matches.
            Dim CustomerCommand As New SqlClient.SqlCommand("SELECT * FROM Ar_Customer WHERE CustId = @CustomerID")
            ' Concatenating with an empty string turns a Nothing ID into an empty string, so the
            ' parameter never carries a null.
            CustomerCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerID
            CustomerTable = Session.Connections.ReturnDataSet(CustomerCommand, "Ar_Customer", False).Tables(0)
            ' An empty result raises ACCTivateException with the requested ID in the message, and
            ' no further tables are read.
            If CustomerTable.Rows.Count = 0 Then
                Throw New ACCTivateException("Customer '" & CustomerID & "' is not found in database")
            End If
            CustomerRow = New Tables.Ar_CustomerDataRow(CustomerTable.Rows(0))
            CustomerInfoTable = Tables.tbCustomerInfoDataRow.OpenDataTableByCustomerID(Session.Connections, "*", CustomerRow.CustId)
            ' When tbCustomerInfo has no row for this customer, a new row with the customer's ID
            ' and a new GUIDCustomer is added to the returned table. That way the wrap below
            ' always has a row to use.
            If CustomerInfoTable.Rows.Count = 0 Then
                newRow = CustomerInfoTable.NewRow
                newRow.Item("CustomerID") = CustomerRow.CustId
                newRow.Item("GUIDCustomer") = Guid.NewGuid()
                CustomerInfoTable.Rows.Add(newRow)
            End If
            CustomerInfoRow = New Tables.tbCustomerInfoDataRow(CustomerInfoTable.Rows(0))
            Dim ShipToCommand As New SqlClient.SqlCommand("SELECT * FROM Ar_CustShip WHERE CustId = @CustomerID")
            ShipToCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerRow.CustId
            CustomerShipToTable = Session.Connections.ReturnDataSet(ShipToCommand, "Ar_CustShip", False).Tables(0)
            ' Selects info rows for this customer whose LocationID is returned by the subquery.
            ' Any ship-to left without an info row here gets a fresh one in the constructor's
            ' pairing loop.
            Dim ShipToInfoCommand As New SqlClient.SqlCommand("SELECT * FROM tbCustomerShipToInfo WHERE CustomerID = @CustomerID AND LocationID IN (SELECT LocationID FROM Ar_Customer WHERE CustId = @CustomerID)")
            ShipToInfoCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerRow.CustId
            CustomerShipToInfoTable = Session.Connections.ReturnDataSet(ShipToInfoCommand, "tbCustomerShipToInfo", False).Tables(0)
            Dim ContactCommand As New SqlClient.SqlCommand("SELECT * FROM Ar_CustContact WHERE CustomerId = @CustomerID")
            ContactCommand.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerRow.CustId
            CustomerContactTable = Session.Connections.ReturnDataSet(ContactCommand, "Ar_CustContact", False).Tables(0)
            Return New Customer(Session, CustomerRow, CustomerInfoRow, CustomerShipToTable, CustomerShipToInfoTable, CustomerContactTable)
        End Function
#End Region 'Load

        ''' <summary>
        ''' Replaceable session. Lookups and Update use whichever session is current when they run,
        ''' not the one given at construction.
        ''' </summary>
        Public Property Session() As Session
            Get
                Return m_Session
            End Get
            Set(ByVal value As Session)
                m_Session = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the session through IBusinessLogicObject without a second public member.
        ''' </summary>
        Private ReadOnly Property BusinessLogicObjectSession() As Session Implements IBusinessLogicObject.Session
            Get
                Return Me.Session
            End Get
        End Property

        Public ReadOnly Property CustomerRow() As Tables.Ar_CustomerDataRow
            Get
                Return m_CustomerRow
            End Get
        End Property

        Public ReadOnly Property CustomerInfoRow() As Tables.tbCustomerInfoDataRow
            Get
                Return m_CustomerInfoRow
            End Get
        End Property

#Region "Delete"
        ''' <summary>
        ''' Marks rather than removes. The customer row, the info row and each ship-to are flagged,
        ''' and the ship-tos stay in the collection so GenerateUpdateStatements still visits them.
        ''' Only those three are flagged; the contact list is not visited. Nothing reaches the
        ''' database until Update.
        ''' </summary>
        Public Sub Delete() Implements ACCTivateAppInterfaces.ICustomer.Delete
            Dim CS As CustomerShipTo
            m_CustomerRow.MarkAsDeleted()
            m_CustomerInfoRow.MarkAsDeleted()
            For Each CS In m_CustomerShipTos
                CS.Delete()
            Next
        End Sub
#End Region 'Delete

#Region "Update"
        ''' <summary>
        ''' Reflects only the main row's flag, which Delete sets.
        ''' </summary>
        Public ReadOnly Property MarkedAsDeleted() As Boolean Implements ACCTivateAppInterfaces.ICustomer.MarkedAsDeleted
            Get
                Return m_CustomerRow.MarkedAsDeleted
            End Get
        End Property

        ''' <summary>
        ''' Delegates to the main row, so it says nothing about the state of the info row or the
        ''' child rows.
        ''' </summary>
        Public ReadOnly Property InDatabase() As Boolean Implements ACCTivateAppInterfaces.ICustomer.InDatabase
            Get
                Return m_CustomerRow.InDatabase
            End Get
        End Property

        ''' <summary>
        ''' Appends to the caller's list in a fixed order: main row, info row, every ship-to, then
        ''' every contact. The full collections are walked, including items marked deleted, so
        ''' statements are produced for them too. The list belongs to the caller and may already
        ''' hold other statements.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements ACCTivateAppInterfaces.ICustomer.GenerateUpdateStatements
            Statements.Add(m_CustomerRow.GenerateUpdateStatement(True))
            Statements.Add(m_CustomerInfoRow.GenerateUpdateStatement(True))
            Dim CS As CustomerShipTo
            For Each CS In m_CustomerShipTos
                CS.GenerateUpdateStatements(Statements)
            Next
            Dim CC As CustomerContact
            For Each CC In m_CustomerContacts
                CC.GenerateUpdateStatements(Statements)
            Next
        End Sub

        Public Overridable Sub Update() Implements ACCTivateAppInterfaces.ICustomer.Update
            ' The parameterless overload passes False.
            Update(False)
        End Sub
        ''' <summary>
        ''' Builds a fresh statement list on every call and hands the whole list to
        ''' ExecuteADODotNetCommands in one call. The statements keep the order in which
        ''' GenerateUpdateStatements added them.
        ''' </summary>
        Public Overridable Sub Update(ByVal DisableJITSync As Boolean) Implements ACCTivateAppInterfaces.ICustomer.Update

            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            Session.Connections.ExecuteADODotNetCommands(Statements, False)
        End Sub
#End Region

#Region "Setters and Getters for member variables"
        ''' <summary>
        ''' Read-only. A new customer gets its value from Common.GetGUID in the constructor, and a
        ''' loaded one gets it from the database or from the GUID made on load when no info row
        ''' existed.
        ''' </summary>
        Public ReadOnly Property GUIDCustomer() As String Implements ACCTivateAppInterfaces.ICustomer.GUIDCustomer
            Get
                Return m_CustomerInfoRow.GUIDCustomer
            End Get
        End Property

        ''' <summary>
        ''' The setter writes both rows so that the main row and the info row keep the same customer
        ''' ID.
        ''' </summary>
        Public Property CustId() As String Implements ACCTivateAppInterfaces.ICustomer.CustId
            Get
                Return m_CustomerRow.CustId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CustId = Value
                m_CustomerInfoRow.CustomerID = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the same column as CustId, but its setter updates only the Ar_Customer
        ''' row and leaves the info row's CustomerID unchanged.
        ''' </summary>
        Public Property CustListID() As String
            Get
                Return m_CustomerRow.CustId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CustId = Value
            End Set
        End Property

        Public Property Name() As String Implements ACCTivateAppInterfaces.ICustomer.Name
            Get
                Return m_CustomerRow.Name
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Name = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns a new CustomerSoldToAddress over this customer on every read, so two reads give
        ''' two distinct objects.
        ''' </summary>
        Public ReadOnly Property SoldToAddress() As CustomerSoldToAddress
            Get
                Return New CustomerSoldToAddress(Me)
            End Get
        End Property

        Public Property Address() As String Implements ACCTivateAppInterfaces.ICustomer.Address
            Get
                Return m_CustomerRow.Address
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address = Value
            End Set
        End Property

        Public Property Address2() As String Implements ACCTivateAppInterfaces.ICustomer.Address2
            Get
                Return m_CustomerRow.Address2
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Address2 = Value
            End Set
        End Property

        Public Property City() As String Implements ACCTivateAppInterfaces.ICustomer.City
            Get
                Return m_CustomerRow.City
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.City = Value
            End Set
        End Property

        Public Property State() As String Implements ACCTivateAppInterfaces.ICustomer.State
            Get
                Return m_CustomerRow.State
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.State = Value
            End Set
        End Property

        Public Property Zip() As String Implements ACCTivateAppInterfaces.ICustomer.Zip
            Get
                Return m_CustomerRow.Zip
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Zip = Value
            End Set
        End Property

        Public Property Country() As String Implements ACCTivateAppInterfaces.ICustomer.Country
            Get
                Return m_CustomerRow.Country
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Country = Value
            End Set
        End Property

        Public Property EMailAddress() As String Implements ACCTivateAppInterfaces.ICustomer.EMailAddress
            Get
                Return m_CustomerRow.EMailAddress
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.EMailAddress = Value
            End Set
        End Property

        Public Property CntySalesTaxId() As String Implements ACCTivateAppInterfaces.ICustomer.CntySalesTaxId
            Get
                Return m_CustomerRow.CntySalesTaxId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CntySalesTaxId = Value
            End Set
        End Property

        Public Property CustPriceCatId() As String Implements ACCTivateAppInterfaces.ICustomer.CustPriceCatId
            Get
                Return m_CustomerRow.CustPriceCatID
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.CustPriceCatID = Value
            End Set
        End Property

        Public Property FedExciseId() As String Implements ACCTivateAppInterfaces.ICustomer.FedExciseId
            Get
                Return m_CustomerRow.FedExciseId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.FedExciseId = Value
            End Set
        End Property

        Public Property FEIN() As String Implements ACCTivateAppInterfaces.ICustomer.FEIN
            Get
                Return m_CustomerRow.FEIN
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.FEIN = Value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed and passed to the row unchanged. ICustomer reaches it through the private
        ''' FinanceChg1 and SetFinanceChg below.
        ''' </summary>
        Public Property FinanceChg() As Object
            Get
                Return m_CustomerRow.FinanceChg
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.FinanceChg = Value
            End Set
        End Property

        ''' <summary>
        ''' ICustomer exposes this value as a read-only property plus a separate SetFinanceChg
        ''' method. Both private members forward to the public property, and the same pair pattern
        ''' repeats for each Object-typed field that follows.
        ''' </summary>
        Private ReadOnly Property FinanceChg1() As Object Implements ACCTivateAppInterfaces.ICustomer.FinanceChg
            Get
                Return FinanceChg
            End Get
        End Property

        Private Sub SetFinanceChg(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetFinanceChg
            FinanceChg = Value
        End Sub

        Public Property HighBalance() As Object
            Get
                Return m_CustomerRow.HighBalance
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.HighBalance = Value
            End Set
        End Property

        Private ReadOnly Property HighBalance1() As Object Implements ACCTivateAppInterfaces.ICustomer.HighBalance
            Get
                Return HighBalance
            End Get
        End Property

        Private Sub SetHighBalance(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetHighBalance
            HighBalance = Value
        End Sub

        Public Property HighBalanceDate() As Object
            Get
                Return m_CustomerRow.HighBalanceDate
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.HighBalanceDate = Value
            End Set
        End Property

        Private ReadOnly Property HighBalanceDate1() As Object Implements ACCTivateAppInterfaces.ICustomer.HighBalanceDate
            Get
                Return HighBalanceDate
            End Get
        End Property

        Private Sub SetHighBalanceDate(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetHighBalanceDate
            HighBalanceDate = Value
        End Sub

        Public Property MiscFedTaxId() As Object
            Get
                Return m_CustomerRow.MiscFedTaxId
            End Get
            Set(ByVal Value As Object)
                ' Unlike most other Object-typed setters, this one converts the value with CStr
                ' before it reaches the row. The Misc tax IDs and MunSalesTaxId below do the same.
                m_CustomerRow.MiscFedTaxId = CStr(Value)
            End Set
        End Property

        Private ReadOnly Property MiscFedTaxId1() As Object Implements ACCTivateAppInterfaces.ICustomer.MiscFedTaxId
            Get
                Return MiscFedTaxId
            End Get
        End Property

        Private Sub SetMiscFedTaxId(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetMiscFedTaxId
            MiscFedTaxId = Value
        End Sub

        Public Property MiscMunTaxId() As Object
            Get
                Return m_CustomerRow.MiscMunTaxId
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.MiscMunTaxId = CStr(Value)
            End Set
        End Property

        Private ReadOnly Property MiscMunTaxId1() As Object Implements ACCTivateAppInterfaces.ICustomer.MiscMunTaxId
            Get
                Return MiscMunTaxId
            End Get
        End Property

        Private Sub SetMiscMunTaxId(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetMiscMunTaxId
            MiscMunTaxId = Value
        End Sub

        Public Property MiscStateTaxId() As Object
            Get
                Return m_CustomerRow.MiscStateTaxId
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.MiscStateTaxId = CStr(Value)
            End Set
        End Property

        Private ReadOnly Property MiscStateTaxId1() As Object Implements ACCTivateAppInterfaces.ICustomer.MiscStateTaxId
            Get
                Return MiscStateTaxId
            End Get
        End Property

        Private Sub SetMiscStateTaxId(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetMiscStateTaxId
            MiscStateTaxId = Value
        End Sub


        Public Property MunSalesTaxId() As Object
            Get
                Return m_CustomerRow.MunSalesTaxId
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.MunSalesTaxId = CStr(Value)
            End Set
        End Property

        Private ReadOnly Property MunSalesTaxId1() As Object Implements ACCTivateAppInterfaces.ICustomer.MunSalesTaxId
            Get
                Return MunSalesTaxId
            End Get
        End Property

        Private Sub SetMunSalesTaxId(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetMunSalesTaxId
            MunSalesTaxId = Value
        End Sub

        Public Property OverdueInvoices() As Object
            Get
                Return m_CustomerRow.OverdueInvoices
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.OverdueInvoices = Value
            End Set
        End Property

        Private ReadOnly Property OverdueInvoices1() As Object Implements ACCTivateAppInterfaces.ICustomer.OverdueInvoices
            Get
                Return OverdueInvoices
            End Get
        End Property

        Private Sub SetOverdueInvoices(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetOverdueInvoices
            OverdueInvoices = Value
        End Sub

        Public Property PartialShip() As Object
            Get
                Return m_CustomerRow.PartialShip
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.PartialShip = Value
            End Set
        End Property

        Private ReadOnly Property PartialShip1() As Object Implements ACCTivateAppInterfaces.ICustomer.PartialShip
            Get
                Return PartialShip
            End Get
        End Property


        Private Sub SetPartialShip(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetPartialShip
            PartialShip = Value
        End Sub

        Public Property PrintStmt() As Object
            Get
                Return m_CustomerRow.PrintStmt
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.PrintStmt = Value
            End Set
        End Property

        Private ReadOnly Property PrintStmt1() As Object Implements ACCTivateAppInterfaces.ICustomer.PrintStmt
            Get
                Return PrintStmt
            End Get
        End Property

        Private Sub SetPrintStmt(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetPrintStmt
            PrintStmt = Value
        End Sub

        Public Property SortName() As String Implements ACCTivateAppInterfaces.ICustomer.SortName
            Get
                Return m_CustomerRow.SortName
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.SortName = Value
            End Set
        End Property

        Public Property StateExciseId() As String Implements ACCTivateAppInterfaces.ICustomer.StateExciseId
            Get
                Return m_CustomerRow.StateExciseId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.StateExciseId = Value
            End Set
        End Property

        Public Property TaxCntySale() As Object
            Get
                Return m_CustomerRow.TaxCntySale
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxCntySale = Value
            End Set
        End Property

        Private ReadOnly Property TaxCntySale1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxCntySale
            Get
                Return TaxCntySale
            End Get
        End Property

        Private Sub SetTaxCntySale(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxCntySale
            TaxCntySale = Value
        End Sub

        Public Property TaxFedExc() As Object
            Get
                Return m_CustomerRow.TaxFedExc
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxFedExc = Value
            End Set
        End Property

        Private ReadOnly Property TaxFedExc1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxFedExc
            Get
                Return TaxFedExc
            End Get
        End Property

        Private Sub SetTaxFedExc(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxFedExc
            TaxFedExc = Value
        End Sub

        Public Property TaxFedMisc() As Object
            Get
                Return m_CustomerRow.TaxFedMisc
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxFedMisc = Value
            End Set
        End Property

        Private ReadOnly Property TaxFedMisc1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxFedMisc
            Get
                Return TaxFedMisc
            End Get
        End Property

        Private Sub SetTaxFedMisc(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxFedMisc
            TaxFedMisc = Value
        End Sub

        Public Property TaxMunMisc() As Object
            Get
                Return m_CustomerRow.TaxMunMisc
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxMunMisc = Value
            End Set
        End Property

        Private ReadOnly Property TaxMunMisc1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxMunMisc
            Get
                Return TaxMunMisc
            End Get
        End Property

        Private Sub SetTaxMunMisc(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxMunMisc
            TaxMunMisc = Value
        End Sub

        Public Property TaxMunSale() As Object
            Get
                Return m_CustomerRow.TaxMunSale
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxMunSale = Value
            End Set
        End Property

        Private ReadOnly Property TaxMunSale1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxMunSale
            Get
                Return TaxMunSale
            End Get
        End Property

        Private Sub SetTaxMunSale(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxMunSale
            TaxMunSale = Value
        End Sub

        Public Property TaxStExc() As Object
            Get
                Return m_CustomerRow.TaxStExc
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxStExc = Value
            End Set
        End Property

        Private ReadOnly Property TaxStExc1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxStExc
            Get
                Return TaxStExc
            End Get
        End Property

        Private Sub SetTaxStExc(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxStExc
            TaxStExc = Value
        End Sub

        Public Property TaxStMisc() As Object
            Get
                Return m_CustomerRow.TaxStMisc
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxStMisc = Value
            End Set
        End Property

        Private ReadOnly Property TaxStMisc1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxStMisc
            Get
                Return TaxStMisc
            End Get
        End Property

        Private Sub SetTaxStMisc(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxStMisc
            TaxStMisc = Value
        End Sub

        Public Property TaxStSale() As Object
            Get
                Return m_CustomerRow.TaxStSale
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.TaxStSale = Value
            End Set
        End Property

        Private ReadOnly Property TaxStSale1() As Object Implements ACCTivateAppInterfaces.ICustomer.TaxStSale
            Get
                Return TaxStSale
            End Get
        End Property

        Private Sub SetTaxStSale(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTaxStSale
            TaxStSale = Value
        End Sub

        Public Property TransClass1() As String Implements ACCTivateAppInterfaces.ICustomer.TransClass1
            Get
                Return m_CustomerRow.TransClass1
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.TransClass1 = Value
            End Set
        End Property

        Public Property TransClass2() As String Implements ACCTivateAppInterfaces.ICustomer.TransClass2
            Get
                Return m_CustomerRow.TransClass2
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.TransClass2 = Value
            End Set
        End Property


        Public Property StateSalesTaxId() As String Implements ACCTivateAppInterfaces.ICustomer.StateSalesTaxId
            Get
                Return m_CustomerRow.StateSalesTaxId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.StateSalesTaxId = Value
            End Set
        End Property

        Public Property CreditLimit() As Object
            Get
                Return m_CustomerRow.CreditLimit
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.CreditLimit = Value
            End Set
        End Property

        Private ReadOnly Property CreditLimit1() As Object Implements ACCTivateAppInterfaces.ICustomer.CreditLimit
            Get
                Return CreditLimit
            End Get
        End Property

        Private Sub SetCreditLimit(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCreditLimit
            CreditLimit = value
        End Sub

        ''' <summary>
        ''' The stored value of this column is the first thing GetCustomerCreditStatus checks; a
        ''' held customer returns 3 before any limit or overdue test.
        ''' </summary>
        Public Property CreditHold() As Boolean Implements ACCTivateAppInterfaces.ICustomer.CreditHold
            Get
                Return m_CustomerRow.CreditHold
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.CreditHold = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored on the info row, not on the main customer row like CreditHold.
        ''' </summary>
        Public Property IgnoreOverdueInvoices() As Boolean Implements ACCTivateAppInterfaces.ICustomer.IgnoreOverdueInvoices
            Get
                Return m_CustomerInfoRow.IgnoreOverdueInvoices
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerInfoRow.IgnoreOverdueInvoices = Value
            End Set
        End Property

        ''' <summary>
        ''' A new customer starts with True, set in the one-argument constructor.
        ''' </summary>
        Public Property Status() As Boolean Implements ACCTivateAppInterfaces.ICustomer.Status
            Get
                Return m_CustomerRow.Status
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerRow.Status = Value
            End Set
        End Property

        Public Property CCNumber() As String Implements ACCTivateAppInterfaces.ICustomer.CCNumber
            Get
                Return m_CustomerInfoRow.CCNumber
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CCNumber = Value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed field on the info row. It is exposed to ICustomer through CCExpMonth1 and
        ''' SetCCExpMonth.
        ''' </summary>
        Public Property CCExpMonth() As Object
            Get
                Return m_CustomerInfoRow.CCExpMonth
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.CCExpMonth = Value
            End Set
        End Property

        Private ReadOnly Property CCExpMonth1() As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpMonth
            Get
                Return CCExpMonth
            End Get
        End Property

        Private Sub SetCCExpMonth(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpMonth
            CCExpMonth = value
        End Sub

        Public Property CCExpYear() As Object
            Get
                Return m_CustomerInfoRow.CCExpYear
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.CCExpYear = Value
            End Set
        End Property

        Private ReadOnly Property CCExpYear1() As Object Implements ACCTivateAppInterfaces.ICustomer.CCExpYear
            Get
                Return CCExpYear
            End Get
        End Property

        Private Sub SetCCExpYear(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetCCExpYear
            CCExpYear = value
        End Sub

        Public Property CCName() As String Implements ACCTivateAppInterfaces.ICustomer.CCName
            Get
                Return m_CustomerInfoRow.CCName
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CCName = Value
            End Set
        End Property

        Public Property CCAddress() As String Implements ACCTivateAppInterfaces.ICustomer.CCAddress
            Get
                Return m_CustomerInfoRow.CCAddress
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CCAddress = Value
            End Set
        End Property

        Public Property CCPostalCode() As String Implements ACCTivateAppInterfaces.ICustomer.CCPostalCode
            Get
                Return m_CustomerInfoRow.CCPostalCode
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CCPostalCode = Value
            End Set
        End Property

        Public Property Salutation() As String Implements ACCTivateAppInterfaces.ICustomer.Salutation
            Get
                Return m_CustomerInfoRow.Salutation
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Salutation = Value
            End Set
        End Property

        Public Property FirstName() As String Implements ACCTivateAppInterfaces.ICustomer.FirstName
            Get
                Return m_CustomerInfoRow.FirstName
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.FirstName = Value
            End Set
        End Property

        Public Property MiddleName() As String Implements ACCTivateAppInterfaces.ICustomer.MiddleName
            Get
                Return m_CustomerInfoRow.MiddleName
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.MiddleName = Value
            End Set
        End Property

        Public Property LastName() As String Implements ACCTivateAppInterfaces.ICustomer.LastName
            Get
                Return m_CustomerInfoRow.LastName
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.LastName = Value
            End Set
        End Property

        Public Property Suffix() As String Implements ACCTivateAppInterfaces.ICustomer.Suffix
            Get
                Return m_CustomerInfoRow.Suffix
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Suffix = Value
            End Set
        End Property

        ''' <summary>
        ''' The property name differs from its column: it reads and writes the main row's Method
        ''' field.
        ''' </summary>
        Public Property PaymentMethod() As Object
            Get
                Return m_CustomerRow.Method
            End Get
            Set(ByVal Value As Object)
                m_CustomerRow.Method = Value
            End Set
        End Property
        Private ReadOnly Property PaymentMethod1() As Object Implements ACCTivateAppInterfaces.ICustomer.PaymentMethod
            Get
                Return PaymentMethod
            End Get
        End Property
        Private Sub SetPaymentMethod(ByVal Value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetPaymentMethod
            PaymentMethod = Value
        End Sub

        Public Property Phone() As String Implements ACCTivateAppInterfaces.ICustomer.Phone
            Get
                Return m_CustomerRow.Phone
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone = Value
            End Set
        End Property

        Public Property PhoneDesc() As String Implements ACCTivateAppInterfaces.ICustomer.PhoneDesc
            Get
                Return m_CustomerRow.PhoneDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.PhoneDesc = Value
            End Set
        End Property

        Public Property WebAddress() As String Implements ACCTivateAppInterfaces.ICustomer.WebAddress
            Get
                Return m_CustomerInfoRow.WebAddress
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.WebAddress = Value
            End Set
        End Property

        ''' <summary>
        ''' Object-typed date on the info row, reached through ICustomer by DateOpened1 and
        ''' SetDateOpened.
        ''' </summary>
        Public Property DateOpened() As Object
            Get
                Return m_CustomerInfoRow.DateOpened
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.DateOpened = Value
            End Set
        End Property

        Private ReadOnly Property DateOpened1() As Object Implements ACCTivateAppInterfaces.ICustomer.DateOpened
            Get
                Return DateOpened
            End Get
        End Property

        Private Sub SetDateOpened(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetDateOpened
            DateOpened = value
        End Sub

        Public Property LastCreditReview() As Object
            Get
                Return m_CustomerInfoRow.LastCreditReview
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.LastCreditReview = Value
            End Set
        End Property

        Private ReadOnly Property LastCreditReview1() As Object Implements ACCTivateAppInterfaces.ICustomer.LastCreditReview
            Get
                Return LastCreditReview
            End Get
        End Property

        Private Sub SetLastCreditReview(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetLastCreditReview
            LastCreditReview = value
        End Sub

        Public Property OwnershipStyle() As String Implements ACCTivateAppInterfaces.ICustomer.OwnershipStyle
            Get
                Return m_CustomerInfoRow.OwnershipStyle
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.OwnershipStyle = Value
            End Set
        End Property

        Public Property AnnualSales() As Object
            Get
                Return m_CustomerInfoRow.AnnualSales
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.AnnualSales = Value
            End Set
        End Property

        Private ReadOnly Property AnnualSales1() As Object Implements ACCTivateAppInterfaces.ICustomer.AnnualSales
            Get
                Return AnnualSales
            End Get
        End Property

        Private Sub SetAnnualSales(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetAnnualSales
            AnnualSales = value
        End Sub

        Public Property CreditRating() As String Implements ACCTivateAppInterfaces.ICustomer.CreditRating
            Get
                Return m_CustomerInfoRow.CreditRating
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CreditRating = Value
            End Set
        End Property

        Public Property CreditRatingSource() As String Implements ACCTivateAppInterfaces.ICustomer.CreditRatingSource
            Get
                Return m_CustomerInfoRow.CreditRatingSource
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.CreditRatingSource = Value
            End Set
        End Property

        Public Property ClosingAgeHistory() As String Implements ACCTivateAppInterfaces.ICustomer.ClosingAgeHistory
            Get
                Return m_CustomerInfoRow.ClosingAgeHistory
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.ClosingAgeHistory = Value
            End Set
        End Property

        ''' <summary>
        ''' Lives on the info row, while CustPriceCatId lives on the main row; the two are separate
        ''' columns.
        ''' </summary>
        Public Property PriceCode() As String Implements ACCTivateAppInterfaces.ICustomer.PriceCode
            Get
                Return m_CustomerInfoRow.PriceCode
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.PriceCode = Value
            End Set
        End Property

        Public Property TradeDiscountPct() As Object
            Get
                Return m_CustomerInfoRow.TradeDiscountPct
            End Get
            Set(ByVal Value As Object)
                m_CustomerInfoRow.TradeDiscountPct = Value
            End Set
        End Property

        Private ReadOnly Property TradeDiscountPct1() As Object Implements ACCTivateAppInterfaces.ICustomer.TradeDiscountPct
            Get
                Return TradeDiscountPct
            End Get
        End Property

        Private Sub SetTradeDiscountPct(ByVal value As Object) Implements ACCTivateAppInterfaces.ICustomer.SetTradeDiscountPct
            TradeDiscountPct = value
        End Sub

        Public Property InvoiceText() As String Implements ACCTivateAppInterfaces.ICustomer.InvoiceText
            Get
                Return m_CustomerInfoRow.InvoiceText
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.InvoiceText = Value
            End Set
        End Property

        Public Property Login() As String Implements ACCTivateAppInterfaces.ICustomer.Login
            Get
                Return m_CustomerInfoRow.Login
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Login = Value
            End Set
        End Property

        Public Property Password() As String Implements ACCTivateAppInterfaces.ICustomer.Password
            Get
                Return m_CustomerInfoRow.Password
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.Password = Value
            End Set
        End Property

        Public Property DefaultReference() As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference
            Get
                Return m_CustomerInfoRow.DefaultReference
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.DefaultReference = Value
            End Set
        End Property

        Public Property DefaultReference2() As String Implements ACCTivateAppInterfaces.ICustomer.DefaultReference2
            Get
                Return m_CustomerInfoRow.DefaultReference2
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.DefaultReference2 = Value
            End Set
        End Property
        Public Property AlternateCustomerID() As String Implements ACCTivateAppInterfaces.ICustomer.AlternateCustomerID
            Get
                Return m_CustomerInfoRow.AlternateCustomerID
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.AlternateCustomerID = Value
            End Set
        End Property
        Public Property MarketingCode() As String Implements ACCTivateAppInterfaces.ICustomer.MarketingCode
            Get
                Return m_CustomerInfoRow.MarketingCode
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.MarketingCode = Value
            End Set
        End Property

        ''' <summary>
        ''' The stored link to an EDI partner. It can be set directly or through TradingPartner,
        ''' which looks it up from a partner ID.
        ''' </summary>
        Public Property GUIDPartner() As String Implements ACCTivateAppInterfaces.ICustomer.GUIDPartner
            Get
                Return m_CustomerInfoRow.GUIDPartner
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDPartner = Value
            End Set
        End Property

        ''' <summary>
        ''' Presents the partner by its PartnerID, while only GUIDPartner is stored. The getter
        ''' queries tbEDIPartner on every read and appends an empty string, so no match reads as
        ''' empty. The setter only finds partners whose Active is non-zero, and an empty value
        ''' clears the link without a query. Unlike BranchId, it raises no exception when the lookup
        ''' finds nothing.
        ''' </summary>
        Public Property TradingPartner() As String
            Get
                Dim Command As New SqlClient.SqlCommand("SELECT PartnerID FROM tbEDIPartner WHERE GUIDPartner = @GUIDPartner")
                ' The stored GUID string is converted to a database GUID value for the
                ' uniqueidentifier parameter.
                Command.Parameters.Add("GUIDPartner", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerInfoRow.GUIDPartner)
                Return Session.Connections.ReturnValue(Command, "PartnerID") & ""
            End Get
            Set(ByVal Value As String)
                If Value <> "" Then
                    Dim Command As New SqlClient.SqlCommand("SELECT GUIDPartner FROM tbEDIPartner WHERE PartnerID = @PartnerID AND Active <> 0")
                    Command.Parameters.Add("PartnerID", SqlDbType.VarChar).Value = Value
                    m_CustomerInfoRow.GUIDPartner = Common.DBGUIDToString(Session.Connections.ReturnValue(Command, "GUIDPartner")) & ""
                Else
                    m_CustomerInfoRow.GUIDPartner = ""
                End If
            End Set
        End Property
        ''' <summary>
        ''' Set at construction from the DefaultBranchID option, and also by the BranchId setter.
        ''' </summary>
        Public Property GUIDBranch() As String Implements ACCTivateAppInterfaces.ICustomer.GUIDBranch
            Get
                Return m_CustomerInfoRow.GUIDBranch
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDBranch = Value
            End Set
        End Property
        ''' <summary>
        ''' Looks up the branch ID for the stored GUID on every read. Setting it translates an ID
        ''' back to a GUID: an empty value clears the branch, a known ID stores its GUID, and an
        ''' unknown ID raises ACCTivateWarningException before anything changes, so GUIDBranch keeps
        ''' its earlier value.
        ''' </summary>
        Public Property BranchId() As String Implements ACCTivateAppInterfaces.ICustomer.BranchId
            Get
                Return Session.Company.GetBranchIDFromGUIDBranch(m_CustomerInfoRow.GUIDBranch) + ""
            End Get
            Set(ByVal Value As String)
                Dim GUIDBranch As String
                If Value = "" Then
                    GUIDBranch = ""
                Else
                    ' The result is converted to a string with an empty string appended, and the
                    ' empty check below is what detects that no branch matched.
                    GUIDBranch = Common.DBGUIDToString(Session.Company.GetGUIDBranchFromBranchID(Value)) & ""
                    If GUIDBranch = "" Then
                        Throw New ACCTivateWarningException("Unknown branch ID '" & Value & "'")
                    End If
                End If
                ' Me is needed because the local variable shadows the property name; the
                ' assignment goes through the GUIDBranch setter.
                Me.GUIDBranch = GUIDBranch
            End Set
        End Property

        Public Property GUIDReferredBy() As String Implements ACCTivateAppInterfaces.ICustomer.GUIDReferredBy
            Get
                Return m_CustomerInfoRow.GUIDReferredBy
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDReferredBy = Value
            End Set
        End Property

        ''' <summary>
        ''' Accepts only C, V, O or an empty string and throws for anything else, leaving the stored
        ''' value unchanged. It chooses the table that ReferredBy reads and writes, so it has to be
        ''' set before ReferredBy is assigned.
        ''' </summary>
        Public Property ReferredByType() As String Implements ACCTivateAppInterfaces.ICustomer.ReferredByType
            Get
                Return m_CustomerInfoRow.ReferredByType
            End Get
            Set(ByVal Value As String)
                If Value <> "C" And Value <> "V" And Value <> "O" And Value <> "" Then
                    Throw New ACCTivateException("ReferredByType must be C, V, O, or empty.")
                End If
                m_CustomerInfoRow.ReferredByType = Value
            End Set
        End Property

        ''' <summary>
        ''' Resolves GUIDReferredBy to a display name from the table chosen by ReferredByType: a
        ''' customer full name for C, a vendor ID for V, or an other-name record for O. Each query
        ''' aliases its column to Name so one ReturnValue call serves all three. An empty or
        ''' unrecognised type returns an empty string without a query.
        ''' </summary>
        Public Property ReferredBy() As String Implements ACCTivateAppInterfaces.ICustomer.ReferredBy
            Get
                Dim Command As New SqlClient.SqlCommand()
                If ReferredByType = "C" Then
                    Command.CommandText = "SELECT FullName AS Name FROM CustomerFullName WHERE GUIDCustomer = @GUID"
                ElseIf ReferredByType = "V" Then
                    Command.CommandText = "SELECT VendorID AS Name FROM tbVendor WHERE GUIDVendor  = @GUID"
                ElseIf ReferredByType = "O" Then
                    Command.CommandText = "SELECT Name FROM tbOtherName WHERE GUIDOtherName = @GUID"
                Else
                    Return ""
                End If
                Command.Parameters.Add("GUID", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerInfoRow.GUIDReferredBy)
                Return Session.Connections.ReturnValue(Command, "Name") & ""
            End Get
            Set(ByVal Value As String)
                ' The setter does the reverse lookup by name. With a non-empty value the type must
                ' already be C, V or O, or an exception is raised. An empty value clears the GUID
                ' whatever the type. A name that is not found stores whatever the converted lookup
                ' result is, without raising.
                If Value <> "" Then
                    Dim Command As New SqlClient.SqlCommand()
                    If ReferredByType = "C" Then
                        Command.CommandText = "SELECT GUIDCustomer AS GUID FROM CustomerFullName WHERE FullName = @Name"
                    ElseIf ReferredByType = "V" Then
                        Command.CommandText = "SELECT GUIDVendor AS GUID FROM tbVendor WHERE VendorID = @Name"
                    ElseIf ReferredByType = "O" Then
                        Command.CommandText = "SELECT GUIDOtherName AS GUID FROM tbOtherName WHERE Name = @Name"
                    Else
                        Throw New ACCTivateException("ReferredByType is unset")
                    End If
                    Command.Parameters.Add("Name", SqlDbType.VarChar).Value = Value
                    m_CustomerInfoRow.GUIDReferredBy = Common.DBGUIDToString(Session.Connections.ReturnValue(Command, "GUID")) & ""
                Else
                    m_CustomerInfoRow.GUIDReferredBy = ""
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looks up the description for a numeric phone type and serves all four PhoneTypeDesc
        ''' getters. The integer is concatenated into the SQL, which can only add digits and an
        ''' optional minus sign. A DBNull result raises ACCTivateWarningException naming the type,
        ''' and the Object result is converted to String on return.
        ''' </summary>
        Friend Shared Function GetPhoneTypeDescription(ByVal Session As Session, ByVal PhoneType As Integer) As String
            Dim Value As Object
            Value = Session.Connections.ReturnValue("SELECT Description FROM tbPhoneType WHERE PhoneType = " & PhoneType, "Description")
            If IsDBNull(Value) Then
                Throw New ACCTivateWarningException("Unknown phone type '" & PhoneType & "'")
            End If
            Return Value
        End Function

        ''' <summary>
        ''' Turns user input into a phone type number. Empty input returns Nothing, which as an
        ''' Integer is 0. A number from 1 to 3 is accepted directly without a lookup: "2" returns 2,
        ''' while "4" or "0" fall through and are looked up as descriptions. Any other text must
        ''' match a tbPhoneType description, or ACCTivateWarningException is raised.
        ''' </summary>
        Friend Shared Function GetPhoneTypeFromDescription(ByVal Session As Session, ByVal Description As String) As Integer
            Dim Value As Integer
            Dim Value2 As Object
            If Description = "" Then
                Return Nothing
            End If
            ' Inside the parentheses And, not AndAlso, means both comparisons run. Neither
            ' comparison has side effects, so the result is the same.
            If Integer.TryParse(Description, Value) AndAlso (Value > 0 And Value <= 3) Then
                Return Value
            End If
            Dim Command As New SqlClient.SqlCommand("SELECT PhoneType FROM tbPhoneType WHERE Description = @Description")
            Command.Parameters.Add("@Description", SqlDbType.VarChar).Value = Description
            Value2 = Session.Connections.ReturnValue(Command, "PhoneType")
            If IsDBNull(Value2) Then
                Throw New ACCTivateWarningException("Unknown phone type '" & Description & "'")
            End If
            Return Value2
        End Function


        ''' <summary>
        ''' Stores the raw number. PhoneTypeDesc converts it to and from text through the shared
        ''' helpers.
        ''' </summary>
        Public Property PhoneType() As Integer Implements ACCTivateAppInterfaces.ICustomer.PhoneType
            Get
                Return m_CustomerRow.PhoneType
            End Get
            Set(ByVal Value As Integer)
                m_CustomerRow.PhoneType = Value
            End Set
        End Property

        ''' <summary>
        ''' Queries the database on every read and every write. A read throws when the stored type
        ''' has no tbPhoneType row.
        ''' </summary>
        Public Property PhoneTypeDesc() As String Implements ACCTivateAppInterfaces.ICustomer.PhoneTypeDesc
            Get
                Return GetPhoneTypeDescription(m_Session, m_CustomerRow.PhoneType)
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.PhoneType = GetPhoneTypeFromDescription(m_Session, Value)
            End Set
        End Property

        Public Property Phone2() As String Implements ACCTivateAppInterfaces.ICustomer.Phone2
            Get
                Return m_CustomerRow.Phone2
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone2 = Value
            End Set
        End Property

        Public Property Phone2Desc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone2Desc
            Get
                Return m_CustomerRow.Phone2Desc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone2Desc = Value
            End Set
        End Property
        ''' <summary>
        ''' Same storage pattern as PhoneType, for the second phone number on the main row.
        ''' </summary>
        Public Property Phone2Type() As Integer Implements ACCTivateAppInterfaces.ICustomer.Phone2Type
            Get
                Return m_CustomerRow.Phone2Type
            End Get
            Set(ByVal Value As Integer)
                m_CustomerRow.Phone2Type = Value
            End Set
        End Property
        Public Property Phone2TypeDesc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone2TypeDesc
            Get
                Return GetPhoneTypeDescription(m_Session, m_CustomerRow.Phone2Type)
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone2Type = GetPhoneTypeFromDescription(m_Session, Value)
            End Set
        End Property

        Public Property Phone3() As String Implements ACCTivateAppInterfaces.ICustomer.Phone3
            Get
                Return m_CustomerRow.Phone3
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone3 = Value
            End Set
        End Property

        Public Property Phone3Desc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone3Desc
            Get
                Return m_CustomerRow.Phone3Desc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone3Desc = Value
            End Set
        End Property

        Public Property Phone3Type() As Integer Implements ACCTivateAppInterfaces.ICustomer.Phone3Type
            Get
                Return m_CustomerRow.Phone3Type
            End Get
            Set(ByVal Value As Integer)
                m_CustomerRow.Phone3Type = Value
            End Set
        End Property

        Public Property Phone3TypeDesc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone3TypeDesc
            Get
                Return GetPhoneTypeDescription(m_Session, m_CustomerRow.Phone3Type)
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone3Type = GetPhoneTypeFromDescription(m_Session, Value)
            End Set
        End Property

        Public Property Phone4() As String Implements ACCTivateAppInterfaces.ICustomer.Phone4
            Get
                Return m_CustomerRow.Phone4
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone4 = Value
            End Set
        End Property

        Public Property Phone4Desc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone4Desc
            Get
                Return m_CustomerRow.Phone4Desc
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone4Desc = Value
            End Set
        End Property

        Public Property Phone4Type() As Integer Implements ACCTivateAppInterfaces.ICustomer.Phone4Type
            Get
                Return m_CustomerRow.Phone4Type
            End Get
            Set(ByVal Value As Integer)
                m_CustomerRow.Phone4Type = Value
            End Set
        End Property

        Public Property Phone4TypeDesc() As String Implements ACCTivateAppInterfaces.ICustomer.Phone4TypeDesc
            Get
                Return GetPhoneTypeDescription(m_Session, m_CustomerRow.Phone4Type)
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.Phone4Type = GetPhoneTypeFromDescription(m_Session, Value)
            End Set
        End Property

        ''' <summary>
        ''' The property name differs from its column: it maps to the main row's TypeId.
        ''' </summary>
        Public Property CustomerType() As String Implements ACCTivateAppInterfaces.ICustomer.CustomerType
            Get
                Return m_CustomerRow.TypeId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.TypeId = Value
            End Set
        End Property

        Public Property SellerId() As String Implements ACCTivateAppInterfaces.ICustomer.SellerId
            Get
                Return m_CustomerRow.SellerId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.SellerId = Value
            End Set
        End Property
        ''' <summary>
        ''' Set at construction from the DefaultTermsCode company option.
        ''' </summary>
        Public Property TermsCode() As String Implements ACCTivateAppInterfaces.ICustomer.TermsCode
            Get
                Return m_CustomerRow.TermsCode
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.TermsCode = Value
            End Set
        End Property

        Public Property ARAcntId() As String Implements ACCTivateAppInterfaces.ICustomer.ARAcntId
            Get
                Return m_CustomerRow.ARAcntId
            End Get
            Set(ByVal Value As String)
                m_CustomerRow.ARAcntId = Value
            End Set
        End Property

#End Region 'Setters and Getters for member variables

#Region "Static Members"

        ''' <summary>
        ''' Splits a colon-separated hierarchical ID at its last colon. For "Parent:Sub:Job" the
        ''' last colon is at position 11, giving ParentID "Parent:Sub" and ChildID "Job". With no
        ''' colon ParentID is empty and ChildID is the whole ID, and a trailing colon, as in "A:",
        ''' gives ParentID "A" and an empty ChildID.
        ''' </summary>
        Public Shared Sub SplitCustomerID(ByVal CustomerID As String, ByRef ParentID As String, ByRef ChildID As String)
            Dim Position As Integer
            Position = InStrRev(CustomerID, ":")
            If Position > 0 Then
                ParentID = Mid(CustomerID, 1, Position - 1)
                ChildID = Mid(CustomerID, Position + 1)
            Else
                ParentID = ""
                ChildID = CustomerID
            End If
        End Sub

        ''' <summary>
        ''' Runs on the session's shared connection and current transaction, so it sees rows written
        ''' earlier in that transaction. On a match both ByRef outputs receive the stored
        ''' CustomerId, and the GUID is returned, or Nothing if that column is null. With no match
        ''' both outputs are set to empty and Nothing is returned. Using disposes the reader on both
        ''' paths, including the early return.
        ''' </summary>
        Public Shared Function GetGUIDCustomerFromCustomerID(ByVal Session As Session, ByVal FullCustomerID As String, Optional ByRef OutCustomerID As String = "", Optional ByRef ShortCustomerID As String = "") As Object
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select GUIDCustomer, CustomerId From tbCustomerInfo Where CustomerId=@CustomerID"
            Command.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & FullCustomerID
            Command.Connection = Session.Connections.ConnectionADODotNet
            Command.Transaction = Session.Connections.TransactionADODotNet
            Using DR As SqlClient.SqlDataReader = Command.ExecuteReader
                If DR.Read Then
                    OutCustomerID = DR("CustomerId") & ""
                    ShortCustomerID = DR("CustomerId") & ""
                    Return Common.NothingIfNull(DR("GUIDCustomer"))
                End If
            End Using
            OutCustomerID = ""
            ShortCustomerID = ""
            Return Nothing
        End Function

        ''' <summary>
        ''' Selects the ID back from Customer on the session connection and transaction.
        ''' ExecuteScalar gives Nothing when there is no row, and appending an empty string turns
        ''' Nothing or DBNull into "", so the result is the stored ID or an empty string.
        ''' </summary>
        Public Shared Function GetCustomerIDFromID(ByVal Session As Session, ByVal CustomerID As String) As String

            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select CustId From Customer Where CustId=@CustomerID"
            Command.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & CustomerID
            Command.Connection = Session.Connections.ConnectionADODotNet
            Command.Transaction = Session.Connections.TransactionADODotNet
            Dim s As String

            Dim st As Object
            st = Command.ExecuteScalar()
            s = st & ""

            Return s
        End Function

        ''' <summary>
        ''' Returns the customer ID stored for a GUID. Common.NothingIfNull makes the result Nothing
        ''' when no row matches or the column is null.
        ''' </summary>
        Public Shared Function GetCustomerIDFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Object) As String
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select CustomerId From tbCustomerInfo Where GUIDCustomer=@GUIDCustomer"
            Command.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer
            Command.Connection = Session.Connections.ConnectionADODotNet
            Command.Transaction = Session.Connections.TransactionADODotNet

            Dim s As Object
            s = Command.ExecuteScalar()
            Return Common.NothingIfNull(s)

        End Function

        ''' <summary>
        ''' Finds the ship-to GUID for a customer and location pair within the session transaction.
        ''' The result is Nothing when no info row matches.
        ''' </summary>
        Public Shared Function GetGUIDLocationFromCustomerIDAndLocationID(ByVal Session As Session, ByVal CustomerID As String, ByVal LocationID As String) As Object
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select GUIDLocation From tbCustomerShipToInfo Where CustomerId=@CustomerID And LocationID=@LocationID"
            Command.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = CustomerID
            Command.Parameters.Add("@LocationID", SqlDbType.VarChar).Value = LocationID
            Command.Connection = Session.Connections.ConnectionADODotNet
            Command.Transaction = Session.Connections.TransactionADODotNet

            Dim s As Object
            s = Command.ExecuteScalar()
            Return Common.NothingIfNull(s)

        End Function

        ''' <summary>
        ''' Takes two round trips. The customer GUID is first turned into an ID by
        ''' GetCustomerIDFromGUIDCustomer, and then the location is looked up by that ID and
        ''' GUIDLocation. Both queries run in the session transaction.
        ''' </summary>
        Public Shared Function GetLocationIDFromGUIDCustomerAndGUIDLocation(ByVal Session As Session, ByVal GUIDCustomer As Object, ByVal GUIDLocation As Object) As String
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select LocationID From tbCustomerShip Where CustomerID=@CustomerID And GUIDLocation=@GUIDLocation"
            Command.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = GetCustomerIDFromGUIDCustomer(Session, GUIDCustomer)
            Command.Parameters.Add("@GUIDLocation", SqlDbType.UniqueIdentifier).Value = GUIDLocation
            Command.Connection = Session.Connections.ConnectionADODotNet
            Command.Transaction = Session.Connections.TransactionADODotNet

            Dim s As Object
            s = Command.ExecuteScalar
            Return Common.NothingIfNull(s)

        End Function

        ''' <summary>
        ''' The same lookup as the DataSet variant below, but through ADODB for callers that need a
        ''' Recordset. The GUID goes into the adGUID parameter as a braced string, and the cursor is
        ''' static, client-side and read-only.
        ''' </summary>
        <CLSCompliant(False)> _
        Public Shared Function GetCustomerInfoRSFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Guid) As ADODB.Recordset
            Dim Command As New ADODB.Command
            Command.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=?"
            Command.Parameters.Append(Command.CreateParameter("GUIDCustomer", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput, , "{" & GUIDCustomer.ToString & "}"))

            Return Session.Connections.ReturnRS(Command, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)

        End Function

        ''' <summary>
        ''' Returns the whole tbCustomerInfo row set for a GUID, with the table named CustomerInfo
        ''' inside the DataSet.
        ''' </summary>
        Public Shared Function GetCustomerInfoDataSetFromGUIDCustomer(ByVal Session As Session, ByVal GUIDCustomer As Guid) As DataSet
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "Select * From tbCustomerInfo Where GUIDCustomer=@GUIDCustomer"
            Command.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = GUIDCustomer

            Return Session.Connections.ReturnDataSet(Command, "CustomerInfo", False)
        End Function


        ' Returns ACCTivateAppInterface.CreditStatus.
        Public Shared Function GetCustomerCreditStatus(ByVal Session As Session, _
                                                       ByVal IDCustomer As String, _
                                                       ByVal Extra As Decimal, _
                                                       ByVal GUIDOrderToIgnore As String) As ACCTivateAppInterfaces.CreditStatus
            ' Checks run in a fixed order and the first one that applies decides the result: no
            ' customer row gives -1, credit hold gives 3, an exceeded limit gives 1, overdue
            ' invoices give 2, and otherwise 0. Extra is added to the stored balance before the
            ' limit test. GUIDOrderToIgnore keeps one order out of the open-order total.
            Dim BalDue As Decimal
            Dim CreditHold As Boolean
            Dim CreditLimit As Decimal?
            Dim DenyCreditOverLimit As Boolean
            Dim DenyCreditOverdue As Boolean
            Dim DenyCreditOverdueGracePeriod As Integer
            Dim DenyZeroCreditLimit As Boolean
            Dim IncludeOpenOrders As Boolean
            Dim IncludeBAs As Boolean

            ' The customer and overdue queries use this ODBC connection, with table names mapped
            ' by RemapTables, while the exposure query uses the session's SQL connection. Using
            ' closes CN on every return path, including the early returns inside.
            Using CN As New Odbc.OdbcConnection(Session.CompanyConnectionInformation.GetVELVATRAConnectionStringADODotNet)

                CN.Open()

                ' Order of Result columns changed to disrupt silly coding with implicit column positions
                Dim SQLCustomer As String
                SQLCustomer = Session.Application.RemapTables("SELECT CreditHold,CreditLimit,BalDue FROM {{AR_Customer}} AS c WHERE CustID=?")
                Using CmdCustomer As New Odbc.OdbcCommand(SQLCustomer, CN)

                    CmdCustomer.Parameters.AddWithValue("@ID", IDCustomer)
                    Using myReader2 As Odbc.OdbcDataReader = CmdCustomer.ExecuteReader
                        If myReader2.Read Then
                            CreditHold = Common.FalseIfNull(myReader2("CreditHold"))
                            ' A null limit becomes 0, and 0 means no limit unless
                            ' DenyZeroCreditLimit is also set. A null balance counts as 0 before
                            ' Extra is added.
                            CreditLimit = If(IsDBNull(myReader2("CreditLimit")), 0, CType(myReader2("CreditLimit"), Decimal))
                            BalDue = Common.ZeroIfNull(myReader2("BalDue")) + Extra
                        Else
                            ' Returning inside the nested Using blocks still disposes the reader,
                            ' the command and the connection.
                            Return -1
                        End If
                    End Using
                End Using

                If CreditHold Then
                    Return 3
                End If

                With Session.Company

                    '2008-01-01_#107 Prevent negative overdue grace period
                    DenyCreditOverdue = .GetOptionBool("CustomerInfo", "DenyCreditOverdue")
                    ' Defaults to -1 when the option is absent. Any negative period turns the
                    ' overdue check off, so only zero or positive periods reach the query below.
                    DenyCreditOverdueGracePeriod = .GetOptionInt("CustomerInfo", "DenyCreditOverdueGracePeriod", -1)
                    If DenyCreditOverdueGracePeriod < 0 Then
                        DenyCreditOverdue = False
                    End If

                    DenyCreditOverLimit = .GetOptionBool("CustomerInfo", "DenyCreditOverLimit")
                    DenyZeroCreditLimit = .GetOptionBool("CustomerInfo", "DenyZeroCreditLimit")
                    IncludeOpenOrders = .GetOptionBool("CustomerInfo", "CreditCheckOpenOrders")
                    IncludeBAs = .GetOptionBool("CustomerInfo", "CreditCheckBAs")

                End With

                ' Limit checks apply only when DenyCreditOverLimit is on. A zero limit returns 1
                ' when DenyZeroCreditLimit is also on; otherwise it skips the limit comparison
                ' entirely.
                If DenyCreditOverLimit Then
                    If (DenyZeroCreditLimit AndAlso CreditLimit.GetValueOrDefault = 0) Then
                        Return 1
                    End If

                    If CreditLimit.GetValueOrDefault <> 0 Then
                        Dim ExposureOO As Decimal = 0
                        Dim ExposureBAs As Decimal = 0

                        ' The exposure query includes only the enabled parts, and a disabled part
                        ' becomes the literal 0 so both columns always exist. Open orders sum
                        ' Amount plus LineTaxAmount over uncompleted lines of uncompleted type O
                        ' or S orders for this customer. The second part sums detail lines that
                        ' have no order and link, as primary reference through tbIssueXref, to
                        ' this customer's GUID.
                        If IncludeOpenOrders OrElse IncludeBAs Then

                            Using SQLCommand As New SqlClient.SqlCommand(
                            "SELECT " &
                            If(IncludeOpenOrders, "(SELECT COALESCE (SUM(ordd.Amount + ordd.LineTaxAmount), 0) FROM tbOrders AS ord INNER JOIN tbOrderDetail AS ordd ON ord.GUIDOrder = ordd.GUIDOrder WHERE ord.CustomerID = @ID AND (@GUIDOrderToIgnore IS NULL OR ord.GUIDOrder <> @GUIDOrderToIgnore) AND ord.Completed = 0 AND ord.Type IN ('O', 'S') AND ordd.Completed = 0)", "0") & " AS OpenOrderBalance, " &
                            If(IncludeBAs, "(SELECT COALESCE (SUM(ordd.Amount + ordd.LineTaxAmount), 0) FROM tbIssue AS i INNER JOIN tbOrderDetail AS ordd ON i.GUIDIssue = ordd.GUIDIssue INNER JOIN tbIssueXref AS ixr ON ixr.GUIDIssue = i.GUIDIssue WHERE ordd.GUIDOrder IS NULL AND ixr.GUIDLink = (SELECT GUIDCustomer FROM tbCustomerInfo WHERE CustomerID = @ID) AND ixr.PrimaryReference = 1)", "0") & " AS BABalance",
                            Session.Connections.ConnectionADODotNet)
                                SQLCommand.Parameters.AddWithValue("@ID", IDCustomer)
                                If IncludeOpenOrders Then
                                    ' The ignore parameter is added only when the open-order
                                    ' subquery that uses it is present. An empty GUID string sends
                                    ' DBNull, so the IS NULL test lets every order through. Any
                                    ' other value must parse as a Guid, or the Guid constructor
                                    ' throws.
                                    SQLCommand.Parameters.AddWithValue("@GUIDOrderToIgnore", If(String.IsNullOrEmpty(GUIDOrderToIgnore),
                                                                                               CType(DBNull.Value, Object),
                                                                                               New Guid(GUIDOrderToIgnore)))
                                End If

                                Using DR As SqlClient.SqlDataReader = SQLCommand.ExecuteReader
                                    If DR.Read Then
                                        ExposureOO = Common.ZeroIfNull(DR("OpenOrderBalance"))
                                        ExposureBAs = Common.ZeroIfNull(DR("BABalance"))
                                    End If
                                End Using
                            End Using
                        End If

                        ' BalDue already includes Extra. For example, a balance of 800 with Extra
                        ' 300, open orders of 250 and nothing else gives 1350: against a limit of
                        ' 1000 the result is 1, and against 1500 the checks continue.
                        Dim CreditCheckValue As Decimal = BalDue + ExposureOO + ExposureBAs

                        ' When CreditLimit is Nothing the comparison is Nothing, and If treats a
                        ' Nothing Boolean? as false, so no limit breach is reported.
                        Dim LimitExceeded As Boolean? = If(CreditLimit Is Nothing, CType(Nothing, Boolean?), (CreditCheckValue > CreditLimit))

                        If LimitExceeded Then
                            Return 1
                        End If
                    End If

                End If

                ' The query returns the customer row only if at least one of its invoices has a
                ' positive balance, a status other than V, and a due date before now shifted by
                ' the negated grace period. For example, a 10-day grace period is sent as -10, so
                ' an invoice counts once it is more than 10 days past due. Reading any row means
                ' overdue and gives 2.
                If DenyCreditOverdue Then

                    SQLCustomer = Session.Application.RemapTables("SELECT CustId FROM {{Ar_Customer}} WHERE CustID=? AND COALESCE((SELECT Count(CustID) AS OverdueInvoiceCount            FROM   {{Ar_Invoice}}            WHERE  CustID=? AND InvBal>0 AND InvoiceStatus<>'V' AND DueDate < DATEADD(day, ?, Now())), 0) > 0")

                    Using CmdCustomer As New Odbc.OdbcCommand(SQLCustomer, CN)

                        ' ODBC parameters bind by position to the ? markers, so these three must
                        ' stay in this order: customer, customer again, then the negated grace
                        ' period.
                        CmdCustomer.Parameters.AddWithValue("@ID", IDCustomer)
                        CmdCustomer.Parameters.AddWithValue("@ID2", IDCustomer)
                        CmdCustomer.Parameters.AddWithValue("@GracePeriod", -DenyCreditOverdueGracePeriod)

                        Using MyReader As Odbc.OdbcDataReader = CmdCustomer.ExecuteReader
                            If MyReader.Read Then
                                Return 2
                            End If
                        End Using 'MyReader
                    End Using 'cmdCustomer

                End If

            End Using 'CN

            ' Reached only when the customer exists, is not on hold, and passes every enabled
            ' check.
            Return 0

        End Function

        ''' <summary>
        ''' Serves ICustomer by calling the shared version with this object's session.
        ''' </summary>
        Private Function CreateUniqueCustomerID1(ByVal CustomerID As String) As String Implements ACCTivateAppInterfaces.ICustomer.CreateUniqueCustomerID
            Return CreateUniqueCustomerID(m_Session, CustomerID)
        End Function

        ''' <summary>
        ''' Starts from the first 15 characters of the requested ID and keeps changing it until no
        ''' Customer row has that ID. For example, "ACMECORPORATIONLTD" first tries
        ''' "ACMECORPORATION". If that is taken it tries "ACMECORPORATI 2", then "ACMECORPORATI 3",
        ''' and from 10 on the base shrinks to 12 characters, as in "ACMECORPORA 10". The loop has
        ''' no upper bound.
        ''' </summary>
        Public Shared Function CreateUniqueCustomerID(ByVal Session As Session, ByVal CustomerID As String) As String
            Dim NewCustomerID As String
            Dim Counter As Integer
            NewCustomerID = Left(CustomerID, 15)
            Counter = 1
            Do

                Dim Command As New SqlClient.SqlCommand("SELECT CustId FROM Customer WHERE CustId = @CustomerID")
                Dim DT As DataTable
                Command.Parameters.Add("@CustomerID", SqlDbType.VarChar).Value = "" & NewCustomerID
                DT = Session.Connections.ReturnDataSet(Command, "Customer", False).Tables(0)
                If DT.Rows.Count = 0 Then
                    Return NewCustomerID
                End If

                Counter = Counter + 1
                ' The suffix is a space plus the counter, and the base is cut so that base and
                ' suffix together stay at 15 characters.
                NewCustomerID = " " & Counter
                NewCustomerID = Left(CustomerID, 15 - Len(NewCustomerID)) & NewCustomerID
            Loop
        End Function

#End Region 'Static Members

#Region "Getters and Setters for Template"
        Public Property GUIDTemplate() As String Implements ACCTivateAppInterfaces.ICustomer.GUIDTemplate
            Get
                Return m_CustomerInfoRow.GUIDTemplate
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.GUIDTemplate = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns an empty string without a query when no template GUID is stored, and
        ''' otherwise reads TemplateID from tbImport. The setter maps an ID back to its GUID: an
        ''' empty value clears it, and an unknown ID raises ACCTivateWarningException without
        ''' changing the stored GUID.
        ''' </summary>
        Public Property TemplateID() As String Implements ACCTivateAppInterfaces.ICustomer.TemplateID
            Get
                If m_CustomerInfoRow.GUIDTemplate = "" Then
                    Return ""
                Else
                    Dim Command As New SqlClient.SqlCommand("SELECT TemplateID FROM tbImport WHERE GUIDTemplate = @GUIDTemplate")
                    Command.Parameters.Add("@GUIDTemplate", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerInfoRow.GUIDTemplate)
                    Return CStr(Session.Connections.ReturnValue(Command, "TemplateID"))
                End If
            End Get
            Set(ByVal Value As String)
                Dim GUIDTemplate As String
                If Value = "" Then
                    m_CustomerInfoRow.GUIDTemplate = ""
                Else
                    Dim Command As New SqlClient.SqlCommand("SELECT GUIDTemplate FROM tbImport WHERE TemplateID = @TemplateID")
                    Command.Parameters.Add("@TemplateID", SqlDbType.VarChar).Value = Value
                    GUIDTemplate = Common.DBGUIDToString(Session.Connections.ReturnValue(Command, "GUIDTemplate")) & ""
                    If GUIDTemplate = "" Then
                        Throw New ACCTivateWarningException("Unknown Template ID '" & Value & "'")
                    End If
                    m_CustomerInfoRow.GUIDTemplate = GUIDTemplate
                End If
            End Set
        End Property

        Public Property WebCustomerID() As String Implements ACCTivateAppInterfaces.ICustomer.WebCustomerID
            Get
                Return m_CustomerInfoRow.WebCustomerID
            End Get
            Set(ByVal Value As String)
                m_CustomerInfoRow.WebCustomerID = Value
            End Set
        End Property
#End Region 'Getters and Setters for Template

        ' add support for ship-to addresses
        Private Sub m_CustomerShipTos_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles m_CustomerShipTos.CollectionChanged

            ' Keeps PropertyChanged subscriptions in step with collection membership. Items that
            ' leave have ShipTo_PropertyChanged removed, and items that arrive have it added.
            ' Because of this the default-flag rule applies to every ship-to added through the
            ' collection, whether it was loaded, created by CreateCustomerShipTo, or added by a
            ' caller.
            If e.OldItems IsNot Nothing Then
                For Each Removed As System.ComponentModel.INotifyPropertyChanged In e.OldItems
                    RemoveHandler Removed.PropertyChanged, AddressOf ShipTo_PropertyChanged
                Next
            End If

            If e.NewItems IsNot Nothing Then
                For Each Added As System.ComponentModel.INotifyPropertyChanged In e.NewItems
                    AddHandler Added.PropertyChanged, AddressOf ShipTo_PropertyChanged
                Next
            End If
        End Sub

        ''' <summary>
        ''' Keeps a single default ship-to. When a ship-to's Default becomes True, every other
        ''' ship-to in the collection, including ones marked deleted, is set to False. If those
        ''' assignments raise PropertyChanged, this handler sees Default as False and does nothing,
        ''' so there is no cascade. Clearing Default does not choose another ship-to.
        ''' </summary>
        Private Sub ShipTo_PropertyChanged(ByVal Sender As Object, ByVal E As System.ComponentModel.PropertyChangedEventArgs)

            Dim CustomerShipTo As CustomerShipTo = _
                TryCast(Sender, CustomerShipTo)
            If CustomerShipTo IsNot Nothing Then
                Select Case E.PropertyName
                    Case "Default"
                        If CustomerShipTo.Default Then
                            For Each CS As CustomerShipTo In m_CustomerShipTos
                                If CS IsNot CustomerShipTo Then
                                    CS.Default = False
                                End If
                            Next
                        End If
                End Select
            End If
        End Sub


        ''' <summary>
        ''' Holds a DataExchange log for this object. IBusinessLogicObject reaches it through the
        ''' private read-only forwarder below.
        ''' </summary>
        Public Property Log() As DataExchange.Log
            Get
                Return m_Log
            End Get
            Set(ByVal value As DataExchange.Log)
                m_Log = value
            End Set
        End Property

        Private ReadOnly Property BusinessLogicObjectLog() As DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return Log
            End Get
        End Property
    End Class
End Namespace
