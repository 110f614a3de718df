' Keeps a session's sales orders in an in-memory list and creates each new order against one
' DataTable shared by the whole collection. Callers can enumerate the orders or collect update
' statements from every order in turn. When no table is supplied, the constructor builds one and
' adds the company's custom fields before any order exists, so all orders share that schema. Two
' adapter classes expose a sales order's ship-to and sold-to columns through the common address
' base type by reading and writing the order's own properties. Parsing an address through either
' adapter marks it as overridden even when parsing fails.
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents

  Public Class SalesOrders
    Implements IEnumerable(Of SalesOrder)

#Region "Variables"

    Protected Session As Session
    ''' <summary>
    ''' Every order created by this collection receives this same table reference, so they all share
    ''' one schema.
    ''' </summary>
    Protected SalesOrderTable As DataTable
    ''' <summary>
    ''' Orders are kept in creation order, and only CreateSalesOrder adds to this list; nothing here
    ''' removes an entry.
    ''' </summary>
    Protected Orders As New List(Of SalesOrder)

#End Region

#Region "Constructor"

    Public Sub New(ByVal Session As Session, ByVal SalesOrderTable As DataTable)
      Me.Session = Session
      ' A missing table is replaced by a newly built one, so InstantiateSalesOrder never passes
      ' Nothing on to an order.
      If SalesOrderTable Is Nothing Then
        SalesOrderTable = tbOrdersDataRow.NewTable(Session)
        ' Custom fields are added only to a table built here; a table passed in by the caller is
        ' used exactly as given.
        Session.Company.AddCustomFields(SalesOrderTable, "")
      End If
      Me.SalesOrderTable = SalesOrderTable
    End Sub

    Public Sub New(ByVal Session As Session)
      ' Passing Nothing makes the main constructor build a table with the company's custom fields.
      Me.New(Session, Nothing)
    End Sub

#End Region

#Region "New Instance Methods"

    ''' <summary>
    ''' Overridable, so a derived collection can return its own SalesOrder subtype while
    ''' CreateSalesOrder still registers it the same way.
    ''' </summary>
    Protected Friend Overridable Function InstantiateSalesOrder() As SalesOrder
      Return New SalesOrder(Session, SalesOrderTable)
    End Function

#End Region

#Region "Iterator"

    ''' <summary>
    ''' Yields the same orders, in the same order, as the generic enumerator; each item comes back
    ''' typed as Object.
    ''' </summary>
    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      For Each Order As SalesOrder In Orders
        Yield Order
      Next
    End Function

#End Region

#Region "DB Methods"

    ''' <summary>
    ''' Appends each order's statements to the caller's shared list in creation order; with no
    ''' orders the list is left unchanged.
    ''' </summary>
    Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
      For Each SalesOrder As SalesOrder In Me
        SalesOrder.GenerateUpdateStatements(Statements)
      Next
    End Sub

#End Region

#Region "New"

    ''' <summary>
    ''' The order is registered before it is returned, so later enumeration and update generation
    ''' already include it.
    ''' </summary>
    Public Function CreateSalesOrder() As SalesOrder
      Dim Order As SalesOrder = InstantiateSalesOrder()
      Add(Order)
      Return Order
    End Function

    Private Sub Add(ByVal SalesOrder As SalesOrder)
      Orders.Add(SalesOrder)
    End Sub

#End Region

#Region "IEnumerable(Of SalesOrder)"

    ''' <summary>
    ''' Private, so it is reached only through the IEnumerable(Of SalesOrder) interface, for example
    ''' by LINQ.
    ''' </summary>
    Private Iterator Function SalesOrdersEnumerator() As IEnumerator(Of SalesOrder) Implements IEnumerable(Of SalesOrder).GetEnumerator
      For Each SalesOrder As SalesOrder In Orders
        Yield SalesOrder
      Next SalesOrder
    End Function

#End Region

  End Class

