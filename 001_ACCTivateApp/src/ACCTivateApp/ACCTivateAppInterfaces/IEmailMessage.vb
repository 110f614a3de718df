Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IEmailMessage
		Property FromAddress As String
		Property MessageSubject As String
		Property MessageText As String
		Property Importance As MessageImportance
		''' <summary>
		''' Recipients and attachments are exposed as a count plus a read-only indexed item, with no
		''' add or remove members in this contract.
		''' </summary>
		ReadOnly Property RecipientCount As Integer
		ReadOnly Property Recipient(ByVal Index As Integer) As IMessageRecipient
		ReadOnly Property AttachmentCount As Integer
		ReadOnly Property Attachment(ByVal Index As Integer) As IMessageAttachment
	End Interface
End Namespace
