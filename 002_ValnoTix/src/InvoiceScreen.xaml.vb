' Hosts the invoice detail view and creates its view model on demand. DetailID is a dependency
' property whose change callback builds an InvoiceDetailViewModel the first time and then only
' retargets its ID. The screen also exposes ItemsMaxHeight, the summed height of the item
' control's realized containers, and re-announces it when the ID or that control's height changes.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports ACCTivateApp

Public Class InvoiceScreen
    Implements INotifyPropertyChanged
    Implements IDetailScreen

    Private _User As ACCTivateAppInterfaces.IUser

    ''' <summary>
    ''' The callback fires only when the value actually changes from the previous one, starting from
    ''' Guid.Empty. Passing Guid.Empty to the constructor therefore creates no view model.
    ''' </summary>
    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty =
        DependencyProperty.Register("DetailID",
                                    GetType(Guid),
                                    GetType(InvoiceScreen),
                                    New FrameworkPropertyMetadata(Guid.Empty, New PropertyChangedCallback(AddressOf DetailIDChanged)))

    Public Sub New(User As ACCTivateAppInterfaces.IUser, DetailID As Guid)
        InitializeComponent()
        ' _User is stored before DetailID is set, because the change callback uses it to build the
        ' view model.
        _User = User
        Me.DetailID = DetailID
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return GetValue(DetailIDProperty)
        End Get
        Set(value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property
    Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, InvoiceScreen).DetailIDChanged(CType(e.NewValue, Guid))
    End Sub
    ''' <summary>
    ''' An existing DataContext is reused, and its ID is assigned rather than the object being
    ''' replaced.
    ''' </summary>
    Protected Sub DetailIDChanged(DetailID As Guid)
        If DataContext Is Nothing Then
            DataContext = New InvoiceDetailViewModel(_User, DetailID)
        Else
            CType(DataContext, InvoiceDetailViewModel).ID = DetailID
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ItemsMaxHeight)))
    End Sub

    ''' <summary>
    ''' Calls the handler directly, because setting DetailID to its current value would not raise
    ''' the change callback.
    ''' </summary>
    Public Sub Reload() Implements IDetailScreen.Reload
        DetailIDChanged(CType(DetailID, Guid))
    End Sub

    Private Sub Ic_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Only height changes affect ItemsMaxHeight, so width-only resizes are ignored.
        If e.HeightChanged Then RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ItemsMaxHeight)))
    End Sub

    Public ReadOnly Property ItemsMaxHeight As Double
        Get
            If ic Is Nothing Then Return Double.PositiveInfinity
            Dim total As Double = 0
            With ic.ItemContainerGenerator
                ' Containers not yet generated return Nothing and add zero. For example, three
                ' realized rows of 40 give 126, the sum plus a fixed 6.
                For i = 0 To ic.Items.Count - 1
                    Dim container = CType(.ContainerFromIndex(i), FrameworkElement)
                    If container IsNot Nothing Then total += container.ActualHeight
                Next
            End With
            Return total + 6
        End Get
    End Property
End Class
