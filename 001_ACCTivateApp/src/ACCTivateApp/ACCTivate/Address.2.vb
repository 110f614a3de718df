' Address types keep a user-bound postal address in their own fields and expose it through
' overrides of the AddressBase properties. The Address constructors do one of three things: set
' only the user, fill the parts from one string through Parse, or copy each part straight in. The
' sold-to, ship-to, PO ship-to and overridable issue addresses add an Overridden flag that their
' Parse overrides raise. The sold-to, ship-to and PO ship-to Clear overrides lower that flag
' again. Where their interfaces ask for it, these types also carry description, attention or name
' text.
Namespace ACCTivateApp.ACCTivate
Partial Public Class Address
  Inherits AddressBase

  ''' <summary>
  ''' Only the owning user is set here, and every address part keeps its default value.
  ''' </summary>
  Public Sub New(ByVal User As User)
    MyBase.New()
    m_User = User
  End Sub

  ''' <summary>
  ''' m_User is stored before Parse runs, so the user is already in place during parsing. Parse's
  ''' Boolean result is discarded, so a string that fails to parse still yields an Address.
  ''' </summary>
  Public Sub New(ByVal User As User, ByVal Address As String)
    MyBase.New()
    m_User = User
    Parse(Address)
  End Sub

  ''' <summary>
  ''' Each part is copied exactly as given, with no parsing or trimming, so a Nothing argument stays
  ''' Nothing in its field.
  ''' </summary>
  Public Sub New(ByVal User As User, ByVal Address1 As String, ByVal Address2 As String, ByVal Address3 As String, ByVal Address4 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String)
    MyBase.New()
    m_User = User
    m_Address1 = Address1
    m_Address2 = Address2
    m_Address3 = Address3
    m_Address4 = Address4
    m_City = City
    m_State = State
    m_Zip = Zip
    m_Country = Country
  End Sub

  ''' <summary>
  ''' This property is read-only, so the user stays whatever the constructor received.
  ''' </summary>
  Public Overrides ReadOnly Property User() As User
    Get
      Return m_User
    End Get
  End Property

  Public Overrides Property Address1 As String
    Get
      Return m_Address1
    End Get
    Set(value As String)
      m_Address1 = value
    End Set
  End Property

  Public Overrides Property Address2 As String
    Get
      Return m_Address2
    End Get
    Set(value As String)
      m_Address2 = value
    End Set
  End Property

  Public Overrides Property Address3 As String
    Get
      Return m_Address3
    End Get
    Set(value As String)
      m_Address3 = value
    End Set
  End Property

  Public Overrides Property City As String
    Get
      Return m_City
    End Get
    Set(value As String)
      m_City = value
    End Set
  End Property

  Public Overrides Property State As String
    Get
      Return m_State
    End Get
    Set(value As String)
      m_State = value
    End Set
  End Property

  Public Overrides Property Zip As String
    Get
      Return m_Zip
    End Get
    Set(value As String)
      m_Zip = value
    End Set
  End Property

  Public Overrides Property Country As String
    Get
      Return m_Country
    End Get
    Set(value As String)
      m_Country = value
    End Set
  End Property

End Class

