Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface ICmdBarUtil
		''' <summary>
		''' Framework and IconSet are Optional and default to Nothing; the three leading arguments
		''' are required.
		''' </summary>
		Function Initialize(ToolBarTheme As Integer, IconBarTheme As Integer, ButtonFaceVB6 As System.Drawing.Color, Optional ByVal Framework As Object = Nothing, Optional ByVal IconSet As XtremeCommandBars.ImageManagerIcons = Nothing) As Boolean
		Function MarkupIcons() As Object
	End Interface
End Namespace
