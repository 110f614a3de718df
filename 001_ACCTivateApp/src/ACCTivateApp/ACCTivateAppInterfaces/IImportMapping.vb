Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members; it is passed to IImportProduct.ImportValues and returned by
	''' IImportDocument.Mapping.
	''' </summary>
	Public Interface IImportMapping
	End Interface
End Namespace
