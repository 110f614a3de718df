' Chooses a timeline row's template from its RecordType code. N, E, P and S each map to a named
' resource looked up from the container upward, and any other code falls back to the base
' selector.
Imports System.Windows
Imports System.Windows.Controls

Public Class InvoiceTimelineTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element As FrameworkElement = CType(container, FrameworkElement)
        Dim rv As DataRowView = CType(item, DataRowView)
        ' A null item returns no template.
        If rv Is Nothing Then Return Nothing

        Select Case CStr(rv("RecordType"))
            Case "N"
                ' FindResource throws if the key is not reachable from this container.
                Return CType(element.FindResource("TimelineNoteTemplateCommon"), DataTemplate)
            Case "E"
                Return CType(element.FindResource("TimelineEmailTemplateCommon"), DataTemplate)
            Case "P"
                Return CType(element.FindResource("TimelinePaymentTemplate"), DataTemplate)
            Case "S"
                Return CType(element.FindResource("TimelineShipmentTemplate"), DataTemplate)
        End Select

        Return MyBase.SelectTemplate(item, container)
    End Function
End Class
