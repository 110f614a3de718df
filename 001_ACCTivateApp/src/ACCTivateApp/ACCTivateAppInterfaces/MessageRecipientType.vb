Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Numbering starts at 1, so 0 is not a named recipient type.
	''' </summary>
	Public Enum MessageRecipientType
		eRecipientTypeTo = 1
		eRecipientTypeCC = 2
		eRecipientTypeBCC = 3
	End Enum
End Namespace