Partial Public Class SoldToAddress
  Inherits Address
  Implements ACCTivateAppInterfaces.IAddressOverridable

  Public Sub New(ByVal User As User)
    MyBase.New(User)
  End Sub

  ''' <summary>
  ''' The Finally block sets m_Overridden to True after the base Parse finishes. This happens
  ''' whether the base Parse returned True or False or threw, so even a failed parse marks the
  ''' address as overridden.
  ''' </summary>
  Public Overrides Function Parse(ByVal [Address] As String) As Boolean
    Try
      Return MyBase.Parse(Address)
    Finally
      m_Overridden = True
    End Try
  End Function

  ''' <summary>
  ''' The base Clear runs first and then the flag drops back to False, so a cleared address reads as
  ''' not overridden until the next Parse.
  ''' </summary>
  Public Overrides Sub Clear()
    MyBase.Clear()
    m_Overridden = False
  End Sub

  Public Overloads Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
    Get
      Return m_Overridden
    End Get
    Set(ByVal Value As Boolean)
      m_Overridden = Value
    End Set
  End Property
End Class

Partial Public Class ShipToAddress
  Inherits Address
  Implements ACCTivateAppInterfaces.IAddressOverridable
  Implements ACCTivateAppInterfaces.IAddressDescription

  Public Sub New(ByVal User As User)
    MyBase.New(User)
  End Sub


  ''' <summary>
  ''' As with the sold-to address, the flag is raised in Finally whatever the outcome of the parse.
  ''' </summary>
  Public Overrides Function Parse(ByVal [Address] As String) As Boolean
    Try
      Return MyBase.Parse(Address)
    Finally
      m_Overridden = True
    End Try
  End Function

  ''' <summary>
  ''' Besides the base parts and the flag, the description is also reset, here to an empty string.
  ''' </summary>
  Public Overrides Sub Clear()
    MyBase.Clear()
    m_Overridden = False
    m_Description = ""
  End Sub

  Public Overloads Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
    Get
      Return m_Overridden
    End Get
    Set(ByVal Value As Boolean)
      m_Overridden = Value
    End Set
  End Property

  Public Overloads Property Description As String Implements ACCTivateAppInterfaces.IAddressDescription.Description
    Get
      Return m_Description
    End Get
    Set(ByVal Value As String)
      m_Description = Value
    End Set
  End Property
End Class

Partial Public Class POShipToAddress
  Inherits Address
  Implements ACCTivateAppInterfaces.IAddressOverridable
  Implements ACCTivateAppInterfaces.IAddressDescription
  Implements ACCTivateAppInterfaces.IAddressAttention

  Public Sub New(ByVal User As User)
    MyBase.New(User)
  End Sub

  ''' <summary>
  ''' The flag is raised in Finally, so it becomes True whether the inherited Parse succeeds, fails
  ''' or throws.
  ''' </summary>
  Public Overrides Function Parse(ByVal [Address] As String) As Boolean
    Try
      Return MyBase.Parse(Address)
    Finally
      m_Overridden = True
    End Try
  End Function

  Public Overrides Sub Clear()
    MyBase.Clear()
    m_Overridden = False
  End Sub


  Public Overloads Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
    Get
      Return m_Overridden
    End Get
    Set(ByVal Value As Boolean)
      m_Overridden = Value
    End Set
  End Property

  Public Overloads Property Description As String Implements ACCTivateAppInterfaces.IAddressDescription.Description
    Get
      Return m_Description
    End Get
    Set(ByVal Value As String)
      m_Description = Value
    End Set
  End Property

  Public Overloads Property Attn As String Implements ACCTivateAppInterfaces.IAddressAttention.Attn
    Get
      Return m_Attn
    End Get
    Set(ByVal Value As String)
      m_Attn = Value
    End Set
  End Property

End Class

Public Class IssueAddress
  Inherits Address
  Implements ACCTivateAppInterfaces.IAddressName

  Public Sub New(ByVal User As User)
    MyBase.New(User)
  End Sub

  ''' <summary>
  ''' This auto-implemented property starts as Nothing, and Clear later sets it to an empty string.
  ''' </summary>
  Public Overloads Property Name As String Implements ACCTivateAppInterfaces.IAddressName.Name

  ''' <summary>
  ''' Name is blanked first, and then the base Clear resets the inherited address parts.
  ''' </summary>
  Public Overrides Sub Clear()

    Name = ""
    MyBase.Clear()

  End Sub
End Class

Public Class OverridableIssueAddress
  Inherits IssueAddress
  Implements ACCTivateAppInterfaces.IAddressOverridable
  Public Sub New(User As User)
    MyBase.New(User)
  End Sub

  ''' <summary>
  ''' Overridden is set in Finally, so it becomes True whatever the result of the inherited Parse.
  ''' </summary>
  Public Overrides Function Parse(ByVal [Address] As String) As Boolean
    Try
      Return MyBase.Parse(Address)
    Finally
      Overridden = True
    End Try
  End Function

  ''' <summary>
  ''' This auto-implemented property starts as False, and the only code here that changes it is
  ''' Parse.
  ''' </summary>
  Public Overloads Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden

End Class

End Namespace
