Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The sort property of a GridView column (attached PropertyName), and a sort of a list's items by it.
''' </summary>
Public Class GridViewSort

    Public Shared ReadOnly PropertyNameProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("PropertyName", GetType(String), GetType(GridViewSort), New UIPropertyMetadata(Nothing))

    Public Shared Function GetPropertyName(ByVal obj As DependencyObject) As String
        Return CStr(obj.GetValue(PropertyNameProperty))
    End Function

    ''' <summary>
    ''' The items are sorted by PropertyName alone; the list's column and header are those of that property.
    ''' </summary>
    Public Shared Sub ApplySort(ByVal View As ICollectionView, ByVal PropertyName As String, ByVal ListView As ListView, ByVal SortedColumn As GridViewColumn, ByVal Direction As ListSortDirection)
        View.SortDescriptions.Clear()
        View.SortDescriptions.Add(New SortDescription(PropertyName, Direction))
    End Sub
End Class
