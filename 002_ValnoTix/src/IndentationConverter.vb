' Turns a nesting depth into a left margin for one-way WPF bindings, with the converter parameter
' giving the width of one level.
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

<ValueConversion(GetType(Integer), GetType(Thickness))>
Public Class IndentationConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		' A missing or non-numeric depth or width gives a zero margin.
		If Not IsNumeric(value) OrElse Not IsNumeric(parameter) Then
			Return New Thickness(0)
		Else
			' CInt rounds fractional input, so depth 2.6 with width 10 gives 3 × 10, a 30-unit
			' left margin.
			Dim x As Integer = CInt(value)
			Dim r As Integer = CInt(parameter)
			Return New Thickness(x * r, 0, 0, 0)
		End If
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
