' Contracts for document attachments. An attachment service creates, lists, uploads, downloads,
' opens and deletes attachments, keyed by document type and document ID. Each attachment refers
' back to the service it came from. Separate window interfaces show UI for editing an attachment
' by its ID and for uploading one to a given document.
Imports System.Collections.Generic

Namespace ACCTivateApp.ACCTivate
	Public Interface IAttachment
		ReadOnly Property AttachmentService() As IAttachmentService
		ReadOnly Property AttachmentID() As String
		Property DocumentType() As String
		Property DocumentID() As String
		Property Filename() As String
		Property Title() As String
		Property Description() As String
		''' <summary>
		''' Both dates are nullable, so an attachment can exist without recorded creation or
		''' modification times.
		''' </summary>
		Property CreationDate() As Date?
		Property ModificationDate() As Date?
		Property Filepath() As String

		Sub SaveAs(Filepath As String)

		Sub Delete()
		Sub Open()
		Sub Upload()

		ReadOnly Property CanEdit() As Boolean
		ReadOnly Property CanDelete() As Boolean
	End Interface

	Public Interface IAttachmentEditWindow
		Sub DisplayEditWindow(AttachmentID As String)
	End Interface

	Public Interface IAttachmentServiceUploadWindow
		Sub DisplayUploadWindow(DocumentType As String, DocumentPK As String, DocumentName As String, DocumentNumber As String)
	End Interface

	Public Interface IAttachmentService
		ReadOnly Property Name As String
		Function UseACCTivateID(DocumentType As String) As Boolean

		Function NewAttachment(DocumentType As String, DocumentID As String) As IAttachment
		''' <summary>
		''' Lists by the same document type and ID pair that NewAttachment takes.
		''' </summary>
		Function ListAttachments(DocumentType As String, DocumentID As String) As List(Of IAttachment)
		Sub UploadAttachment(Attachment As IAttachment)
		Function DownloadAttachment(AttachmentID As String) As IAttachment
		Sub OpenAttachment(AttachmentID As String)
		Sub DeleteAttachment(AttachmentID As String)
	End Interface

End Namespace
