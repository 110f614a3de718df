Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' No values are given, so None is 0, Information 1, Warning 2 and Critical 3.
	''' </summary>
	Public Enum MessagePriority
		None
		Information
		Warning
		Critical
	End Enum
End Namespace
