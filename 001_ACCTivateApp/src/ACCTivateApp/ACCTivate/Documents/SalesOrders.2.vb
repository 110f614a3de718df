' Keeps a list of sales orders that share one session and one order table, and pairs each order
' with address adapters. CreateSalesOrder builds an order through the overridable
' InstantiateSalesOrder and adds it to the Orders collection. Both enumerators walk that
' collection, and GenerateUpdateStatements uses it to gather every order's statements into one
' caller-supplied list. The two address classes keep no address data of their own: every property
' reads or writes a field on the wrapped SalesOrder. Parse always marks that address as
' overridden.
Imports ACCTivateApp.ACCTivate.Tables.tbOrdersDataRow
Imports ACCTivateApp.Utilities.Parsing
Imports ACCTivateApp.ACCTivateAppInterfaces


Namespace ACCTivateApp.ACCTivate.Documents

Partial Public Class SalesOrders
    Implements IEnumerable
    Implements IEnumerable(Of SalesOrder)

#Region "Private Variables"
#End Region

#Region "Overrides"
    ''' <summary>
    ''' When no table is given, a new orders table is built for the session and the company's custom
    ''' fields are added to it. Every order created later through InstantiateSalesOrder is bound to
    ''' this one table, so all orders in the collection share its columns.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal SalesOrderTable As DataTable)
        If (SalesOrderTable Is Nothing) Then
            SalesOrderTable = ACCTivate.Tables.tbOrdersDataRow.NewTable(Session)
            Session.Company.AddCustomFields(SalesOrderTable, "")
        End If
        Me.Session = Session
        Me.SalesOrderTable = SalesOrderTable
    End Sub

    ''' <summary>
    ''' Passes Nothing so the main constructor builds a fresh table with custom fields.
    ''' </summary>
    Public Sub New(ByVal Session As Session)
        Me.New(Session, Nothing)
    End Sub

    ''' <summary>
    ''' Each new order gets this collection's Session and SalesOrderTable. Because the function is
    ''' overridable, a derived collection can return a subclass, and CreateSalesOrder will still add
    ''' it.
    ''' </summary>
    Protected Friend Overridable Function InstantiateSalesOrder() As SalesOrder
        InstantiateSalesOrder = New SalesOrder(Session, SalesOrderTable)
    End Function

    ''' <summary>
    ''' The non-generic and generic enumerators both return the enumerator of Orders, so either kind
    ''' of iteration sees the same orders in the same order.
    ''' </summary>
    Private Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = Orders.GetEnumerator()
    End Function

    ''' <summary>
    ''' Appends to the caller's list rather than replacing it, in enumeration order. An empty
    ''' collection leaves the list unchanged. Passing one list to several collections gathers all
    ''' their statements in one batch.
    ''' </summary>
    Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
        Dim SalesOrder As SalesOrder
        For Each SalesOrder In Me
            SalesOrder.GenerateUpdateStatements(Statements)
        Next
    End Sub
#End Region

#Region "Custom Methods"

    ''' <summary>
    ''' The order is added before it is returned, so it is already included in later enumeration and
    ''' in GenerateUpdateStatements.
    ''' </summary>
    Public Function CreateSalesOrder() As SalesOrder
        CreateSalesOrder = InstantiateSalesOrder()
        Add(CreateSalesOrder)
    End Function

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Being private, this part of the class lets orders in only through CreateSalesOrder.
    ''' </summary>
    Private Sub Add(ByVal SalesOrder As SalesOrder)
        Orders.Add(SalesOrder)
    End Sub
#End Region

#Region "Public Properties"
    Private Function IEnumerableGetEnumerator() As System.Collections.Generic.IEnumerator(Of SalesOrder) Implements System.Collections.Generic.IEnumerable(Of SalesOrder).GetEnumerator
        IEnumerableGetEnumerator = Orders.GetEnumerator()
    End Function
#End Region

#Region "Public Variables"
#End Region

End Class

''' <summary>
''' Adapts an order's ship-to fields to the AddressBase shape. The slots are shifted: Address1 is
''' ShipToAttention, Address2 is ShipToAddress1, and Address3 is ShipToAddress2. For example,
''' setting Address2 to "12 Main St" stores it in ShipToAddress1.
''' </summary>
Public Class SalesOrderShipToAddress
    Inherits AddressBase
    Implements IAddressOverridable
    Implements IAddressDescription

#Region "Private Variables"
    ''' <summary>
    ''' Holds no address values itself; every read and write goes to this order, so changes are
    ''' visible on the order at once.
    ''' </summary>
    Private ReadOnly m_SalesOrder As SalesOrder
#End Region

#Region "Overrides"
    Public Sub New(ByVal SalesOrder As SalesOrder)
        m_SalesOrder = SalesOrder
    End Sub

    ''' <summary>
    ''' The Finally block sets ShipToOverride to True even when the base Parse returns False or
    ''' throws. After any parse attempt the order treats its ship-to address as overridden.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
        Try
            Parse = MyBase.Parse(Address)
        Finally
            Overridden = True
        End Try
    End Function
#End Region

