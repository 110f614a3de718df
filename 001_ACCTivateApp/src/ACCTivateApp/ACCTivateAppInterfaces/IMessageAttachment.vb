Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IMessageAttachment
		''' <summary>
		''' Attachment described only by a settable file path string.
		''' </summary>
		Property FilePath As String
	End Interface
End Namespace
