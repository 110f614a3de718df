' Shows one sales order in a WPF grid, keyed by the Guid held in the DetailID dependency property.
' Each change of DetailID, whether from the constructor, a binding or Reload, runs
' DetailIDChanged. The first call creates an OrderDetailViewModel as the DataContext, and later
' calls only retarget its ID. After that, and whenever the items control's height changes, the
' screen raises PropertyChanged for ItemsMaxHeight so bindings re-read the summed container
' heights.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

Partial Public Class OrderScreen
Inherits Grid
Implements INotifyPropertyChanged, IDetailScreen

Private _User As ACCTivateApp.ACCTivateAppInterfaces.IUser

Public Sub New(ByVal User As ACCTivateApp.ACCTivateAppInterfaces.IUser, ByVal DetailID As Guid)
    InitializeComponent()

    ' _User must be set before DetailID, because the change callback passes it to the new view
    ' model.
    _User = User
    ' WPF fires the change callback only when the value differs from the current one. Passing
    ' Guid.Empty, the registered default, leaves DataContext as Nothing until another ID arrives
    ' or Reload runs.
    Me.DetailID = DetailID
End Sub

Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = _
        DependencyProperty.Register("DetailID", _
                                    GetType(Guid), _
                                    GetType(OrderScreen), _
                                    New FrameworkPropertyMetadata(System.Guid.Empty, _
                                                                  New PropertyChangedCallback(AddressOf DetailIDChanged)))

Public Property DetailID As Object Implements IDetailScreen.DetailID
    Get
        Return GetValue(DetailIDProperty)
    End Get
    Set(value As Object)
        SetValue(DetailIDProperty, value)
    End Set
End Property

Private Shared Sub DetailIDChanged( _
            ByVal d As DependencyObject, _
            ByVal e As DependencyPropertyChangedEventArgs)

    CType(d, OrderScreen).DetailIDChanged(CType(e.NewValue, Guid))

End Sub

Protected Sub DetailIDChanged(ByVal DetailID As Guid)

    'If the screen is already initialized SET the DetailID
    If Me.DataContext Is Nothing Then
        Me.DataContext = New OrderDetailViewModel(_User, DetailID)
    Else
        ' Reusing the existing view model keeps every binding attached to the same object instead
        ' of rebinding the whole screen.
        CType(Me.DataContext, OrderDetailViewModel).ID = DetailID
    End If

    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ItemsMaxHeight"))


End Sub

Private Sub Ic_SizeChanged(sender As Object, e As SizeChangedEventArgs)
    ' Only height changes matter here, since ItemsMaxHeight depends solely on container heights.
    If e.HeightChanged Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ItemsMaxHeight"))
    End If
End Sub

Public Sub Reload() Implements IDetailScreen.Reload
    ' Calls the instance method directly rather than the property setter, so the reload happens
    ' even though the ID is unchanged.
    DetailIDChanged(CType(DetailID, Guid))
End Sub

Public ReadOnly Property ItemsMaxHeight() As Double
    Get
        ' Until the named items control exists, the height is left unbounded.
        If ic Is Nothing Then Return Double.PositiveInfinity

        'set the MaxHeight of the Items control to be equal to the
        'sum of the heights of all items it contains. This prevents the
        'Items control from expanding its ScrollViewer to be taller
        'than its contents.
        Dim RunningTotal As Double = 0
        With ic.ItemContainerGenerator
            For i As Integer = 0 To ic.Items.Count - 1
                Dim container = CType(.ContainerFromIndex(i), FrameworkElement)
                ' ContainerFromIndex returns Nothing for items with no generated container yet,
                ' and those add zero. For example, containers of 40, 40 and 20 give 100, and the
                ' margin makes it 106.
                If container IsNot Nothing Then RunningTotal += container.ActualHeight
            Next
        End With
        Return RunningTotal + 6 'Bottom margin of main grid

    End Get
End Property

Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
