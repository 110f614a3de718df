Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IDBVerifyEvents
		''' <summary>
		''' Status callback carrying a message type, an object kind, an object name, text and an
		''' Integer Percentage.
		''' </summary>
		Sub StatusLog(ByVal MsgType As DBVStatusTypes, ByVal DBObject As DBVObjectTypes, ByVal ObjectName As String, ByVal Message As String, ByVal Percentage As Integer)
	End Interface
End Namespace
