' Picks the WPF data template for a custom field by matching its FieldType string against five
' fixed resource keys, looked up from the container's resource scope.
Imports System.Windows
Imports System.Windows.Controls

Public Class CustomFieldTemplateSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(Item As Object, Container As DependencyObject) As DataTemplate
        Dim FrameworkElement As FrameworkElement = DirectCast(Container, FrameworkElement)
        Dim CustomField As CustomFieldInfo = DirectCast(Item, CustomFieldInfo)
        ' A Nothing item casts to Nothing and gets no template, while any item that is not a
        ' CustomFieldInfo makes the DirectCast above throw.
        If CustomField Is Nothing Then
            Return Nothing
        Else
            ' Matching is exact and case-sensitive, so "Checkbox" falls to Case Else and the base
            ' selector. FindResource searches upward from the container and throws if the key is
            ' not found.
            Select Case CustomField.FieldType
                Case "checkbox"
                    Return DirectCast(FrameworkElement.FindResource("CustomCheckboxTemplate"), DataTemplate)
                Case "currency"
                    Return DirectCast(FrameworkElement.FindResource("CustomCurrencyTemplate"), DataTemplate)
                Case "date"
                    Return DirectCast(FrameworkElement.FindResource("CustomDateTemplate"), DataTemplate)
                Case "numeric"
                    Return DirectCast(FrameworkElement.FindResource("CustomNumericTemplate"), DataTemplate)
                Case "text"
                    Return DirectCast(FrameworkElement.FindResource("CustomTextTemplate"), DataTemplate)
                Case Else
                    Return MyBase.SelectTemplate(Item, Container)
            End Select
        End If
    End Function ' SelectTemplate

End Class ' CustomFieldTemplateSelector
