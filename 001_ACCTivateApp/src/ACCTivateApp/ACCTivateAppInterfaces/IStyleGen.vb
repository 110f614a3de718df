Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IStyleGen
		''' <summary>
		''' Generate takes source and destination paths and a background Color, and returns a
		''' String.
		''' </summary>
		Function Generate(SourcePath As String, DestinationPath As String, BackgroundColor As Color) As String
	End Interface
End Namespace
