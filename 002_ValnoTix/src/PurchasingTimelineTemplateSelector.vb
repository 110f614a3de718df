Imports System.Windows
Imports System.Windows.Controls
Public Class PurchasingTimelineTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        ' Both casts throw if given another type, and FindResource throws if the key is not found
        ' upward from the container.
        Dim element As FrameworkElement = CType(container, FrameworkElement)
        Dim dr As DataRowView = CType(item, DataRowView)

        If dr Is Nothing Then
            Return Nothing
        End If
        Dim RecordType As String = CStr(dr("RecordType"))
        Select Case RecordType
            Case "I"
                Return CType(element.FindResource("PurchasingInvoiceTemplate"), DataTemplate)
            Case "R"
                Return CType(element.FindResource("PurchasingReceiptTemplate"), DataTemplate)
        End Select
        Return MyBase.SelectTemplate(item, container)
    End Function
End Class
