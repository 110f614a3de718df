Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.Documents
	''' <summary>
	''' Properties are set by name. The converter is passed in for turning text values into typed
	''' ones.
	''' </summary>
	Public Interface IBusinessLogicObject
		Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal DateTimeConverter As DataExchange.IConvert)
		ReadOnly Property Session() As Session
		ReadOnly Property Log() As DataExchange.Log
		ReadOnly Property InDatabase() As Boolean
	End Interface
End Namespace
