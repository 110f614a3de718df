' Represents one shipping location of a customer as a pair of data rows: a ship-to row holding the
' address, phone and audit fields, and an info row holding routing, warehouse, hold and
' instruction fields. Each property reads and writes one of the two rows, and LocationID is
' written to both. Delete flags both rows, and GenerateUpdateStatements turns both into statements
' after copying the owning customer's current CustId into them. Update executes those statements
' through the customer's session connections in one call. Route and WarehouseID translate between
' names and stored GUID strings by looking them up in the database.
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.Documents
Partial Public Class CustomerShipTo
    Inherits AddressBase
    Implements IBusinessLogicObject, INotifyPropertyChanged

    ''' <summary>
    ''' Builds a new, unsaved location for the given customer. Both rows start empty. The audit
    ''' fields are stamped with the session user's logon ID and the current time, both rows are
    ''' linked to the customer's CustId, the status is set to active, and the info row gets a fresh
    ''' GUIDLocation from GetGUID. LocationID is not assigned here and is left to the caller.
    ''' </summary>
    Friend Sub New(Customer As Customer)
        m_Customer = Customer
        m_CustomerShipTo = New Tables.Ar_CustShipDataRow
        m_CustomerShipToInfo = New Tables.tbCustomerShipToInfoDataRow

        ' Default values
        m_CustomerShipTo.CreatedBy = Customer.Session.User.LogonID
        m_CustomerShipTo.CreatedDate = Now
        m_CustomerShipTo.UpdatedBy = Customer.Session.User.LogonID
        m_CustomerShipTo.UpdatedDate = Now
        m_CustomerShipTo.CustId = Customer.CustId
        m_CustomerShipTo.Status = True
        m_CustomerShipToInfo.CustomerId = Customer.CustId
        m_CustomerShipToInfo.GUIDLocation = GetGUID()
    End Sub

    ''' <summary>
    ''' Wraps rows that already exist, such as rows read from the database. No defaults are applied,
    ''' so the audit fields, status and customer link stay as they are in the passed rows until
    ''' GenerateUpdateStatements overwrites the customer link.
    ''' </summary>
    Friend Sub New(Customer As Customer, CustomerShipTo As DataRow, CustomerShipToInfo As DataRow)
        m_Customer = Customer
        m_CustomerShipTo = New Tables.Ar_CustShipDataRow(CustomerShipTo)
        m_CustomerShipToInfo = New Tables.tbCustomerShipToInfoDataRow(CustomerShipToInfo)
    End Sub

    ''' <summary>
    ''' The user comes from the owning customer's session, so a ship-to always acts as the same user
    ''' as its customer.
    ''' </summary>
    Public Overrides ReadOnly Property User() As User
        Get
            Return m_Customer.Session.User
        End Get
    End Property

    ''' <summary>
    ''' Assigns a property by name from a loosely typed value. When a data column with the same name
    ''' exists, that column is passed on to Common.SetProperty so the value can be converted to the
    ''' column's type. CultureInfo and DateTimeFormat are forwarded unchanged for that conversion.
    ''' </summary>
    Public Sub SetProperty(PropertyName As String, Value As Object, Optional ByVal CultureInfo As Globalization.CultureInfo = Nothing, Optional ByVal DateTimeFormat As String = "")
        Dim DataColumn As DataColumn

        ' A Nothing value leaves the property untouched. DBNull.Value is not Nothing, so it is
        ' passed on.
        If Value Is Nothing Then Return

        ' Get the column of the property for automatic conversion
        If m_CustomerShipTo.DataColumns.Contains(PropertyName) Then
            DataColumn = m_CustomerShipTo.DataColumns(PropertyName)
        ElseIf m_CustomerShipToInfo.DataColumns.Contains(PropertyName) Then
            DataColumn = m_CustomerShipToInfo.DataColumns(PropertyName)
        Else
            DataColumn = Nothing
        End If

        ' Ask the Common function to assign the property, including potential automatic conversion
        Common.SetProperty(Me, PropertyName, Value, DataColumn, CultureInfo, DateTimeFormat)
    End Sub

    ''' <summary>
    ''' Only flags the two rows. The database is not touched until the statements are generated and
    ''' executed.
    ''' </summary>
    Public Sub Delete()
        m_CustomerShipTo.MarkAsDeleted()
        m_CustomerShipToInfo.MarkAsDeleted()
    End Sub

    ''' <summary>
    ''' Reads the ship-to row alone. Delete flags both rows together, so the two rows agree as long
    ''' as deletion goes through Delete.
    ''' </summary>
    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
        Get
            Return m_CustomerShipTo.MarkedAsDeleted
        End Get
    End Property

    ''' <summary>
    ''' Reflects only the ship-to row's state. The info row's own InDatabase state is not consulted.
    ''' </summary>
    Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
        Get
            Return m_CustomerShipTo.InDatabase
        End Get
    End Property

    ''' <summary>
    ''' Appends this location's statements to a caller-supplied list, so a caller can batch them
    ''' with other statements, such as the customer's own. The ship-to statement is always added
    ''' before the info statement.
    ''' </summary>
    Public Overridable Sub GenerateUpdateStatements(Statements As System.Collections.ArrayList)
        ' Force the CustId and CustomerID (if changed, like in Copy Method)
        m_CustomerShipTo.CustId = m_Customer.CustId
        m_CustomerShipToInfo.CustomerId = m_Customer.CustId

        ' Create the update statements
        Statements.Add(m_CustomerShipTo.GenerateUpdateStatement(True))
        Statements.Add(m_CustomerShipToInfo.GenerateUpdateStatement(True))
    End Sub

    ''' <summary>
    ''' Saves only this location. A fresh list is filled by GenerateUpdateStatements, and both
    ''' statements are handed to the session connections in a single call.
    ''' </summary>
    Public Overridable Sub Update()
        Dim Statements As New System.Collections.ArrayList

        ' Create the update statements
        GenerateUpdateStatements(Statements)

        ' Update to database
        m_Customer.Session.Connections.ExecuteADODotNetCommands(Statements, True)
    End Sub

    ''' <summary>
    ''' Exposes the raw row. Writes made through it bypass the property setters, so, for example,
    ''' LocationID set here is not mirrored into the info row.
    ''' </summary>
    Public ReadOnly Property CustomerShipRow() As Tables.Ar_CustShipDataRow
        Get
            Return m_CustomerShipTo
        End Get
    End Property

    ''' <summary>
    ''' Exposes the raw info row. As with CustomerShipRow, direct writes skip the logic in the
    ''' setters, such as the warehouse ID validation.
    ''' </summary>
    Public ReadOnly Property CustomerShipToInfoRow() As Tables.tbCustomerShipToInfoDataRow
        Get
            Return m_CustomerShipToInfo
        End Get
    End Property

    ''' <summary>
    ''' Within this class, only the Default setter raises this event.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' LocationID is duplicated in both rows and kept equal by this setter. Reads come from the
    ''' ship-to row only.
    ''' </summary>
    Public Property LocationID() As String
        Get
            Return m_CustomerShipTo.LocationID
        End Get
        Set(value As String)
            m_CustomerShipTo.LocationID = value
            m_CustomerShipToInfo.LocationID = value
        End Set
    End Property


    ''' <summary>
    ''' LocationName, like the address fields below, is stored only in the ship-to row.
    ''' </summary>
    Public Property LocationName() As String
        Get
            Return m_CustomerShipTo.LocationName
        End Get
        Set(value As String)
            m_CustomerShipTo.LocationName = value
        End Set
    End Property

    Public Overrides Property Address1() As String
        Get
            Return m_CustomerShipTo.Address1
        End Get
        Set(value As String)
            m_CustomerShipTo.Address1 = value
        End Set
    End Property

    Public Overrides Property Address2() As String
        Get
            Return m_CustomerShipTo.Address2
        End Get
        Set(value As String)
            m_CustomerShipTo.Address2 = value
        End Set
    End Property

    Public Overrides Property Address3() As String
        Get
            Return "" ' Address3 is not stored at the moment
        End Get
        Set(value As String)
            ' Address3 is not stored at the moment
        End Set
    End Property

    Public Overrides Property City() As String
        Get
            Return m_CustomerShipTo.City
        End Get
        Set(value As String)
            m_CustomerShipTo.City = value
        End Set
    End Property

    Public Overrides Property State() As String
        Get
            Return m_CustomerShipTo.State
        End Get
        Set(value As String)
            m_CustomerShipTo.State = value
        End Set
    End Property

    Public Overrides Property Zip() As String
        Get
            Return m_CustomerShipTo.Zip
        End Get
        Set(value As String)
            m_CustomerShipTo.Zip = value
        End Set
    End Property

    Public Overrides Property Country() As String
        Get
            Return m_CustomerShipTo.Country
        End Get
        Set(value As String)
            m_CustomerShipTo.Country = value
        End Set
    End Property
    Public Property Attn() As String
        Get
            Return m_CustomerShipTo.Attn
        End Get
        Set(value As String)
            m_CustomerShipTo.Attn = value
        End Set
    End Property

    Public Property Phone() As String
        Get
            Return m_CustomerShipTo.Phone
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone = value
        End Set
    End Property

    Public Property PhoneDesc() As String
        Get
            Return m_CustomerShipTo.PhoneDescription
        End Get
        Set(value As String)
            m_CustomerShipTo.PhoneDescription = value
        End Set
    End Property

    ''' <summary>
    ''' The row value is converted with CInt, so the property is read as an Integer whatever type
    ''' the row column holds.
    ''' </summary>
    Public Property PhoneType() As Integer
        Get
            Return CInt(m_CustomerShipTo.PhoneType)
        End Get
        Set(value As Integer)
            m_CustomerShipTo.PhoneType = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the numeric PhoneType as text through the customer's shared lookup for the session.
    ''' Setting a description converts it back to a number and stores it in the same PhoneType
    ''' column, so PhoneType and PhoneTypeDesc are two views of one stored value.
    ''' </summary>
    Public Property PhoneTypeDesc() As String
        Get
            Return Customer.GetPhoneTypeDescription(m_Customer.Session, CInt(m_CustomerShipTo.PhoneType))
        End Get
        Set(value As String)
            m_CustomerShipTo.PhoneType = Customer.GetPhoneTypeFromDescription(m_Customer.Session, value)
        End Set
    End Property

    Public Property Phone2() As String
        Get
            Return m_CustomerShipTo.Phone2
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone2 = value
        End Set
    End Property

    Public Property Phone2Desc() As String
        Get
            Return m_CustomerShipTo.Phone2Desc
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone2Desc = value
        End Set
    End Property

    Public Property Phone2Type() As Integer
        Get
            Return CInt(m_CustomerShipTo.Phone2Type)
        End Get
        Set(value As Integer)
            m_CustomerShipTo.Phone2Type = value
        End Set
    End Property

    ''' <summary>
    ''' Same description and number mapping as PhoneTypeDesc, applied to the Phone2Type column.
    ''' Phone3TypeDesc and Phone4TypeDesc follow the same pattern for their own columns.
    ''' </summary>
    Public Property Phone2TypeDesc() As String
        Get
            Return Customer.GetPhoneTypeDescription(m_Customer.Session, CInt(m_CustomerShipTo.Phone2Type))
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone2Type = Customer.GetPhoneTypeFromDescription(m_Customer.Session, value)
        End Set
    End Property

    Public Property Phone3() As String
        Get
            Return m_CustomerShipTo.Phone3
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone3 = value
        End Set
    End Property

    Public Property Phone3Desc() As String
        Get
            Return m_CustomerShipTo.Phone3Desc
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone3Desc = value
        End Set
    End Property

    Public Property Phone3Type() As Integer
        Get
            Return CInt(m_CustomerShipTo.Phone3Type)
        End Get
        Set(value As Integer)
            m_CustomerShipTo.Phone3Type = value
        End Set
    End Property

    Public Property Phone3TypeDesc() As String
        Get
            Return Customer.GetPhoneTypeDescription(m_Customer.Session, CInt(m_CustomerShipTo.Phone3Type))
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone3Type = Customer.GetPhoneTypeFromDescription(m_Customer.Session, value)
        End Set
    End Property

    Public Property Phone4() As String
        Get
            Return m_CustomerShipTo.Phone4
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone4 = value
        End Set
    End Property

    Public Property Phone4Desc() As String
        Get
            Return m_CustomerShipTo.Phone4Desc
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone4Desc = value
        End Set
    End Property

    Public Property Phone4Type() As Integer
        Get
            Return CInt(m_CustomerShipTo.Phone4Type)
        End Get
        Set(value As Integer)
            m_CustomerShipTo.Phone4Type = value
        End Set
    End Property

    Public Property Phone4TypeDesc() As String
        Get
            Return Customer.GetPhoneTypeDescription(m_Customer.Session, CInt(m_CustomerShipTo.Phone4Type))
        End Get
        Set(value As String)
            m_CustomerShipTo.Phone4Type = Customer.GetPhoneTypeFromDescription(m_Customer.Session, value)
        End Set
    End Property

    Public Property HouseId() As String
        Get
            Return m_CustomerShipTo.HouseId
        End Get
        Set(value As String)
            m_CustomerShipTo.HouseId = value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from the stored column name, TaxCatId.
    ''' </summary>
    Public Property TaxCategoryID() As String
        Get
            Return m_CustomerShipTo.TaxCatId
        End Get
        Set(value As String)
            m_CustomerShipTo.TaxCatId = value
        End Set
    End Property

    ''' <summary>
    ''' New locations start with Status set to True by the first constructor.
    ''' </summary>
    Public Property Status() As Boolean
        Get
            Return CBool(m_CustomerShipTo.Status)
        End Get
        Set(value As Boolean)
            m_CustomerShipTo.Status = value
        End Set
    End Property


    ''' <summary>
    ''' The only property here that raises PropertyChanged, passing the name "Default", so listeners
    ''' are notified just of default-flag changes.
    ''' </summary>
    Public Property [Default]() As Boolean
        Get
            Return CBool(m_CustomerShipTo.Default)
        End Get
        Set(value As Boolean)
            m_CustomerShipTo.Default = value
            ' The event is raised after the row has been updated, so handlers that read Default
            ' see the new value.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Default"))
        End Set
    End Property

    ''' <summary>
    ''' The audit fields are public and writable. Nothing in this class refreshes UpdatedBy or
    ''' UpdatedDate when the location changes; only the first constructor stamps them.
    ''' </summary>
    Public Property CreatedBy() As String
        Get
            Return m_CustomerShipTo.CreatedBy
        End Get
        Set(value As String)
            m_CustomerShipTo.CreatedBy = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object and passed to the row unchanged. No date conversion happens here;
    ''' SetProperty is the path that converts values by column type.
    ''' </summary>
    Public Property CreatedDate() As Object
        Get
            Return m_CustomerShipTo.CreatedDate
        End Get
        Set(value As Object)
            m_CustomerShipTo.CreatedDate = value
        End Set
    End Property

    Public Property UpdatedBy() As String
        Get
            Return m_CustomerShipTo.UpdatedBy
        End Get
        Set(value As String)
            m_CustomerShipTo.UpdatedBy = value
        End Set
    End Property

    Public Property UpdatedDate() As Object
        Get
            Return m_CustomerShipTo.UpdatedDate
        End Get
        Set(value As Object)
            m_CustomerShipTo.UpdatedDate = value
        End Set
    End Property

    ''' <summary>
    ''' MapReference and the properties after it are stored in the info row rather than the ship-to
    ''' row.
    ''' </summary>
    Public Property MapReference() As String
        Get
            Return m_CustomerShipToInfo.MapReference
        End Get
        Set(value As String)
            m_CustomerShipToInfo.MapReference = value
        End Set
    End Property

    ''' <summary>
    ''' Distance, like HoldFromDate, HoldToDate and StopNumber, is passed through as an untyped
    ''' Object.
    ''' </summary>
    Public Property Distance() As Object
        Get
            Return m_CustomerShipToInfo.Distance
        End Get
        Set(value As Object)
            m_CustomerShipToInfo.Distance = value
        End Set
    End Property

    Public Property Routing() As String
        Get
            Return m_CustomerShipToInfo.Routing
        End Get
        Set(value As String)
            m_CustomerShipToInfo.Routing = value
        End Set
    End Property

    Public Property SpecialInstructions() As String
        Get
            Return m_CustomerShipToInfo.SpecialInstructions
        End Get
        Set(value As String)
            m_CustomerShipToInfo.SpecialInstructions = value
        End Set
    End Property

    Public Property ShippingInstructions() As String
        Get
            Return m_CustomerShipToInfo.ShippingInstructions
        End Get
        Set(value As String)
            m_CustomerShipToInfo.ShippingInstructions = value
        End Set
    End Property

    Public Property HoldShipments() As Boolean
        Get
            Return m_CustomerShipToInfo.HoldShipments
        End Get
        Set(value As Boolean)
            m_CustomerShipToInfo.HoldShipments = value
        End Set
    End Property

    Public Property HoldFromDate() As Object
        Get
            Return m_CustomerShipToInfo.HoldFromDate
        End Get
        Set(value As Object)
            m_CustomerShipToInfo.HoldFromDate = value
        End Set
    End Property

    Public Property HoldToDate() As Object
        Get
            Return m_CustomerShipToInfo.HoldToDate
        End Get
        Set(value As Object)
            m_CustomerShipToInfo.HoldToDate = value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return m_CustomerShipToInfo.Comment
        End Get
        Set(value As String)
            m_CustomerShipToInfo.Comment = value
        End Set
    End Property

    Public Property ShipVia() As String
        Get
            Return m_CustomerShipToInfo.ShipVia
        End Get
        Set(value As String)
            m_CustomerShipToInfo.ShipVia = value
        End Set
    End Property

    Public Property FOB() As String
        Get
            Return m_CustomerShipToInfo.FOB
        End Get
        Set(value As String)
            m_CustomerShipToInfo.FOB = value
        End Set
    End Property

    Public Property DefaultJobNumber() As String
        Get
            Return m_CustomerShipToInfo.DefaultJobNumber
        End Get
        Set(value As String)
            m_CustomerShipToInfo.DefaultJobNumber = value
        End Set
    End Property

    Public Property IsDistributionCenter() As Boolean
        Get
            Return m_CustomerShipToInfo.IsDistributionCenter
        End Get
        Set(value As Boolean)
            m_CustomerShipToInfo.IsDistributionCenter = value
        End Set
    End Property

    Public Property DistributionCenter() As String
        Get
            Return m_CustomerShipToInfo.DistributionCenter
        End Get
        Set(value As String)
            m_CustomerShipToInfo.DistributionCenter = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the warehouse as a GUID string. WarehouseID is the readable form that translates to
    ''' and from this value.
    ''' </summary>
    Public Property GUIDWarehouse() As String
        Get
            Return m_CustomerShipToInfo.GUIDWarehouse
        End Get
        Set(value As String)
            m_CustomerShipToInfo.GUIDWarehouse = value
        End Set
    End Property

    Public Property WarehouseID As String
        Get
            ' Converts the stored string to a database GUID. When that conversion yields null,
            ' Guid.Empty is used instead, so a location with no warehouse looks up Guid.Empty. The
            ' company is then asked for the matching warehouse ID.
            Return m_Customer.Session.Company.GetWarehouseIDFromGUIDWarehouse(DefaultIfNull(Of Guid)(Common.StringToDBGUID(m_CustomerShipToInfo.GUIDWarehouse), Guid.Empty))
        End Get
        Set(value As String)
            Dim DBValueResult As Object

            ' An empty string clears the warehouse. Any other value must match a known warehouse
            ' ID, or a warning exception such as "Unknown warehouse ID 'W1'" is thrown and the
            ' stored GUID is left unchanged. A match is stored through GUIDWarehouse as a string.
            If value <> "" Then
                ' This lookup goes through the session user's company, while the getter goes
                ' through the session's company.
                DBValueResult = DBGUIDToString(m_Customer.Session.User.Company.GetGUIDWarehouseFromWarehouseID(value))
                If IsDBNull(DBValueResult) Then
                    Throw New ACCTivateWarningException(String.Format("Unknown warehouse ID '{0}'", value))
                End If
                GUIDWarehouse = CStr(DBValueResult)
            Else
                GUIDWarehouse = ""
            End If
        End Set
    End Property


    Public Property GUIDRoute() As String
        Get
            Return m_CustomerShipToInfo.GUIDRoute
        End Get
        Set(value As String)
            m_CustomerShipToInfo.GUIDRoute = value
        End Set
    End Property

    Public Property Route() As String
        Get
            ' Each read runs a query against tbRoute using the stored GUIDRoute, so every access
            ' of this property costs a database round trip.
            Dim command As New SqlClient.SqlCommand("SELECT Route FROM tbRoute WHERE GUIDRoute = @GUIDRoute")

            command.Parameters.Add("GUIDRoute", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_CustomerShipToInfo.GUIDRoute)
            Return CStr(m_Customer.Session.Connections.ReturnValue(command, "Route"))
        End Get
        Set(value As String)
            ' Looks up the route's GUID by its name. The & "" turns a missing match into an empty
            ' string, so an unknown route name silently clears GUIDRoute rather than throwing an
            ' exception as WarehouseID does.
            Dim command As New SqlClient.SqlCommand("SELECT GUIDRoute FROM tbRoute WHERE Route = @Route")

            command.Parameters.Add("Route", SqlDbType.VarChar).Value = value
            m_CustomerShipToInfo.GUIDRoute = DBGUIDToString(m_Customer.Session.Connections.ReturnValue(command, "GUIDRoute")) & ""
        End Set
    End Property

    Public Property StopNumber() As Object
        Get
            Return m_CustomerShipToInfo.StopNumber
        End Get
        Set(value As Object)
            m_CustomerShipToInfo.StopNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Both private interface members, Log and Session, come from the owning customer, so a ship-to
    ''' shares its customer's log and session instead of holding its own.
    ''' </summary>
    Private ReadOnly Property Log As ACCTivate.DataExchange.Log Implements IBusinessLogicObject.Log
        Get
            Return m_Customer.Log
        End Get
    End Property

    Private ReadOnly Property Session As ACCTivate.Session Implements IBusinessLogicObject.Session
        Get
            Return m_Customer.Session
        End Get
    End Property
End Class
End Namespace
