' Note preview contract: loads from a DataRow plus an attachment view and raises OpenDocument with
' a GUID.
Imports System
Imports System.Data

Namespace ACCTivateApp.ACCTivate
	Public Interface IPreviewNote
		Sub LoadFromRow(Session As Session, Note As DataRow, AttachmentsByGUIDLink As DataView)

		Event OpenDocument(ByVal GUIDDocument As Guid)

		Property Locked() As Boolean
	End Interface
End Namespace
