' Hosts one detail screen at a time, chosen by a pair of detail type and ID. Setting DisplayItem
' runs DisplayDetail, which hides the current screen when the ID is null, hands a new ID to the
' existing screen when the type is unchanged, or otherwise builds a new screen of the requested
' type. The screen's view model becomes this control's DataContext, and its Caption and fault
' notifications are forwarded through SetCaption and the Exception event. The right sidebar's
' collapsed state is kept per type in the user's options, saved before a screen is replaced and
' when the control unloads.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports ACCTivateApp

Public Class DataPresentationDetail


    Public Delegate Sub ExceptionEventHandler(ByVal ex As Exception)
    ''' <summary>
    ''' Raised with the fault of the current view model or of its results.
    ''' </summary>
    Public Shadows Event Exception As ExceptionEventHandler

    Private _DetailScreen As FrameworkElement
    ''' <summary>
    ''' -1 means no screen type is currently loaded.
    ''' </summary>
    Private _CurFrameType As DataPresentationTypes = -1
    ''' <summary>
    ''' -1 means no type filter is active. Any other value makes DisplayDetail drop items of every
    ''' other type.
    ''' </summary>
    Private _expectedFrameType As DataPresentationTypes = -1

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' User is set first because assigning DisplayItem immediately runs DisplayDetail, which passes
    ''' User to the screen constructor and reads its options.
    ''' </summary>
    Public Sub New(ByVal User As IUser, ByVal FrameType As DataPresentationTypes, ByVal DisplayItem As Object)
        Me.New()

        Me.User = User
        Me.DisplayItem = Tuple.Create(FrameType, DisplayItem)
    End Sub

    Public Shared ReadOnly Property DisplayItemProperty As DependencyProperty = DependencyProperty.Register("DisplayItem", GetType(Tuple(Of DataPresentationTypes, Object)), GetType(DataPresentationDetail), New FrameworkPropertyMetadata(Nothing, AddressOf DisplayItemChanged))
    Public Property DisplayItem As Tuple(Of DataPresentationTypes, Object)
        Get
            Return GetValue(DisplayItemProperty)
        End Get
        Set(value As Tuple(Of DataPresentationTypes, Object))
            SetValue(DisplayItemProperty, value)
        End Set
    End Property

    Private Shared Sub DisplayItemChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim PresentationDetail = DirectCast(d, DataPresentationDetail)
        Dim NewItem = DirectCast(e.NewValue, Tuple(Of DataPresentationTypes, Object))
        ' A null tuple or a type of -1 is ignored, so the current screen stays as it is.
        If NewItem Is Nothing OrElse NewItem.Item1 = -1 Then Return
        PresentationDetail.DisplayDetail(NewItem.Item1, NewItem.Item2)
    End Sub

    Private Sub DisplayDetail(DetailType As DataPresentationTypes, DetailID As Object)
        ' For example, after ExpectFrameType(Order), a Customer item is dropped and the first
        ' Order item clears the filter. The check comes before the null-ID case, so a clear
        ' request of another type is dropped too.
        If _expectedFrameType <> -1 AndAlso _expectedFrameType <> DetailType Then Return
        _expectedFrameType = -1

        'If detail is already loaded and is the same type then we're done
        'if detail is is already loaded and is a different type then show the corresponding diff detail
        'if detail is null close the detail screen and return
        'otherwise create a new detail and add it to the postcard
        If DetailID Is Nothing Then
            'Clear everything
            If _DetailScreen IsNot Nothing Then
                _DetailScreen.Visibility = Visibility.Collapsed
            End If
            ' With no ID, the caption falls back to the list's blank caption for that type.
            PresentationCommands.SetCaption.Execute(GetBlankCaption(DetailType), Me)
        Else
            ' Reuse branch. The same screen and view model stay in place and only receive the new
            ' ID.
            If _CurFrameType = DetailType AndAlso _DetailScreen IsNot Nothing Then
                'Don't need check if same ID because generic reload will occur in that case.
                DirectCast(_DetailScreen, IDetailScreen).DetailID = DetailID
                _DetailScreen.Visibility = Visibility.Visible
            Else
                ' This runs while _CurFrameType still holds the outgoing type, so its sidebar
                ' state is stored under that type's key.
                SaveSidebarState()
                grdContainer.Children.Clear()
                Select Case DetailType
                    Case DataPresentationTypes.Customer : _DetailScreen = New CustomerScreen(User, DetailID)
                    Case DataPresentationTypes.Order : _DetailScreen = New OrderScreen(User, DetailID)
                    Case DataPresentationTypes.Product : _DetailScreen = New ProductScreen(User, DetailID)
                    Case DataPresentationTypes.Transaction : _DetailScreen = New TransactionScreen(User, DetailID)
                    Case DataPresentationTypes.Vendor : _DetailScreen = New VendorScreen(User, DetailID)
                    Case DataPresentationTypes.PO : _DetailScreen = New POScreen(User, DetailID)
                    Case DataPresentationTypes.Activity : _DetailScreen = New ActivityScreen(User, DetailID)
                    Case DataPresentationTypes.Invoice : _DetailScreen = New InvoiceScreen(User, DetailID)
                    Case DataPresentationTypes.POInvoice : _DetailScreen = New POInvoiceScreen(User, DetailID)
                    ' For an unrecognised type the container has already been cleared, so the
                    ' method returns with nothing shown.
                    Case Else
                        _DetailScreen = Nothing
                        _CurFrameType = -1
                End Select
                If _DetailScreen Is Nothing Then Return
                _CurFrameType = DetailType
                ' The option key uses the enum's name, for example "RightSidebarCollapsed_Order",
                ' matching the key written by SaveSidebarState.
                Me.RightSidebarCollapsed = User.GetOptionBool(String.Format("RightSidebarCollapsed_{0}", _CurFrameType))
            End If

            'Everybody calls model, so initialize
            Dim vm = DirectCast(_DetailScreen.DataContext, DetailViewModel)
            ' Handlers are detached from the previous view model first. In the reuse branch this
            ' is the same model, so removing and re-adding keeps exactly one subscription.
            Dim oldVm = TryCast(Me.DataContext, DetailViewModel)
            If oldVm IsNot Nothing Then
                RemoveHandler oldVm.Results.PropertyChanged, AddressOf ViewModelResults_PropertyChanged
                RemoveHandler oldVm.PropertyChanged, AddressOf ViewModel_PropertyChanged
            End If
            Me.DataContext = vm
            AddHandler vm.Results.PropertyChanged, AddressOf ViewModelResults_PropertyChanged
            AddHandler vm.PropertyChanged, AddressOf ViewModel_PropertyChanged
            ' The container is empty only after the Clear in the new-screen branch. A reused
            ' screen is already its child.
            If grdContainer.Children.Count = 0 Then grdContainer.Children.Add(_DetailScreen)
        End If
    End Sub
    ''' <summary>
    ''' Arms the type filter that DisplayDetail checks.
    ''' </summary>
    Public Sub ExpectFrameType(ByVal ExpectedFrameType As DataPresentationTypes)
        _expectedFrameType = ExpectedFrameType
    End Sub
    ''' <summary>
    ''' Unknown types get a fixed "Unknown list" caption.
    ''' </summary>
    Private Shared Function GetBlankCaption(ByVal DetailType As DataPresentationTypes) As String
        Select Case DetailType
            Case DataPresentationTypes.Activity : Return ActivityListViewModel.BlankCaption
            Case DataPresentationTypes.Customer : Return CustomerListViewModel.BlankCaption
            Case DataPresentationTypes.Order : Return OrderListViewModel.BlankCaption
            Case DataPresentationTypes.PO : Return POListViewModel.BlankCaption
            Case DataPresentationTypes.Product : Return ProductListViewModel.BlankCaption
            Case DataPresentationTypes.Transaction : Return TransactionListViewModel.BlankCaption
            Case DataPresentationTypes.Vendor : Return VendorListViewModel.BlankCaption
            Case DataPresentationTypes.POInvoice : Return POInvoiceListViewModel.BlankCaption
            Case DataPresentationTypes.Invoice : Return InvoiceListViewModel.BlankCaption
            Case Else
                Return "Unknown list"
        End Select
    End Function
    ''' <summary>
    ''' Returns -1 when no screen has been created.
    ''' </summary>
    Public ReadOnly Property FrameType As DataPresentationTypes
        Get
            Return _CurFrameType
        End Get
    End Property

    ''' <summary>
    ''' Only Caption and IsFaulted changes are acted on. A fault is raised only when IsFaulted
    ''' becomes true.
    ''' </summary>
    Private Sub ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim curModel = DirectCast(sender, DetailViewModel)
        Select Case e.PropertyName
            Case "Caption"
                PresentationCommands.SetCaption.Execute(curModel.Caption, Me)
            Case "IsFaulted"
                If curModel.IsFaulted Then
                    RaiseEvent Exception(curModel.Exception)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Three filters apply in turn: the results must be faulted, the notification must be for
    ''' IsFaulted, and the exception must count as a real SQL exception. A single wrapped exception
    ''' is unwrapped before raising. Otherwise the whole aggregate is passed on.
    ''' </summary>
    Private Sub ViewModelResults_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Dim R = DirectCast(sender, NotifyTaskCompletion(Of System.Data.DataSet))
        If Not R.IsFaulted Then Return
        If e.PropertyName <> "IsFaulted" Then Exit Sub
        If Not ListViewModel.IsRealSqlException(R.Exception) Then Return
        Dim realEx = R.Exception
        If realEx.InnerExceptions.Count = 1 Then
            RaiseEvent Exception(realEx.InnerException)
        Else
            RaiseEvent Exception(realEx)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until a screen has been created.
    ''' </summary>
    Public Sub Reload()
        If _DetailScreen Is Nothing Then Return
        DirectCast(_DetailScreen, IDetailScreen).Reload()
    End Sub

    Private Sub DataPresentationDetail_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        SaveSidebarState()
    End Sub
    ''' <summary>
    ''' Writes only when a screen of a known type exists, so nothing is stored before the first
    ''' load.
    ''' </summary>
    Private Sub SaveSidebarState()
        If _CurFrameType <> -1 AndAlso _DetailScreen IsNot Nothing Then
            User.SetOption(String.Format("RightSidebarCollapsed_{0}", _CurFrameType), Me.RightSidebarCollapsed)
        End If
    End Sub
    ''' <summary>
    ''' Two-way by default, so a plain binding writes changes back to the source.
    ''' </summary>
    Public Shared ReadOnly Property UserProperty As DependencyProperty = DependencyProperty.Register("User", GetType(IUser), GetType(DataPresentationDetail), New FrameworkPropertyMetadata With {.BindsTwoWayByDefault = True})
    Public Property User As IUser
        Get
            Return GetValue(UserProperty)
        End Get
        Set(value As IUser)
            SetValue(UserProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False. It is two-way, so the value restored in DisplayDetail reaches the bound
    ''' sidebar.
    ''' </summary>
    Public Shared ReadOnly Property RightSidebarCollapsedProperty As DependencyProperty = DependencyProperty.Register("RightSidebarCollapsed", GetType(Boolean), GetType(DataPresentationDetail), New FrameworkPropertyMetadata(False) With {.BindsTwoWayByDefault = True})
    Public Property RightSidebarCollapsed As Boolean
        Get
            Return GetValue(RightSidebarCollapsedProperty)
        End Get
        Set(value As Boolean)
            SetValue(RightSidebarCollapsedProperty, value)
        End Set
    End Property
End Class
