Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IImportProduct
		''' <summary>
		''' Errors is ByRef, Row arrives as a Hashtable, and Records is passed alongside.
		''' </summary>
		Sub ImportValues(ByRef Errors As ArrayList, Mapping As IImportMapping, Row As Hashtable, Records As IImportRecords)
	End Interface
End Namespace
