' Chooses a WPF data template for each timeline row from its "RecordType" code. The template is
' looked up by resource key through the container's resource chain, so each kind of record gets
' its own layout.
Imports System.Windows
Imports System.Windows.Controls

Public Class CustomerDetailTemplateSelector
    Inherits DataTemplateSelector
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element As FrameworkElement = container
        Dim rowView As DataRowView = item
        ' A missing row yields no template.
        If rowView Is Nothing Then Return Nothing


        ' The codes are matched exactly and case-sensitively, so "CR" is its own case and is not
        ' treated as "C".
        Select Case CStr(rowView("RecordType"))
            Case "O"
                ' FindResource throws if no resource with this key is reachable from the
                ' container.
                Return element.FindResource("TimelineOrderTemplate")
            Case "I"
                Return element.FindResource("TimelineInvoiceTemplate")
            Case "N"
                Return element.FindResource("TimelineNoteTemplateCommon")
            Case "E"
                Return element.FindResource("TimelineEmailTemplateCommon")
            Case "P"
                Return element.FindResource("TimelinePaymentTemplate")
            Case "S"
                Return element.FindResource("TimelineShipmentTemplate")
            Case "A"
                Return element.FindResource("TimelineActivityTemplate")
            Case "C"
                Return element.FindResource("TimelineChargeTemplate")
            Case "CR"
                Return element.FindResource("TimelineCreditTemplate")
            Case Else
                ' Unrecognised codes defer to the base selector, which returns Nothing by default.
                Return MyBase.SelectTemplate(item, container)
        End Select

    End Function
End Class
