Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Pairs a data-exchange log with a method that opens a shopping-cart connector.
	''' </summary>
	Public Interface IConnectorState
		ReadOnly Property Log As IDataExchangeLog
		Function OpenConnector() As IShoppingCartConnector
	End Interface
End Namespace
