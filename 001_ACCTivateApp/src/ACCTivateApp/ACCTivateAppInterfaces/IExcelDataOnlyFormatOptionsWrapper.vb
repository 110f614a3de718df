Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IExcelDataOnlyFormatOptionsWrapper
		''' <summary>
		''' FormatOptions is read-only and typed as Object; the Boolean properties beside it are the
		''' settings this wrapper exposes for a data-only Excel export.
		''' </summary>
		ReadOnly Property FormatOptions As [Object]
		Property ExportObjectFormatting As Boolean
		Property ExportImages As Boolean
		Property UseWorksheetFunctionsForSummaries As Boolean
		Property MaintainRelativeObjectPosition As Boolean
		Property MaintainColumnAlignment As Boolean
		Property ExportPageHeaderAndPageFooter As Boolean
		Property SimplifyPageHeaders As Boolean
		Property ShowGroupOutlines As Boolean
	End Interface
End Namespace
