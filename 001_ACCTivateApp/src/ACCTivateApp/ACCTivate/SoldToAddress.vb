' Adds an Overridden flag to the stand-alone Address. Parse sets the flag, Clear resets it, and
' callers may also set it directly.
Namespace ACCTivateApp.ACCTivate
    Partial Public Class SoldToAddress
        Inherits Address
        Implements ACCTivateAppInterfaces.IAddressOverridable
        Private m_Overridden As Boolean
        Public Sub New(ByVal User As User)
            MyBase.New(User)
        End Sub
        ''' <summary>
        ''' The flag is set in the Finally block, so even a parse that returns False or throws
        ''' leaves it True.
        ''' </summary>
        Public Overrides Function Parse(ByVal Address As String) As Boolean
            Try
                Return MyBase.Parse(Address)
            Finally
                m_Overridden = True
            End Try
        End Function

        ''' <summary>
        ''' The flag is reset only after the base elements are cleared.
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
    End Class

End Namespace
