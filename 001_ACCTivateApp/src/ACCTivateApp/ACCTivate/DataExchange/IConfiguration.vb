' Lets a caller ask whether an object supports a given interface Type.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IConfiguration
		Function ImplementsInterface(ByVal InterfaceType As Type) As Boolean
	End Interface
End Namespace
