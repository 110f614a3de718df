Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' One token read by the Tokenizer: its kind, its text and its 1-based position.
	''' </summary>
	Friend Class Token
		Public Type As TokenType
		Public Value As String
		Public Position As Integer
	End Class
End Namespace
