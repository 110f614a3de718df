Imports System.Windows

''' <summary>
''' Hides a grid column by coercing Width and MinWidth to zero while Visible is False. The values
''' that were set stay as base values and return when Visible becomes True.
''' </summary>
Public Class ColumnDefinitionExtended
    Inherits System.Windows.Controls.ColumnDefinition

    ''' <summary>
    ''' The default is False, so a column is hidden until Visible is set to True.
    ''' </summary>
    Public Shared ReadOnly Property VisibleProperty As DependencyProperty =
                                          DependencyProperty.Register("Visible",
                                                GetType(Boolean), GetType(ColumnDefinitionExtended),
                                                    New FrameworkPropertyMetadata(False,
                                                        AddressOf OnVisibleChanged,
                                                        AddressOf OnVisibleCoerce))

    'Override the Width and MinWidth metadata, set a new default value and a custom coercion callback
    Shared Sub New()
        ' For this type only, the default width becomes 1* and every width passes through
        ' CoerceWidth.
        WidthProperty.OverrideMetadata(GetType(ColumnDefinitionExtended),
                                           New FrameworkPropertyMetadata(New GridLength(1, GridUnitType.Star),
                                                                             Nothing, AddressOf CoerceWidth))
        MinWidthProperty.OverrideMetadata(GetType(ColumnDefinitionExtended), New FrameworkPropertyMetadata(CDbl(
                                                                                  0), Nothing, AddressOf CoerceMinWidth))
    End Sub

    'Invalidate dependency property
    Private Shared Sub OnVisibleChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Coercion has to be re-run when Visible changes. Otherwise Width and MinWidth keep their
        ' old coerced values until something else touches them.
        d.CoerceValue(WidthProperty)
        d.CoerceValue(MinWidthProperty)
    End Sub

    'Invalidate dependency property and return specified value when property is coerced
    Private Shared Function OnVisibleCoerce(ByVal d As DependencyObject, ByVal baseValue As Object) As Object
        d.CoerceValue(WidthProperty)
        d.CoerceValue(MinWidthProperty)
        Return baseValue
    End Function

    'Coerce width
    Private Shared Function CoerceWidth(ByVal d As DependencyObject, ByVal nValue As Object) As Object
        'If the column is visible, return nValue
        Return If(CType(d, ColumnDefinitionExtended).Visible, nValue, New GridLength(0))
    End Function

    'Coerce minimum width
    Private Shared Function CoerceMinWidth(ByVal d As DependencyObject, ByVal nValue As Object) As Object
        'If the column is visible, return nValue
        Return If(CType(d, ColumnDefinitionExtended).Visible, nValue, CDbl(0))
    End Function

    'Visible property wrapper
    Public Shadows Property Visible() As Boolean
        Get
            Return Me.GetValue(VisibleProperty)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(VisibleProperty, value)
        End Set
    End Property

End Class
