' Picks a timeline DataTemplate for each DataRowView by the single-letter RecordType column.
' FindResource searches upward from the container, and any other letter falls back to the base
' selector, which returns Nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data

Public Class SalesTimelineTemplateSelector
Inherits DataTemplateSelector

Public Overrides Function SelectTemplate(ByVal item As Object, ByVal container As System.Windows.DependencyObject) As System.Windows.DataTemplate

    Dim element As FrameworkElement = container

    ' The implicit conversion throws if the item is not a DataRowView.
    Dim data As DataRowView = item

    ' A null item gets no template.
    If data Is Nothing Then Return Nothing

    Dim recordType As String = data("RecordType")
    Select Case recordType
        Case "I"
            'Invoice
            Return element.FindResource("TimelineInvoiceTemplate")
        Case "N"
            'Note
            Return element.FindResource("TimelineNoteTemplateCommon")
        Case "E"
            'Email
            Return element.FindResource("TimelineEmailTemplateCommon")
        Case "S"
            'Shipment
            Return element.FindResource("TimelineShipmentTemplate")
        Case "A"
            'Activity
            Return element.FindResource("TimelineActivityTemplate")
        Case Else
            Return MyBase.SelectTemplate(item, container)
    End Select

End Function

End Class
