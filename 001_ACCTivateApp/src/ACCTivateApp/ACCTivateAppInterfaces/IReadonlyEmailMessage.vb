Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Every member is read-only. Importance is a plain Integer, not the MessageImportance enum,
	''' and DateSent is a Date.
	''' </summary>
	Public Interface IReadonlyEmailMessage
		ReadOnly Property Importance As Integer
		ReadOnly Property DateSent As Date
		ReadOnly Property Subject As String
		ReadOnly Property FromLine As String
		ReadOnly Property ToLine As String
		ReadOnly Property CcLine As String
		ReadOnly Property BccLine As String
		ReadOnly Property Body As String
	End Interface
End Namespace
