Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Numbered implicitly from Added = 0. Error and Step are bracketed because both are VB
	''' keywords.
	''' </summary>
	Public Enum DBVStatusTypes
		Added
		Backup
		CheckStatus
		Checked
		Create
		Creating
		DBVError
		DBVStatus_Error
		DBVStatus_Progress
		DBVWarning
		Deleted
		[Error]
		ErrorType
		Fixed
		Info
		Insert
		Mismatch
		NA
		Removing
		Restore
		Script
		[Step]
		TypeChanged
		Update
		Verifying
		Warning
	End Enum
End Namespace
