Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' No values are given, so None is 0, Time 1 and Runs 2.
	''' </summary>
	Public Enum TrialRestriction
		None
		Time
		Runs
	End Enum
End Namespace
