Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Pairs a background task with the document type, link array and message from its result.
	''' </summary>
	Public Interface IBackgroundResultDocumentNotification
		ReadOnly Property Created As Boolean
		ReadOnly Property Task As IBackgroundTask
		ReadOnly Property DocType As String
		ReadOnly Property GUIDLinks As String()
		ReadOnly Property Message As String
	End Interface
End Namespace
