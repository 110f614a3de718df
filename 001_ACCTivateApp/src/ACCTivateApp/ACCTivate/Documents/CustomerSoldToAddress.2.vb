' CustomerSoldToAddress presents a customer's own address through the AddressBase properties,
' reading and writing straight through to the wrapped Customer instead of keeping copies. The user
' comes from the customer's session.
Namespace ACCTivateApp.ACCTivate.Documents

Partial Public Class CustomerSoldToAddress
  Inherits AddressBase

  ''' <summary>
  ''' Only the customer reference is kept, and each property reads it at call time, so changes made
  ''' on the customer show up here at once.
  ''' </summary>
  Friend Sub New(ByVal Customer As Customer)
    m_Customer = Customer
  End Sub

  Public Overrides ReadOnly Property User() As User
    Get
      Return m_Customer.Session.User
    End Get
  End Property

  ''' <summary>
  ''' This property maps to the customer's Address member, which has no numeral in its name.
  ''' </summary>
  Public Overrides Property Address1() As String
    Get
      Return m_Customer.Address
    End Get
    Set(ByVal Value As String)
      m_Customer.Address = Value
    End Set
  End Property

  Public Overrides Property Address2() As String
    Get
      Return m_Customer.Address2
    End Get
    Set(ByVal Value As String)
      m_Customer.Address2 = Value
    End Set
  End Property

  ''' <summary>
  ''' The third line always reads as an empty string, and any value written to it is silently
  ''' dropped.
  ''' </summary>
  Public Overrides Property Address3() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  Public Overrides Property City() As String
    Get
      Return m_Customer.City
    End Get
    Set(ByVal Value As String)
      m_Customer.City = Value
    End Set
  End Property

  Public Overrides Property State() As String
    Get
      Return m_Customer.State
    End Get
    Set(ByVal Value As String)
      m_Customer.State = Value
    End Set
  End Property

  Public Overrides Property Zip() As String
    Get
      Return m_Customer.Zip
    End Get
    Set(ByVal Value As String)
      m_Customer.Zip = Value
    End Set
  End Property

  Public Overrides Property Country() As String
    Get
      Return m_Customer.Country
    End Get
    Set(ByVal Value As String)
      m_Customer.Country = Value
    End Set
  End Property

End Class

End Namespace
