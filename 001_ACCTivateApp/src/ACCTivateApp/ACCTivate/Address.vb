' Keeps the eight address elements and the owning user in private fields of a concrete
' AddressBase, so the address does not depend on any row, recordset or customer record. A caller
' can start empty, hand a single string to the inherited Parse routine, or supply every element at
' once. After that, each overridden property reads or writes its own field. ShipToAddress,
' SoldToAddress, POShipToAddress and IssueAddress build on this class to add flags such as
' Overridden or extra text such as Attn.
Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Provides a stand-alone address that stores its own elements.
    ''' </summary>
    Partial Public Class Address
        Inherits AddressBase
        ''' <summary>
        ''' Returned by User. It is set in every constructor and nowhere else, and the property is
        ''' read-only, so it stays fixed for the life of the object.
        ''' </summary>
        Private m_User As User
        ''' <summary>
        ''' Backing fields for the element properties. Any element that a constructor does not
        ''' receive stays Nothing until it is assigned.
        ''' </summary>
        Private m_Address1, m_Address2, m_Address3, m_Address4, m_City, m_State, m_Zip, m_Country As String

        Public Sub New(ByVal User As User)
            MyBase.new()
            m_User = User
        End Sub

        ''' <summary>
        ''' m_User is assigned before Parse runs, so User is already available while parsing. The
        ''' Boolean that Parse returns is discarded here, so a caller cannot tell from construction
        ''' alone whether parsing succeeded.
        ''' </summary>
        Public Sub New(ByVal User As User, ByVal Address As String)
            MyBase.new()
            m_User = User
            Parse(Address)
        End Sub

        ''' <summary>
        ''' Copies each argument exactly as given, with no trimming or checking. Zip comes before
        ''' Country in this parameter list.
        ''' </summary>
        Public Sub New(ByVal User As User, ByVal Address1 As String, ByVal Address2 As String, ByVal Address3 As String, ByVal Address4 As String, ByVal City As String, ByVal State As String, ByVal Zip As String, ByVal Country As String)
            MyBase.new()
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

        Public Overrides ReadOnly Property User() As User
            Get
                Return m_User
            End Get
        End Property

        Public Overrides Property Address1() As String
            Get
                Return m_Address1
            End Get
            Set(ByVal value As String)
                m_Address1 = value
            End Set
        End Property

        Public Overrides Property Address2() As String
            Get
                Return m_Address2
            End Get
            Set(ByVal value As String)
                m_Address2 = value
            End Set
        End Property

        Public Overrides Property Address3() As String
            Get
                Return m_Address3
            End Get
            Set(ByVal value As String)
                m_Address3 = value
            End Set
        End Property

        Public Overrides Property Address4() As String
            Get
                Return m_Address4
            End Get
            Set(ByVal value As String)
                m_Address4 = value
            End Set
        End Property

        Public Overrides Property City() As String
            Get
                Return m_City
            End Get
            Set(ByVal value As String)
                m_City = value
            End Set
        End Property

        Public Overrides Property State() As String
            Get
                Return m_State
            End Get
            Set(ByVal value As String)
                m_State = value
            End Set
        End Property

        Public Overrides Property Zip() As String
            Get
                Return m_Zip
            End Get
            Set(ByVal value As String)
                m_Zip = value
            End Set
        End Property

        Public Overrides Property Country() As String
            Get
                Return m_Country
            End Get
            Set(ByVal value As String)
                m_Country = value
            End Set
        End Property
    End Class
End Namespace
