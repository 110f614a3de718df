' Keeps an in-memory list of sales orders that all share one session and one DataTable, and
' collects their update statements into a single caller-supplied list. Each order is created
' through an overridable factory and appended, so enumeration follows creation order. Nothing in
' this code removes an order. The two address adapters hold no address text of their own: each
' reads and writes the ship-to or sold-to fields of the order it was given, so edits land directly
' on that order. Parsing a full address string through either adapter also sets the matching
' override flag on the order.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.Validation
Imports ACCTivateApp.ACCTivateAppInterfaces

Imports System.Math

Namespace ACCTivateApp.ACCTivate.Documents

#Region "    Multiple Sales Order Container Class"
' ****************************************************************************************
' Class     :   SalesOrders
' 
' Function  :   Presents array of SalesOrder classes, each representing an 
'               SO
'
' Interfaces:   IEnumerable
'
' Inherits  :   None
' Implements:   IEnumerable
' ****************************************************************************************
Public Class SalesOrders
    Implements System.Collections.IEnumerable
    Implements System.Collections.Generic.IEnumerable(Of SalesOrder)

#Region "Constructors"
    ''' <summary>
    ''' When no table is passed, a new one is built from the session and given the company's custom
    ''' fields before it is stored. Every order created later then shares that table's columns.
    ''' Session is only dereferenced here in that no-table branch.
    ''' </summary>
    Public Sub New(ByVal Session As Session, ByVal SalesOrderTable As DataTable)
        If (SalesOrderTable Is Nothing) Then
            SalesOrderTable = tbOrdersDataRow.NewTable(Session)
            Session.Company.AddCustomFields(SalesOrderTable, "")
        End If
        Me.Session = Session
        Me.SalesOrderTable = SalesOrderTable
    End Sub
    ''' <summary>
    ''' Passes Nothing so the table is always built from the session.
    ''' </summary>
    Public Sub New(ByVal Session As Session)
        Me.New(Session, Nothing)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Session As Session
    ''' <summary>
    ''' Only Add writes to this list, so it holds orders in the order CreateSalesOrder made them.
    ''' </summary>
    Dim Orders As New List(Of SalesOrder)
    ''' <summary>
    ''' Shared by reference with every SalesOrder that InstantiateSalesOrder builds.
    ''' </summary>
    Protected ReadOnly SalesOrderTable As DataTable

#End Region

#Region "Methods"

    ''' <summary>
    ''' Subclasses can override this to return a derived order type. CreateSalesOrder is its only
    ''' caller here, so an override changes what gets added to the collection.
    ''' </summary>
    Protected Friend Overridable Function InstantiateSalesOrder() As SalesOrder
        Return New SalesOrder(Session, SalesOrderTable)
    End Function

    ''' <summary>
    ''' Returns the List enumerator directly, so calling CreateSalesOrder while enumerating makes
    ''' the next MoveNext throw InvalidOperationException.
    ''' </summary>
    Private Function getEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Orders.GetEnumerator()
    End Function

    ''' <summary>
    ''' Each order appends its own statements to the same ArrayList in creation order. An empty
    ''' collection leaves Statements unchanged.
    ''' </summary>
    Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
        For Each SalesOrder As SalesOrder In Me
            SalesOrder.GenerateUpdateStatements(Statements)
        Next
    End Sub

    ''' <summary>
    ''' Assigning to the function name sets the return value. The order is added to the list before
    ''' it is returned, so the caller's reference and the listed entry are the same object.
    ''' </summary>
    Public Function CreateSalesOrder() As SalesOrder
        CreateSalesOrder = InstantiateSalesOrder()

        Add(CreateSalesOrder)
    End Function

    Private Sub Add(ByVal SalesOrder As SalesOrder)
        Orders.Add(SalesOrder)
    End Sub

#End Region

    ''' <summary>
    ''' Generic counterpart of the enumerator above, over the same list.
    ''' </summary>
    Private Function GetEnumerator1() As IEnumerator(Of SalesOrder) Implements IEnumerable(Of SalesOrder).GetEnumerator
        Return Orders.GetEnumerator
    End Function
End Class
#End Region


''' <summary>
''' Holds only a reference to its order, and every address property maps to that order's ShipTo
''' fields. A Nothing order would make every member throw.
''' </summary>
Public Class SalesOrderShipToAddress
    Inherits AddressBase
    Implements ACCTivateAppInterfaces.IAddressOverridable
    Implements ACCTivateAppInterfaces.IAddressAttention

#Region "Constructors"
    Sub New(ByVal SalesOrder As SalesOrder)
        MyBase.New()

        Me.m_SalesOrder = SalesOrder
    End Sub
#End Region

#Region "Properties"
    Private m_SalesOrder As SalesOrder
#End Region

    ''' <summary>
    ''' The Finally block sets the flag whether the base parse returns True, returns False or
    ''' throws. A failed parse therefore still marks the ship-to address as overridden.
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

    ''' <summary>
    ''' Read from the owning order's session rather than stored on the adapter.
    ''' </summary>
    Public Overrides ReadOnly Property User() As User
        Get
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

    ''' <summary>
    ''' Stored on the order as ShipToOverride, so setting it False after Parse clears the mark Parse
    ''' left.
    ''' </summary>
    Public Property Overridden As Boolean Implements IAddressOverridable.Overridden
        Get
            Return m_SalesOrder.ShipToOverride
        End Get
        Set(Value As Boolean)
            m_SalesOrder.ShipToOverride = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the ship-to adapter exposes an attention line, mapped to ShipToAttention.
    ''' </summary>
    Public Property Attn As String Implements IAddressAttention.Attn
        Get
            Return m_SalesOrder.ShipToAttention
        End Get
        Set(Value As String)
            m_SalesOrder.ShipToAttention = Value
        End Set
    End Property
End Class

''' <summary>
''' Mirrors the ship-to adapter but maps to the order's SoldTo fields and has no attention line.
''' </summary>
Public Class SalesOrderSoldToAddress
    Inherits AddressBase
    Implements ACCTivateAppInterfaces.IAddressOverridable
#Region "Constructors"
    Sub New(ByVal SalesOrder As SalesOrder)
        MyBase.New()

        Me.m_SalesOrder = SalesOrder
    End Sub
#End Region

#Region "Properties"
    Private m_SalesOrder As SalesOrder
#End Region

    ''' <summary>
    ''' As in the ship-to adapter, Finally sets SoldToOverride to True even when the parse fails.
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

    ''' <summary>
    ''' Comes from the order's session, the same source the ship-to adapter uses.
    ''' </summary>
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

    ''' <summary>
    ''' Persisted on the order as SoldToOverride, separate from the ship-to flag.
    ''' </summary>
    Public Property Overridden As Boolean Implements IAddressOverridable.Overridden
        Get
            Return m_SalesOrder.SoldToOverride
        End Get
        Set(Value As Boolean)
            m_SalesOrder.SoldToOverride = Value
        End Set
    End Property

End Class


End Namespace
