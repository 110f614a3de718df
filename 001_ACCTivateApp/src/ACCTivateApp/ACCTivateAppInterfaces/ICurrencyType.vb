Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Read-only view of one currency; AsOfDate, ExchangeRate, TimeCreated and TimeModified are
	''' Object rather than Date or Decimal, so they can hold Nothing, and CurrencyFormat supplies an
	''' ICurFormatType.
	''' </summary>
	Public Interface ICurrencyType
		ReadOnly Property AsOfDate As Object
		ReadOnly Property CurrencyCode As String
		ReadOnly Property CurrencyFormat As ICurFormatType
		ReadOnly Property CurrencyListID As String
		ReadOnly Property CurrencyName As String
		ReadOnly Property ExchangeRate As Object
		ReadOnly Property GUIDCurrency As String
		ReadOnly Property IsActive As Boolean
		ReadOnly Property TimeCreated As Object
		ReadOnly Property TimeModified As Object
		ReadOnly Property UserDefined As Boolean
	End Interface
End Namespace
