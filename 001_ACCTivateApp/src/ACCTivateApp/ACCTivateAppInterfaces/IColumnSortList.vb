Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Declares no members, so callers of NewColumnSortList must cast the result to use it.
	''' </summary>
	Public Interface IColumnSortList
	End Interface
End Namespace
