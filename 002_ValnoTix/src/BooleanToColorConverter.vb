' Turns a bound Boolean-like value into a brush for one-way WPF bindings: true gives the
' SolidColorBrush passed as the converter parameter, or red when none is passed, and anything else
' gives black.
Imports System.Globalization.CultureInfo
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Brushes

<ValueConversion(GetType(Boolean), GetType(SolidColorBrush))>
Public Class BooleanToColorConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		Dim tValue AS Boolean = False
		If TypeOf(value) Is Boolean Then 
			tValue = value
		ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) Then
			' Text such as "true" parses to true; unparsable text, Nothing and DBNull stay false.
			Boolean.TryParse(value.ToString, tValue)
		End If

		Dim tParam As SolidColorBrush
		' Only a SolidColorBrush parameter is used; any other brush type falls back to red.
		If TypeOf(parameter) Is SolidColorBrush Then 
			tParam = parameter
		Else
			tParam = Brushes.Red
		End If

		Return If(tValue, tparam, Brushes.Black)
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
