' Converts a .NET value into a GraphQL literal that can be placed inline in query text. Strings
' are quoted and escaped, numbers use invariant-culture formatting, and booleans become lowercase.
Imports System
Imports System.Globalization
Imports System.Text

Namespace ACCTivateApp.ACCTivate
	Public Class GraphQL
		Public Shared Function ToGraphQL(Value As Object) As String
			If Value Is Nothing Then
				' Nothing becomes an empty quoted string, not null.
				Return """"""
			End If

			If TypeOf Value Is String Then
				' Backslashes are doubled before quotes are escaped, so the backslashes added for
				' quotes are not doubled again; e.g. a"b becomes "a\"b".
				Return """" & EscapeControlChars(Strings.Replace(Strings.Replace(CStr(Value), "\", "\\"), """", "\""")) & """"
			End If
			If TypeOf Value Is Integer Then
				Return CInt(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Long Then
				Return CLng(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Decimal Then
				Return CDec(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Double Then
				Return CDbl(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Single Then
				Return CSng(Value).ToString(CultureInfo.InvariantCulture)
			End If
			If TypeOf Value Is Boolean Then
				' CStr of a Boolean gives True or False, which is lowered to true or false.
				Return LCase(CStr(CBool(Value)))
			End If
			' Any other type, such as Date or Guid, throws here rather than being given a format.
			Throw New NotImplementedException("Converting value of type " & Value.GetType().Name & " to GraphQL is not implemented.")
		End Function

		Private Shared Function EscapeControlChars(Text As String) As String
			Dim Builder As New StringBuilder(Text.Length)
			For Each C As Char In Text
				If AscW(C) < &H20 Then
					Builder.Append("\u").Append(AscW(C).ToString("x4", CultureInfo.InvariantCulture))
				Else
					Builder.Append(C)
				End If
			Next
			Return Builder.ToString()
		End Function
	End Class
End Namespace
