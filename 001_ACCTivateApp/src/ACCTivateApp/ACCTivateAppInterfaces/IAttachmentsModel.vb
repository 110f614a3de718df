Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IAttachmentsModel
		Sub SetAttachmentLocation(User As IUser, DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String)
		''' <summary>
		''' Same as the overload above without the IUser argument; the other five strings come in
		''' the same order.
		''' </summary>
		Sub SetAttachmentLocation(DocumentType As String, ACCTivateID As String, QuickBooksID As String, DocumentName As String, DocumentNumber As String)
	End Interface
End Namespace
