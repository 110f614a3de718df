Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

<ValueConversion(GetType(Object), GetType(Visibility))> _
Public Class NullToVisibilityConverter
	Implements IValueConverter

	''' <summary>
	''' The parameter is a bit mask: 1 inverts, 2 counts an empty string as null, 4 counts numeric
	''' zero as null, and 8 gives Hidden instead of Collapsed. With parameter 3, "" matches as null,
	''' the result is inverted, and the element is Visible.
	''' </summary>
	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		Dim ParameterCode As Integer

		' A XAML string such as "3" passes IsNumeric. Anything non-numeric means no flags.
		If IsNumeric(parameter) Then
			ParameterCode = parameter
		Else
			ParameterCode = 0
		End If

		Dim NOT_ 			As Boolean = ((ParameterCode And 1) <> 0)
		Dim EMPTY_STRING 	As Boolean = ((ParameterCode And 2) <> 0)
		Dim ZERO		 	As Boolean = ((ParameterCode And 4) <> 0)
		Dim MAKE_HIDDEN		As Boolean = ((ParameterCode And 8) <> 0)


		Dim ReturnValue As Boolean = (value Is Nothing OrElse IsDBNull(value))

		If EMPTY_STRING AndAlso TypeOf(value) Is String Then ReturnValue = ReturnValue OrElse String.IsNullOrEmpty(value)
		If ZERO AndAlso IsNumeric(value) Then ReturnValue = ReturnValue OrElse CDec(value) = 0

		If NOT_ Then
			ReturnValue = Not ReturnValue
		End If

		If ReturnValue AndAlso Not MAKE_HIDDEN Then
			Return Visibility.Collapsed
		ElseIf ReturnValue Then
			Return Visibility.Hidden
		Else
			Return Visibility.Visible
		End If
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
