Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Currency number format described by decimals, separators and grouping; InValid is a
	''' read-only flag beside them, and FormatAmount takes the amount as Object with an optional
	''' CurrencySymbol.
	''' </summary>
	Public Interface ICurFormatType
		ReadOnly Property AsString As String
		ReadOnly Property Decimals As Integer
		ReadOnly Property DecimalsSep As String
		ReadOnly Property Grouping As Integer
		ReadOnly Property InValid As Boolean
		ReadOnly Property ThousandsSep As String
		Function FormatAmount(CurrencyAmount As Object, Optional CurrencySymbol As String = "") As String
	End Interface
End Namespace
