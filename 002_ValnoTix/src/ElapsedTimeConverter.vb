Imports System.Globalization.CultureInfo
Imports System.Windows.Controls
Imports System.Windows.Data
Imports ACCTivateApp

''' <summary>
''' One-way only. The value goes to ACCTivate.Common.ElapsedTimeFormat unchecked, so null and DBNull
''' handling is that method's.
''' </summary>
<ValueConversion(GetType(DateTime), GetType(String))> _
Public Class ElapsedTimeConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert


		Return ACCTivate.Common.ElapsedTimeFormat(value)
	End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function

End Class
