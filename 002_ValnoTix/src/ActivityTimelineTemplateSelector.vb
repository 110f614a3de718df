' Picks a timeline item's visual template from the row's RecordType code. The template is looked
' up by resource key from the container element.
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data
Public Class ActivityTimelineTemplateSelector
    Inherits DataTemplateSelector
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim fe As FrameworkElement = (CType(container, FrameworkElement))
        Dim viewRow As DataRowView = CType(item, DataRowView)
        If viewRow Is Nothing Then Return Nothing

        ' The codes L, N and E map to the log, note and email templates. Any other code falls back
        ' to the base selector's result.
        Select Case CStr(viewRow("RecordType"))
            Case "L"
                Return CType(fe.FindResource("TimelineLogTemplate"), DataTemplate)
            Case "N"
                Return CType(fe.FindResource("TimelineNoteTemplateCommon"), DataTemplate)
            Case "E"
                Return CType(fe.FindResource("TimelineEmailTemplateCommon"), DataTemplate)
            Case Else
                Return MyBase.SelectTemplate(item, container)
        End Select
    End Function
End Class
