' Presents one customer ship-to location as a business object over two data rows. One row lives in
' the parent Customer's ship-to table and the other in its ship-to info table, and nearly every
' property reads or writes a column of one of them directly. The first constructor adds a fresh
' pair of rows to the Customer's tables and fills in defaults; the second wraps a pair of rows
' that already exist. A few properties translate between user-facing IDs and stored GUIDs by
' querying the database. Delete marks both rows, and Update writes both rows back through the
' owning Customer's session connections.
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.RevisionControl
Imports ACCTivateApp.ACCTivate.Attributes

Namespace ACCTivateApp.ACCTivate.Documents
  Partial Public Class CustomerShipTo
    Inherits AddressBase
    Implements IBusinessLogicObject, System.ComponentModel.INotifyPropertyChanged


    ' This is a child row object, so do not create an ActONE UseData object. These objects are part of the Customer object
    Friend Sub New(Customer As Customer)
      ' Creates a brand-new ship-to location. New rows are added to the Customer's own tables, so
      ' the Customer's tables hold them alongside the locations it already has.
      Call MyBase.New()
      m_Customer = Customer
      ' Object has not been initialized, so Add a row
      Dim CustomerShipToRow As DataRow = Customer.CustomerShipToTable.NewRow()
      ' The row is added to the table before it is wrapped, so the wrapper always refers to a row
      ' that belongs to the Customer's table.
      Customer.CustomerShipToTable.Rows.Add(CustomerShipToRow)
      m_CustomerShipTo = New Tables.tbCustomerShipDataRow(CustomerShipToRow)

      ' Object has not yet been initialized, so add a row
      Dim CustomerShipToInfoRow As DataRow = Customer.CustomerShipToInfoTable.NewRow()
      Customer.CustomerShipToInfoTable.Rows.Add(CustomerShipToInfoRow)
      m_CustomerShipToInfo = New Tables.tbCustomerShipToInfoDataRow(CustomerShipToInfoRow)

      ' Links the location to its parent. LocationID starts out empty, and the location starts
      ' active with a freshly generated GUIDLocation.
      m_CustomerShipTo.GUIDCustomer = Customer.GUIDCustomer
      m_CustomerShipTo.LocationID = ""
      m_CustomerShipTo.Status = True
      m_CustomerShipTo.GUIDLocation = Common.GetGUID()

      ' Set the modification info
      m_CustomerShipTo.CreatedBy = Customer.Session.User.LogonID
      m_CustomerShipTo.CreatedDate = Now
      m_CustomerShipTo.UpdatedBy = Customer.Session.User.LogonID
      m_CustomerShipTo.UpdatedDate = Now

      ' Set default tax category id from company options
      GUIDTaxCategory = Customer.Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCategory")

      ' The guard is required because the GUIDTaxCode property throws NotImplementedException in
      ' non-VAT companies.
      If (Customer.Session.Company.IsVAT) Then
        GUIDTaxCode = Customer.Session.Company.GetOptionStr("CustomerInfo", "DefaultTaxCode")
      End If

      ' The info row takes the GUIDLocation of the ship-to row, which ties the two rows together.
      ' This must run after GUIDLocation is assigned above, or the info row would get an unset
      ' value.
      m_CustomerShipToInfo.GUIDLocation = m_CustomerShipTo.GUIDLocation

    End Sub

    ''' <summary>
    ''' Wraps rows that already exist without changing any column, so no defaults are applied and no
    ''' rows are added. The caller must pass a ship-to row and an info row that belong to the same
    ''' location.
    ''' </summary>
    Friend Sub New(Customer As Customer, CustomerShipTo As DataRow, CustomerShipToInfo As DataRow)
      Call MyBase.New()
      m_Customer = Customer
      m_CustomerShipTo = New Tables.tbCustomerShipDataRow(CustomerShipTo)
      m_CustomerShipToInfo = New Tables.tbCustomerShipToInfoDataRow(CustomerShipToInfo)
    End Sub

    Public Overrides ReadOnly Property User As User
      Get
        Return m_Customer.Session.User
      End Get
    End Property

    ''' <summary>
    ''' Sets a property by name, for example during data import. A Nothing value returns early, so
    ''' the property keeps its current value. The column is looked up in the ship-to row first and
    ''' then in the info row, so a name present in both resolves to the ship-to column. A name found
    ''' in neither is passed on with a Nothing column.
    ''' </summary>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As IConvert) Implements IBusinessLogicObject.SetProperty
      ' Allow null properties
      Dim Column As DataColumn

      If (Value Is Nothing) Then
        Exit Sub
      End If

      If (m_CustomerShipTo.DataColumns.Contains(PropertyName)) Then
        Column = m_CustomerShipTo.DataColumns(PropertyName)
      ElseIf (m_CustomerShipToInfo.DataColumns.Contains(PropertyName)) Then
        Column = m_CustomerShipToInfo.DataColumns(PropertyName)
      Else
        Column = Nothing
      End If

      Common.SetProperty(Me, PropertyName, Value, Column, Converter)
    End Sub

    ''' <summary>
    ''' Only marks the two rows. Nothing reaches the database until the update statements are
    ''' generated and executed.
    ''' </summary>
    Public Sub Delete() Implements IBusinessLogicObject.Delete
      m_CustomerShipTo.MarkAsDeleted()
      m_CustomerShipToInfo.MarkAsDeleted()
    End Sub

    ''' <summary>
    ''' Reports the state of the ship-to row only. Because Delete always marks both rows together,
    ''' that row stands for the pair.
    ''' </summary>
    Public ReadOnly Property MarkedAsDeleted As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
      Get
        Return m_CustomerShipTo.MarkedAsDeleted
      End Get
    End Property

    Public ReadOnly Property InDatabase As Boolean Implements IBusinessLogicObject.InDatabase
      Get
        Return m_CustomerShipTo.InDatabase
      End Get
    End Property

    ''' <summary>
    ''' Appends exactly two statements to the caller's list, ship-to row first and then info row. A
    ''' Customer can collect the statements of all its locations into one list this way.
    ''' </summary>
    Public Overridable Overloads Sub GenerateUpdateStatements(Statements As System.Collections.ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
      Statements.Add(m_CustomerShipTo.GenerateUpdateStatement(True))
      Statements.Add(m_CustomerShipToInfo.GenerateUpdateStatement(True))
    End Sub

    ''' <summary>
    ''' Saves this location alone, using a new list that holds only its own two statements.
    ''' </summary>
    Public Overridable Sub Update()
      Dim UpdateStatements As New ArrayList()
      Call GenerateUpdateStatements(UpdateStatements)
      Call m_Customer.Session.Connections.ExecuteADODotNetCommands(UpdateStatements, True)
    End Sub

    ''' <summary>
    ''' Returns the underlying row wrappers themselves. Changes made through them skip this class's
    ''' property logic, such as the Default change notification.
    ''' </summary>
    Public ReadOnly Property CustomerShipRow As ACCTivateApp.ACCTivate.Tables.tbCustomerShipDataRow
      Get
        CustomerShipRow = m_CustomerShipTo
      End Get
    End Property

    Public ReadOnly Property CustomerShipToInfoRow As ACCTivateApp.ACCTivate.Tables.tbCustomerShipToInfoDataRow
      Get
        CustomerShipToInfoRow = m_CustomerShipToInfo
      End Get
    End Property

    ''' <summary>
    ''' In the code shown, only the Default setter raises this event.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Read-only because it is the key that joins the two rows. It is assigned once, in the
    ''' new-location constructor.
    ''' </summary>
    Public ReadOnly Property GUIDLocation As String
      Get
        GUIDLocation = m_CustomerShipTo.GUIDLocation
      End Get
    End Property

    Public Property LocationID As String
      Get
        LocationID = m_CustomerShipTo.LocationID
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.LocationID = newvalue
      End Set
    End Property
    Public Property LocationName As String
      Get
        LocationName = m_CustomerShipTo.LocationName
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.LocationName = newvalue
      End Set
    End Property

    ''' <summary>
    ''' Segment 1 of the customer address.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Most customers use this as their street address.</remarks>
    Public Overrides Property Address1 As String
      Get
        Address1 = m_CustomerShipTo.Address1
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Address1 = newvalue
      End Set
    End Property
    ''' <summary>
    ''' Segment 2 of the customer address.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Most customers use this as their city/state/zip address.</remarks>
    Public Overrides Property Address2 As String
      Get
        Address2 = m_CustomerShipTo.Address2
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Address2 = newvalue
      End Set
    End Property

    ''' <summary>
    ''' Segment 3 of the address.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Few customers use this.
    ''' </remarks>
    Public Overrides Property Address3 As String
      Get
        Address3 = m_CustomerShipTo.Address3
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Address3 = newvalue
      End Set
    End Property

    ''' <summary>
    ''' Segment 4 of the customer address.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' Almost never used.
    ''' </remarks>
    Public Overrides Property Address4 As String
      Get
        Address4 = m_CustomerShipTo.Address4
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Address4 = newvalue
      End Set
    End Property

    Public Overrides Property City As String
      Get
        City = m_CustomerShipTo.City
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.City = newvalue
      End Set
    End Property
    Public Overrides Property State As String
      Get
        State = m_CustomerShipTo.State
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.State = newvalue
      End Set
    End Property
    Public Overrides Property Zip As String
      Get
        Zip = m_CustomerShipTo.Zip
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Zip = newvalue
      End Set
    End Property
    Public Overrides Property Country As String
      Get
        Country = m_CustomerShipTo.Country
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Country = newvalue
      End Set
    End Property
    Public Property Attn As String
      Get
        Attn = m_CustomerShipTo.Attn
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Attn = newvalue
      End Set
    End Property
    Public Property Phone As String
      Get
        Phone = m_CustomerShipTo.Phone
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Phone = newvalue
      End Set
    End Property
    Public Property PhoneDesc As String
      Get
        PhoneDesc = m_CustomerShipTo.PhoneDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.PhoneDesc = newvalue
      End Set
    End Property
    Public Property Fax As String
      Get
        Fax = m_CustomerShipTo.Fax
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Fax = newvalue
      End Set
    End Property
    Public Property FaxDesc As String
      Get
        FaxDesc = m_CustomerShipTo.FaxDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.FaxDesc = newvalue
      End Set
    End Property
    Public Property Email As String
      Get
        Email = m_CustomerShipTo.Email
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Email = newvalue
      End Set
    End Property
    Public Property EmailDesc As String
      Get
        EmailDesc = m_CustomerShipTo.EmailDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.EmailDesc = newvalue
      End Set
    End Property
    Public Property AltPhone As String
      Get
        AltPhone = m_CustomerShipTo.AltPhone
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.AltPhone = newvalue
      End Set
    End Property
    Public Property AltPhoneDesc As String
      Get
        AltPhoneDesc = m_CustomerShipTo.AltPhoneDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.AltPhoneDesc = newvalue
      End Set
    End Property
    Public Property Mobile As String
      Get
        Mobile = m_CustomerShipTo.Mobile
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Mobile = newvalue
      End Set
    End Property
    Public Property MobileDesc As String
      Get
        MobileDesc = m_CustomerShipTo.MobileDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.MobileDesc = newvalue
      End Set
    End Property
    Public Property Pager As String
      Get
        Pager = m_CustomerShipTo.Pager
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Pager = newvalue
      End Set
    End Property
    Public Property PagerDesc As String
      Get
        PagerDesc = m_CustomerShipTo.PagerDesc
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.PagerDesc = newvalue
      End Set
    End Property
    ''' <summary>
    ''' Stores the raw GUID with no check. The TaxCategoryID property is the path that validates
    ''' against existing tax categories.
    ''' </summary>
    Public Property GUIDTaxCategory As String
      Get
        GUIDTaxCategory = m_CustomerShipTo.GUIDTaxCategory
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.GUIDTaxCategory = newvalue
      End Set
    End Property

    ''' <summary>
    ''' Available only in VAT companies. Otherwise both the getter and the setter throw, because the
    ''' tax code is kept at the customer level.
    ''' </summary>
    Public Property GUIDTaxCode As String
      Get
        If (m_Customer.Session.Company.IsVAT) Then
          GUIDTaxCode = m_CustomerShipTo.GUIDTaxCode
        Else
          Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
        End If
      End Get
      Set(ByVal newvalue As String)
        If (m_Customer.Session.Company.IsVAT) Then
          m_CustomerShipTo.GUIDTaxCode = newvalue
        Else
          Throw New NotImplementedException("Tax code is at customer in non-VAT editions")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Translates the stored tax category GUID into its user-facing ID. An empty GUID returns ""
    ''' without querying; otherwise the category is looked up by GUID, and a missing row or a null
    ''' TaxCatId also gives "".
    ''' </summary>
    Public Property TaxCategoryID As String
      Get
        If (m_CustomerShipTo.GUIDTaxCategory = "") Then
          TaxCategoryID = ""
        Else
          Dim rs As ADODB.Recordset = Common.GetTaxCategory(m_Customer.Session, False, m_CustomerShipTo.GUIDTaxCategory, "", "")
          Try
            If Not rs.EOF Then
              TaxCategoryID = Common.DefaultIfNull(rs.Fields("TaxCatId").Value, "")
            Else
              TaxCategoryID = ""
            End If
          Finally
            ' Closing in Finally releases the recordset even if reading the field throws.
            rs.Close()
          End Try
        End If
      End Get
      Set(ByVal newvalue As String)
        ' An empty value clears the category. Any other value is looked up by ID, which is the
        ' fourth argument here where the getter passed a GUID as the third.
        If (newvalue = "") Then
          m_CustomerShipTo.GUIDTaxCategory = ""
        Else
          Dim rs As ADODB.Recordset = Common.GetTaxCategory(m_Customer.Session, False, "", newvalue, "")
          Try
            If Not rs.EOF Then
              m_CustomerShipTo.GUIDTaxCategory = Common.DefaultIfNull(rs.Fields("GUIDTaxCategory").Value, "")
            Else
              ' An unknown ID throws a warning exception and leaves the stored GUID as it was. For
              ' example, setting an ID that has a matching row stores that row's GUIDTaxCategory,
              ' while an unmatched ID changes nothing.
              Throw New ACCTivate.ACCTivateWarningException("Unknown tax category '" & newvalue & "'")
            End If
          Finally
            rs.Close()
          End Try
        End If
      End Set
    End Property

    Public Property Status As Boolean
      Get
        ' A null column reads as False instead of failing the Boolean conversion.
        Status = Common.FalseIfNull(m_CustomerShipTo.Status)
      End Get
      Set(ByVal newvalue As Boolean)
        m_CustomerShipTo.Status = newvalue
      End Set
    End Property
    ''' <summary>
    ''' A null column reads as False. Setting the value raises PropertyChanged with the name
    ''' "Default" so that bound listeners can react, for example to keep a single default location.
    ''' </summary>
    Public Property [Default] As Boolean
      Get
        [Default] = Common.DefaultIfNull(Of Boolean)(m_CustomerShipTo.Default, False)
      End Get
      Set(ByVal newvalue As Boolean)
        m_CustomerShipTo.Default = newvalue
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Default"))
      End Set
    End Property
    Public Property CreatedBy As String
      Get
        CreatedBy = m_CustomerShipTo.CreatedBy
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.CreatedBy = newvalue
      End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so the property is Object and passes through whatever the row holds
    ''' or receives. The same is true of UpdatedDate, Distance, HoldFromDate and HoldToDate.
    ''' </summary>
    Public Property CreatedDate
      Get
        CreatedDate = m_CustomerShipTo.CreatedDate
      End Get
      Set(ByVal newvalue)
        m_CustomerShipTo.CreatedDate = newvalue
      End Set
    End Property
    Public Property UpdatedBy As String
      Get
        UpdatedBy = m_CustomerShipTo.UpdatedBy
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.UpdatedBy = newvalue
      End Set
    End Property
    Public Property UpdatedDate
      Get
        UpdatedDate = m_CustomerShipTo.UpdatedDate
      End Get
      Set(ByVal newvalue)
        m_CustomerShipTo.UpdatedDate = newvalue
      End Set
    End Property
    ''' <summary>
    ''' Maps to the Comment column of the ship-to row. The Comment property further down maps to a
    ''' different column of the same name in the info row.
    ''' </summary>
    Public Property Comment2 As String
      Get
        Comment2 = m_CustomerShipTo.Comment
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipTo.Comment = newvalue
      End Set
    End Property
    Public Property PopupNotes As Boolean
      Get
        PopupNotes = m_CustomerShipTo.PopupNotes
      End Get
      Set(ByVal newvalue As Boolean)
        m_CustomerShipTo.PopupNotes = newvalue
      End Set
    End Property

    ''' <summary>
    ''' From here on, the properties are backed by the info row rather than the ship-to row.
    ''' </summary>
    Public Property MapReference As String
      Get
        MapReference = m_CustomerShipToInfo.MapReference
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.MapReference = newvalue
      End Set
    End Property
    Public Property Distance
      Get
        Distance = m_CustomerShipToInfo.Distance
      End Get
      Set(ByVal newvalue)
        m_CustomerShipToInfo.Distance = newvalue
      End Set
    End Property
    Public Property Routing As String
      Get
        Routing = m_CustomerShipToInfo.Routing
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.Routing = newvalue
      End Set
    End Property
    Public Property SpecialInstructions As String
      Get
        SpecialInstructions = m_CustomerShipToInfo.SpecialInstructions
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.SpecialInstructions = newvalue
      End Set
    End Property
    Public Property ShippingInstructions As String
      Get
        ShippingInstructions = m_CustomerShipToInfo.ShippingInstructions
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.ShippingInstructions = newvalue
      End Set
    End Property
    Public Property HoldShipments As Boolean
      Get
        HoldShipments = m_CustomerShipToInfo.HoldShipments
      End Get
      Set(ByVal newvalue As Boolean)
        m_CustomerShipToInfo.HoldShipments = newvalue
      End Set
    End Property
    Public Property HoldFromDate
      Get
        HoldFromDate = m_CustomerShipToInfo.HoldFromDate
      End Get
      Set(ByVal newvalue)
        m_CustomerShipToInfo.HoldFromDate = newvalue
      End Set
    End Property
    Public Property HoldToDate
      Get
        HoldToDate = m_CustomerShipToInfo.HoldToDate
      End Get
      Set(ByVal newvalue)
        m_CustomerShipToInfo.HoldToDate = newvalue
      End Set
    End Property
    Public Property Comment As String
      Get
        Comment = m_CustomerShipToInfo.Comment
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.Comment = newvalue
      End Set
    End Property
    Public Property ShipVia As String
      Get
        ShipVia = m_CustomerShipToInfo.ShipVia
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.ShipVia = newvalue
      End Set
    End Property
    Public Property FOB As String
      Get
        FOB = m_CustomerShipToInfo.FOB
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.FOB = newvalue
      End Set
    End Property
    Public Property DefaultJobNumber As String
      Get
        DefaultJobNumber = m_CustomerShipToInfo.DefaultJobNumber
      End Get
      Set(ByVal newvalue As String)
        m_CustomerShipToInfo.DefaultJobNumber = newvalue
      End Set
    End Property
    Public Property IsDistributionCenter As Boolean
      Get
        IsDistributionCenter = m_CustomerShipToInfo.IsDistributionCenter
      End Get
      Set(ByVal newvalue As Boolean)
        m_CustomerShipToInfo.IsDistributionCenter = newvalue
      End Set
    End Property

    Public Property GUIDDistributionCenter As String
      Get
        Return m_CustomerShipToInfo.GUIDDistributionCenter
      End Get
      Set(ByVal value As String)
        m_CustomerShipToInfo.GUIDDistributionCenter = value
      End Set
    End Property

    ''' <summary>
    ''' Translates the stored distribution center GUID into that customer's CustId, giving "" when
    ''' there is no match or the value is null.
    ''' </summary>
    Public Property DistributionCenter As String
      Get
        Using SqlCmd As New SqlClient.SqlCommand("SELECT CustId FROM tbCustomer WHERE GUIDCustomer = @GUIDDistributionCenter")
          SqlCmd.Parameters.Add("GUIDDistributionCenter", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerShipToInfo.GUIDDistributionCenter)
          Return Common.DefaultIfNull(m_Customer.Session.Connections.ReturnValue(SqlCmd, "CustId"), "")
        End Using
      End Get
      Set(ByVal value As String)
        ' A non-empty ID is looked up among active customers only, although the getter reads a
        ' stored GUID whether that customer is active or not. An unmatched or inactive ID stores
        ' "" rather than throwing, unlike TaxCategoryID and WarehouseID.
        If (Not value = "") Then
          Using SqlCmd As New SqlClient.SqlCommand("SELECT GUIDCustomer FROM tbCustomer WHERE CustId = @DistributionCenter AND Active <> 0")
            SqlCmd.Parameters.Add("DistributionCenter", SqlDbType.VarChar).Value = value
            m_CustomerShipToInfo.GUIDDistributionCenter = Common.DefaultIfNull(Common.DBGUIDToString(m_Customer.Session.Connections.ReturnValue(SqlCmd, "GUIDCustomer")), "")
          End Using
        Else
          m_CustomerShipToInfo.GUIDDistributionCenter = ""
        End If
      End Set
    End Property

    Public Property GUIDWarehouse As String
      Get
        Return m_CustomerShipToInfo.GUIDWarehouse
      End Get
      Set(value As String)
        m_CustomerShipToInfo.GUIDWarehouse = value
      End Set
    End Property

    ''' <summary>
    ''' Resolves the stored warehouse GUID through the company. An empty or null stored value is
    ''' passed as Guid.Empty.
    ''' </summary>
    Public Property WarehouseID As String
      Get
        Return m_Customer.Session.Company.GetWarehouseIDFromGUIDWarehouse(Common.DefaultIfNull(Of System.Guid)(Common.StringToDBGUID(m_CustomerShipToInfo.GUIDWarehouse), System.Guid.Empty))
      End Get
      Set(value As String)
        ' An empty value clears the warehouse. Any other ID is resolved through the user's
        ' company, while the getter resolves through the session's company.
        If (Not value = "") Then
          Dim GUIDWarehouse As Object = Common.DBGUIDToString(m_Customer.Session.User.Company.GetGUIDWarehouseFromWarehouseID(value))
          ' An unknown warehouse ID throws a warning exception and leaves GUIDWarehouse unchanged.
          If (IsDBNull(GUIDWarehouse)) Then
            Throw New ACCTivate.ACCTivateWarningException(String.Format("Unknown warehouse ID '{0}'", value))
          Else
            ' Assigns through the GUIDWarehouse property rather than the row, so any later logic
            ' added to that setter also applies here.
            Me.GUIDWarehouse = GUIDWarehouse
          End If
        Else
          Me.GUIDWarehouse = ""
        End If
      End Set
    End Property

    Public Property GUIDRoute As String
      Get
        Return m_CustomerShipToInfo.GUIDRoute
      End Get
      Set(ByVal value As String)
        m_CustomerShipToInfo.GUIDRoute = value
      End Set
    End Property

    ''' <summary>
    ''' Translates between the stored route GUID and the route name, giving "" when no route
    ''' matches.
    ''' </summary>
    Public Property Route As String
      Get
        Using SqlCmd As New SqlClient.SqlCommand("SELECT Route FROM tbRoute WHERE GUIDRoute = @GUIDRoute")
          SqlCmd.Parameters.Add("GUIDRoute", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerShipToInfo.GUIDRoute)
          Return Common.DefaultIfNull(m_Customer.Session.Connections.ReturnValue(SqlCmd, "Route"), "")
        End Using
      End Get
      Set(ByVal value As String)
        ' Unlike DistributionCenter, an empty value is not special-cased and there is no active
        ' filter. The query still runs, and any name with no matching route stores "".
        Using SqlCmd As New SqlClient.SqlCommand("SELECT GUIDRoute FROM tbRoute WHERE Route = @Route")
          SqlCmd.Parameters.Add("Route", SqlDbType.VarChar).Value = value
          m_CustomerShipToInfo.GUIDRoute = Common.DefaultIfNull(Common.DBGUIDToString(m_Customer.Session.Connections.ReturnValue(SqlCmd, "GUIDRoute")), "")
        End Using
      End Set
    End Property

    ''' <summary>
    ''' Typed as Object so that the row column's value, which may be null, is passed through in
    ''' either direction without conversion.
    ''' </summary>
    Public Property StopNumber As Object
      Get
        Return m_CustomerShipToInfo.StopNumber
      End Get
      Set(ByVal value As Object)
        m_CustomerShipToInfo.StopNumber = value
      End Set
    End Property

    ''' <summary>
    ''' Private implementations of the interface members, reachable only through
    ''' IBusinessLogicObject. Both delegate to the owning Customer, so every location shares its
    ''' parent's log and session.
    ''' </summary>
    Private ReadOnly Property Log As Log Implements IBusinessLogicObject.Log
      Get
        Return m_Customer.Log
      End Get
    End Property

    Private ReadOnly Property Session As Session Implements IBusinessLogicObject.Session
      Get
        Return m_Customer.Session
      End Get
    End Property

  End Class
End Namespace
