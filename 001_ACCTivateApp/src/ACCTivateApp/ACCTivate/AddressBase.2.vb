Namespace ACCTivateApp.ACCTivate
  Partial Public Class Address
    Inherits AddressBase

    ''' <summary>
    ''' Every other constructor chains through this one, so the owning User is stored before any
    ''' field assignment or Parse call runs.
    ''' </summary>
    Public Sub New(ByVal User As User)
      MyBase.New()

      ' m_User is assigned only here and exposed through the read-only User property, so an
      ' address stays bound to the User it was created with.
      m_User = User
    End Sub
    ''' <summary>
    ''' The Boolean result of Parse is ignored, so a failed parse still yields an Address.
    ''' </summary>
    Public Sub New(ByVal User As User, ByVal Address As String)
      Me.New(User)

      ' Parse is overridable, so a derived class's override runs here during construction. The
      ' derived classes in this file chain only to New(User), so none of them reach this call.
      Parse(Address)
    End Sub
    ''' <summary>
    ''' Fields are set directly, bypassing the overridable property setters.
    ''' </summary>
    Public Sub New(ByVal User As User, ByVal Address1 As String, ByVal Address2 As String, ByVal Address3 As String, ByVal Address4 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String)
      Me.New(User)

      ' No trimming, validation or Nothing-to-empty conversion happens, so each argument is stored
      ' exactly as passed.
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
    ''' The base property is overridden to return the stored User, so code holding an AddressBase
    ''' reference sees the same owner.
    ''' </summary>
    Public Overrides ReadOnly Property User() As User
      Get
        Return m_User
      End Get
    End Property

    ''' <summary>
    ''' Each address-part property is a plain field wrapper with no checks. Assigning Nothing or ""
    ''' stores that value unchanged and raises no change notification.
    ''' </summary>
    Public Overrides Property Address1() As String
      Set(ByVal Value As String)
        m_Address1 = Value
      End Set
      Get
        Return m_Address1
      End Get
    End Property
    Public Overrides Property Address2() As String
      Set(ByVal Value As String)
        m_Address2 = Value
      End Set
      Get
        Return m_Address2
      End Get
    End Property
    Public Overrides Property Address3() As String
      Set(ByVal Value As String)
        m_Address3 = Value
      End Set
      Get
        Return m_Address3
      End Get
    End Property
    Public Overrides Property Address4() As String
      Set(ByVal Value As String)
        m_Address4 = Value
      End Set
      Get
        Return m_Address4
      End Get
    End Property
    Public Overrides Property City() As String
      Set(ByVal Value As String)
        m_City = Value
      End Set
      Get
        Return m_City
      End Get
    End Property
    Public Overrides Property State() As String
      Set(ByVal Value As String)
        m_State = Value
      End Set
      Get
        Return m_State
      End Get
    End Property
    Public Overrides Property Zip() As String
      Set(ByVal Value As String)
        m_Zip = Value
      End Set
      Get
        Return m_Zip
      End Get
    End Property
    Public Overrides Property Country() As String
      Set(ByVal Value As String)
        m_Country = Value
      End Set
      Get
        Return m_Country
      End Get
    End Property
  End Class

  Partial Public Class SoldToAddress
    Inherits Address
    Implements ACCTivateAppInterfaces.IAddressOverridable

    Public Sub New(ByVal User As User)
      MyBase.new(User)
    End Sub

    ''' <summary>
    ''' Finally marks the address overridden even when parsing returns False or throws.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
      ' If the base Parse throws, the exception still propagates to the caller after the Finally
      ' block sets the flag.
      Try
        Return MyBase.Parse(Address)
      Finally
        m_Overridden = True
      End Try
    End Function

    ''' <summary>
    ''' The flag is reset after the base clear, so a cleared address counts as not overridden.
    ''' </summary>
    Public Overrides Sub Clear()
      MyBase.Clear()
      m_Overridden = False
    End Sub

    ''' <summary>
    ''' Callers can write the flag directly. For example, they can set it back to False after a
    ''' Parse to treat parsed text as the default address.
    ''' </summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IOverridable.Overridden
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
    Implements ACCTivateAppInterfaces.IAddressOverridable, ACCTivateAppInterfaces.IAddressAttention

    Public Sub New(ByVal User As User)
      MyBase.new(User)
    End Sub

    ''' <summary>
    ''' Any parse, successful or not, marks this address as overridden.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
      ' For example, Parse returning False still leaves Overridden True. A later Clear returns it
      ' to False and sets Attn to "".
      Try
        Return MyBase.Parse(Address)
      Finally
        m_Overridden = True
      End Try
    End Function

    ''' <summary>
    ''' Unlike the sold-to address, clearing also empties Attn.
    ''' </summary>
    Public Overrides Sub Clear()
      MyBase.Clear()
      m_Overridden = False
      ' Attn is reset to an empty string rather than Nothing, so readers of Attn after Clear get
      ' "".
      m_Attn = ""
    End Sub

    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IOverridable.Overridden
      Get
        Return m_Overridden
      End Get
      Set(ByVal Value As Boolean)
        m_Overridden = Value
      End Set
    End Property

    ''' <summary>
    ''' Attn is a separate field that Parse does not write in this class, so it survives a Parse and
    ''' is emptied only by Clear or by assignment.
    ''' </summary>
    Public Property Attn() As String Implements ACCTivateAppInterfaces.IAddressAttention.Attn
      Get
        Return m_Attn
      End Get
      Set(ByVal Value As String)
        m_Attn = Value
      End Set
    End Property

  End Class

  Partial Public Class POShipToAddress
    Inherits Address
    Implements ACCTivateAppInterfaces.IAddressOverridable, ACCTivateAppInterfaces.IAddressDescription, ACCTivateAppInterfaces.IAddressAttention

    Public Sub New(ByVal User As User)
      MyBase.new(User)
    End Sub

    ''' <summary>
    ''' Any parse, successful or not, marks this address as overridden.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
      Try
        Return MyBase.Parse(Address)
      Finally
        m_Overridden = True
      End Try
    End Function

    ''' <summary>
    ''' Only the flag is reset here. Description and Attn keep their values across Clear, unlike
    ''' ShipToAddress, which empties Attn.
    ''' </summary>
    Public Overrides Sub Clear()
      MyBase.Clear()
      m_Overridden = False
    End Sub

    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IOverridable.Overridden
      Get
        Return m_Overridden
      End Get
      Set(ByVal Value As Boolean)
        m_Overridden = Value
      End Set
    End Property

    ''' <summary>
    ''' Description is held in its own field and is not touched by Parse or Clear in this class.
    ''' </summary>
    Public Property Description() As String Implements ACCTivateAppInterfaces.IAddressDescription.Description
      Get
        Return m_Description
      End Get
      Set(ByVal Value As String)
        m_Description = Value
      End Set
    End Property

    Public Property Attn() As String Implements ACCTivateAppInterfaces.IAddressAttention.Attn
      Get
        Return m_Attn
      End Get
      Set(ByVal Value As String)
        m_Attn = Value
      End Set
    End Property

  End Class

