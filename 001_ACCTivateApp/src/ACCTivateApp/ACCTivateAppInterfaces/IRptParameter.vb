Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Value is read-only, so a new value goes in through Let_Value. OriginalValue, DefaultValues
	''' and Reset sit beside it, and every value is an untyped Object.
	''' </summary>
	Public Interface IRptParameter
		ReadOnly Property ReportName As String
		ReadOnly Property Name As String
		ReadOnly Property Value As Object
		ReadOnly Property OriginalValue As Object
		ReadOnly Property ValueType As String
		ReadOnly Property DefaultValues As Object
		Sub Let_Value(Value As Object)
		Sub Reset()
	End Interface
End Namespace
