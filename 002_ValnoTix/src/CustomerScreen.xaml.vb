' Hosts a customer detail view whose DataContext is a CustomerDetailViewModel driven by the
' DetailID dependency property. The first DetailID change builds the view model, and later changes
' only update its ID. Typing in the search box starts a 200 ms timer whose tick runs the product
' filter. The products list restores and saves its column layout under one shared key.
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class CustomerScreen
    Inherits Grid
    Implements IDetailScreen
    Private _User As IUser
    Private WithEvents _LookForTimer As System.Windows.Threading.DispatcherTimer

    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = DependencyProperty.Register("DetailID", GetType(Guid), GetType(CustomerScreen), New FrameworkPropertyMetadata(Guid.Empty, New PropertyChangedCallback(AddressOf DetailIDChanged)))
    Public Sub New(User As IUser, DetailID As Guid)
        ' This call is required by the designer.
        InitializeComponent()
        ' _User must be assigned before DetailID, because setting DetailID fires the change
        ' callback that builds the view model with _User. If the ID is Guid.Empty, the property's
        ' default, no callback fires and DataContext stays Nothing.
        _User = User
        Me.DetailID = DetailID
        _LookForTimer = New System.Windows.Threading.DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 200)}
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return (GetValue(DetailIDProperty))
        End Get
        Set(value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property

    Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, CustomerScreen).DetailIDChanged(e.NewValue)
    End Sub

    Protected Sub DetailIDChanged(DetailID As Object)
        Dim ID As Guid = CType(DetailID, Guid)
        If Me.DataContext Is Nothing Then
            Me.DataContext = New CustomerDetailViewModel(_User, ID)
        Else
            CType(Me.DataContext, CustomerDetailViewModel).ID = DetailID
        End If
    End Sub

    Public Sub Reload() Implements IDetailScreen.Reload
        ' Calls the handler directly, since setting DetailID to its current value would not raise
        ' the change callback.
        DetailIDChanged(DetailID)
    End Sub

    Private Sub LookFor_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        _LookForTimer.Start()
    End Sub

    Private Sub _LookForTimer_Tick(sender As Object, e As EventArgs) Handles _LookForTimer.Tick
        ' Stopping here means each start of the timer runs the filter once, not every 200 ms.
        _LookForTimer.Stop()
        CType(Me.DataContext, CustomerDetailViewModel).FilterProducts()
    End Sub

    Private Sub LvProducts_Loaded(sender As Object, e As RoutedEventArgs)
        Dim Model = CType(Me.DataContext, CustomerDetailViewModel)
        ' The same key is used on unload, so the next load restores what was saved; both handlers
        ' require DataContext to already be a CustomerDetailViewModel.
        Model.LoadListViewLayout(lvProducts, "CustomerProducts_Layout")
    End Sub

    Private Sub LvProducts_Unloaded(sender As Object, e As RoutedEventArgs)
        Dim Model = CType(Me.DataContext, CustomerDetailViewModel)
        Model.SaveListViewLayout(lvProducts, "CustomerProducts_Layout")
    End Sub
End Class
