' Gives the CustomFields control a bindable CustomData dependency property that accepts any object
' and defaults to Nothing; its wrapper only gets and sets the registered value.
Imports System.Windows
Imports System.Windows.Controls

Public Class CustomFields
    Public Shared ReadOnly Property CustomDataProperty As DependencyProperty = DependencyProperty.Register("CustomData", GetType(Object),
                                          GetType(CustomFields), New FrameworkPropertyMetadata(Nothing))
    Public Property CustomData() As Object
        Get
            Return MyBase.GetValue(CustomDataProperty)
        End Get
        Set(ByVal value As Object)
            MyBase.SetValue(CustomDataProperty, value)
        End Set
    End Property

End Class
