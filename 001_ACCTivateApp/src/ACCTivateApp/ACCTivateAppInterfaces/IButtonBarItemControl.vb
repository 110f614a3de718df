Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Three caption strings: a main caption and two lower corner captions.
	''' </summary>
	Public Interface IButtonBarItemControl
		Property Caption As String
		Property LowerLeftCaption As String
		Property LowerRightCaption As String
	End Interface
End Namespace
