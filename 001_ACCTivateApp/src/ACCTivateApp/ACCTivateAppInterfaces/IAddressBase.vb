Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Shares the eight field properties of IAddress. In place of Parse, it adds CopyFrom from
	''' another IAddressBase, an IsEmpty check and a FlagCheck indexed by an Integer.
	''' </summary>
	Public Interface IAddressBase
		Sub CopyFrom(ByVal Address As IAddressBase)
		ReadOnly Property IsEmpty As Boolean
		ReadOnly Property FlagCheck(ByVal Flag As Integer) As Boolean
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
