' Presents one customer ship-to location as a single object built over two data rows: one in the
' customer's ship-to table and one in its ship-to info table, linked by a shared GUIDLocation. One
' constructor adds fresh rows to the owning Customer's tables and seeds defaults, and the other
' wraps rows that are already loaded. Most properties read and write a column directly on one of
' the two rows. TaxCategoryID, DistributionCenter, WarehouseID and Route instead translate between
' a readable ID and a stored GUID, running a lookup on every get and set. Saving and deleting
' always act on both rows together, and the session, user and log all come from the owning
' Customer.
Imports System.ComponentModel
Imports ADODB
Imports ACCTivateApp.ACCTivate.Accounting
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.Documents

    Partial Public Class CustomerShipTo
        Inherits AddressBase
        Implements IBusinessLogicObject
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Constructor for a new location. It attaches a new row to each of the customer's two
        ''' tables and seeds the ship row with defaults. It then links the info row to the ship row
        ''' through the GUIDLocation generated here.
        ''' </summary>
        Friend Sub New(ByVal Customer As Customer)
            m_Customer = Customer

            Dim row As DataRow

            ' NewRow only builds a detached row with the table's schema. Rows.Add then attaches
            ' it, so the new location is part of the customer's table before any property is set.
            row = CType(Customer.CustomerShipToTable.NewRow, DataRow)
            Customer.CustomerShipToTable.Rows.Add(row)
            m_CustomerShipTo = New ACCTivate.Tables.tbCustomerShipDataRow(row)

            row = CType(Customer.CustomerShipToInfoTable.NewRow, DataRow)
            Customer.CustomerShipToInfoTable.Rows.Add(row)
            m_CustomerShipToInfo = New ACCTivate.Tables.tbCustomerShipToInfoDataRow(row)

            m_CustomerShipTo.GUIDCustomer = Customer.GUIDCustomer
            ' LocationID starts as an empty string rather than DBNull, and nothing in this
            ' constructor assigns a real ID.
            m_CustomerShipTo.LocationID = ""
            ' New locations start with Status True, which the Status property hands back converted
            ' to Boolean.
            m_CustomerShipTo.Status = True
            ' The location key is generated only here. The GUIDLocation property is read-only, so
            ' a new object gets no other chance to set it.
            m_CustomerShipTo.GUIDLocation = GetGUID()
            ' Both the created and updated stamps take the session user's logon ID. Each date
            ' comes from its own call to Now.
            m_CustomerShipTo.CreatedBy = Customer.Session.User.LogonID
            m_CustomerShipTo.CreatedDate = Now
            m_CustomerShipTo.UpdatedBy = Customer.Session.User.LogonID
            m_CustomerShipTo.UpdatedDate = Now
            ' This assignment goes through the GUIDTaxCategory property rather than the row, so
            ' the company's stored option value lands in the ship row's GUIDTaxCategory column. An
            ' empty option value leaves the location without a tax category, and TaxCategoryID
            ' then returns "" without querying.
            GUIDTaxCategory = Customer.Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCategory")

            ' This copy is the only link between the info row and the ship row. It has to come
            ' after the GUIDLocation assignment above, or the info row would take whatever the
            ' ship row held before.
            m_CustomerShipToInfo.GUIDLocation = m_CustomerShipTo.GUIDLocation
        End Sub


        ''' <summary>
        ''' Constructor for a loaded location. It wraps existing rows without changing them or
        ''' applying any defaults. Nothing checks that the two rows share a GUIDLocation, so the
        ''' caller must pass the matching pair.
        ''' </summary>
        Friend Sub New(ByVal Customer As Customer, ByVal CustomerShipTo As System.Data.DataRow, ByVal CustomerShipToInfo As System.Data.DataRow)
            m_Customer = Customer
            m_CustomerShipTo = New ACCTivate.Tables.tbCustomerShipDataRow(CustomerShipTo)
            m_CustomerShipToInfo = New ACCTivate.Tables.tbCustomerShipToInfoDataRow(CustomerShipToInfo)
        End Sub

        ''' <summary>
        ''' Satisfies AddressBase by returning the user of the owning customer's session. There is
        ''' no separate user per location.
        ''' </summary>
        Public Overrides ReadOnly Property User() As ACCTivateApp.User
            Get
                Return m_Customer.Session.User
            End Get
        End Property

        ''' <summary>
        ''' Finds the DataColumn behind a property name, searching the ship row first and then the
        ''' info row, so a name present in both resolves to the ship row. It then passes the column,
        ''' or Nothing, to Common.SetProperty along with the culture and date format. A Nothing
        ''' value returns at once and changes nothing.
        ''' </summary>
        Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, Optional ByVal CultureInfo As System.Globalization.CultureInfo = Nothing, Optional ByVal DateTimeFormat As String = "")
            If Value Is Nothing Then Exit Sub

            Dim column As DataColumn

            If m_CustomerShipTo.DataColumns.Contains(PropertyName) Then
                column = m_CustomerShipTo.DataColumns.Item(PropertyName)
            ElseIf m_CustomerShipToInfo.DataColumns.Contains(PropertyName) Then
                column = m_CustomerShipToInfo.DataColumns.Item(PropertyName)
            Else
                ' A name that is a column in neither row still reaches Common.SetProperty, just
                ' without column information.
                column = Nothing
            End If

            Common.SetProperty(Me, PropertyName, Value, column, CultureInfo, DateTimeFormat)
        End Sub

        ''' <summary>
        ''' Marks both rows so they are saved and removed together. MarkedAsDeleted and InDatabase
        ''' below look only at the ship row, which relies on the two rows staying in step.
        ''' </summary>
        Public Sub Delete() Implements IBusinessLogicObject.Delete
            m_CustomerShipTo.MarkAsDeleted()
            m_CustomerShipToInfo.MarkAsDeleted()
        End Sub

        Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return m_CustomerShipTo.MarkedAsDeleted()
            End Get
        End Property

        Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return m_CustomerShipTo.InDatabase()
            End Get
        End Property

        ''' <summary>
        ''' Appends the ship row's statement and then the info row's, in that order. Taking the list
        ''' as a parameter lets a caller gather these statements into a larger batch.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
            Statements.Add(m_CustomerShipTo.GenerateUpdateStatement(True))
            Statements.Add(m_CustomerShipToInfo.GenerateUpdateStatement(True))
        End Sub

        ''' <summary>
        ''' Standalone save. It builds the statement list through the overridable
        ''' GenerateUpdateStatements and then passes the whole list to the session's connections in
        ''' a single call.
        ''' </summary>
        Public Overridable Sub Update() Implements IBusinessLogicObject.Update
            Dim Statements As New ArrayList

            Me.GenerateUpdateStatements(Statements)
            m_Customer.Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub

        ''' <summary>
        ''' Exposes the underlying ship row. Writes through it skip this class's property logic,
        ''' such as the PropertyChanged event raised by the Default setter.
        ''' </summary>
        Public ReadOnly Property CustomerShipRow() As ACCTivate.Tables.tbCustomerShipDataRow
            Get
                Return m_CustomerShipTo
            End Get
        End Property

        Public ReadOnly Property CustomerShipToInfoRow() As ACCTivate.Tables.tbCustomerShipToInfoDataRow
            Get
                Return m_CustomerShipToInfo
            End Get
        End Property

        ''' <summary>
        ''' Only the Default setter raises this event in this file. All other setters change the
        ''' rows silently.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#Region " Table Properties "
        ''' <summary>
        ''' Read-only because it is the key shared by the two rows. It is assigned only in the
        ''' new-location constructor.
        ''' </summary>
        Public ReadOnly Property GUIDLocation() As System.String
            Get
                Return m_CustomerShipTo.GUIDLocation
            End Get
        End Property
        Public Property LocationID() As System.String
            Get
                Return m_CustomerShipTo.LocationID
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.LocationID = Value
            End Set
        End Property
        Public Property LocationName() As System.String
            Get
                Return m_CustomerShipTo.LocationName
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.LocationName = Value
            End Set
        End Property

        ''' <summary>
        ''' The address overrides of AddressBase, Address1 through Country, all read and write the
        ''' ship row rather than the info row.
        ''' </summary>
        Public Overrides Property Address1() As System.String
            Get
                Return m_CustomerShipTo.Address1
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Address1 = Value
            End Set
        End Property

        Public Overrides Property Address2() As System.String
            Get
                Return m_CustomerShipTo.Address2
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Address2 = Value
            End Set
        End Property

        Public Overrides Property Address3() As System.String
            Get
                Return m_CustomerShipTo.Address3
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Address3 = Value
            End Set
        End Property

        Public Overrides Property Address4() As System.String
            Get
                Return m_CustomerShipTo.Address4
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Address4 = Value
            End Set
        End Property

        Public Overrides Property City() As System.String
            Get
                Return m_CustomerShipTo.City
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.City = Value
            End Set
        End Property
        Public Overrides Property State() As System.String
            Get
                Return m_CustomerShipTo.State
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.State = Value
            End Set
        End Property
        Public Overrides Property Zip() As System.String
            Get
                Return m_CustomerShipTo.Zip
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Zip = Value
            End Set
        End Property

        Public Overrides Property Country() As System.String
            Get
                Return m_CustomerShipTo.Country
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Country = Value
            End Set
        End Property

        Public Property Attn() As System.String
            Get
                Return m_CustomerShipTo.Attn
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Attn = Value
            End Set
        End Property

        Public Property Phone() As System.String
            Get
                Return m_CustomerShipTo.Phone
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Phone = Value
            End Set
        End Property

        Public Property PhoneDesc() As System.String
            Get
                Return m_CustomerShipTo.PhoneDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.PhoneDesc = Value
            End Set
        End Property

        Public Property Fax() As System.String
            Get
                Return m_CustomerShipTo.Fax
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Fax = Value
            End Set
        End Property

        Public Property FaxDesc() As System.String
            Get
                Return m_CustomerShipTo.FaxDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.FaxDesc = Value
            End Set
        End Property

        Public Property Email() As System.String
            Get
                Return m_CustomerShipTo.Email
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Email = Value
            End Set
        End Property

        Public Property EmailDesc() As System.String
            Get
                Return m_CustomerShipTo.EmailDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.EmailDesc = Value
            End Set
        End Property

        Public Property AltPhone() As System.String
            Get
                Return m_CustomerShipTo.AltPhone
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.AltPhone = Value
            End Set
        End Property

        Public Property AltPhoneDesc() As System.String
            Get
                Return m_CustomerShipTo.AltPhoneDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.AltPhoneDesc = Value
            End Set
        End Property

        Public Property Mobile() As System.String
            Get
                Return m_CustomerShipTo.Mobile
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Mobile = Value
            End Set
        End Property

        Public Property MobileDesc() As System.String
            Get
                Return m_CustomerShipTo.MobileDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.MobileDesc = Value
            End Set
        End Property

        Public Property Pager() As System.String
            Get
                Return m_CustomerShipTo.Pager
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Pager = Value
            End Set
        End Property

        Public Property PagerDesc() As System.String
            Get
                Return m_CustomerShipTo.PagerDesc
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.PagerDesc = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the stored GUID string. TaxCategoryID is the readable view of the same column and
        ''' overwrites it when set.
        ''' </summary>
        Public Property GUIDTaxCategory() As System.String
            Get
                Return m_CustomerShipTo.GUIDTaxCategory
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.GUIDTaxCategory = Value
            End Set
        End Property

        ''' <summary>
        ''' Throws on both get and set, so a ship-to location never carries a tax code of its own
        ''' here.
        ''' </summary>
        Public Property GUIDTaxCode() As String
            Get
                Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
            End Get
            Set(value As String)
                Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
            End Set
        End Property

        ''' <summary>
        ''' Not stored anywhere. Every get and every set calls GetTaxCategory through the session.
        ''' The get passes the GUID as the third argument, and the set passes the ID as the fourth.
        ''' </summary>
        Public Property TaxCategoryID() As String
            Get
                ' An empty GUID short-circuits to "" without opening a recordset.
                If m_CustomerShipTo.GUIDTaxCategory = "" Then Return ""

                Dim rst As Recordset = GetTaxCategory(m_Customer.Session, False, m_CustomerShipTo.GUIDTaxCategory, "", "")

                Try
                    ' Unlike the setter, there is no EOF check before reading the field. The
                    ' Finally block closes the recordset whether the read succeeds or raises.
                    Return rst.Fields("TaxCatId").Value

                Finally
                    rst.Close()
                End Try
            End Get
            Set(ByVal Value As System.String)
                ' An empty ID clears the stored GUID without running any query.
                If Value = "" Then
                    m_CustomerShipTo.GUIDTaxCategory = ""
                    Exit Property
                End If

                Dim rst As Recordset = GetTaxCategory(m_Customer.Session, False, "", Value, "")

                Try
                    If Not rst.EOF Then
                        ' Appending "" turns a DBNull field into an empty string before it is
                        ' stored.
                        m_CustomerShipTo.GUIDTaxCategory = rst.Fields("GUIDTaxCategory").Value & ""
                    Else
                        ' An unmatched ID raises and leaves GUIDTaxCategory unchanged. For
                        ' example, setting "XYZ" when no category has that ID throws, and the
                        ' previous GUID stays on the row.
                        Throw New ACCTivateWarningException("Unknown tax category '" & Value & "'")
                    End If

                Finally
                    rst.Close()
                End Try
            End Set
        End Property

        Public Property Status() As System.Boolean
            Get
                ' The row value is converted with CType so the property always hands back a
                ' Boolean.
                Return CType(m_CustomerShipTo.Status, Boolean)
            End Get
            Set(ByVal Value As Boolean)
                m_CustomerShipTo.Status = Value
            End Set
        End Property

        Public Property [Default]() As System.Boolean
            Get
                Return m_CustomerShipTo.Default
            End Get
            Set(ByVal Value As System.Boolean)
                m_CustomerShipTo.Default = Value
                ' The event fires after the row is written, with the literal name "Default", on
                ' every set, even when the value is unchanged.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Default"))
            End Set
        End Property

        Public Property CreatedBy() As System.String
            Get
                Return m_CustomerShipTo.CreatedBy
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.CreatedBy = Value
            End Set
        End Property

        ''' <summary>
        ''' CreatedDate and UpdatedDate are typed Object and pass the row value through untyped,
        ''' rather than forcing it to Date.
        ''' </summary>
        Public Property CreatedDate() As Object
            Get
                Return m_CustomerShipTo.CreatedDate
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipTo.CreatedDate = Value
            End Set
        End Property

        Public Property UpdatedBy() As System.String
            Get
                Return m_CustomerShipTo.UpdatedBy
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.UpdatedBy = Value
            End Set
        End Property

        Public Property UpdatedDate() As Object
            Get
                Return m_CustomerShipTo.UpdatedDate
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipTo.UpdatedDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Comment2 maps to the ship row's Comment column. The Comment property further down maps
        ''' to the info row's Comment, so the two are separate fields.
        ''' </summary>
        Public Property Comment2() As System.String
            Get
                Return m_CustomerShipTo.Comment
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipTo.Comment = Value
            End Set
        End Property

        Public Property PopupNotes() As System.Boolean
            Get
                Return m_CustomerShipTo.PopupNotes
            End Get
            Set(ByVal Value As System.Boolean)
                m_CustomerShipTo.PopupNotes = Value
            End Set
        End Property

        ''' <summary>
        ''' From here on, apart from the lookups, the properties read and write the info row instead
        ''' of the ship row.
        ''' </summary>
        Public Property MapReference() As System.String
            Get
                Return m_CustomerShipToInfo.MapReference
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.MapReference = Value
            End Set
        End Property

        ''' <summary>
        ''' Distance, HoldFromDate, HoldToDate and StopNumber are typed Object, so whatever the info
        ''' row holds is passed through unconverted.
        ''' </summary>
        Public Property Distance() As System.Object
            Get
                Return m_CustomerShipToInfo.Distance
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipToInfo.Distance = Value
            End Set
        End Property

        Public Property Routing() As System.String
            Get
                Return m_CustomerShipToInfo.Routing
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.Routing = Value
            End Set
        End Property

        Public Property SpecialInstructions() As System.String
            Get
                Return m_CustomerShipToInfo.SpecialInstructions
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.SpecialInstructions = Value
            End Set
        End Property

        Public Property ShippingInstructions() As System.String
            Get
                Return m_CustomerShipToInfo.ShippingInstructions
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.ShippingInstructions = Value
            End Set
        End Property

        Public Property HoldShipments() As System.Boolean
            Get
                Return m_CustomerShipToInfo.HoldShipments
            End Get
            Set(ByVal Value As System.Boolean)
                m_CustomerShipToInfo.HoldShipments = Value
            End Set
        End Property

        Public Property HoldFromDate() As System.Object
            Get
                Return m_CustomerShipToInfo.HoldFromDate
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipToInfo.HoldFromDate = Value
            End Set
        End Property

        Public Property HoldToDate() As System.Object
            Get
                Return m_CustomerShipToInfo.HoldToDate
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipToInfo.HoldToDate = Value
            End Set
        End Property

        Public Property Comment() As System.String
            Get
                Return m_CustomerShipToInfo.Comment
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.Comment = Value
            End Set
        End Property

        Public Property ShipVia() As System.String
            Get
                Return m_CustomerShipToInfo.ShipVia
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.ShipVia = Value
            End Set
        End Property

        Public Property FOB() As System.String
            Get
                Return m_CustomerShipToInfo.FOB
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.FOB = Value
            End Set
        End Property

        Public Property DefaultJobNumber() As System.String
            Get
                Return m_CustomerShipToInfo.DefaultJobNumber
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.DefaultJobNumber = Value
            End Set
        End Property

        Public Property IsDistributionCenter() As System.Boolean
            Get
                Return m_CustomerShipToInfo.IsDistributionCenter
            End Get
            Set(ByVal Value As System.Boolean)
                m_CustomerShipToInfo.IsDistributionCenter = Value
            End Set
        End Property

        Public Property GUIDDistributionCenter() As System.String
            Get
                Return m_CustomerShipToInfo.GUIDDistributionCenter
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.GUIDDistributionCenter = Value
            End Set
        End Property

        ''' <summary>
        ''' The stored GUID refers to another customer record. Reads map it to that customer's
        ''' CustId with a fresh query each time, and writes map a CustId back to its GUID.
        ''' </summary>
        Public Property DistributionCenter() As System.String
            Get
                Dim cmd As New SqlClient.SqlCommand("SELECT CustId FROM tbCustomer WHERE GUIDCustomer = @GUIDDistributionCenter")

                cmd.Parameters.Add("GUIDDistributionCenter", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerShipToInfo.GUIDDistributionCenter)
                Return m_Customer.Session.Connections.ReturnValue(cmd, "CustId") & ""
            End Get
            Set(ByVal Value As System.String)
                If Value <> "" Then
                    ' The setter matches only customers whose Active flag is non-zero, while the
                    ' getter has no such filter. A location already pointing at an inactive
                    ' customer therefore still shows its CustId. No exception is raised for an
                    ' unmatched ID, unlike TaxCategoryID and WarehouseID.
                    Dim cmd As New SqlClient.SqlCommand("SELECT GUIDCustomer FROM tbCustomer WHERE CustId = @DistributionCenter AND Active <> 0")

                    cmd.Parameters.Add("DistributionCenter", SqlDbType.VarChar).Value = Value

                    m_CustomerShipToInfo.GUIDDistributionCenter = DBGUIDToString(m_Customer.Session.Connections.ReturnValue(cmd, "GUIDCustomer")) & ""
                Else
                    ' An empty value clears the link without a query.
                    m_CustomerShipToInfo.GUIDDistributionCenter = ""
                End If
            End Set
        End Property

        Public Property GUIDWarehouse() As System.String
            Get
                Return m_CustomerShipToInfo.GUIDWarehouse
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.GUIDWarehouse = Value
            End Set
        End Property

        Public Property WarehouseID As String
            Get
                ' The stored GUID string is converted, passed through DefaultIfNull with
                ' Guid.Empty, and then looked up through the session's company on each read.
                Return m_Customer.Session.Company.GetWarehouseIDFromGUIDWarehouse(DefaultIfNull(StringToDBGUID(m_CustomerShipToInfo.GUIDWarehouse), Guid.Empty))
            End Get
            Set(value As String)
                If value <> "" Then
                    ' The setter resolves the ID to a GUID through the company object and converts
                    ' the result back to a string form for storage.
                    Dim s As Object = DBGUIDToString(m_Customer.Session.User.Company.GetGUIDWarehouseFromWarehouseID(value))

                    ' A DBNull result means the ID matched no warehouse. The setter then raises a
                    ' warning and leaves GUIDWarehouse unchanged.
                    If IsDBNull(s) Then Throw New ACCTivateWarningException($"Unknown warehouse ID '{value}'")

                    Me.GUIDWarehouse = s

                Else
                    ' An empty ID clears the warehouse link without any lookup.
                    Me.GUIDWarehouse = ""
                End If
            End Set
        End Property

        Public Property GUIDRoute() As System.String
            Get
                Return m_CustomerShipToInfo.GUIDRoute
            End Get
            Set(ByVal Value As System.String)
                m_CustomerShipToInfo.GUIDRoute = Value
            End Set
        End Property

        ''' <summary>
        ''' Each read runs a query against tbRoute. As in DistributionCenter, appending "" returns
        ''' an empty string when the result is DBNull.
        ''' </summary>
        Public Property Route() As System.String
            Get
                Dim cmd As New SqlClient.SqlCommand("SELECT Route FROM tbRoute WHERE GUIDRoute = @GUIDRoute")

                cmd.Parameters.Add("GUIDRoute", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerShipToInfo.GUIDRoute)
                Return m_Customer.Session.Connections.ReturnValue(cmd, "Route") & ""
            End Get
            Set(ByVal Value As System.String)
                ' Unlike DistributionCenter, there is no empty-value branch here, so "" is sent as
                ' the query parameter. No exception is raised when no route matches.
                Dim cmd As New SqlClient.SqlCommand("SELECT GUIDRoute FROM tbRoute WHERE Route = @Route")

                cmd.Parameters.Add("Route", SqlDbType.VarChar).Value = Value
                m_CustomerShipToInfo.GUIDRoute = DBGUIDToString(m_Customer.Session.Connections.ReturnValue(cmd, "GUIDRoute")) & ""
            End Set
        End Property

        ''' <summary>
        ''' Passes the info row's value through untyped, in the same way as the other Object-typed
        ''' fields.
        ''' </summary>
        Public Property StopNumber() As System.Object
            Get
                Return m_CustomerShipToInfo.StopNumber
            End Get
            Set(ByVal Value As System.Object)
                m_CustomerShipToInfo.StopNumber = Value
            End Set
        End Property
#End Region

#Region " IBusinessLogicObject "
        ''' <summary>
        ''' The interface's Log and Session are implemented privately and both come from the owning
        ''' Customer, so they are reachable only through IBusinessLogicObject.
        ''' </summary>
        Private ReadOnly Property IBusinessLogicObject_Log() As ACCTivate.DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return m_Customer.Log
            End Get
        End Property

        Private ReadOnly Property IBusinessLogicObject_Session() As Session Implements IBusinessLogicObject.Session
            Get
                Return m_Customer.Session
            End Get
        End Property
#End Region

    End Class

End Namespace
