' Chooses the WPF data template for each product timeline row by reading the row's RecordType code
' and looking up a matching template key in the container's resources.
Imports System.Windows
Imports System.Windows.Controls
Imports ACCTivateApp.ACCTivate

Public Class ProductTimelineTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As System.Windows.DependencyObject) As System.Windows.DataTemplate
        Dim element As FrameworkElement = CType(container, FrameworkElement)
        Dim drv As DataRowView = CType(item, DataRowView)
        ' A null item gets no template, so no column is read from it.
        If drv Is Nothing Then
            Return Nothing
        End If
        ' Codes O, P, N, E and A each map to their own key, while all ten codes starting with T
        ' share TimelineTransactionTemplate; FindResource searches upward from the element and
        ' throws if the key is missing.
        Select Case CStr(drv.Item("RecordType"))
            Case "O"
                Return CType(element.FindResource("TimelineOrderTemplate"), DataTemplate)
            Case "P"
                Return CType(element.FindResource("TimelinePOTemplate"), DataTemplate)
            Case "N"
                Return CType(element.FindResource("TimelineNoteTemplateCommon"), DataTemplate)
            Case "E"
                Return CType(element.FindResource("TimelineEmailTemplateCommon"), DataTemplate)
            Case "A"
                Return CType(element.FindResource("TimelineActivityTemplate"), DataTemplate)
            Case "TA", "TC", "TP", "TV", "TN", "TI", "TL", "TR", "TS", "TX"
                Return CType(element.FindResource("TimelineTransactionTemplate"), DataTemplate)
        End Select

        ' Any other code falls through to the base selector, which returns no template by default.
        Return MyBase.SelectTemplate(item, container)

    End Function
End Class
