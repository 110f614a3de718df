#Region "Imports directives"
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
#End Region

''' <summary>
''' Hosts a list and a detail pane. FrameType picks which list view model drives the list, and each
''' list type's selected row is kept across switches.
''' </summary>
Public Class DataPresentationFrame
	Inherits UserControl

#Region "Fields"
	''' <summary>
	''' One slot per DataPresentationTypes value, indexed by the enum's integer value. A list type's
	''' last selected index is kept here while another type is shown.
	''' </summary>
	Private _selectedIndex() As Integer

#Region "Events"
	Public Event Exception(ByVal ex As System.Exception)
#End Region

#End Region

#Region "Properties"

	''' <summary>
	''' The default of -1 is not a list type, so the first assignment of any real type, including 0,
	''' still raises FrameTypeChanged.
	''' </summary>
	Shared ReadOnly Property FrameTypeProperty As DependencyProperty = DependencyProperty.Register("FrameType", GetType(DataPresentationTypes), GetType(DataPresentationFrame),
																	New FrameworkPropertyMetadata(CType(-1, DataPresentationTypes), AddressOf FrameTypeChanged) With {.BindsTwoWayByDefault = True})

	Public Property FrameType As DataPresentationTypes
		Get
			Return GetValue(FrameTypeProperty)
		End Get
		Set(value As DataPresentationTypes)
			SetValue(FrameTypeProperty, value)
		End Set
	End Property

	''' <summary>
	''' Collapsing clears the list/detail binding. Expanding does not restore it; the next list
	''' selection change does.
	''' </summary>
	Shared ReadOnly Property ListCollapsedProperty As DependencyProperty = DependencyProperty.Register("ListCollapsed", GetType(Boolean), GetType(DataPresentationFrame),
																	 New FrameworkPropertyMetadata(False, AddressOf ListCollapsedChanged) With {.BindsTwoWayByDefault = True})

	Public Property ListCollapsed As Boolean
		Get
			Return GetValue(ListCollapsedProperty)
		End Get
		Set(value As Boolean)
			SetValue(ListCollapsedProperty, value)
		End Set
	End Property

	Shared ReadOnly Property DetailItemProperty As DependencyProperty = DependencyProperty.Register("DetailItem", GetType(Object), GetType(DataPresentationFrame),
																	New FrameworkPropertyMetadata(Nothing) With {.BindsTwoWayByDefault = True})

	Public Property DetailItem As Object
		Get
			Return GetValue(DetailItemProperty)
		End Get
		Set(value As Object)
			SetValue(DetailItemProperty, value)
		End Set
	End Property

	Shared ReadOnly Property UserProperty As DependencyProperty = DependencyProperty.Register("User", GetType(IUser), GetType(DataPresentationFrame),
																	New FrameworkPropertyMetadata() With {.BindsTwoWayByDefault = True})

	Public Property User As IUser
		Get
			Return GetValue(UserProperty)
		End Get
		Set(value As IUser)
			SetValue(UserProperty, value)
		End Set
	End Property


	Shared ReadOnly Property SkinBackgroundColorProperty As DependencyProperty = DependencyProperty.Register("SkinBackgroundColor", GetType(Color), GetType(DataPresentationFrame),
																		new FrameworkPropertyMetadata(Colors.Transparent,AddressOf SkinBackgroundColorChanged))

	Public Property SkinBackgroundColor As Color
		Get
			Return GetValue(SkinBackgroundColorProperty)
		End Get
		Set(value As Color)
			SetValue(SkinBackgroundColorProperty, value)
		End Set
	End Property


	Shared ReadOnly Property SkinForegroundColorProperty As DependencyProperty = DependencyProperty.Register("SkinForegroundColor", GetType(Color), GetType(DataPresentationFrame),
																		new FrameworkPropertyMetadata(Colors.Transparent,AddressOf SkinForegroundColorChanged))

	Public Property SkinForegroundColor As Color
		Get
			Return GetValue(SkinForegroundColorProperty)
		End Get
		Set(value As Color)
			SetValue(SkinForegroundColorProperty, value)
		End Set
	End Property

	Shared ReadOnly Property FilterExpressionProperty As DependencyProperty = DependencyProperty.Register("FilterExpression", GetType(IAdhocFilter), GetType(DataPresentationFrame),
																	New FrameworkPropertyMetadata(Nothing) With {.BindsTwoWayByDefault = True})

	Public Property FilterExpression As IAdhocFilter
		Get
			Return GetValue(FilterExpressionProperty)
		End Get
		Set(value As IAdhocFilter)
			SetValue(FilterExpressionProperty, value)
		End Set
	End Property

	Shared ReadOnly Property SelectedFilterProperty As DependencyProperty = DependencyProperty.Register("SelectedFilter", GetType(FilterDefinition), GetType(DataPresentationFrame),
																										New FrameworkPropertyMetadata(Nothing))

	Public Property SelectedFilter As FilterDefinition
		Get
			Return GetValue(SelectedFilterProperty)
		End Get
		Set(value As FilterDefinition)
			SetValue(SelectedFilterProperty,value)
		End Set
	End Property

