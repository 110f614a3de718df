Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IImpExpColumns
		Function Items(ByVal Index As Integer) As IImpExpColumn
		''' <summary>
		''' Columns can be fetched by position or by the SubdocumentID and InternalName pair.
		''' </summary>
		Function GetImpExpColumn(ByVal SubdocumentID As String, ByVal InternalName As String) As IImpExpColumn
	End Interface
End Namespace