#Region "Custom Class"

  ''' <summary>
  ''' Stores no address values itself; every property reads or writes the wrapped order's ship-to
  ''' fields, so edits show on the order immediately.
  ''' </summary>
  Public Class SalesOrderShipToAddress
    Inherits ACCTivateApp.ACCTivate.Interface.AddressBase
    Implements ACCTivateAppInterfaces.IAddressOverridable, ACCTivateAppInterfaces.IAddressAttention

    Private m_SalesOrder As SalesOrder

    Public Sub New(ByVal SalesOrder As SalesOrder)
      m_SalesOrder = SalesOrder
    End Sub

    ''' <summary>
    ''' The Finally block sets Overridden to True whether the base parse returns True, returns False
    ''' or throws; an exception still propagates after the flag is set.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
      Try
        Return MyBase.Parse(Address)
      Finally
        Overridden = True
      End Try
    End Function

    Public Overrides Property Address1() As String
      Get
        Return m_SalesOrder.ShipToAddress1
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToAddress1 = Value
      End Set
    End Property

    Public Overrides Property Address2() As String
      Get
        Return m_SalesOrder.ShipToAddress2
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToAddress2 = Value
      End Set
    End Property

    Public Overrides Property Address3() As String
      Get
        Return m_SalesOrder.ShipToAddress3
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToAddress3 = Value
      End Set
    End Property

    Public Overrides Property Address4() As String
      Get
        Return m_SalesOrder.ShipToAddress4
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToAddress4 = Value
      End Set
    End Property

    Public Overrides Property City() As String
      Get
        Return m_SalesOrder.ShipToCity
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToCity = Value
      End Set
    End Property

    Public Overrides Property Country() As String
      Get
        Return m_SalesOrder.ShipToCountry
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToCountry = Value
      End Set
    End Property

    Public Overrides ReadOnly Property User() As User
      Get
        ' The user comes from the wrapped order's session rather than from this adapter.
        Return m_SalesOrder.Session.User
      End Get
    End Property

    Public Overrides Property State() As String
      Get
        Return m_SalesOrder.ShipToState
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToState = Value
      End Set
    End Property

    Public Overrides Property Zip() As String
      Get
        Return m_SalesOrder.ShipToZip
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.ShipToZip = Value
      End Set
    End Property

    ''' <summary>use to see if the ship to address was overridden by the user</summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
      Get
        ' The flag is stored on the order as ShipToOverride, so it is kept with the order's data
        ' and not in this adapter.
        Return m_SalesOrder.ShipToOverride
      End Get
      Set(ByVal Value As Boolean)
        m_SalesOrder.ShipToOverride = Value
      End Set
    End Property

    ''' <summary>
    ''' The attention line exists only for the ship-to address; the sold-to adapter does not
    ''' implement it.
    ''' </summary>
    Public Property Attn() As String Implements ACCTivateAppInterfaces.IAddressAttention.Attn
      Get
        Return m_SalesOrder.ShipToAttention
      End Get
      Set(ByVal value As String)
        m_SalesOrder.ShipToAttention = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' Mirrors the ship-to adapter but maps to the order's sold-to fields and has no attention line.
  ''' </summary>
  Public Class SalesOrderSoldToAddress
    Inherits ACCTivateApp.ACCTivate.Interface.AddressBase
    Implements ACCTivateAppInterfaces.IAddressOverridable

    Private m_SalesOrder As SalesOrder

    Public Sub New(ByVal SalesOrder As SalesOrder)
      m_SalesOrder = SalesOrder
    End Sub

    Public Overrides Function Parse(ByVal Address As String) As Boolean
      Try
        ' As with ship-to, the Finally block marks the sold-to address overridden on every
        ' outcome, including a failed or throwing parse.
        Return MyBase.Parse(Address)
      Finally
        Overridden = True
      End Try
    End Function

    Public Overrides Property Address1() As String
      Get
        Return m_SalesOrder.SoldToAddress1
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToAddress1 = Value
      End Set
    End Property

    Public Overrides Property Address2() As String
      Get
        Return m_SalesOrder.SoldToAddress2
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToAddress2 = Value
      End Set
    End Property

    Public Overrides Property Address3() As String
      Get
        Return m_SalesOrder.SoldToAddress3
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToAddress3 = Value
      End Set
    End Property

    Public Overrides Property Address4() As String
      Get
        Return m_SalesOrder.SoldToAddress4
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToAddress4 = Value
      End Set
    End Property

    Public Overrides Property City() As String
      Get
        Return m_SalesOrder.SoldToCity
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToCity = Value
      End Set
    End Property

    Public Overrides Property Country() As String
      Get
        Return m_SalesOrder.SoldToCountry
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToCountry = Value
      End Set
    End Property

    Public Overrides ReadOnly Property User() As User
      Get
        Return m_SalesOrder.Session.User
      End Get
    End Property

    Public Overrides Property State() As String
      Get
        Return m_SalesOrder.SoldToState
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToState = Value
      End Set
    End Property

    Public Overrides Property Zip() As String
      Get
        Return m_SalesOrder.SoldToZip
      End Get
      Set(ByVal Value As String)
        m_SalesOrder.SoldToZip = Value
      End Set
    End Property

    ''' <summary>use to see if the sold to address was overridden by the user</summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
      Get
        ' Kept in SoldToOverride, separate from the ship-to flag, so overriding one address leaves
        ' the other's flag unchanged.
        Return m_SalesOrder.SoldToOverride
      End Get
      Set(ByVal Value As Boolean)
        m_SalesOrder.SoldToOverride = Value
      End Set
    End Property

  End Class

#End Region

End Namespace
