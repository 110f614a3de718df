Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IImpExpColumn
		Property InternalName As String
		Property SubdocumentID As String
		Property InternalColumnName As String
		Property InternalTableName As String
		Property DefaultValue As String
		Property Description As String
		Property DisplayName As String
		Property DataType As String
		Property FieldType As String
		Property MapGUID As String
		''' <summary>
		''' Values is a single String; GetValuesAsDictionary and GetValuesAsRS offer the column's
		''' values as a Hashtable or an ADODB recordset, the latter with WithNullRow defaulting to
		''' False.
		''' </summary>
		Property Values As String
		Property ValuesAreFromSql As Boolean
		Property ConstrainValuesToList As Boolean
		Function GetValuesAsDictionary() As Hashtable
		Function GetValuesAsRS(Optional ByVal WithNullRow As Boolean = False) As ADODB.Recordset
		''' <summary>
		''' ConvertToKey and ConvertToValue each map one String to another, in opposite directions
		''' by name.
		''' </summary>
		Function ConvertToKey(Value As String) As String
		Function ConvertToValue(Value As String) As String
	End Interface
End Namespace
