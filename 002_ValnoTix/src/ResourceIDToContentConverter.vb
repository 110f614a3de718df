' Turns a resource name into a UI element for one-way WPF bindings: the name, taken from a string
' or from an XmlAttribute's value, is looked up as XAML text in the PresentationIcons resources
' and parsed into a new object on each call.
Imports System.Windows.Media.Brushes
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Xml

<ValueConversion(GetType(String), GetType(UIElement))> _
<ValueConversion(GetType(XmlAttribute), GetType(UIElement))> _
Public Class ResourceIDToContentConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		Dim tString As String

		If TypeOf value Is String Then
			tString = value

		ElseIf TypeOf value Is XmlAttribute Then
			tString = DirectCast(value, XmlAttribute).Value

		ElseIf IsDBNull(value) Then
			Return Nothing
		Else
			' Unsupported value types are written to the debug output and yield no content.
			Debug.Print("Could not convert type " & value.GetType.ToString & " to a resource name")
			Return Nothing
		End If

		If String.IsNullOrEmpty(tString) Then Return Nothing
		' An empty name, a name with no matching resource, or an empty resource all return Nothing
		' rather than throwing.
		Dim tXaml As String = My.Resources.PresentationIcons.ResourceManager.GetString(tString)

		If String.IsNullOrEmpty(tXaml) Then Return Nothing
		Return XamlReader.Parse(tXaml)

	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function

End Class
