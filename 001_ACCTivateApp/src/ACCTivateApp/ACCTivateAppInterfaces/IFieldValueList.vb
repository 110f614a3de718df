Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IFieldValueList
		ReadOnly Property Count As Integer
		Function ContainsField(ByVal FieldName As String) As Boolean
		''' <summary>
		''' Item is a function keyed by field name; ContainsField lets callers check a name before
		''' asking for it.
		''' </summary>
		Function Item(ByVal FieldName As String) As IFieldValues
	End Interface
End Namespace
