Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Read-only database figures: an express flag, a page count with its maximum, and a version
	''' string.
	''' </summary>
	Public Interface IDbStatistics
		ReadOnly Property IsExpress As Boolean
		ReadOnly Property MaxPages As Integer
		ReadOnly Property PageCount As Integer
		ReadOnly Property Version As String
	End Interface
End Namespace
