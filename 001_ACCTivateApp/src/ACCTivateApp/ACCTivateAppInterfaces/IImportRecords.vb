Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IImportRecords
		Function Contains(ByVal Index As String) As Boolean
		''' <summary>
		''' String-keyed collection: Item is read-write by key, and GetKeys lists the keys as an
		''' ArrayList.
		''' </summary>
		Property Item(ByVal Index As String) As IImportRecord
		Function GetKeys() As ArrayList
	End Interface
End Namespace
