Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Settable header fields; Position is the only numeric one.
	''' </summary>
	Public Interface IBackupHeader
		Property BackupDescription As String
		Property BackupStartDate As Date
		Property DatabaseName As String
		Property Position As Integer
	End Interface
End Namespace
