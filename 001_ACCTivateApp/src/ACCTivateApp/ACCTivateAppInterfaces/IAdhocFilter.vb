Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' One filter held two ways: as an Object expression and as a string.
	''' </summary>
	Public Interface IAdhocFilter
		Property AsExpression As Object
		Property AsString As String
	End Interface
End Namespace
