Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IException
		ReadOnly Property ErrorCode As Integer
		ReadOnly Property Message As String
		''' <summary>
		''' Source is the only settable member; error code, message, source file, subroutine and
		''' stack are read-only.
		''' </summary>
		Property Source As String
		ReadOnly Property SourceFile As String
		ReadOnly Property Subroutine As String
		ReadOnly Property Stack As String
	End Interface
End Namespace
