' Upper-cases every address element by copying the input into a new Address owned by the session's
' user, leaving the input object unchanged.
Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Provides validation/transformation that uppers all address elements.
    ''' </summary>
    Public Class CapitalizationAddressValidator
        Implements IAddressValidator

        Private m_Session As Session

        Public Sub New(ByVal Session As Session)
            m_Session = Session
        End Sub

        Public Function ValidateAddress(ByVal Address As ACCTivateAppInterfaces.IAddressBase) As ACCTivateAppInterfaces.IAddressBase Implements IAddressValidator.ValidateAddress
            ' The user is read from the session on each call. The result is a plain Address, so
            ' extras on the input such as Name, Attn or Overridden are not carried over. For
            ' example, a City of "austin" comes back as "AUSTIN".
            Dim Addr As New Address(m_Session.User)

            Addr.Address1 = UCase(Address.Address1)
            Addr.Address2 = UCase(Address.Address2)
            Addr.Address3 = UCase(Address.Address3)
            Addr.Address4 = UCase(Address.Address4)
            Addr.City = UCase(Address.City)
            Addr.State = UCase(Address.State)
            Addr.Zip = UCase(Address.Zip)
            Addr.Country = UCase(Address.Country)
            Return Addr
        End Function
    End Class

End Namespace
