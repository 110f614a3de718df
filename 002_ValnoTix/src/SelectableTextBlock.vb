' Turns a WPF TextBlock into a focusable control with command handlers registered for its type,
' and gives every instance its own editor wrapper.
Imports System.Windows
Imports System.Windows.Controls

Public Class SelectableTextBlock
    Inherits TextBlock


    Private ReadOnly _editor As TextEditorWrapper

    Shared Sub New()


        ' Allows focus.

        FocusableProperty.OverrideMetadata(GetType(SelectableTextBlock), New FrameworkPropertyMetadata(True))

        TextEditorWrapper.RegisterCommandHandlers(GetType(SelectableTextBlock), True, True, True)
        ' A null focus visual style stops the focus rectangle that the enabled focus would
        ' otherwise draw around the text.
        FocusVisualStyleProperty.OverrideMetadata(GetType(SelectableTextBlock), New FrameworkPropertyMetadata(Nothing))
    End Sub

    Public Sub New()
        _editor = TextEditorWrapper.CreateFor(Me)

    End Sub

End Class
