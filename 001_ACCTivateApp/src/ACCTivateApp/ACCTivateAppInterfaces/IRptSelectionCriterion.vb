Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Value1 and Value2 are read-only and are written through Let_Value1 and Let_Value2. Every
	''' other member has an ordinary getter and setter.
	''' </summary>
	Public Interface IRptSelectionCriterion
		Property Field As String
		Property Relation As String
		ReadOnly Property Value1 As Object
		ReadOnly Property Value2 As Object
		Property Type As String
		Property DBField As String
		Property Required As Boolean
		Property Parameter As Boolean
		Property ReportName As String
		Sub Let_Value1(Value As Object)
		Sub Let_Value2(Value As Object)
	End Interface
End Namespace
