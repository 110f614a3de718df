Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Every member is a getter, so holders of this type cannot change the address. IsEmpty is
	''' reported as its own flag beside the city, state, zip, country and four address lines.
	''' </summary>
	Public Interface IReadonlyAddress
		ReadOnly Property Address4 As String
		ReadOnly Property Address1 As String
		ReadOnly Property Address2 As String
		ReadOnly Property Address3 As String
		ReadOnly Property City As String
		ReadOnly Property State As String
		ReadOnly Property Zip As String
		ReadOnly Property Country As String
		ReadOnly Property IsEmpty As Boolean
	End Interface
End Namespace
