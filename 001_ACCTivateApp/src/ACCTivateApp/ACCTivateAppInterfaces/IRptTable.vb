Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' A report table exposes only its read-only Name.
	''' </summary>
	Public Interface IRptTable
		ReadOnly Property Name As String
	End Interface
End Namespace