#End Region


#Region " Constructors "
	''' <summary>
	''' Initializes a new instance of the <see cref="DataPresentationFrame" /> class.
	''' </summary>
	''' <param name="User">The user.</param>
	Public Sub New(ByVal User As IUser)

		PresentationResources.AddToApplication()
		Me.InitializeComponent()
		Me.User = User
		' The bound is the highest enum value, so the array holds max+1 slots (largest value 8
		' gives slots 0 through 8). It must exist before FrameType first changes, because
		' FrameTypeChanged writes into it.
		ReDim _selectedIndex(CInt([Enum].GetValues(GetType(DataPresentationTypes)).Cast(Of Integer)().Max()))

		' Runs after InitializeComponent, since Detail has to exist before a binding can be set on
		' it.
		SetListDetailBinding()

		AddHandler List.lbList.SelectionChanged, AddressOf List_SelectionChanged
	End Sub

	''' <summary>
	''' Handles the Loaded event of the DataPresentationFrame control.
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
	Private Sub DataPresentationFrame_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded

		Me.Focus()
	End Sub

#End Region

#Region "Routines"

	''' <summary>
	''' Reloads this instance.
	''' </summary>
	Public Sub Reload()

		Me.List.Reload()
		Me.Detail.Reload()
	End Sub

	''' <summary>
	''' Handles the SelectionChanged event of the List control.
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">The <see cref="SelectionChangedEventArgs" /> instance containing the event data.</param>
	Private Sub List_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)

		'tie the list's selected item to the detail dataitem
		If Not ListCollapsed Then
			' This only re-creates the binding if it was cleared. SetListDetailBinding leaves an
			' existing multibinding alone.
			SetListDetailBinding()
		End If
	End Sub

	''' <summary>
	''' Synchronizes the filter combo.
	''' </summary>
	Public Sub SyncFilterCombo()

		List.SyncFilterCombo()
	End Sub

	''' <summary>
	''' Refreshes the filter list.
	''' </summary>
	Public Sub RefreshFilterList()

		' DirectCast passes Nothing through, so with no list type chosen this does nothing. Any
		' other DataContext type throws here.
		Dim tVM As ListViewModel = DirectCast(List.DataContext, ListViewModel)
		If tVM IsNot Nothing Then tVM.GetSavedFilters() 'if the view is dataContextChanged, this bind is broken.  
	End Sub

	''' <summary>
	''' Handles the PropertyChanged event of the ViewModel control.
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">The <see cref="PropertyChangedEventArgs"/> instance containing the event data.</param>
	Private Sub ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)

		' Only ListViewModel instances are subscribed to this handler, in FrameTypeChanged.
		Dim tVM As ListViewModel = sender

		If e.PropertyName = "IsFaulted" Then
			RaiseEvent Exception(tVM.Exception)
		ElseIf e.PropertyName = "FilterExpression" Then
			' This compares references, so the frame only takes the view model's filter when it is
			' a different object.
			If tVM.FilterExpression IsNot Me.FilterExpression Then Me.FilterExpression = tVM.FilterExpression
		End If
	End Sub


#End Region

#Region "list/detail binding"
	Public Sub SetListDetailBinding()

		'only tie the detail item's DataContext to the List's selected item if we aren't 'drilling down' to a detail
		If BindingOperations.GetMultiBindingExpression(Detail, DataPresentationDetail.DisplayItemProperty) Is Nothing Then
			' The converter packs FrameType and DetailItem into one Tuple so the detail pane gets
			' both in a single value. FindAncestor level 1 resolves to this frame from inside
			' Detail.
			Dim tBinding As New MultiBinding With {.Converter = New DisplayItemConverter}
			tBinding.Bindings.Add(New Binding("FrameType") With {.RelativeSource = New RelativeSource(RelativeSourceMode.FindAncestor, GetType(DataPresentationFrame), 1)})
			tBinding.Bindings.Add(New Binding("DetailItem") With {.RelativeSource = New RelativeSource(RelativeSourceMode.FindAncestor, GetType(DataPresentationFrame), 1)})
			Detail.SetBinding(DataPresentationDetail.DisplayItemProperty, tBinding)
		End If
	End Sub

	''' <summary>
	''' when the control is hidden, we don't need to update the detail pane (and may deny the update)
	''' </summary>
	Private Shared Sub ListCollapsedChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

		DirectCast(d, DataPresentationFrame).ListCollapsedChanged(CBool(e.NewValue))
	End Sub

	Private Sub ListCollapsedChanged(IsCollapsed As Boolean)

		' Only collapsing acts here; expanding waits for the next selection change to rebind.
		If IsCollapsed Then ClearListDetailBinding()
	End Sub

	Public Sub ClearListDetailBinding()

		' Once cleared, SetListDetailBinding builds a fresh multibinding the next time it runs.
		BindingOperations.ClearBinding(Detail, DataPresentationDetail.DisplayItemProperty)
	End Sub

