' Extends the stand-alone Address with a description, an attention line and an Overridden flag.
' Parse turns the flag on, Clear turns it off, and callers may also set it directly.
Namespace ACCTivateApp.ACCTivate
    Partial Public Class POShipToAddress
        Inherits Address
        Implements ACCTivateAppInterfaces.IAddressOverridable, ACCTivateAppInterfaces.IAddressDescription, ACCTivateAppInterfaces.IAddressAttention
        Private m_Overridden As Boolean
        Private m_Description, m_Attn As String
        Public Sub New(ByVal User As User)
            MyBase.New(User)
        End Sub
        ''' <summary>
        ''' The flag is raised in the Finally block, so a parse that returns False or throws still
        ''' leaves the address marked as overridden.
        ''' </summary>
        Public Overrides Function Parse(ByVal Address As String) As Boolean
            Try
                Return MyBase.Parse(Address)
            Finally
                m_Overridden = True
            End Try
        End Function

        ''' <summary>
        ''' The base elements are cleared first and then the flag is reset. This override does not
        ''' touch Description or Attn.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
            m_Overridden = False
        End Sub
        Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
            Get
                Return m_Overridden
            End Get
            Set(ByVal Value As Boolean)
                m_Overridden = Value
            End Set
        End Property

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
End Namespace
