' Shows an element only when the bound value equals the converter parameter, and collapses it
' otherwise.
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

<ValueConversion(GetType(Object), GetType(Visibility))> _
Public Class EqualityToVisibilityConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		' DBNull becomes an empty string, so a database null matches a parameter of "".
		If IsDBNull(value) Then
			value = ""
		End If

		Dim isEqual As Boolean
		Try
			' Late-bound equality converts between types, so a value of 5 matches the XAML string
			' "5"; pairs that cannot be converted throw InvalidCastException and count as unequal.
			isEqual = (value = parameter)
		Catch ex As InvalidCastException
			isEqual = False
		End Try

		If isEqual Then
			Return Visibility.Visible
		Else
			Return Visibility.Collapsed
		End If

	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
