' Unknown is pinned to -1, so the other members number 0 through 3.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.EDI
	Public Enum SelectionType
		Unknown = -1
		NotSubmitted
		SubmitDate
		ReSubmitByDate
		ReSubmitByNumber
	End Enum
End Namespace
