Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The bracketed [String] is the ordinary String type; both members are read-only.
	''' </summary>
	Public Interface IRptTableField
		ReadOnly Property Name As [String]
		ReadOnly Property ValueType As [String]
	End Interface
End Namespace
