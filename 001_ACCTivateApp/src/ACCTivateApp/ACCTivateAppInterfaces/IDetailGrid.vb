Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IDetailGrid
		Property ColumnAndSortOrder As String
		''' <summary>
		''' Returns the primary key values of the checked rows as an Object array.
		''' </summary>
		Function GetCheckedPrimaryKeyValues() As Object()
		ReadOnly Property QuickFilters As IAdhocFilters
	End Interface
End Namespace
