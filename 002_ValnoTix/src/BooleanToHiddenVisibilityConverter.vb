' Maps a bound Boolean to Visibility, using Hidden rather than Collapsed for false so the element
' keeps its layout space.
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Public Class BooleanToHiddenVisibilityConverter
	Implements IValueConverter

	Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

         ' CBool accepts numbers, where nonzero is true, and text such as "True"; DBNull or
         ' unparsable text makes it throw.
         If CBool(value) Then
		       Return Visibility.Visible
        Else
               Return Visibility.Hidden
        End If

    End Function

	Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
		Throw New NotImplementedException
	End Function
End Class
