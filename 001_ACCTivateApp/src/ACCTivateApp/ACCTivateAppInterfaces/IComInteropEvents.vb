Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The source interface through which ComInterop raises its events to COM clients.
	''' </summary>
	<ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
	Public Interface IComInteropEvents
		Sub UnhandledExceptionWasThrown(ByVal ex As System.Exception)
	End Interface
End Namespace
