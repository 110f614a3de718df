Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IDBVerifyEventHookup
		Event StatusLog As ACCTivate.DBVerify.StatusLogEventHandler
		''' <summary>
		''' Add registers a COM event sink and returns an Integer cookie, which Remove takes back.
		''' </summary>
		Function Add(ByVal ComObject As IDBVerifyEvents) As Integer
		Sub Remove(Cookie As Integer)
	End Interface
End Namespace
