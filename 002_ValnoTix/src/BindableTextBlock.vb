Imports System.Windows
Imports System.Collections.ObjectModel
Imports System.Windows.Controls
Imports System.Windows.Documents

''' <summary>
''' TextBlock.Inlines is not a dependency property and cannot be bound. InlineList is bindable, and
''' each new value is copied into Inlines.
''' </summary>
Public Class BindableTextBlock
    Inherits TextBlock

    ' Class to make the InlineList bindable
    Public Shared ReadOnly Property InlineListProperty As DependencyProperty =
       DependencyProperty.Register("InlineList", GetType(ObservableCollection(Of Inline)), GetType(BindableTextBlock),
           New FrameworkPropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnInlineListChanged)))

    ''' <summary>
    ''' When the result of the binding changes, the Inlines collection of the TextBlock has to be cleared
    ''' and reloaded
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="e"></param>
    Private Shared Sub OnInlineListChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Inlines is reloaded only when a different collection is assigned. Adding to or removing
        ' from the same ObservableCollection afterwards does not reach this callback.
        With DirectCast(d, BindableTextBlock).Inlines
            .Clear()
            ' A Nothing value leaves the text block empty.
            If e.NewValue IsNot Nothing Then
                .AddRange(CType(e.NewValue, ObservableCollection(Of Inline)))
            End If
        End With
    End Sub

    Public Property InlineList As ObservableCollection(Of Inline)
        Get
            Return GetValue(InlineListProperty)
        End Get
        Set(ByVal value As ObservableCollection(Of Inline))
            SetValue(InlineListProperty, value)
        End Set
    End Property

End Class
