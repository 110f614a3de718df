' Contract for decrypting a stored card-number value with a given key string.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IDecryptCCNumbers
		Function DecryptCCNumber(ByVal Key As String, ByVal Value As String) As String
	End Interface
End Namespace
