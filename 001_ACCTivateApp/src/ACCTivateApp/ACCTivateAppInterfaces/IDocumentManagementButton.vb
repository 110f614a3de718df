Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IDocumentManagementButton
		''' <summary>
		''' Parent is read-only and points to the owning IDocumentManagementBar; Amount is a String.
		''' </summary>
		ReadOnly Property Parent As IDocumentManagementBar
		Property GUID As String
		Property Query As String
		Property Description As String
		Property Amount As String
	End Interface
End Namespace
