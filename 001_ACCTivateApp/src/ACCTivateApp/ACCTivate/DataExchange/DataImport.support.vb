Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.DataExchange.XmlSchema

Namespace ACCTivateApp.ACCTivate.DataExchange

	Public Class ImportState
		Public Session As Session
		Public Log As Log
		Public Template As ShoppingCartTemplate
		Public SubdocumentID As String
		Public Converter As IConvert

		Public Sub New(ByVal Session As Session, ByVal Log As Log, _
		 ByVal Template As ShoppingCartTemplate, _
		 ByVal SubdocumentID As String, _
		 ByVal Converter As IConvert)
			Me.Session = Session
			Me.Log = Log
			Me.Template = Template
			Me.SubdocumentID = SubdocumentID
			Me.Converter = Converter
		End Sub

		Public Sub New(ByVal Session As Session, _
		 ByVal Template As ShoppingCartTemplate, _
		 ByVal SubdocumentID As String)
			Me.Session = Session
			Me.Log = New Log()
			Me.Template = Template
			Me.SubdocumentID = SubdocumentID
		End Sub

		Public Sub New(ByVal Session As Session, _
		 ByVal TemplateID As String, _
		 ByVal DocumentID As String, _
		 ByVal SubdocumentID As String)
			Me.Session = Session
			Me.Log = New Log()
			Me.Template = New ShoppingCartTemplate(Session, TemplateID, DocumentID)
			Me.SubdocumentID = SubdocumentID
		End Sub

		'performs any mapping defined in the  template document for the 
		'specific subdocument (typically "Header" or "Lines"). 
		'If the value passed in does not have a mapping, then it is returned
		'as passed.
		'If a value is passed in that does not have a mapping from subdocument/column to the value, 
		'  but the value is a valid value in a drop-down list field, then the key is returned
		'  (even though the default behavior will be to reverse this mapping and convert a value
		'  to a key).
		Public Function ApplyConversions(ByVal Obj As IBusinessLogicObject, ByVal Table As String, ByVal Column As String, ByVal Value As Object) As Object
			Return ApplyConversions(Obj.InDatabase, Table, Column, Value)
		End Function
		Public Function ApplyConversions(ByVal InDatabase As Boolean, ByVal Table As String, ByVal Column As String, ByVal Value As Object) As Object
			' An empty value is looked up only for records not yet in the database, so a mapping
			' can give new records a default. On existing records an empty value stays empty and
			' is never written.
			If (CStr(Value) = "" And Not InDatabase) Or CStr(Value) <> "" Then
				'By design, mappings are found for all objects, regardless of whether they are in the database.
				'A secondary set of mappings could be created that are for added records only, but this 
				'has not been the behavior to date.
				Dim Convs() As DataRowView = Me.Template.ConversionsBySubdocumentIDDestinationFromValue.FindRows(New String() {Me.SubdocumentID, Table & "." & Column, Common.CStr2(Value) & ""})
				If Convs IsNot Nothing AndAlso UBound(Convs) >= 0 Then
					Value = Convs(0).Row("ToValue")
				End If
			End If

			If CStr(Value) <> "" Then
				Dim r_Field As DataRow = Me.Template.Document.GetColumn(Me.SubdocumentID, Table, Column)

				If r_Field IsNot Nothing Then
					If CBool(r_Field("ValuesAreFromSql")) Then
						' The field's SQL is wrapped as a subquery and must return [Key] and
						' [Value] columns. Single quotes in the value are doubled before it is
						' embedded.
						Dim Result As Object = Session.Connections.ReturnValue("SELECT [Key] FROM (" & r_Field("Values") & ") AS ValueTable WHERE [Value] = '" & (Common.CStr2(Value) & "").Replace("'", "''") & "'")
						If TypeOf Result Is String Then
							Value = Result
						ElseIf TypeOf Result Is Guid Then
							Dim id As Guid = CType(Result, Guid)
							Value = id.ToString("B")
						End If

					ElseIf (r_Field("Values") & "" <> "") Then
						'Get an array of all the keys and values
						Dim arr() As String = Common.SplitCSV(r_Field("Values"))
						Dim i As Integer
						For i = 0 To UBound(arr) Step 2
							' Names are compared case-insensitively under the converter's culture,
							' and the first matching name wins.
							If System.String.Compare(CStr(Value), arr(i + 1), Converter.CultureInfo, System.Globalization.CompareOptions.IgnoreCase) = 0 Then
								'The value and the value name match (case-insensitive), so assign the key
								Value = arr(i)
								Exit For
							End If
						Next
					End If
				End If
			End If
			Return Value
		End Function

		''' <summary>
		''' Only public instance String fields are converted, and each field's name is used as the
		''' column name.
		''' </summary>
		Public Sub ApplyConversions(ByVal InDatabase As Boolean, ByVal Table As String, ByVal Obj As Object)
			Dim afi As System.Reflection.FieldInfo()
			Dim fi As System.Reflection.FieldInfo
			afi = Obj.GetType.GetFields(System.Reflection.BindingFlags.GetField Or System.Reflection.BindingFlags.SetField Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
			For Each fi In afi
				If fi.FieldType Is GetType(String) Then
					fi.SetValue(Obj, ApplyConversions(InDatabase, Table, fi.Name, fi.GetValue(Obj)))
				End If
			Next
		End Sub

		''' <summary>
		''' Returns True only when the converted value is non-empty and was set. Otherwise the
		''' object's property is left untouched. PropertyName changes only the property that is set,
		''' and conversions stay keyed on Column.
		''' </summary>
		Public Function SetProperty(ByVal Obj As IBusinessLogicObject, ByVal Converter As IConvert, ByVal Table As String, ByVal Column As String, ByVal Value As Object, Optional ByVal PropertyName As String = "", Optional ByVal ApplyConversions As Boolean = True) As Boolean
			Dim NewValue As Object
			Using Context As Log.LogContext.ColumnValueSection = Me.Log.Context.OpenColumnValueSection( _
			 Table, Column, Value, Value)
				If ApplyConversions Then
					'Apply any subdocument-level conversions specified in the template
					NewValue = Me.ApplyConversions(Obj, Table, Column, Value)
				Else
					NewValue = Value
				End If
				' The outer section logs the raw value. This one logs the raw value against the
				' converted one.
				Using Me.Log.Context.OpenColumnValueSection( _
				 Table, Column, Value, NewValue)
					If CStr(NewValue) <> "" Then
						'Set the value
						Obj.SetProperty(If(PropertyName <> "", PropertyName, Column), NewValue, Converter)
						Return True
					End If
				End Using
			End Using
			Return False
		End Function

		Public Function Coerce(ByVal InDatabase As Boolean, _
		 ByVal Table As String, _
		 ByVal Column As String, _
		 ByVal Value As Object, _
		 ByVal DataType As System.Type, ByVal Nullable As Boolean, _
		 ByVal DefinedSize As String) As Object
			Dim NewValue As Object
			Using Context As Log.LogContext.ColumnValueSection = Me.Log.Context.OpenColumnValueSection(Table, Column, Value, Value)
				'Apply any subdocument-level conversions specified in the template
				NewValue = Me.ApplyConversions(InDatabase, Table, Column, Value)
				Using Me.Log.Context.OpenColumnValueSection(Table, Column, Value, NewValue)
					' Nothing is returned when the converted value is empty, so nothing is
					' coerced.
					If CStr(NewValue) <> "" Then
						'Coerce the value
						Dim CoercedValue As Object = Nothing
						Utilities.CoerceVariable(Me.Converter, Me.Log, CoercedValue, DataType, Nullable, _
						 -1, NewValue, True, True, "")
						Return CoercedValue
					End If
				End Using
			End Using
			Return Nothing
		End Function

		Public Sub SetCustomFields(ByVal Destination As IBusinessLogicObject, _
		 ByVal TableName As String, _
		 ByVal Source As List(Of XmlSchema.CustomField), _
		 ByVal DestinationRow As DataRow, _
		 ByVal Columns As DataColumnCollection, _
		 ByVal WriteToDatabase As Boolean)
			Dim ColumnName As String

			'Make a dictionary of the CustomFields in the XML object, keyed on field name
			Dim SourceCustomFields As New Dictionary(Of String, XmlSchema.CustomField)
			If Source IsNot Nothing Then
				For Each CustomField As XmlSchema.CustomField In Source
					' Names are matched case-insensitively. When a name repeats, the first custom
					' field keeps it and later ones are ignored.
					ColumnName = LCase(CustomField.Name)
					If Not SourceCustomFields.ContainsKey(ColumnName) Then
						SourceCustomFields.Add(ColumnName, CustomField)
					End If
				Next
			End If

			'Set values for all fields that exist in the table.
			For Each DestinationColumn As DataColumn In Columns
				' Only columns prefixed with "_" hold custom fields. "_Color" is matched to a
				' source field named "color".
				If DestinationColumn.ColumnName.StartsWith("_") Then
					Using Me.Log.Context.OpenColumnSection(TableName, DestinationColumn.ColumnName)
						'Check whether there is a source custom field for this destination column
						ColumnName = LCase(Mid(DestinationColumn.ColumnName, 2))
						Dim Value As String = If(SourceCustomFields.ContainsKey(ColumnName), _
						 SourceCustomFields(ColumnName).Value, "")
						' Conversions are keyed on the column name including "_". A missing field
						' still goes through them as "", so a new record can receive a mapped
						' default.
						Value = ApplyConversions(Destination, TableName, DestinationColumn.ColumnName, Value)
						If Value <> "" Then
							Utilities.CoerceADODotNet(Converter, Me.Log, DestinationRow, DestinationColumn, _
							 Value, WriteToDatabase, True, "")
						End If
					End Using
				End If
			Next
		End Sub

	End Class


End Namespace
