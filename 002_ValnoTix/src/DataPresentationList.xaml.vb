' Code-behind for a WPF list control that drives a ListViewModel held in its DataContext, together
' with the converters and template selector its markup uses. Text typed in the filter box reaches
' the model's FilterString only when a 200 ms DispatcherTimer ticks. A filter picked in the combo
' becomes FilterExpression, whose change callback passes it to the model and saves its string
' through User.SetOption under a key built from FrameType. The combo's last item acts as the
' custom-filter entry, and SyncFilterCombo re-selects the entry matching the current expression
' whenever the combo's items are reset.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Globalization
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation

Public Class DataPresentationList

    ''' <summary>
    ''' Debounce timer for the filter text box. Its Tick handler stops it so that it fires once per
    ''' Start instead of repeating.
    ''' </summary>
    Private FilterTimer As System.Windows.Threading.DispatcherTimer

    Public Sub New()
        InitializeComponent()
        ' TimeSpan(days, hours, minutes, seconds, milliseconds) gives an interval of 200 ms.
        FilterTimer = New System.Windows.Threading.DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 200)}
        AddHandler FilterTimer.Tick, AddressOf FilterTimer_Tick
    End Sub

    ''' <summary>
    ''' Defaults to NotSet, and while it stays NotSet, filter changes are not saved to the user's
    ''' options.
    ''' </summary>
    Public Shared ReadOnly Property FrameTypeProperty As DependencyProperty = DependencyProperty.Register("FrameType", GetType(DataPresentationTypes), GetType(DataPresentationList),
                                                                                                              New FrameworkPropertyMetadata(DataPresentationTypes.NotSet) With {.BindsTwoWayByDefault = True})
    Public Property FrameType As DataPresentationTypes
        Get
            Return GetValue(FrameTypeProperty)
        End Get
        Set(ByVal value As DataPresentationTypes)
            SetValue(FrameTypeProperty, value)
        End Set
    End Property

    Public Shared ReadOnly Property UserProperty As DependencyProperty = DependencyProperty.Register("User", GetType(IUser), GetType(DataPresentationList),
                                                                                                              New FrameworkPropertyMetadata With {.BindsTwoWayByDefault = True})
    Public Property User As IUser
        Get
            Return GetValue(UserProperty)
        End Get
        Set(ByVal value As IUser)
            SetValue(UserProperty, value)
        End Set
    End Property


    Public Shared ReadOnly Property SelectedValueProperty As DependencyProperty = DependencyProperty.Register("SelectedValue", GetType(Object), GetType(DataPresentationList),
                                                                                                              New FrameworkPropertyMetadata(Nothing) With {.BindsTwoWayByDefault = True})
    Public Property SelectedValue As Object
        Get
            Return GetValue(SelectedValueProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(SelectedValueProperty, value)
        End Set
    End Property


    Public Shared ReadOnly Property SelectedIndexProperty As DependencyProperty = DependencyProperty.Register("SelectedIndex", GetType(Integer), GetType(DataPresentationList),
                                                                                                              New FrameworkPropertyMetadata(Nothing) With {.BindsTwoWayByDefault = True})
    Public Property SelectedIndex As Integer
        Get
            Return GetValue(SelectedIndexProperty)
        End Get
        Set(ByVal value As Integer)
            SetValue(SelectedIndexProperty, value)
        End Set
    End Property


    Public Shared ReadOnly Property FilterExpressionProperty As DependencyProperty = DependencyProperty.Register("FilterExpression", GetType(IAdhocFilter), GetType(DataPresentationList),
                                                                                                              New FrameworkPropertyMetadata(Nothing, AddressOf FilterExpressionChanged) With {.BindsTwoWayByDefault = True})
    ''' <summary>
    ''' Shared property callback that casts the owner and forwards the new value to the instance
    ''' overload.
    ''' </summary>
    Private Shared Sub FilterExpressionChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim PresentationList = DirectCast(d, DataPresentationList)
        PresentationList.FilterExpressionChanged(e.NewValue)
    End Sub

    ''' <summary>
    ''' DataContext must be a ListViewModel. When it is Nothing, the new filter reaches neither the
    ''' model nor the user options, although the property value itself still changes.
    ''' </summary>
    Private Sub FilterExpressionChanged(NewValue As Object)
        If DataContext Is Nothing Then Return

        Dim NewFilter = DirectCast(NewValue, IAdhocFilter)
        CType(DataContext, ListViewModel).FilterExpression = NewFilter

        ' The enum interpolates as its member name, so a FrameType member X gives the key
        ' "PresentationFilter_X". Clearing the filter stores Nothing. User must be set whenever
        ' FrameType is not NotSet.
        If FrameType <> DataPresentationTypes.NotSet Then User.SetOption($"PresentationFilter_{FrameType}", NewFilter?.AsString)

    End Sub

    Public Property FilterExpression As IAdhocFilter
        Get
            Return GetValue(FilterExpressionProperty)
        End Get
        Set(ByVal value As IAdhocFilter)
            SetValue(FilterExpressionProperty, value)
        End Set
    End Property

    Public Shared ReadOnly Property SelectedFilterProperty As DependencyProperty = DependencyProperty.Register("SelectedFilter", GetType(FilterDefinition), GetType(DataPresentationList),
                                                                                                         New FrameworkPropertyMetadata(Nothing))

    Public Property SelectedFilter As FilterDefinition
        Get
            Return GetValue(SelectedFilterProperty)
        End Get
        Set(ByVal value As FilterDefinition)
            SetValue(SelectedFilterProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A text change only starts the timer, so the model sees the text when the timer ticks, not on
    ''' every keystroke.
    ''' </summary>
    Private Sub Filter_Changed(sender As Object, e As TextChangedEventArgs)
        FilterTimer.Start()
    End Sub

    Private Sub FilterTimer_Tick(sender As Object, e As EventArgs)
        FilterTimer.Stop()
        ' The current box text is read at tick time, so the model receives the latest text, not
        ' the text of the keystroke that started the timer.
        CType(DataContext, ListViewModel).FilterString = txtFilterList.Text
    End Sub

    Public Sub Reload()
        CType(DataContext, ListViewModel).Reload()
    End Sub

    ''' <summary>
    ''' Re-selects the combo entry whose definition equals the current FilterExpression string. If
    ''' no entry matches, it falls back to the last, custom entry.
    ''' </summary>
    Friend Sub SyncFilterCombo()
        Dim itms = cmbFilters.Items
        ' A null expression is compared as an empty string.
        Dim CurrentFilterText = If(FilterExpression?.AsString, "")
        ' Detached so the programmatic selection below does not run CmbFilters_SelectionChanged,
        ' which would rebuild FilterExpression or open the custom filter command.
        RemoveHandler cmbFilters.SelectionChanged, AddressOf CmbFilters_SelectionChanged
        ' All items except the last are saved filters. Example: with items [A, B, Custom], only A
        ' and B are searched. With no items, Take(-1) yields an empty list and the selection
        ' becomes -1.
        Dim SavedFilters = itms.Cast(Of FilterDefinition).Take(itms.Count - 1).Select(Function(FilterItem) FilterItem.Definition).ToList()
        ' The comparison ignores case. Example: current "status=open" against saved [
        ' "Status=Open", "X" ] gives i = 0. No match gives i = -1, so the last index is selected.
        Dim i = SavedFilters.FindIndex(Function(FilterText) CurrentFilterText.Equals(FilterText, StringComparison.InvariantCultureIgnoreCase))
        If i > -1 Then
            cmbFilters.SelectedIndex = i
        Else
            cmbFilters.SelectedIndex = itms.Count - 1
        End If
        AddHandler cmbFilters.SelectionChanged, AddressOf CmbFilters_SelectionChanged
    End Sub

    ''' <summary>
    ''' Removing before adding keeps a single subscription if Loaded is raised more than once.
    ''' </summary>
    Private Sub CmbFilters_Loaded(sender As Object, e As RoutedEventArgs)
        RemoveHandler CType(cmbFilters.Items, Specialized.INotifyCollectionChanged).CollectionChanged, AddressOf CmbFilters_CollectionChanged
        AddHandler CType(cmbFilters.Items, Specialized.INotifyCollectionChanged).CollectionChanged, AddressOf CmbFilters_CollectionChanged
    End Sub

    Private Sub CmbFilters_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        ' Only a Reset of the item collection triggers a resync. Individual adds and removes do
        ' not.
        If e.Action = Specialized.NotifyCollectionChangedAction.Reset Then SyncFilterCombo()
    End Sub

    ''' <summary>
    ''' Handles user choices in the filter combo.
    ''' </summary>
    Private Sub CmbFilters_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim ListModel = CType(DataContext, ListViewModel)
        Dim CurrentFilter = CType(cmbFilters.SelectedItem, FilterDefinition)
        ' SelectedItem is Nothing when the selection is cleared, for example by index -1 in
        ' SyncFilterCombo.
        If CurrentFilter Is Nothing Then
            Return
        End If
        ' The custom entry opens the filter command with this control as its target. Any other
        ' entry wraps its stored definition in a new AdhocFilter. Assigning that to
        ' FilterExpression flows through FilterExpressionChanged to the model and the saved
        ' option.
        If CurrentFilter.GUID = FilterDefinition.CustomFilterGUID Then
            PresentationCommands.OpenFilter.Execute(Nothing, Me)
        Else
            FilterExpression = New AdhocFilter With {.AsString = CurrentFilter.Definition}
        End If
    End Sub

    ''' <summary>
    ''' SelectionChanged does not fire when the custom entry is already selected, so clicking it
    ''' again reopens the filter command from here.
    ''' </summary>
    Private Sub CustomFilterItem_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        If cmbFilters.SelectedIndex = cmbFilters.Items.Count - 1 Then PresentationCommands.OpenFilter.Execute(Nothing, Me)
    End Sub


    ''' <summary>
    ''' Lets Up and Down in the filter box move the list selection within bounds. Marking the key
    ''' handled keeps it from reaching the text box. Example: at index 0, Up is left unhandled.
    ''' </summary>
    Private Sub txtFilterList_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Up AndAlso lbList.SelectedIndex > 0 Then
            lbList.SelectedIndex -= 1
            e.Handled = True
        ElseIf e.Key = Input.Key.Down AndAlso lbList.SelectedIndex < lbList.Items.Count - 1 Then
            lbList.SelectedIndex += 1
            e.Handled = True
        End If
    End Sub
End Class

''' <summary>
''' Builds a tooltip listing matches in columns that are not shown on the item panel. values(0) maps
''' a column name to its text and match regions, values(1) is the list model, and the converter
''' parameter must be a Brush.
''' </summary>
Public Class MatchToolTipConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values.Length <> 2 OrElse values(0) Is Nothing OrElse values(1) Is Nothing OrElse Not TypeOf values(0) Is Dictionary(Of String, Tuple(Of String, List(Of TextRegion))) OrElse Not TypeOf values(1) Is ListViewModel OrElse TryCast(parameter, Brush) Is Nothing Then
            Return Nothing
        Else
            Dim Matches = CType(values(0), Dictionary(Of String, Tuple(Of String, List(Of TextRegion))))
            Dim ListModel = CType(values(1), ListViewModel)
            Dim txt As New TextBlock
            For Each match In Matches
                If Not ListModel.PanelColumns.Contains(match.Key) Then
                    ' Line breaks go only between entries, so the first entry has none before it.
                    If txt.Inlines.Count > 0 Then txt.Inlines.Add(New LineBreak())
                    txt.Inlines.Add(New Run(match.Key & ": "))
                    ListViewModel.HighlightMatches(txt.Inlines, match.Value.Item1, match.Value.Item2, CType(parameter, Media.Brush))
                End If
            Next
            ' Returning Nothing when no entry was added leaves the element without a tooltip
            ' instead of showing an empty one.
            Return If(txt.Inlines.Count > 0, txt, Nothing)
        End If
    End Function

    ''' <summary>
    ''' The binding is one-way only.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class

Public Class MatchHighlightConverter
    Implements IMultiValueConverter

    ''' <summary>
    ''' Produces the inlines for one panel cell. values are the item, a column index from 1 to 4 and
    ''' the list model, and the parameter is the highlight Brush. Matched text is highlighted,
    ''' otherwise the column value is formatted as plain text.
    ''' </summary>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values.Length <> 3 OrElse values(0) Is Nothing OrElse Not IsNumeric(values(1)) OrElse values(2) Is Nothing OrElse Not TypeOf values(0) Is ACCTivateApp.ACCTivate.DataPresentation.ListItem OrElse Not TypeOf values(2) Is ListViewModel OrElse TryCast(parameter, Brush) Is Nothing Then
            Return Nothing
        Else
            Dim item = CType(values(0), ACCTivateApp.ACCTivate.DataPresentation.ListItem)
            Dim iCol = CInt(values(1))
            Dim ListModel = CType(values(2), ListViewModel)
            Dim Matches = item.Matches
            Dim content As New ObjectModel.ObservableCollection(Of Inline)
            ' The column index selects the column name used to look up matches. It must be within
            ' the range of PanelColumns.
            Dim colName = ListModel.PanelColumns(iCol)
            ' Transparent marks "no status colour" and is compared by reference further down.
            Dim FG As SolidColorBrush = Brushes.Transparent
            ' Only column 4, LowerRight, is coloured, based on its status text and the model's
            ' type. Example: CustomerListViewModel with "Over Limit" gives red, and "Inactive"
            ' gives dark gray.
            If iCol = 4 Then
                Dim StatusCheck As String = Common.DefaultIfNull(item.LowerRight, "")

                If TypeOf ListModel Is CustomerListViewModel Then
                    Select Case StatusCheck
                        Case "Credit Hold", "Overdue", "Over Limit"
                            FG = Brushes.Red
                        Case "Inactive"
                            FG = Brushes.DarkGray
                    End Select

                ElseIf TypeOf ListModel Is ProductListViewModel Then
                    Select Case StatusCheck
                        Case "Inactive", "Discontinued"
                            FG = Brushes.DarkGray
                    End Select
                    'the rest are fine in the lower right column

                ElseIf TypeOf ListModel Is OrderListViewModel Then

                    Select Case StatusCheck
                        Case "Late"
                            FG = Brushes.Red
                    End Select

                ElseIf TypeOf ListModel Is POListViewModel Then

                    Select Case StatusCheck
                        Case "Overdue"
                            FG = Brushes.Red
                    End Select

                ElseIf TypeOf ListModel Is TransactionListViewModel Then

                    Select Case StatusCheck
                        Case "Voided"
                            FG = Brushes.Red
                        Case "Draft"
                            FG = Brushes.DarkGray
                    End Select

                ElseIf TypeOf ListModel Is VendorListViewModel Then

                    Select Case StatusCheck
                        Case "Inactive"
                            FG = Brushes.DarkGray
                    End Select


                ElseIf TypeOf ListModel Is ActivityListViewModel Then

                    Select Case StatusCheck
                        Case "Overdue"
                            FG = Brushes.Red
                    End Select

                End If
            End If
            ' If Matches is Nothing, the null-conditional yields Nothing, which If treats as
            ' False, so the plain-value path runs.
            If Matches?.ContainsKey(colName) Then

                ListViewModel.HighlightMatches(content, Matches(colName).Item1, Matches(colName).Item2, CType(parameter, Media.Brush))

            Else
                ' propVal stays Nothing for an index outside 1 to 4, which leads to returning an
                ' empty collection.
                Dim propVal As Object
                Select Case iCol
                    Case 1
                        propVal = item.UpperLeft
                    Case 2
                        propVal = item.UpperRight
                    Case 3
                        propVal = item.LowerLeft
                    Case 4
                        propVal = item.LowerRight
                End Select
                ' Empty or database-null values return no inlines, so no colour is applied to
                ' them.
                If propVal Is Nothing OrElse IsDBNull(propVal) Then Return content

                Dim s As String
                If TypeOf propVal Is String Then
                    s = propVal
                ElseIf TypeOf propVal Is Integer Then
                    s = CStr(propVal)
                ElseIf TypeOf propVal Is Decimal Then
                    s = DetailViewModel.DecimalToCurrencyString(propVal)
                ElseIf TypeOf propVal Is Date Then
                    s = CDate(propVal).ToShortDateString
                Else
                    s = propVal.ToString
                End If

                content.Add(New Run(s))

            End If
            ' The status colour is set on every inline, including highlighted runs.
            If FG IsNot Brushes.Transparent Then
                For Each contentInline In content
                    contentInline.Foreground = FG
                Next
            End If
            Return content
        End If
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class

''' <summary>
''' Two-way bridge between a filter object and its text form.
''' </summary>
<ValueConversion(GetType(IAdhocFilter), GetType(String))>
Public Class FilterExpressionToStringConverter
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' A null filter converts to Nothing.
        Return CType(value, IAdhocFilter)?.AsString
    End Function
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Each write-back creates a new AdhocFilter, even for an empty string.
        Return New AdhocFilter With {.AsString = CStr(value)}
    End Function
End Class

Public Class FilterComboTemplateSelector
    Inherits DataTemplateSelector

    ''' <summary>
    ''' A null item gets no template. The custom entry gets "FilterCustomItemTemplate" and every
    ''' other entry gets "FilterItemTemplate". Both are found with FindResource starting from the
    ''' container, which throws if the key cannot be resolved.
    ''' </summary>
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim element = DirectCast(container, FrameworkElement)
        Dim FilterItem = CType(item, FilterDefinition)
        If FilterItem Is Nothing Then
            Return Nothing
        Else
            Dim FilterItemKey = If(FilterItem.GUID = FilterDefinition.CustomFilterGUID, "FilterCustomItemTemplate", "FilterItemTemplate")
            Return CType(element.FindResource(FilterItemKey), DataTemplate)
        End If
    End Function
End Class
