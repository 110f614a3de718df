Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' The values a field may take: a list of literals, or an SQL query giving them.
	''' </summary>
	Public Class FieldValues
		Implements ACCTivateAppInterfaces.IFieldValues

		Public Sub New(ByVal ValueType As FieldValueType, ByVal Definition As String)
			Me.ValueType = ValueType
			Me.Definition = Definition
		End Sub

		Public ReadOnly Property ValueType As FieldValueType
		Public ReadOnly Property Definition As String
	End Class
End Namespace
