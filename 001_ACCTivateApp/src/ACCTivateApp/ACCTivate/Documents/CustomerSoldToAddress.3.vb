' Presents a customer's sold-to address through AddressBase by passing each address property
' straight through to the Customer given to the constructor. Every read and every write goes to
' that customer's own fields, and nothing is stored in this object. The user comes from the
' customer's session.
Imports ACCTivateApp.ACCTivate.Components

Namespace ACCTivateApp.ACCTivate.Documents
Partial Public Class CustomerSoldToAddress
	Inherits AddressBase

	''' <summary>
	''' Friend, so only code in this assembly can bind an address to a customer. The customer is not
	''' checked for Nothing, so any property used without one throws a null reference error.
	''' </summary>
	Friend Sub New(ByVal Customer As Customer)
		m_Customer = Customer
	End Sub

	Public Overrides ReadOnly Property User() As User
		Get
			Return m_Customer.Session.User
		End Get
	End Property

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

	Public Overrides Property Address3() As String
		Get
			Return m_Customer.Address3
		End Get
		Set(ByVal Value As String)
			m_Customer.Address3 = Value
		End Set
	End Property

	Public Overrides Property Address4() As String
		Get
			Return m_Customer.Address4
		End Get
		Set(ByVal Value As String)
			m_Customer.Address4 = Value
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
