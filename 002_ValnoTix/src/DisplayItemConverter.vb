Imports System.Windows.Data
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Globalization.CultureInfo

Public Class DisplayItemConverter
	Implements IMultiValueConverter


	''' <summary>
	''' values(0) is FrameType and values(1) is DetailItem, in the order SetListDetailBinding adds
	''' them.
	''' </summary>
	Public Function Convert(ByVal values() As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
		'this should return a tuple of FrameType and DetailItem (used to construct the DisplayItem layer of a stack)
		'PropertyValues -> New Tuple(Of FrameType, DetailItem)
		Return New Tuple(Of DataPresentationTypes, Object)(values(0), values(1))

	End Function

	''' <summary>
	''' Returns the items in the same order Convert receives them.
	''' </summary>
	Public Function ConvertBack(ByVal value As Object, ByVal targetTypes() As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
		Dim tTuple As Tuple(Of DataPresentationTypes, Object) = value
		Return {tTuple.Item1, tTuple.Item2}
	End Function

End Class
