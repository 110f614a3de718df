Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class CustomerContact
        Implements IBusinessLogicObject

        ''' <summary>
        ''' Business object over one customer contact row. The row lives in the owning customer's
        ''' contact table, and the session and log come from that customer.
        ''' </summary>
        Dim m_CustomerContactRow As Tables.tbCustomerContactDataRow
        ''' <summary>
        ''' The owning customer, set once by every constructor and never reassigned. Update, Log and
        ''' Session all read through it, so a contact made with a Nothing customer fails at its
        ''' first use. In the first constructor that happens at once, when the customer's contact
        ''' table is read.
        ''' </summary>
        Private m_Customer As Customer

        ''' <summary>
        ''' Creates a brand-new contact rather than wrapping a stored one. If a customer already
        ''' holds 2 contacts, its contact table has 3 rows after this runs, and the new row is
        ''' filled only after it has been added.
        ''' </summary>
        Public Sub New(ByVal Customer As Customer)
            m_Customer = Customer

            Dim m_CustomerContactDataRow As DataRow

            ' The row is added to the customer's own contact table, so it is saved and listed with
            ' the customer's other contacts.
            m_CustomerContactDataRow = Customer.CustomerContactTable.NewRow
            Customer.CustomerContactTable.Rows.Add(m_CustomerContactDataRow)
            ' The plain DataRow is wrapped in the typed row, so every property below reads and
            ' writes this same underlying row.
            m_CustomerContactRow = New Tables.tbCustomerContactDataRow(m_CustomerContactDataRow)

            'Need to populate the GUIDCustomer
            m_CustomerContactRow.GUIDCustomer = m_Customer.GUIDCustomer
            ' Each call to this constructor draws a fresh GUID. Building two contacts this way
            ' gives two distinct rows even if their other fields match.
            m_CustomerContactRow.GUIDCustomerContact = Common.GetGUID
            ' New contacts start active. Reading Status treats a null as False, so leaving it
            ' unset would show a new contact as inactive.
            m_CustomerContactRow.Status = True
        End Sub

        ''' <summary>
        ''' Wraps a row that already exists. Nothing is added to a table and no field is set, so the
        ''' GUIDs and Status keep whatever the row holds. Nothing checks that the row belongs to
        ''' this customer's table.
        ''' </summary>
        Public Sub New(ByVal Customer As Documents.Customer, ByVal CustomerContactRow As Tables.tbCustomerContactDataRow)
            m_Customer = Customer
            m_CustomerContactRow = CustomerContactRow
        End Sub

        ''' <summary>
        ''' Convenience overload for an untyped DataRow. It wraps the row and delegates to the typed
        ''' constructor, so both paths share one setup.
        ''' </summary>
        Public Sub New(ByVal Customer As Documents.Customer, ByVal CustomerContactRow As DataRow)
            Me.New(Customer, New Tables.tbCustomerContactDataRow(CustomerContactRow))
        End Sub

        ''' <summary>
        ''' For a name with no matching column, the DataColumnCollection indexer yields Nothing.
        ''' That Nothing is what Common.SetProperty receives as the column.
        ''' </summary>
        Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
            ' A Nothing value is ignored and the property keeps its current value.
            If Value Is Nothing Then Return
            ' The column is looked up by PropertyName, so this only works for properties named the
            ' same as their columns.
            Common.SetProperty(Me, PropertyName, Value,
                                m_CustomerContactRow.DataRow.Table.Columns(PropertyName),
                                Converter)
        End Sub

        Public Sub Delete() Implements IBusinessLogicObject.Delete
            ' This only marks the row. No command runs here, and the removal reaches the database
            ' through the update statements.
            m_CustomerContactRow.MarkAsDeleted()
        End Sub

        ''' <summary>
        ''' Reports the flag that Delete sets. The row stays in the customer's table until the
        ''' update statements run.
        ''' </summary>
        Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return m_CustomerContactRow.MarkedAsDeleted
            End Get
        End Property

        ''' <summary>
        ''' Private explicit implementation, so the raw row is reachable only through the
        ''' IBusinessLogicObject interface. ContactRow gives the typed wrapper publicly.
        ''' </summary>
        Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
            Get
                Return m_CustomerContactRow.DataRow
            End Get
        End Property
        ''' <summary>
        ''' Comes from the row wrapper. A contact built by the first constructor starts from a row
        ''' just added to the table, while the other constructors take whatever state the supplied
        ''' row has.
        ''' </summary>
        Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return m_CustomerContactRow.InDatabase
            End Get
        End Property

        ''' <summary>
        ''' Overridable so a derived contact can add its own statements to the same list.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
            ' Adds exactly one statement for this contact to a list the caller owns. Several
            ' objects can therefore fill the same list before a single execute call.
            Statements.Add(m_CustomerContactRow.GenerateUpdateStatement(False))
        End Sub

        ''' <summary>
        ''' Builds a new list, fills it and runs it in one call. Every statement produced for this
        ''' contact, including any an override adds, goes through that single
        ''' ExecuteADODotNetCommands call.
        ''' </summary>
        Public Overridable Sub Update() Implements IBusinessLogicObject.Update
            Dim Statements As ArrayList = New ArrayList
            ' Called through Me so that an override of GenerateUpdateStatements in a derived class
            ' is the one that runs.
            Me.GenerateUpdateStatements(Statements)
            ' Runs through the owning customer's session connections, so the contact opens nothing
            ' of its own.
            m_Customer.Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub


        ''' <summary>
        ''' Hands out the same wrapper this object uses, not a copy. Changes made through it show up
        ''' in every property here and are saved by Update.
        ''' </summary>
        Public ReadOnly Property ContactRow() As Tables.tbCustomerContactDataRow
            Get
                Return m_CustomerContactRow
            End Get
        End Property

        ''' <summary>
        ''' Read-only here. Only the first constructor assigns it, so a wrapped existing row keeps
        ''' its stored identifier.
        ''' </summary>
        Public ReadOnly Property GUIDCustomerContact() As String
            Get
                Return m_CustomerContactRow.GUIDCustomerContact
            End Get
        End Property

        ''' <summary>
        ''' Also read-only. It links the row back to its customer and is filled in only for newly
        ''' created contacts.
        ''' </summary>
        Public ReadOnly Property GUIDCustomer() As String
            Get
                Return m_CustomerContactRow.GUIDCustomer
            End Get
        End Property

        Public Property ContactId() As String
            Get
                Return m_CustomerContactRow.ContactId
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.ContactId = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_CustomerContactRow.Name
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Name = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return m_CustomerContactRow.Title
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Title = Value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Return m_CustomerContactRow.Phone
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Phone = Value
            End Set
        End Property

        Public Property PhoneDesc() As String
            Get
                Return m_CustomerContactRow.PhoneDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.PhoneDesc = Value
            End Set
        End Property

        Public Property Fax() As String
            Get
                Return m_CustomerContactRow.Fax
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Fax = Value
            End Set
        End Property

        Public Property FaxDesc() As String
            Get
                Return m_CustomerContactRow.FaxDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.FaxDesc = Value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return m_CustomerContactRow.Email
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Email = Value
            End Set
        End Property

        Public Property EmailDesc() As String
            Get
                Return m_CustomerContactRow.EmailDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.EmailDesc = Value
            End Set
        End Property

        Public Property AltPhone() As String
            Get
                Return m_CustomerContactRow.AltPhone
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.AltPhone = Value
            End Set
        End Property

        Public Property AltPhoneDesc() As String
            Get
                Return m_CustomerContactRow.AltPhoneDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.AltPhoneDesc = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter always stores a real Boolean. Once it has been written, the null case in the
        ''' getter no longer arises for this row.
        ''' </summary>
        Public Property Status() As Boolean
            Get
                ' A null Status reads as inactive.
                Return Common.FalseIfNull(m_CustomerContactRow.Status)
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerContactRow.Status = Value
            End Set
        End Property

        ''' <summary>
        ''' CreatedBy, CreatedDate, UpdatedBy and UpdatedDate are plain pass-throughs. Nothing in
        ''' this class fills them on create or update, so callers must set them.
        ''' </summary>
        Public Property CreatedBy() As String
            Get
                Return m_CustomerContactRow.CreatedBy
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.CreatedBy = Value
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object so the value moves between caller and row with no conversion. Whatever
        ''' the row holds, including a null, is returned unchanged.
        ''' </summary>
        Public Property CreatedDate() As Object
            Get
                Return m_CustomerContactRow.CreatedDate
            End Get
            Set(ByVal Value As Object)
                m_CustomerContactRow.CreatedDate = Value
            End Set
        End Property

        Public Property UpdatedBy() As String
            Get
                Return m_CustomerContactRow.UpdatedBy
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.UpdatedBy = Value
            End Set
        End Property

        ''' <summary>
        ''' Like CreatedDate, it passes the row value straight through as Object.
        ''' </summary>
        Public Property UpdatedDate() As Object
            Get
                Return m_CustomerContactRow.UpdatedDate
            End Get
            Set(ByVal Value As Object)
                m_CustomerContactRow.UpdatedDate = Value
            End Set
        End Property

        Public Property Mobile() As String
            Get
                Return m_CustomerContactRow.Mobile
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Mobile = Value
            End Set
        End Property

        Public Property MobileDesc() As String
            Get
                Return m_CustomerContactRow.MobileDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.MobileDesc = Value
            End Set
        End Property

        Public Property Pager() As String
            Get
                Return m_CustomerContactRow.Pager
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.Pager = Value
            End Set
        End Property

        Public Property PagerDesc() As String
            Get
                Return m_CustomerContactRow.PagerDesc
            End Get
            Set(ByVal Value As String)
                m_CustomerContactRow.PagerDesc = Value
            End Set
        End Property

        ''' <summary>
        ''' Log and Session both forward to the owning customer.
        ''' </summary>
        Private ReadOnly Property Log() As DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return m_Customer.Log
            End Get
        End Property

        ''' <summary>
        ''' Private and reached only through the interface. Update reads m_Customer.Session
        ''' directly, which is the same object this property returns.
        ''' </summary>
        Private ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
            Get
                Return m_Customer.Session
            End Get
        End Property

    End Class
End Namespace
