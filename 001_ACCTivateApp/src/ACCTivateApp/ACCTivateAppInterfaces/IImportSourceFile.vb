Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IImportSourceFile
		Property FileType As String
		Property FilePath As String
		Property RecordLength As Integer
		Property LineFeed As Boolean
		Property Delimiter As String
		Property TextQualifier As String
		Property FirstRowFieldNames As Boolean
		Property Table As String
		''' <summary>
		''' Takes a filename and table name together, while the format properties above stay
		''' individually settable.
		''' </summary>
		Sub SetFilenameAndAutoDetect(ByVal Filename As String, ByVal TableName As String)
	End Interface
End Namespace
