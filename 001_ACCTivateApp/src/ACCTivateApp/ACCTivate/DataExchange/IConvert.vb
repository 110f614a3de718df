' Culture-aware parse and format contract. Its TryParse methods follow the .NET pattern: a Boolean
' success flag, with the value in the ByRef Result. FormatDate accepts a nullable date.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IConvert
		Function TryParseDate(ByVal Value As String, ByRef Result As Date) As Boolean
		Function TryParseDecimal(ByVal Value As String, ByRef Result As Decimal) As Boolean
		Function TryParseDouble(ByVal Value As String, ByRef Result As Double) As Boolean
		Function TryParseSingle(ByVal Value As String, ByRef Result As Single) As Boolean

		Function FormatDate(ByVal Value As Nullable(Of Date)) As String
		ReadOnly Property CultureInfo As Globalization.CultureInfo
		ReadOnly Property DateTimeFormat As String
	End Interface
End Namespace
