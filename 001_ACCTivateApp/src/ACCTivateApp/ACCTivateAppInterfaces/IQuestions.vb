Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IQuestions
		''' <summary>
		''' ValueByIndex returns just a string, while GetQuestion returns a whole IQuestion; both
		''' take an integer index.
		''' </summary>
		Function ValueByIndex(Index As Integer) As String
		Function GetQuestion(Index As Integer) As IQuestion
	End Interface
End Namespace
