' Reads JSON as XML and writes .NET values as JSON text. JsonParser passes the framework's
' JSON-to-XML reader to the XPathParser base, so JSON can be queried with XPath. The shared ToJson
' walks a value recursively: scalars are formatted with the invariant culture, dictionaries become
' objects, other enumerables become arrays, and any remaining object is written from its public
' instance fields. AppendValue adds one member at a time and decides on separators by looking at
' the text already written. The file also defines an exception type that carries an HTTP status
' code.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.Serialization.Json
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate
	Public Interface ISerializableToJson
		Function ToJson() As String
	End Interface

	Public Class JsonParser
		Inherits XPathParser
		''' <summary>
		''' UTC format with milliseconds and a literal Z; quoting the separators keeps
		''' culture-specific date and time separators out of the result.
		''' </summary>
		Public Const ISO8601_MILLI_FORMAT As String = "yyyy'-'MM'-'dd'T'HH':'mm':'ss'.'fff'Z'"

		Public Sub New(Json As String)
			' The JSON is parsed at construction, because the base builds its XPath document from
			' this reader.
			MyBase.New(NewXmlReader(Json))
		End Sub
		Public Sub New(XmlReader As XmlReader)
			MyBase.New(XmlReader)
		End Sub

		Public Shared Function NewXmlReader(Json As String) As XmlReader
			' The factory's reader presents the JSON as XML elements under a root element, with
			' type attributes, which is the structure XPath queries run against.
			Return JsonReaderWriterFactory.CreateJsonReader(Encoding.UTF8.GetBytes(Json), New XmlDictionaryReaderQuotas())
		End Function

		Public Shared Function JsonToXml(Json As String) As String
			' Returns the indented XML form that XPath queries against this parser actually see.
			Return XPathParser.PrettyPrint(JsonParser.NewXmlReader(Json))
		End Function

		Public Shared Function ToJson(Value As Object) As String
			' DBNull is treated like Nothing, so database nulls are written as null.
			If Value Is Nothing OrElse IsDBNull(Value) Then
				Return "null"
			End If

			' Dates are converted to UTC before formatting; e.g. a local time is written as its
			' UTC equivalent with a Z suffix.
			If TypeOf Value Is Date Then
				Return """" & ToDateTime(Value) & """"
			End If
			If TypeOf Value Is String Then
				Return """" & Common.EscapeJsonString(Value) & """"
			End If
			If TypeOf Value Is Integer Then
				Return CInt(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Long Then
				Return CLng(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Decimal Then
				' This custom format drops trailing zeros and never uses exponent notation; e.g.
				' 1.50D is written as 1.5 and 2.00D as 2.
				Return CDec(Value).ToString("0.#############################", CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Double Then
				Return CDbl(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Single Then
				Return CSng(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Boolean Then
				Return LCase(CStr(CBool(Value)))
			End If
			If TypeOf Value Is Guid Then
				' Guids are written as quoted strings in their default hyphenated form.
				Return ToJson(CType(Value, Guid).ToString())
			End If

			' Types implementing ISerializableToJson supply their own text, which is inserted
			' unchanged, and this check comes before the dictionary and enumerable branches.
			If TypeOf Value Is ISerializableToJson Then
				Return DirectCast(Value, ISerializableToJson).ToJson()
			End If

			' IDictionary is tested before IEnumerable because a dictionary is also enumerable and
			' would otherwise be written as an array.
			If TypeOf Value Is IDictionary Then
				Dim Keys As IEnumerator
				Dim Key As Object
				Dim Out As New StringBuilder()
				Out.Append("{")
				Try
					Keys = CType(Value, IDictionary).Keys.GetEnumerator()
					Do While Keys.MoveNext()
						Key = Keys.Current
						' Out holds only "{" until the first member is added, so a length above 1
						' means a comma is needed.
						If Out.Length > 1 Then
							Out.Append(",")
						End If
						' Keys are converted with ToJson too, and any result that is not already a
						' JSON string is written as a quoted string.
						Dim KeyJson As String = ToJson(Key)
						' For example, an Integer key 5 first gives 5, which is then re-encoded as
						' the string "5".
						If Not KeyJson.StartsWith("""", StringComparison.Ordinal) Then
							KeyJson = ToJson(KeyJson)
						End If
						Out.Append(KeyJson)
						Out.Append(":")
						Out.Append(ToJson(CType(Value, IDictionary)(Key)))
					Loop
				Finally
					' The enumerator is disposed when it supports it, even if a nested ToJson call
					' throws.
					If TypeOf Keys Is IDisposable Then
						DirectCast(Keys, IDisposable).Dispose()
					End If
				End Try
				Out.Append("}")
				Return Out.ToString()
			End If
			' Strings were handled above, so they never reach this array branch.
			If TypeOf Value Is IEnumerable Then
				Dim Items As IEnumerator
				Dim Out As New StringBuilder()
				Out.Append("[")
				Try
					Items = CType(Value, IEnumerable).GetEnumerator()
					Do While Items.MoveNext()
						Dim Item As Object = Items.Current
						If Out.Length > 1 Then
							Out.Append(",")
						End If
						Out.Append(ToJson(Item))
					Loop
				Finally
					If TypeOf Items Is IDisposable Then
						DirectCast(Items, IDisposable).Dispose()
					End If
				End Try
				Out.Append("]")
				Return Out.ToString()
			End If
			' Remaining values are written from their public instance fields, each serialized
			' recursively; properties and shared fields are left out.
			If TypeOf Value Is Object Then
				Dim FieldValue As FieldInfo
				Dim Out As New StringBuilder()
				Out.Append("{")
				For Each Field In Value.GetType().GetFields()
					FieldValue = CType(Field, FieldInfo)
					If Not FieldValue.IsStatic Then
						If Out.Length > 1 Then
							Out.Append(",")
						End If
						Out.Append(ToJson(FieldValue.Name))
						Out.Append(":")
						Out.Append(ToJson(FieldValue.GetValue(Value)))
					End If
				Next
				Out.Append("}")
				Return Out.ToString()
			End If

			Return "null"
		End Function
		Public Shared Sub AppendValue(Out As StringBuilder, Name As String, Value As Object)
			Dim n As Integer
			' Scans back over trailing whitespace to find the last character actually written.
			n = Out.Length - 1
			Do While n >= 0 AndAlso Char.IsWhiteSpace(Out.Chars(n))
				n -= 1
			Loop
			' A comma is added unless nothing has been written yet or the last character opens an
			' object or array; e.g. after "{ " none is added, and after "1" one is.
			If n >= 0 AndAlso Not Common.IsIn(Out.Chars(n), New Char() {"["c, "{"c}) Then
				Out.Append(", ")
			End If

			' Name is written exactly as given, with no quoting or escaping added here.
			Out.Append(Name)
			Out.Append(": ")
			Out.Append(ToJson(Value))
		End Sub

		Public Shared Function ToDateTime(LocalDate As Date) As String
			' ToUniversalTime treats values of Unspecified kind as local time.
			Return LocalDate.ToUniversalTime().ToString(ISO8601_MILLI_FORMAT)
		End Function
	End Class

	''' <summary>
	''' Exception that carries an HTTP status code along with its message.
	''' </summary>
	Public Class ACCTivateHttpRequestException
		Inherits ACCTivateException

		Private m_StatusCode As Integer

		Public Sub New(Message As String, StatusCode As Integer)
			MyBase.New(Message)

			m_StatusCode = StatusCode
		End Sub

		Public ReadOnly Property StatusCode As Integer
			Get
				Return m_StatusCode
			End Get
		End Property
	End Class
End Namespace
