Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Match returns a Boolean, while MatchScore returns an Object. MatchScoreArray takes a
	''' one-dimensional array ByRef and MatchScoreArray2 a two-dimensional one, returning Object and
	''' Object() respectively.
	''' </summary>
	Public Interface ISearchTerms
		Function Match(ByVal Text As String) As Boolean
		Function MatchScore(ByVal Text As String) As Object
		Function MatchScoreArray(ByRef Text() As String) As Object
		Function MatchScoreArray2(ByRef Text(,) As String) As Object()
	End Interface
End Namespace
