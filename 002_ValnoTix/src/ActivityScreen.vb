' Shows the details of one activity. The ID is held in a Guid dependency property whose change
' callback either creates the ActivityDetailViewModel as DataContext or re-points the existing one
' at the new ID. Reload runs that same path with the current ID.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Partial Public Class ActivityScreen
    Inherits Grid
    Implements INotifyPropertyChanged, IDetailScreen
    Private _User As IUser

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = DependencyProperty.Register("DetailID", GetType(System.Guid), GetType(ActivityScreen), New FrameworkPropertyMetadata(Guid.Empty, New PropertyChangedCallback(AddressOf DetailIDChanged)))
    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return GetValue(DetailIDProperty)
        End Get
        Set(value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property
    Public Sub New(ByVal User As IUser, ByVal DetailID As Guid)
        MyBase.New
        InitializeComponent()
        ' _User must be set before DetailID, because setting DetailID can fire the callback that
        ' builds the view model from _User.
        _User = User
        Me.DetailID = DetailID
    End Sub
    Private Shared Sub DetailIDChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        CType(d, ActivityScreen).DetailIDChanged(e.NewValue)
    End Sub
    Protected Sub DetailIDChanged(ByVal DetailID As Guid)
        ' The first ID that arrives creates the view model. Later changes only set its ID, so the
        ' same instance stays bound.
        If Me.DataContext Is Nothing Then
            Me.DataContext = New ActivityDetailViewModel(_User, DetailID)
        Else
            CType(Me.DataContext, ActivityDetailViewModel).ID = DetailID
        End If
    End Sub
    Public Sub Reload() Implements IDetailScreen.Reload
        DetailIDChanged(DetailID)
    End Sub
End Class
