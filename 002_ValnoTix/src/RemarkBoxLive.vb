Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

''' <summary>
''' A rich text box that shows the remark it is bound to and follows it as it changes: a
''' FlowDocument as it is, any other value as its text.
''' </summary>
Public Class RemarkBoxLive
    Inherits RichTextBox

    Public Shared Shadows ReadOnly DocumentProperty As DependencyProperty = DependencyProperty.Register(NameOf(Document), GetType(Object), GetType(RemarkBoxLive),
        New PropertyMetadata(Nothing, AddressOf DocumentChanged))

    Public Shadows Property Document As Object
        Get
            Return GetValue(DocumentProperty)
        End Get
        Set(value As Object)
            SetValue(DocumentProperty, value)
        End Set
    End Property

    Private Shared Sub DocumentChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim Box = DirectCast(d, RemarkBoxLive)
        Dim Flow = TryCast(e.NewValue, FlowDocument)
        DirectCast(Box, RichTextBox).Document = If(Flow, New FlowDocument(New Paragraph(New Run(If(e.NewValue Is Nothing OrElse IsDBNull(e.NewValue), "", e.NewValue.ToString())))))
    End Sub
End Class