#Region " Issue Addresses "
  ''' <summary>
  ''' IssueAddress adds a Name to the base address. It has no overridden flag; that is added by
  ''' OverridableIssueAddress.
  ''' </summary>
  Public Class IssueAddress
    Inherits Address
    Implements ACCTivateAppInterfaces.IAddressName

    Public Sub New(ByVal User As User)
      MyBase.new(User)
    End Sub

    ''' <summary>
    ''' Name belongs to this class, so it is emptied here before the base clear.
    ''' </summary>
    Public Overrides Sub Clear()
      Name = ""

      MyBase.Clear()
    End Sub

    ''' <summary>
    ''' This is an auto-implemented property, so Name is Nothing until assigned, and Clear sets it
    ''' to "".
    ''' </summary>
    Public Property Name() As String Implements ACCTivateAppInterfaces.IAddressName.Name

  End Class

  ''' <summary>
  ''' Clear is inherited from IssueAddress and not overridden here. Clearing this address empties
  ''' Name and the base fields but leaves Overridden unchanged.
  ''' </summary>
  Public Class OverridableIssueAddress
    Inherits IssueAddress
    Implements ACCTivateAppInterfaces.IAddressOverridable

    Public Sub New(ByVal User As User)
      MyBase.new(User)
    End Sub

    ''' <summary>
    ''' Any parse marks the address overridden, including a failed one.
    ''' </summary>
    Public Overrides Function Parse(ByVal Address As String) As Boolean
      Try
        Return MyBase.Parse(Address)
      Finally
        ' The flag is set through the property rather than a field, because Overridden is
        ' auto-implemented and has no m_ field here.
        Overridden = True
      End Try
    End Function

    ''' <summary>
    ''' As an auto-implemented Boolean, Overridden starts False and changes only through Parse or
    ''' direct assignment.
    ''' </summary>
    Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IOverridable.Overridden

  End Class
#End Region

End Namespace
