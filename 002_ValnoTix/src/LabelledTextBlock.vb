Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' A caption and a value side by side on one line, as the detail screens list a record's fields.
''' </summary>
Public Class LabelledTextBlock
    Inherits StackPanel

    ''' <summary>
    ''' Both properties are registered with no metadata, so they default to Nothing and have no
    ''' change callback; the shown text follows them only through the bindings made in the
    ''' constructor.
    ''' </summary>
    Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register(NameOf(Label), GetType(String), GetType(LabelledTextBlock))
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(NameOf(Text), GetType(String), GetType(LabelledTextBlock))

    Public Property Label As String
        Get
            Return CStr(GetValue(LabelProperty))
        End Get
        Set(value As String)
            SetValue(LabelProperty, value)
        End Set
    End Property

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Sub New()
        Orientation = Orientation.Horizontal
        ' Each pass adds one TextBlock bound by path to this panel's own property (Source = Me),
        ' Label first and Text second, so the caption sits to the left of its value; both blocks
        ' keep a 6-unit right margin as the gap.
        For Each Path As String In {NameOf(Label), NameOf(Text)}
            Dim Part As New TextBlock With {.Margin = New Thickness(0, 0, 6, 0)}
            Part.SetBinding(TextBlock.TextProperty, New Binding(Path) With {.Source = Me})
            Children.Add(Part)
        Next
    End Sub
End Class
