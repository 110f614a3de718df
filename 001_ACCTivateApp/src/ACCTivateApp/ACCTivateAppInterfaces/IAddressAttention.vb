Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Holds only Attn and inherits from none of the address interfaces.
	''' </summary>
	Public Interface IAddressAttention
		Property Attn As String
	End Interface
End Namespace
