' Formats a bound decimal as currency text for one-way WPF bindings by handing the value,
' unchecked, to DetailViewModel.DecimalToCurrencyString.
Imports System.Globalization.CultureInfo
Imports System.Windows.Controls
Imports System.Windows.Data

<ValueConversion(GetType(Decimal), GetType(String))> _
Public Class DecimalToCurrencyStringConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

		Return DetailViewModel.DecimalToCurrencyString(value)
	End Function

	''' <summary>
	''' Only one-way bindings are supported; any write-back from the target throws.
	''' </summary>
	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
