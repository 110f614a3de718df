' Turns a bound Boolean-like value into a font weight for one-way WPF bindings: true gives the
' FontWeight passed as the converter parameter, or Bold when none is passed, and anything else
' gives Normal.
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media.Brushes

<ValueConversion(GetType(Boolean), GetType(FontWeight))>
Public Class BooleanToBoldConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		Dim tValue AS Boolean = False
		If TypeOf(value) Is Boolean Then 
			tValue = value
		ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) Then
			' A non-Boolean value is parsed from its text, so "True" or "true" gives true;
			' unparsable text, Nothing and DBNull all stay false.
			Boolean.TryParse(value.ToString, tValue)
		End If

		Dim tParam As FontWeight
		If TypeOf(parameter) Is FontWeight Then 
			tParam = parameter
		Else 
			tParam = FontWeights.Bold
		End If

		Return If (tValue , tParam, FontWeights.Normal)

	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
