Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' Gives callers read-only access to an object's ErrorLog.LogHeader through one interface type.
	''' </summary>
	Public Interface ILogHeader
		ReadOnly Property LogHeader As ErrorLog.LogHeader
	End Interface
End Namespace