#Region "Public Properties"
    Public Overrides Property Address1() As String
        Get
            Address1 = m_SalesOrder.ShipToAttention
        End Get
        Set(value As String)
            m_SalesOrder.ShipToAttention = value
        End Set
    End Property

    Public Overrides Property Address2() As String
        Get
            Address2 = m_SalesOrder.ShipToAddress1
        End Get
        Set(value As String)
            m_SalesOrder.ShipToAddress1 = value
        End Set
    End Property

    Public Overrides Property Address3() As String
        Get
            Address3 = m_SalesOrder.ShipToAddress2
        End Get
        Set(value As String)
            m_SalesOrder.ShipToAddress2 = value
        End Set
    End Property

    Public Overrides Property City() As String
        Get
            City = m_SalesOrder.ShipToCity
        End Get
        Set(value As String)
            m_SalesOrder.ShipToCity = value
        End Set
    End Property

    Public Overrides Property Country() As String
        Get
            Country = m_SalesOrder.ShipToCountry
        End Get
        Set(value As String)
            m_SalesOrder.ShipToCountry = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, and taken from the order's session rather than from the address.
    ''' </summary>
    Public Overrides ReadOnly Property User() As User
        Get
            User = m_SalesOrder.Session.User
        End Get
    End Property

    Public Overrides Property State() As String
        Get
            State = m_SalesOrder.ShipToState
        End Get
        Set(value As String)
            m_SalesOrder.ShipToState = value
        End Set
    End Property

    Public Overrides Property Zip() As String
        Get
            Zip = m_SalesOrder.ShipToZip
        End Get
        Set(value As String)
            m_SalesOrder.ShipToZip = value
        End Set
    End Property


    ''' <summary>
    ''' Stored on the order as ShipToOverride, so the flag is saved along with the order's other
    ''' fields.
    ''' </summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
        Get
            Overridden = m_SalesOrder.ShipToOverride
        End Get
        Set(value As Boolean)
            m_SalesOrder.ShipToOverride = value
        End Set
    End Property


    Public Property Description() As String Implements ACCTivateAppInterfaces.IAddressDescription.Description
        Get
            Description = m_SalesOrder.ShipToDescription
        End Get
        Set(value As String)
            m_SalesOrder.ShipToDescription = value
        End Set
    End Property
#End Region


End Class

''' <summary>
''' Adapts the sold-to fields. Unlike the ship-to mapping, Address1 and Address2 map straight to
''' SoldToAddress1 and SoldToAddress2, while the name sits in Address3. This class has no
''' Description.
''' </summary>
Public Class SalesOrderSoldToAddress
    Inherits AddressBase
    Implements IAddressOverridable

#Region "Private Variables"
    Private ReadOnly m_SalesOrder As SalesOrder
#End Region

#Region "Overrides"
    Public Sub New(ByVal SalesOrder As SalesOrder)
        m_SalesOrder = SalesOrder
    End Sub
    ''' <summary>
    ''' As with the ship-to address, SoldToOverride becomes True after any Parse call, whether it
    ''' succeeds, fails or throws.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
        Try
            Parse = MyBase.Parse(Address)
        Finally
            Overridden = True
        End Try
    End Function
#End Region

#Region "Public Properties"
    Public Overrides Property Address1() As String
        Get
            Address1 = m_SalesOrder.SoldToAddress1
        End Get
        Set(value As String)
            m_SalesOrder.SoldToAddress1 = value
        End Set
    End Property

    Public Overrides Property Address2() As String
        Get
            Address2 = m_SalesOrder.SoldToAddress2
        End Get
        Set(value As String)
            m_SalesOrder.SoldToAddress2 = value
        End Set
    End Property

    ''' <summary>
    ''' Address3 carries SoldToName, not a third street line.
    ''' </summary>
    Public Overrides Property Address3() As String
        Get
            Address3 = m_SalesOrder.SoldToName
        End Get
        Set(value As String)
            m_SalesOrder.SoldToName = value
        End Set
    End Property

    Public Overrides Property City() As String
        Get
            City = m_SalesOrder.SoldToCity
        End Get
        Set(value As String)
            m_SalesOrder.SoldToCity = value
        End Set
    End Property

    Public Overrides Property Country() As String
        Get
            Country = m_SalesOrder.SoldToCountry
        End Get
        Set(value As String)
            m_SalesOrder.SoldToCountry = value
        End Set
    End Property

    Public Overrides ReadOnly Property User() As User
        Get
            User = m_SalesOrder.Session.User
        End Get
    End Property

    Public Overrides Property State() As String
        Get
            State = m_SalesOrder.SoldToState
        End Get
        Set(value As String)
            m_SalesOrder.SoldToState = value
        End Set
    End Property

    Public Overrides Property Zip() As String
        Get
            Zip = m_SalesOrder.SoldToZip
        End Get
        Set(value As String)
            m_SalesOrder.SoldToZip = value
        End Set
    End Property


    ''' <summary>
    ''' Backed by SoldToOverride on the order. It is kept separate from the ship-to flag, so each
    ''' address is marked on its own.
    ''' </summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
        Get
            Overridden = m_SalesOrder.SoldToOverride
        End Get
        Set(value As Boolean)
            m_SalesOrder.SoldToOverride = value
        End Set
    End Property

#End Region


End Class

End Namespace
