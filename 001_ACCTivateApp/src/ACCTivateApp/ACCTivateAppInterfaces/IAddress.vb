Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Does not inherit IAddressBase even though it declares the same eight fields, so neither
	''' interface converts to the other.
	''' </summary>
	Public Interface IAddress
		Function Parse(ByVal Address As String) As Boolean
		Property Address1 As String
		Property Address2 As String
		Property Address3 As String
		Property Address4 As String
		Property City As String
		Property State As String
		Property Zip As String
		Property Country As String
	End Interface
End Namespace
