Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IMessageRecipient
		Property EmailAddress As String
		Property Name As String
		''' <summary>
		''' RecipientType is a MessageRecipientType enum value alongside the address and name.
		''' </summary>
		Property RecipientType As MessageRecipientType
	End Interface
End Namespace
