' Shows one product in a WPF grid, using the same DetailID dependency-property pattern as the
' order screen. On each change of DetailID, or on Reload, the first call creates a
' ProductDetailViewModel and later calls retarget its ID. The component graph is rebuilt every
' time from a fresh track-trace source for that product. A tab handler keeps a hidden inventory
' tab from staying selected.
Imports System.Windows
Imports System.Windows.Controls
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate

''' <summary>
''' Interaction logic for ProductScreen.xaml
''' </summary>
Partial Public Class ProductScreen
    Inherits Grid
    Implements IDetailScreen

    ' Implement user object rather than recreate in each DLL
    Private _User As ACCTivate.User

    Private WithEvents FilterTimer As Windows.Threading.DispatcherTimer

    Public Sub New(ByVal User As ACCTivateAppInterfaces.IUser, ByVal DetailID As System.Guid)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _User = User
        ' This may run the change callback immediately, so _User must already be assigned.
        ' FilterTimer does not exist yet when that happens.
        Me.DetailID = DetailID
        FilterTimer = New Windows.Threading.DispatcherTimer

        ' The TimeSpan arguments are days, hours, minutes, seconds and milliseconds, which gives
        ' 200 ms.
        FilterTimer.Interval = New TimeSpan(0, 0, 0, 0, 200)

    End Sub

    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty = DependencyProperty.Register("DetailID", GetType(System.Guid), GetType(ProductScreen), New FrameworkPropertyMetadata(System.Guid.Empty, AddressOf DetailIDChanged))
    Public Property DetailID() As Object Implements IDetailScreen.DetailID
        Get
            Return GetValue(DetailIDProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(DetailIDProperty, value)
        End Set
    End Property
    Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, ProductScreen).DetailIDChanged(CType(e.NewValue, System.Guid))
    End Sub
    Protected Sub DetailIDChanged(ByVal DetailID As System.Guid)
        If Me.DataContext Is Nothing Then
            Me.DataContext = New ProductDetailViewModel(_User, DetailID)
        Else
            CType(Me.DataContext, ProductDetailViewModel).ID = DetailID
        End If
        ' Unlike the DataContext, the graph source is always rebuilt, including on a Reload with
        ' the same ID.
        ComponentGraph.Build(New ProductComponentTrackTraceSource(_User, DetailID))
    End Sub
    Public Sub Reload() Implements IDetailScreen.Reload
        ' Bypasses the property setter so the callback runs even when the ID has not changed.
        DetailIDChanged(CType(DetailID, System.Guid))
    End Sub


    Private Sub Warehouse_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

    End Sub

    Private Sub TabItemInventory_IsVisibleChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs)
        Dim TabItemInventory = CType(sender, TabItem)
        Dim Tabs = CType(TabItemInventory.Parent, TabControl)
        ' If the inventory tab is collapsed while selected, selection moves to index 1 so that no
        ' hidden tab stays displayed.
        If TabItemInventory.Visibility = Windows.Visibility.Collapsed AndAlso TabItemInventory.IsSelected Then
            Tabs.SelectedIndex = 1
        End If
    End Sub
End Class
