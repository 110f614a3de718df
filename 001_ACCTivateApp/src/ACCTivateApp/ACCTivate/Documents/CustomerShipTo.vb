' Represents one customer ship-to location as a pair of data rows: one in the customer's ship-to
' table and one in its ship-to info table. Their columns are exposed as properties. The owning
' Customer supplies the tables, the session, the user and the log. The first constructor adds
' fresh rows and fills in defaults, while the second wraps rows that already exist. Most
' properties read or write a column directly, but a few translate between a readable ID and a
' stored GUID by querying the database. Through IBusinessLogicObject, import code sets values by
' name with SetProperty, and Update generates one statement per row and runs them together through
' the session's connections.
Imports ACCTivateApp.ACCTivate.DatabaseAccess
Imports ACCTivateApp.ACCTivate.Tables
Imports ADODB
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Transactions.DocumentType
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.Documents

  ' Used to access data in tbCustomerShipTo.

  Public Class CustomerShipTo
    Inherits AddressBase
    Implements IBusinessLogicObject
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Builds a new ship-to for Customer by adding a blank row to each of the customer's two
    ''' ship-to tables, so the object belongs to those tables from the start, then fills the main
    ''' row with defaults.
    ''' </summary>
    Friend Sub New(ByVal Customer As Customer)
      m_Customer = Customer

      ' Rows.Add runs before the wrapper is built, so every value set below lands in a row already
      ' held by CustomerShipToTable.
      Dim Row As DataRow = Customer.CustomerShipToTable.NewRow
      Customer.CustomerShipToTable.Rows.Add(Row)

      m_CustomerShipTo = New tbCustomerShipDataRow(Row)

      ' The Row variable is reused for the info row; the two rows are linked only by copying
      ' GUIDLocation into the info row at the end of this constructor.
      Row = Customer.CustomerShipToInfoTable.NewRow
      Customer.CustomerShipToInfoTable.Rows.Add(Row)

      m_CustomerShipToInfo = New tbCustomerShipToInfoDataRow(Row)
      ' GUIDCustomer ties the new ship-to to its owning customer; the location starts with an
      ' empty LocationID and is active.
      m_CustomerShipTo.GUIDCustomer = Customer.GUIDCustomer
      m_CustomerShipTo.LocationID = ""
      m_CustomerShipTo.Status = True
      ' GetGUID gives the new location its key; the info row receives the same value after the tax
      ' defaults below.
      m_CustomerShipTo.GUIDLocation = GetGUID()
      ' Creator and updater both start as the logged-on user of the customer's session, stamped
      ' with the same current time.
      m_CustomerShipTo.CreatedBy = Customer.Session.User.LogonID
      m_CustomerShipTo.CreatedDate = Now
      m_CustomerShipTo.UpdatedBy = Customer.Session.User.LogonID
      m_CustomerShipTo.UpdatedDate = Now

      ' The tax category starts from the company option DefaultTaxCategory in the CustomerInfo
      ' section, assigned through the property so it lands in the main row.
      Me.GUIDTaxCategory = Customer.Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCategory")

      ' The DefaultTaxCode option is only read when the company is a VAT company.
      If Customer.Session.Company.IsVAT Then
        Me.GUIDTaxCode = Customer.Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCode")
      End If

      ' If the company uses default op dev 08 no record will get created in tbCustomerShipToInfo
      ' We will treat ship to info as being part of the ship to record then
      m_CustomerShipToInfo.GUIDLocation = m_CustomerShipTo.GUIDLocation

    End Sub

    ''' <summary>
    ''' Wraps an existing pair of rows without adding rows or setting defaults; nothing here checks
    ''' that the two rows share a GUIDLocation.
    ''' </summary>
    Friend Sub New(ByVal Customer As Customer, _
                   ByVal CustomerShipTo As DataRow, _
                   ByVal CustomerShipToInfo As DataRow)
      m_Customer = Customer
      m_CustomerShipTo = New tbCustomerShipDataRow(CustomerShipTo)
      m_CustomerShipToInfo = New tbCustomerShipToInfoDataRow(CustomerShipToInfo)
    End Sub


    ''' <summary>
    ''' Comes from the owning customer's session, the same user whose LogonID stamps CreatedBy and
    ''' UpdatedBy in the new-record constructor.
    ''' </summary>
    Public Overrides ReadOnly Property User() As User
      Get
        Return m_Customer.Session.User
      End Get
    End Property

    ''' <summary>
    ''' Set a property value given its name and a value from an import data table.
    ''' PropertyName is the name of the property, not the import data table column.
    ''' Value is either a value that corresponds to the property type, or a value from
    ''' the import data table that Converter can translate into a value that corresponds
    ''' to the property type.
    ''' </summary>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As ACCTivate.DataExchange.IConvert) _
      Implements IBusinessLogicObject.SetProperty

      ' A Nothing value leaves the property unchanged rather than clearing it.
      If Value Is Nothing Then
        Return
      End If

      ' The main ship-to row is checked first, so a name found in both rows resolves to the main
      ' row's column; a name found in neither passes Nothing as the column to Common.SetProperty.
      Dim Column As DataColumn
      If m_CustomerShipTo.DataColumns.Contains(PropertyName) Then
        Column = m_CustomerShipTo.DataColumns(PropertyName)
      ElseIf m_CustomerShipToInfo.DataColumns.Contains(PropertyName) Then
        Column = m_CustomerShipToInfo.DataColumns(PropertyName)
      Else
        Column = Nothing
      End If
      Common.SetProperty(Me, PropertyName, Value, Column, Converter)
    End Sub

    ' Mark the ship to record as deleted
    Public Sub Delete() Implements IBusinessLogicObject.Delete
      ' Both rows are flagged together so the pair stays consistent; no database call happens
      ' here.
      m_CustomerShipTo.MarkAsDeleted()
      m_CustomerShipToInfo.MarkAsDeleted()
    End Sub

    ''' <summary>
    ''' Only the main row's flag is read; Delete sets both, so they agree unless the info row is
    ''' flagged directly through CustomerShipToInfoRow.
    ''' </summary>
    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
      Get
        Return m_CustomerShipTo.MarkedAsDeleted
      End Get
    End Property

    ''' <summary>
    ''' The main ship-to row stands for the whole object when callers ask the interface for its
    ''' DataRow.
    ''' </summary>
    Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
      Get
        Return m_CustomerShipTo.DataRow
      End Get
    End Property
    ''' <summary>
    ''' Only the main row is consulted; the info row's state does not affect the result.
    ''' </summary>
    Public ReadOnly Property InDatabase() As Boolean _
    Implements IBusinessLogicObject.InDatabase
      Get
        Return m_CustomerShipTo.InDatabase
      End Get
    End Property

    ''' <summary>
    ''' Appends the main row's statement before the info row's, so the main row comes first in the
    ''' list; overriding classes can add further statements.
    ''' </summary>
    Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
      Statements.Add(m_CustomerShipTo.GenerateUpdateStatement(False))
      Statements.Add(m_CustomerShipToInfo.GenerateUpdateStatement(False))
    End Sub

    ''' <summary>
    ''' Builds a fresh list through GenerateUpdateStatements, so overrides are included, and hands
    ''' the whole list to the session's connections in one call.
    ''' </summary>
    Public Overridable Sub Update() Implements IBusinessLogicObject.Update
      Dim Statements As New ArrayList

      GenerateUpdateStatements(Statements)

      m_Customer.Session.Connections.ExecuteADODotNetCommands(Statements, True)
    End Sub

    ''' <summary>
    ''' Exposes the wrapped main row so callers can reach columns that have no property here.
    ''' </summary>
    Public ReadOnly Property CustomerShipRow() As tbCustomerShipDataRow
      Get
        Return m_CustomerShipTo
      End Get
    End Property

    ''' <summary>
    ''' Exposes the wrapped info row; values written through it skip the ID-to-GUID lookups done by
    ''' this class.
    ''' </summary>
    Public ReadOnly Property CustomerShipToInfoRow() As tbCustomerShipToInfoDataRow
      Get
        Return m_CustomerShipToInfo
      End Get
    End Property

    ' ------------------------------------------------------------------------------------

    ' CUSTOMER SHIP TO
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
    Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Read-only because the new-record constructor assigns it from GetGUID and the info row
    ''' carries the same value as the link between the two rows.
    ''' </summary>
    ReadOnly Property GUIDLocation() As String
      Get
        Return m_CustomerShipTo.GUIDLocation
      End Get
    End Property

    ' The customer ship-to ID
    Property LocationID() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.LocationID = Value
      End Set
      Get
        Return m_CustomerShipTo.LocationID
      End Get
    End Property

    Property LocationName() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.LocationName = Value
      End Set
      Get
        Return m_CustomerShipTo.LocationName
      End Get
    End Property

    Public Overrides Property Address1() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Address1 = Value
      End Set
      Get
        Return m_CustomerShipTo.Address1
      End Get
    End Property

    Public Overrides Property Address2() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Address2 = Value
      End Set
      Get
        Return m_CustomerShipTo.Address2
      End Get
    End Property

    Public Overrides Property Address3() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Address3 = Value
      End Set
      Get
        Return m_CustomerShipTo.Address3
      End Get
    End Property

    Public Overrides Property Address4() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Address4 = Value
      End Set
      Get
        Return m_CustomerShipTo.Address4
      End Get
    End Property

    Public Overrides Property City() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.City = Value
      End Set
      Get
        Return m_CustomerShipTo.City
      End Get
    End Property

    Public Overrides Property State() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.State = Value
      End Set
      Get
        Return m_CustomerShipTo.State
      End Get
    End Property

    Public Overrides Property Zip() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Zip = Value
      End Set
      Get
        Return m_CustomerShipTo.Zip
      End Get
    End Property

    Public Overrides Property Country() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Country = Value
      End Set
      Get
        Return m_CustomerShipTo.Country
      End Get
    End Property

    Property Attn() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Attn = Value
      End Set
      Get
        Return m_CustomerShipTo.Attn
      End Get
    End Property

    Property Phone() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Phone = Value
      End Set
      Get
        Return m_CustomerShipTo.Phone
      End Get
    End Property

    Property PhoneDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.PhoneDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.PhoneDesc
      End Get
    End Property

    Property Fax() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Fax = Value
      End Set
      Get
        Return m_CustomerShipTo.Fax
      End Get
    End Property

    Property FaxDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.FaxDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.FaxDesc
      End Get
    End Property

    Property Email() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Email = Value
      End Set
      Get
        Return m_CustomerShipTo.Email
      End Get
    End Property

    Property EmailDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.EmailDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.EmailDesc
      End Get
    End Property

    Property AltPhone() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.AltPhone = Value
      End Set
      Get
        Return m_CustomerShipTo.AltPhone
      End Get
    End Property

    Property AltPhoneDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.AltPhoneDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.AltPhoneDesc
      End Get
    End Property

    Property Mobile() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Mobile = Value
      End Set
      Get
        Return m_CustomerShipTo.Mobile
      End Get
    End Property

    Property MobileDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.MobileDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.MobileDesc
      End Get
    End Property

    Property Pager() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Pager = Value
      End Set
      Get
        Return m_CustomerShipTo.Pager
      End Get
    End Property

    Property PagerDesc() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.PagerDesc = Value
      End Set
      Get
        Return m_CustomerShipTo.PagerDesc
      End Get
    End Property

    Property GUIDTaxCategory() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.GUIDTaxCategory = Value
      End Set
      Get
        Return m_CustomerShipTo.GUIDTaxCategory
      End Get
    End Property

    Property GUIDTaxCode() As String
      Set(ByVal Value As String)
        Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
      End Set
      Get
        Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
      End Get
    End Property

    ''' <summary>
    ''' Translates between the tax category ID a user types and the GUID stored in the main row,
    ''' calling GetTaxCategory on every read and every non-empty write.
    ''' </summary>
    Property TaxCategoryID() As String
      Set(ByVal Value As String)
        Dim Recordset As Recordset

        ' An empty ID clears the category without a lookup.
        If Value = "" Then
          m_CustomerShipTo.GUIDTaxCategory = ""
        Else
          ' The ID goes in the fourth argument and the GUID argument is left empty; an ID matching
          ' no row reaches the Else branch and throws an ACCTivateWarningException naming it,
          ' leaving the stored GUID unchanged.
          Recordset = GetTaxCategory(m_Customer.Session, False, "", Value, "")
          Try
            If Not Recordset.EOF Then
              m_CustomerShipTo.GUIDTaxCategory = DefaultIfNull(Of String)(Recordset.Fields("GUIDTaxCategory").Value, "")
            Else
              Throw New ACCTivateWarningException("Unknown tax category '" & Value & "'")
            End If
          Finally
            ' Closing in Finally releases the recordset on the throw as well as on success.
            Recordset.Close()
          End Try
        End If
      End Set
      Get
        ' Both an empty stored GUID and a GUID matching no tax category read back as "".
        If m_CustomerShipTo.GUIDTaxCategory = "" Then
          Return ""
        Else
          Dim Recordset As Recordset

          ' Here the stored GUID goes in the third argument with the ID argument empty, the
          ' reverse of the setter's call.
          Recordset = GetTaxCategory(m_Customer.Session, False, m_CustomerShipTo.GUIDTaxCategory, "", "")
          Try
            If Recordset.EOF Then Return ""
            Return DefaultIfNull(Of String)(Recordset.Fields("TaxCatId").Value, "")
          Finally
            Recordset.Close()
          End Try
        End If
      End Get
    End Property

    ' If the ship-to is active or not
    Property Status() As Boolean
      Set(ByVal Value As Boolean)
        m_CustomerShipTo.Status = Value
      End Set
      Get
        Return FalseIfNull(m_CustomerShipTo.Status)
      End Get
    End Property

    ' If the ship-to is the customer's default ship to
    Property [Default]() As Boolean
      Set(ByVal Value As Boolean)
        ' This is the only setter in the class that raises PropertyChanged, so listeners bound to
        ' this ship-to hear about Default changes but not about other edits.
        m_CustomerShipTo.Default = Value
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Default"))
      End Set
      Get
        ' A null column reads as False, the fallback passed to DefaultIfNull.
        Return DefaultIfNull(Of Boolean)(m_CustomerShipTo.Default, False)
      End Get
    End Property

    Public Property CreatedBy() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.CreatedBy = Value
      End Set
      Get
        Return m_CustomerShipTo.CreatedBy
      End Get
    End Property

    ''' <summary>
    ''' CreatedDate is untyped (Object), like UpdatedDate, so the value is handed straight to the
    ''' row wrapper with no conversion here.
    ''' </summary>
    Public Property CreatedDate()
      Set(ByVal Value)
        m_CustomerShipTo.CreatedDate = Value
      End Set
      Get
        Return m_CustomerShipTo.CreatedDate
      End Get
    End Property

    Public Property UpdatedBy() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.UpdatedBy = Value
      End Set
      Get
        Return m_CustomerShipTo.UpdatedBy
      End Get
    End Property

    Public Property UpdatedDate()
      Set(ByVal Value)
        m_CustomerShipTo.UpdatedDate = Value
      End Set
      Get
        Return m_CustomerShipTo.UpdatedDate
      End Get
    End Property

    ''' <summary>
    ''' Maps to the main row's Comment column, while Comment below maps to the info row's Comment
    ''' column; they hold separate values.
    ''' </summary>
    Public Property Comment2() As String
      Set(ByVal Value As String)
        m_CustomerShipTo.Comment = Value
      End Set
      Get
        Return m_CustomerShipTo.Comment
      End Get
    End Property

    Public Property PopupNotes() As Boolean
      Set(ByVal Value As Boolean)
        m_CustomerShipTo.PopupNotes = Value
      End Set
      Get
        Return m_CustomerShipTo.PopupNotes
      End Get
    End Property

    ''' <summary>
    ''' MapReference and the properties after it live on the info row, not on the main ship-to row.
    ''' </summary>
    Public Property MapReference() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.MapReference = Value
      End Set
      Get
        Return m_CustomerShipToInfo.MapReference
      End Get
    End Property

    ' The distance from ship to location to our nearest facility
    Public Property Distance()
      Set(ByVal Value)
        m_CustomerShipToInfo.Distance = Value
      End Set
      Get
        Return m_CustomerShipToInfo.Distance
      End Get
    End Property

    Public Property Routing() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.Routing = Value
      End Set
      Get
        Return m_CustomerShipToInfo.Routing
      End Get
    End Property

    Public Property SpecialInstructions() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.SpecialInstructions = Value
      End Set
      Get
        Return m_CustomerShipToInfo.SpecialInstructions
      End Get
    End Property

    ' Additional shipping instructions
    Public Property ShippingInstructions() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.ShippingInstructions = Value
      End Set
      Get
        Return m_CustomerShipToInfo.ShippingInstructions
      End Get
    End Property

    Public Property HoldShipments() As Boolean
      Set(ByVal Value As Boolean)
        m_CustomerShipToInfo.HoldShipments = Value
      End Set
      Get
        Return m_CustomerShipToInfo.HoldShipments
      End Get
    End Property

    ' The date from which to hold shipments; if Nothing there is no start date.
    Public Property HoldFromDate()
      Set(ByVal Value)
        m_CustomerShipToInfo.HoldFromDate = Value
      End Set
      Get
        Return m_CustomerShipToInfo.HoldFromDate
      End Get
    End Property

    ' The date to which to hold shipments; if Nothing there is no end date.
    Public Property HoldToDate()
      Set(ByVal Value)
        m_CustomerShipToInfo.HoldToDate = Value
      End Set
      Get
        Return m_CustomerShipToInfo.HoldToDate
      End Get
    End Property

    Public Property Comment() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.Comment = Value
      End Set
      Get
        Return m_CustomerShipToInfo.Comment
      End Get
    End Property

    Public Property ShipVia() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.ShipVia = Value
      End Set
      Get
        Return m_CustomerShipToInfo.ShipVia
      End Get
    End Property

    Public Property FOB() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.FOB = Value
      End Set
      Get
        Return m_CustomerShipToInfo.FOB
      End Get
    End Property

    ' DefaultJobNumber is either zero-length to indicate that the
    ' default job number is that for the customer, or that job number.
    Public Property DefaultJobNumber() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.DefaultJobNumber = Value
      End Set
      Get
        Return m_CustomerShipToInfo.DefaultJobNumber
      End Get
    End Property

    Public Property IsDistributionCenter() As Boolean
      Set(ByVal Value As Boolean)
        m_CustomerShipToInfo.IsDistributionCenter = Value
      End Set
      Get
        Return m_CustomerShipToInfo.IsDistributionCenter
      End Get
    End Property

    Public Property GUIDDistributionCenter() As String
      Set(ByVal value As String)
        m_CustomerShipToInfo.GUIDDistributionCenter = value
      End Set
      Get
        Return m_CustomerShipToInfo.GUIDDistributionCenter
      End Get
    End Property

    ''' <summary>
    ''' Shown as a customer ID, but stored as that customer's GUID in the info row; both directions
    ''' query tbCustomer.
    ''' </summary>
    Public Property DistributionCenter() As String
      ' When dealing with a shipTo shared with 08, the
      ' DistributionCenter is under tbCustomer, not  tbCustomerShipToInfo
      Get
        Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT CustId FROM tbCustomer WHERE GUIDCustomer = @GUIDDistributionCenter")
          ' The stored GUID string becomes a uniqueidentifier parameter; when no customer matches,
          ' "" is passed as the fallback and returned.
          command.Parameters.Add("GUIDDistributionCenter", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerShipToInfo.GUIDDistributionCenter)

          Return DefaultIfNull(m_Customer.Session.Connections.ReturnValue(command, "CustId"), "")
        End Using
      End Get

      Set(ByVal Value As String)
        ' An empty ID clears the link without a query. Otherwise only customers whose Active is
        ' not 0 match, and an unmatched ID stores "" without throwing, unlike WarehouseID.
        If Value <> "" Then
          Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT GUIDCustomer FROM tbCustomer WHERE CustId = @DistributionCenter AND Active <> 0")
            command.Parameters.Add("DistributionCenter", SqlDbType.VarChar).Value = Value
            m_CustomerShipToInfo.GUIDDistributionCenter = DefaultIfNull(Of String)(DBGUIDToString(m_Customer.Session.Connections.ReturnValue(command, "GUIDCustomer")), "")
          End Using
        Else
          m_CustomerShipToInfo.GUIDDistributionCenter = ""
        End If
      End Set
    End Property

    ''' <summary>
    ''' Raw warehouse GUID on the info row; the WarehouseID setter writes through this property.
    ''' </summary>
    Property GUIDWarehouse() As String
      Get
        Return m_CustomerShipToInfo.GUIDWarehouse
      End Get
      Set(ByVal value As String)
        m_CustomerShipToInfo.GUIDWarehouse = value
      End Set
    End Property
    ' The warehouse ID of the warehouse that serves the ship to
    Public Property WarehouseID() As String
      Get
        ' The stored string is converted to a Guid, with Guid.Empty passed as the fallback, and
        ' the company maps that Guid back to a warehouse ID.
        Return m_Customer.Session.Company.GetWarehouseIDFromGUIDWarehouse( _
                DefaultIfNull(Of Guid)( _
                              StringToDBGUID(m_CustomerShipToInfo.GUIDWarehouse), _
                              Guid.Empty))
      End Get
      Set(ByVal value As String)
        ' An empty ID clears the warehouse. An ID the company can't map throws an
        ' ACCTivateWarningException, so a bad warehouse ID is reported instead of stored as "".
        If value <> "" Then
          Dim GUIDWarehouse = DBGUIDToString(m_Customer.Session.User.Company.GetGUIDWarehouseFromWarehouseID(value))
          If IsDBNull(GUIDWarehouse) Then
            Throw New ACCTivateWarningException(String.Format("Unknown warehouse ID '{0}'", value))
          Else
            Me.GUIDWarehouse = CStr(GUIDWarehouse)
          End If
        Else
          Me.GUIDWarehouse = ""
        End If
      End Set
    End Property

    Public Property GUIDRoute() As String
      Set(ByVal Value As String)
        m_CustomerShipToInfo.GUIDRoute = Value
      End Set
      Get
        Return m_CustomerShipToInfo.GUIDRoute
      End Get
    End Property

    ''' <summary>
    ''' A route name is stored as the GUID of the matching tbRoute row.
    ''' </summary>
    Public Property Route() As String
      Set(Value As String)
        ' The lookup runs for any value, including ""; a name matching no route stores "" as the
        ' GUID.
        Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT GUIDRoute FROM tbRoute WHERE Route = @Route")
          command.Parameters.Add("Route", SqlDbType.VarChar).Value = Value
          m_CustomerShipToInfo.GUIDRoute = DefaultIfNull(Of String)(DBGUIDToString(m_Customer.Session.Connections.ReturnValue(command, "GUIDRoute")), "")
        End Using
      End Set
      Get
        ' Reverse lookup from the stored GUID; when no route matches, "" is returned.
        Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT Route FROM tbRoute WHERE GUIDRoute = @GUIDRoute")
          command.Parameters.Add("GUIDRoute", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(m_CustomerShipToInfo.GUIDRoute)

          Return DefaultIfNull(m_Customer.Session.Connections.ReturnValue(command, "Route"), "")
        End Using
      End Get
    End Property

    Public Property StopNumber()
      Set(Value)
        m_CustomerShipToInfo.StopNumber = Value
      End Set
      Get
        Return m_CustomerShipToInfo.StopNumber
      End Get
    End Property

    ''' <summary>
    ''' Log comes from the owning customer, so messages raised while importing a ship-to go to the
    ''' customer's log.
    ''' </summary>
    Private ReadOnly Property IBusinessLogicObject_Log() As DataExchange.Log _
    Implements IBusinessLogicObject.Log
      Get
        Return m_Customer.Log
      End Get
    End Property

    ''' <summary>
    ''' Session also comes from the owning customer; it is the same session used for every query in
    ''' this class.
    ''' </summary>
    Private ReadOnly Property IBusinessLogicObject_Session() As Session _
    Implements IBusinessLogicObject.Session
      Get
        Return m_Customer.Session
      End Get
    End Property

    ' -------------------------------------------------------------------------------------------------

    Private m_Customer As Customer
    ''' <summary>
    ''' Main ship-to row wrapper, holding address, contact, status, default, comment and tax
    ''' category fields.
    ''' </summary>
    Private m_CustomerShipTo As tbCustomerShipDataRow
    ''' <summary>
    ''' Info row wrapper, holding shipping, hold, route, warehouse and distribution center fields;
    ''' it is tied to the main row by GUIDLocation.
    ''' </summary>
    Private m_CustomerShipToInfo As tbCustomerShipToInfoDataRow

  End Class


End Namespace
