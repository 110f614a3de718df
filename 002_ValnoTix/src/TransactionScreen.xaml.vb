' Hosts a transaction detail view whose DetailID dependency property drives the view model. The
' change callback creates a TransactionDetailViewModel on first use and afterwards only assigns
' its ID. Reload reapplies the current ID.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class TransactionScreen
    Inherits Grid
    Implements INotifyPropertyChanged
    Implements IDetailScreen

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = DependencyProperty.Register("DetailID", GetType(Guid), GetType(TransactionScreen), New FrameworkPropertyMetadata(Guid.Empty, AddressOf DetailIDChanged))

    Public Sub New(ByVal User As IUser, ByVal DetailID As Guid)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _User = User
        ' _User must be set before this line, because setting DetailID runs the callback that
        ' builds the view model with _User. Passing Guid.Empty matches the default, so no callback
        ' runs and DataContext stays Nothing.
        Me.DetailID = DetailID
    End Sub

    Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, TransactionScreen).DetailIDChanged(e.NewValue)
    End Sub

    Protected Sub DetailIDChanged(ByVal DetailID As Guid)
        If DataContext Is Nothing Then
            DataContext = New TransactionDetailViewModel(_User, DetailID)
        Else
            CType(DataContext, TransactionDetailViewModel).ID = DetailID
        End If
    End Sub

    Public Sub Reload() Implements IDetailScreen.Reload
        ' Calls the handler directly, since setting an unchanged value would not raise the
        ' property callback.
        DetailIDChanged(DetailID)
    End Sub

    ''' <summary>
    ''' Typed Object for the interface, but the backing property is registered as Guid, so SetValue
    ''' rejects values of other types.
    ''' </summary>
    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return GetValue(DetailIDProperty)
        End Get
        Set(value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property

    Dim _User As IUser

End Class
