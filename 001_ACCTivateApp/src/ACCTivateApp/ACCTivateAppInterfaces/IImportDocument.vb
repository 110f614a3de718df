Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Import contract for one document in which rows are shaped, converted, looked up and reported
	''' through ArrayList and Hashtable collections rather than typed lists.
	''' </summary>
	Public Interface IImportDocument
		Property Session As ISession
		ReadOnly Property Mapping As IImportMapping
		ReadOnly Property Columns As IImpExpColumns
		''' <summary>
		''' Works from InternalName alone, while ApplyConversions and
		''' ApplyConversionsAndDefaultValue also take a SubdocumentID.
		''' </summary>
		Function ApplyValueLookupsAndConversions(ByVal InternalName As String, ByVal Value As String) As String
		Function LookupValue(ByVal InternalName As String, ByVal InternalColumnDisplayName As String, ByVal Value As String, ByVal ConstrainValuesToList As Boolean) As String
		''' <summary>
		''' Returns nothing; it reads InShapedRows and writes to the Errors, OutRows and
		''' OutConvertedRows lists, which are ByVal, so the caller must create them before the call.
		''' </summary>
		Sub ConvertRows(ByVal Errors As Collections.ArrayList, ByVal InShapedRows As Collections.ArrayList, ByVal OutRows As Collections.ArrayList, ByVal OutConvertedRows As Collections.ArrayList)
		''' <summary>
		''' Returns an ArrayList built from the given rows.
		''' </summary>
		Function ShapeRows(ByVal Rows As Collections.ArrayList) As Collections.ArrayList
		Function LogImportError(ByVal GUIDImportSession As String, ByVal Row As Integer, ByVal Field As String, ByVal Value As String, ByVal ErrorMsg As String) As String
		Function GetDisplayNameFromInternalName(ByVal SubdocumentID As String, ByVal InternalName As String) As String
		Function CreateImportState() As ACCTivate.DataExchange.ImportState
		Function CanConvertToString(ByVal Value As Object) As Boolean
		Function CreateErrorObject(ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable
		''' <summary>
		''' AddErrorObject, AddErrorObjects and AddError take Errors ByRef, so an implementation may
		''' replace the list as well as add to it; CreateErrorObject builds a Hashtable error
		''' object.
		''' </summary>
		Sub AddErrorObject(ByRef Errors As Collections.ArrayList, ByVal ErrorObj As Collections.Hashtable)
		Sub AddErrorObjects(ByRef Errors As Collections.ArrayList, ByVal ErrorObjs As Collections.ArrayList)
		Function AddError(ByRef Errors As Collections.ArrayList, ByVal Field As String, ByVal Value As String, ByVal Description As String) As Collections.Hashtable
		''' <summary>
		''' Takes and returns a Hashtable; where two keys share a value, only one of them can remain
		''' against that value in the inverted table.
		''' </summary>
		Function InvertDictionary(ByVal Dictionary As Collections.Hashtable) As Collections.Hashtable
		Function ApplyConversions(ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String
		Function ApplyConversionsAndDefaultValue(ByVal SubdocumentID As String, ByVal InternalName As String, ByVal Value As String) As String
		''' <summary>
		''' Takes its own ISession argument even though the interface also has a Session property.
		''' </summary>
		Function LookupSqlValue(ByVal Session As ISession, ByVal InternalColumnDisplayName As String, ByVal Value As String, ByVal ValuesSqlStatement As String, ByVal ConstrainValuesToList As Boolean) As String
		''' <summary>
		''' CountModifiedRecords and CountNewRecords each take an ADODB.Recordset and return an
		''' Integer.
		''' </summary>
		Function CountModifiedRecords(ByVal rs As ADODB.Recordset) As Integer
		Function CountNewRecords(ByVal rs As ADODB.Recordset) As Integer
		''' <summary>
		''' Writes the result ByRef; CoerceNullStringValueToNull defaults to True and
		''' NullStringValue is optional, so the null-string coercion is on unless switched off.
		''' </summary>
		Sub CoerceIntoVariable(ByVal DisplayName As String, ByRef Result As Object, ByVal FieldType As ADODB.DataTypeEnum, ByVal FieldAttributes As ADODB.FieldAttributeEnum, ByVal DefinedSize As Integer, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "")
		''' <summary>
		''' Adds optional ByRef PromptToTruncate and Warnings outputs to the same coercion options.
		''' </summary>
		Sub CoerceIntoDatabaseField(ByVal DisplayName As String, ByVal Field As ADODB.Field, ByVal Value As Object, ByVal WriteToDb As Boolean, Optional ByVal CoerceNullStringValueToNull As Boolean = True, Optional ByVal NullStringValue As String = "", Optional ByRef PromptToTruncate As Boolean = False, Optional ByRef Warnings As String = "")
	End Interface
End Namespace
