' Hosts the purchase order detail view and keeps its PODetailViewModel in step with the DetailID
' dependency property. Changing DetailID, or calling Reload, creates the view model on first use
' and otherwise reassigns its ID. It then signals that ItemsMaxHeight should be read again.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports ACCTivateApp
Public Class POScreen : Implements IDetailScreen, INotifyPropertyChanged
    Private _User As ACCTivateAppInterfaces.IUser

    Public Sub New(ByVal User As AccTivateappInterfaces.IUser, DetailID As Guid)
        InitializeComponent()
        ' _User must be set before DetailID, because the change callback builds the view model
        ' from it.
        _User = User
        Me.DetailID = DetailID
    End Sub

    ''' <summary>
    ''' Registered as Guid with default Guid.Empty, so WPF runs the callback only when a different
    ''' Guid is set. Assigning Guid.Empty at construction therefore leaves DataContext empty.
    ''' </summary>
    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = DependencyProperty.Register("DetailID",
                            GetType(Guid), GetType(POScreen),
                            New FrameworkPropertyMetadata(
                            Guid.Empty,
                            AddressOf DetailIDChanged))
    ''' <summary>
    ''' Typed Object to match IDetailScreen, but SetValue rejects any value that is not a Guid.
    ''' </summary>
    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return GetValue(DetailIDProperty)
        End Get
        Set(value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property
    Private Shared Sub DetailIDChanged(ByVal d As DependencyObject,
                               ByVal e As DependencyPropertyChangedEventArgs)
        Dim POScreen As POScreen = CType(d, POScreen)
        POScreen.DetailIDChanged(CType(e.NewValue, Guid))
    End Sub
    Protected Sub DetailIDChanged(DetailID As Guid)
        If DataContext Is Nothing Then
            DataContext = New PODetailViewModel(_User, DetailID)
        Else
            CType(DataContext, PODetailViewModel).ID = DetailID
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ItemsMaxHeight)))
    End Sub

    Private Sub Ic_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        If e.HeightChanged Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(ItemsMaxHeight)))
        End If
    End Sub

    Public Sub Reload() Implements IDetailScreen.Reload
        ' Calls the handler directly, because setting the same Guid again would not fire the
        ' dependency property callback.
        DetailIDChanged(CType(DetailID, Guid)) ' Simulate a change
    End Sub

    Public ReadOnly Property ItemsMaxHeight As Double
        Get
            If ic Is Nothing Then
                Return Double.PositiveInfinity ' No limit
            Else
                ' Sums the ActualHeight of each generated container; unrealized ones return
                ' Nothing and add 0. Example: three containers 20 high give 66.
                Dim Ht As Double = 0
                Dim icg As ItemContainerGenerator = ic.ItemContainerGenerator
                For r As Integer = 0 To ic.Items.Count - 1
                    Dim container = CType(icg.ContainerFromIndex(r), FrameworkElement)
                    If container IsNot Nothing Then Ht += container.ActualHeight
                Next
                Return Ht + 6
            End If
        End Get
    End Property

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

End Class
