Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' DocumentID is a function, not a property; insert and update statistics come back as
	''' Hashtables.
	''' </summary>
	Public Interface IImport
		Function DocumentID() As String
		Function FinishImport() As String
		Function GetInsertStatistics() As Hashtable
		Function GetUpdateStatistics() As Hashtable
	End Interface
End Namespace
