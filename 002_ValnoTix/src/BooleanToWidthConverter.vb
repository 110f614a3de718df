Imports System.Globalization.CultureInfo
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' Maps a bound Boolean to a width, giving the number in the converter parameter when the value is
''' True and zero otherwise.
''' </summary>
<ValueConversion(GetType(Boolean), GetType(Double))> _
Public Class BooleanToWidthConverter
	Implements IValueConverter

	''' <summary>
	''' Only a real Boolean counts; the string "True" yields 0.0. True with parameter "200" gives
	''' 200.0.
	''' </summary>
	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		' A missing or non-numeric parameter gives 0.0 whatever the value, so True with parameter
		' "wide" still gives 0.0.
		If Not TypeOf(value) Is Boolean OrElse Not IsNumeric(parameter) Then
			Return 0.0
		Else
			Dim r As Double = CDbl(parameter)
			' False gives 0.0 even with a numeric parameter such as "200".
			Return If(CBool(value), r, 0.0)
		End If
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