#End Region


#Region "FrameTypeChanged"

	''' <summary>
	''' Handles the FrameType changing from one thing to another
	''' </summary>
	Private Shared Sub FrameTypeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

		DirectCast(d, DataPresentationFrame).FrameTypeChanged(DirectCast(e.OldValue, DataPresentationTypes), DirectCast(e.NewValue, DataPresentationTypes))
	End Sub

	Private Sub FrameTypeChanged(ByVal OldValue As DataPresentationTypes, ByVal NewValue As DataPresentationTypes)

		' The detail pane is told about the new type before the list's DataContext changes.
		Detail.ExpectFrameType(NewValue)

		Dim vm As ListViewModel

		'shelve the current selected index so we can retain it like we never left (-1 isn't a valid option)
		If CInt(OldValue) >= 0 Then _selectedIndex(OldValue) = List.SelectedIndex


		'setup the new top-level presentation from scratch (for use when a menu item is clicked)
		Select Case NewValue
			Case DataPresentationTypes.CustomerList
				vm = New CustomerListViewModel(Me.User)
			Case DataPresentationTypes.OrderList
				vm = New OrderListViewModel(Me.User)
			Case DataPresentationTypes.ProductList
				vm = New ProductListViewModel(Me.User)
			Case DataPresentationTypes.TransactionList
				vm = New TransactionListViewModel(Me.User)
			Case DataPresentationTypes.VendorList
				vm = New VendorListViewModel(Me.User)
			Case DataPresentationTypes.POList
				vm = New POListViewModel(Me.User)
			Case DataPresentationTypes.ActivityList
				vm = New ActivityListViewModel(Me.User)
			Case DataPresentationTypes.InvoiceList
				vm = New InvoiceListViewModel(Me.User)
			Case DataPresentationTypes.POInvoiceList
				vm = New POInvoiceListViewModel(Me.User)
			' Any other value, including the -1 default, leaves the list with no DataContext and
			' skips the filter and query setup below.
			Case Else
				vm = Nothing
		End Select
		
		' This is set before the saved index is restored, so the index applies to the new list.
		Me.List.DataContext = vm

		If vm IsNot Nothing Then
			'Setup the viewmode for the data view
			'handle the filter clauses

			'Make sure that the viewmodel is aware of all filters that are to be applied to it.
			AddHandler vm.PropertyChanged, AddressOf ViewModel_PropertyChanged
			' A type not shown before gets 0 from the array's default, which selects the first
			' row.
			Me.List.SelectedIndex = Me._selectedIndex(NewValue)

			' The option key uses the enum name, e.g. "PresentationFilter_OrderList". Only Nothing
			' falls back to the default, so a saved empty string is kept as the filter.
			Dim tString As String = Me.User.GetOptionStr(String.Format("PresentationFilter_{0}", NewValue))
			If tString Is Nothing Then tString = vm.DefaultFilterExpression

			Dim tFilter As New AdhocFilter With {.AsString = tString}
			FilterExpression = tFilter

			' Turned on only after the handler, the selection and the filter are in place.
			vm.AutoQueryData = True
		End If
	End Sub

#End Region

#Region "skin color changed"
	Private Shared Sub SkinBackgroundColorChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

		Dim tDPF As DataPresentationFrame = d
		Dim tBrush As SolidColorBrush = New SolidColorBrush(e.NewValue)

		' TryFindResource also searches ancestors and application resources. The indexer adds the
		' key locally when it is absent, so a match found elsewhere still ends as a local
		' override.
		If tDPF.TryFindResource("SkinBackgroundColor") IsNot Nothing Then
			tDPF.Resources("SkinBackgroundColor") = tBrush
		Else
			tDPF.Resources.Add("SkinBackgroundColor", tBrush)
		End If
	End Sub

	Private Shared Sub SkinForegroundColorChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

		Dim tDPF As DataPresentationFrame = d
		Dim tBrush As SolidColorBrush = New SolidColorBrush(e.NewValue)

		If tDPF.TryFindResource("SkinForegroundColor") IsNot Nothing Then
			tDPF.Resources("SkinForegroundColor") = tBrush
		Else
			tDPF.Resources.Add("SkinForegroundColor", tBrush)
		End If
	End Sub
#End Region

End Class
