' Contract with one parameterless Boolean check that reports whether authorization holds.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IAuthorization
		Function IsAuthorized() As Boolean
	End Interface
End Namespace
