Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Read-only connection description: name, database product, server, user ID, password, path
	''' and prefix, all as strings.
	''' </summary>
	Public Interface IDatasource
		ReadOnly Property DatasourceName As String
		ReadOnly Property DatabaseProduct As String
		ReadOnly Property DatabaseServer As String
		ReadOnly Property DatabaseUserID As String
		ReadOnly Property DatabasePassword As String
		ReadOnly Property DatabasePath As String
		ReadOnly Property DatabasePrefix As String
	End Interface
End Namespace
