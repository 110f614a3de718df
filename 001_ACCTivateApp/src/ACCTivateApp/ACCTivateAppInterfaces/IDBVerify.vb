Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Database maintenance contract covering creation, backup, restore, attach and detach, and
	''' version verification of a company database.
	''' </summary>
	Public Interface IDBVerify
		Sub RestoreSQLDatabase(ByVal BackupFile As String, ByVal DataDir As String, ByVal Position As Integer)
		''' <summary>
		''' Fills a ByRef IBackupHeader array for the given backup file instead of returning one.
		''' </summary>
		Sub ReadBackupHeader(ByVal BackupFile As String, ByRef BackupHeader() As IBackupHeader)
		Sub DropSQLDatabase(ByVal ServerID As String, ByVal DatabaseName As String)
		Function GetStandardDataDir() As String
		Function DatabaseExists(ByVal DatabaseName As String) As Boolean
		Function AttachDatabase(ByVal DatabaseName As String, ByVal FileName As String, ByVal LogFileName As String) As Boolean
		Function DetachDatabase(ByVal DatabaseName As String) As Boolean
		Function InstallDataDirectory() As String
		Function GetStandardBackupDir() As String
		Function BackupCompany(ByVal BackupFile As String, ByVal BackupDescription As String, ByVal OverwriteExistingSets As Boolean) As Boolean
		Function RestoreCompany(ByVal BackupFile As String, ByVal SelectedSet As Integer) As Boolean
		''' <summary>
		''' RestoreSQLDatabase takes a Position within a backup file, GetMaxPosition returns an
		''' Integer for the same file, and RestoreCompany takes a SelectedSet number.
		''' </summary>
		Function GetMaxPosition(ByVal BackupFile As String) As Integer
		Function GetCompleteBackupPath(ByVal BackupFilename As String, ByVal UseCachedStandardBackupDir As Boolean) As String
		''' <summary>
		''' Returns Boolean and reports through the ByRef DatabaseWasUpdated flag.
		''' </summary>
		Function CheckACCTDB(ByRef DatabaseWasUpdated As Boolean) As Boolean
		Property CompanyID As String
		Function VerifyInProgressStation() As String
		''' <summary>
		''' Returns an Integer and hands back DBVer and TemplateVer ByRef; VerifyVELVATRA does the
		''' same with a Boolean result.
		''' </summary>
		Function Verify(ByRef DBVer As String, ByRef TemplateVer As String) As Integer
		Function VerifyVELVATRA(ByRef LastVELVATRAVer As String, ByRef VELVATRAVer As String) As Boolean
		Sub Update(ByRef DBVersion As String, RelinkVELVATRAViews As Boolean)
		Sub CreateSQLDatabase(ServerID As String, Database As String, DataDir As String, Collation As String)
		Sub PopulateInitialRows()
		''' <summary>
		''' MaxSets defaults to -1 when omitted, and BackupDir and BackupFile are ByRef, so the
		''' implementation may replace them.
		''' </summary>
		Sub BackupSQLDatabase(ByRef BackupDir As String, ByRef BackupFile As String, BackupDesc As String, Overwrite As Boolean, Optional MaxSets As Integer = -1)
	End Interface
End Namespace
