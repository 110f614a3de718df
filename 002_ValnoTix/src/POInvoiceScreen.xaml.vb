' Shows one purchase invoice and keeps its POInvoiceDetailViewModel in step with the DetailID
' dependency property. A change of ID, or Reload, goes through DetailIDChanged, which creates the
' view model on first use and only retargets it after that. ItemsMaxHeight is announced again
' after each ID change and each height change of the items control.
Imports System.Windows
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class POInvoiceScreen
  Implements System.ComponentModel.INotifyPropertyChanged, IDetailScreen

  Private _User As IUser

  Public Sub New(User As IUser, DetailID As Guid)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _User = User
    ' _User must be set first because the change callback builds the view model from it. The
    ' default is Guid.Empty, so passing Guid.Empty fires no callback and leaves DataContext as
    ' Nothing.
    Me.DetailID = DetailID

  End Sub

  Public Shared ReadOnly Property DetailIDProperty As DependencyProperty =
    DependencyProperty.Register(
      "DetailID",
      GetType(Guid),
      GetType(POInvoiceScreen),
      New FrameworkPropertyMetadata(Guid.Empty,
                                    New PropertyChangedCallback(AddressOf DetailIDChanged)))

  ''' <summary>
  ''' The property is typed Object for the interface, but the registration stores a Guid, and WPF
  ''' rejects any other type in SetValue.
  ''' </summary>
  Public Property DetailID As Object Implements IDetailScreen.DetailID
    Get
      Return GetValue(DetailIDProperty)
    End Get
    Set(value As Object)
      Call SetValue(DetailIDProperty, value)
    End Set
  End Property

  Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
    CType(d, POInvoiceScreen).DetailIDChanged(CType(e.NewValue, Guid))
  End Sub

  Protected Sub DetailIDChanged(DetailID As Guid)
    If DataContext Is Nothing Then
      DataContext = New POInvoiceDetailViewModel(_User, DetailID)
    Else
      CType(DataContext, POInvoiceDetailViewModel).ID = DetailID
    End If
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ItemsMaxHeight"))

  End Sub

  Public Sub Reload() Implements IDetailScreen.Reload
    ' Calls the handler directly because setting the same ID again would not fire the property
    ' callback.
    DetailIDChanged(CType(DetailID, Guid))
  End Sub

  Private Sub Ic_SizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)
    If e.HeightChanged Then RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ItemsMaxHeight"))

  End Sub
  Public ReadOnly Property ItemsMaxHeight As Double


    Get
      ' Before ic exists, no height limit applies.
      If ic Is Nothing Then Return Double.PositiveInfinity

      Dim m As Double = Nothing
      With ic.ItemContainerGenerator
        ' Only containers that exist add their ActualHeight. For example, containers of 20, 30 and
        ' 25 give 75 + 6 = 81.
        For i As Integer = 0 To ic.Items.Count - 1
          Dim container = CType(.ContainerFromIndex(i), FrameworkElement)
          If container IsNot Nothing Then m += container.ActualHeight
        Next
      End With
      Return m + 6
    End Get
  End Property

  Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  
End Class
