' Exposes a customer's own address fields in the AddressBase shape, so code that works on
' addresses can read and edit the sold-to address stored on a Customer. Nothing is cached: each
' property goes straight to the Customer held in m_Customer. A change made here therefore shows up
' on the customer, and a change made on the customer shows up here. The user is taken from the
' customer's session each time it is requested.
Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class CustomerSoldToAddress
        Inherits AddressBase
        Private m_Customer As Customer

        ''' <summary>
        ''' Declared Friend, so only code in the same assembly can create one. A customer must be
        ''' supplied, because every property dereferences it.
        ''' </summary>
        Friend Sub New(ByVal Customer As Customer)
            MyBase.new()
            m_Customer = Customer
        End Sub

        Public Overrides ReadOnly Property User() As User
            Get
                ' Reached through the customer's session each time, so it follows any change to
                ' that session's user.
                Return m_Customer.Session.User
            End Get
        End Property

        Public Overrides Property Address1() As String
            Get
                ' Address1 maps to the customer's Address member, not to a member named Address1.
                ' The other elements use matching names.
                Return m_Customer.Address
            End Get
            Set(ByVal value As String)
                m_Customer.Address = value
            End Set
        End Property

        Public Overrides Property Address2() As String
            Get
                Return m_Customer.Address2
            End Get
            Set(ByVal value As String)
                m_Customer.Address2 = value
            End Set
        End Property

        Public Overrides Property Address3() As String
            Get
                Return m_Customer.Address3
            End Get
            Set(ByVal value As String)
                m_Customer.Address3 = value
            End Set
        End Property

        Public Overrides Property Address4() As String
            Get
                Return m_Customer.Address4
            End Get
            Set(ByVal value As String)
                m_Customer.Address4 = value
            End Set
        End Property

        Public Overrides Property City() As String
            Get
                Return m_Customer.City
            End Get
            Set(ByVal value As String)
                m_Customer.City = value
            End Set
        End Property

        Public Overrides Property State() As String
            Get
                Return m_Customer.State
            End Get
            Set(ByVal value As String)
                m_Customer.State = value
            End Set
        End Property

        Public Overrides Property Zip() As String
            Get
                Return m_Customer.Zip
            End Get
            Set(ByVal value As String)
                m_Customer.Zip = value
            End Set
        End Property

        Public Overrides Property Country() As String
            Get
                Return m_Customer.Country
            End Get
            Set(ByVal value As String)
                m_Customer.Country = value
            End Set
        End Property

    End Class

End Namespace
