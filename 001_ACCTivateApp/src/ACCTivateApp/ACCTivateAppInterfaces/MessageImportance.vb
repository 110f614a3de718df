Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Values are set explicitly: Low 0, Normal 1, High 2.
	''' </summary>
	Public Enum MessageImportance
		eMessageImportanceLow = 0
		eMessageImportanceNormal = 1
		eMessageImportanceHigh = 2
	End Enum
End Namespace
