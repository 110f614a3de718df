' Adds an attention line and an Overridden flag to the stand-alone Address. Parse turns the flag
' on, and Clear resets both the flag and the attention text.
Namespace ACCTivateApp.ACCTivate
    Partial Public Class ShipToAddress
        Inherits Address
        Implements ACCTivateAppInterfaces.IAddressOverridable, ACCTivateAppInterfaces.IAddressAttention
        Private m_Overridden As Boolean
        Private m_Attn As String
        Public Sub New(ByVal User As User)
            MyBase.New(User)
        End Sub
        ''' <summary>
        ''' Set in the Finally block, so the flag becomes True even when the base Parse returns
        ''' False or throws.
        ''' </summary>
        Public Overrides Function Parse(ByVal Address As String) As Boolean
            Try
                Return MyBase.Parse(Address)
            Finally
                m_Overridden = True
            End Try
        End Function

        ''' <summary>
        ''' The base elements are cleared first. Attn is then reset to an empty string rather than
        ''' to Nothing.
        ''' </summary>
        Public Overrides Sub Clear()
            MyBase.Clear()
            m_Overridden = False
            m_Attn = ""
        End Sub
        Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
            Get
                Return m_Overridden
            End Get
            Set(ByVal Value As Boolean)
                m_Overridden = Value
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
