Namespace ACCTivateApp.ACCTivate.Tax
	''' <summary>
	''' Identifies the document by DocType and DocNumber, the same pair ITaxableDocument exposes.
	''' </summary>
	Public Interface IVoidDocument
		Sub VoidDocument(Session As Session, DocType As DocType, DocNumber As String)
	End Interface
End Namespace
