Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IAdhocFilter
		Property AsExpression As Object
	End Interface
End Namespace
