Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Progress is an event carrying a whole-number Percent. Cancel and Close are separate calls
	''' with no result.
	''' </summary>
	Public Interface IShoppingCartConnector
		ReadOnly Property State As IConnectorState
		Sub Cancel()
		Sub Close()
		Event Progress(Percent As Integer)
		ReadOnly Property WebStoreType As String
	End Interface
End Namespace
