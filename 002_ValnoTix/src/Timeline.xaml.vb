' Search text changes start a 200 ms DispatcherTimer, and each tick stops the timer and asks the
' DataContext, as an ITimelineViewModel, to query the timeline. This keeps queries to timer ticks
' rather than one per keystroke. Filter combo changes update the checked type on the
' DetailViewModel, then rebuild the ID filter from the selected types. They then start the same
' timer, so filter and search changes reach the query the same way.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports System.ComponentModel

Public Class Timeline

    Public Shared ReadOnly Property ItemTemplateSelectorProperty As DependencyProperty = DependencyProperty.Register("ItemTemplateSelector", GetType(DataTemplateSelector), GetType(Timeline), New FrameworkPropertyMetadata())

    Public Property ItemTemplateSelector As DataTemplateSelector
        Get
            Return GetValue(ItemTemplateSelectorProperty)
        End Get
        Set(value As DataTemplateSelector)
            SetValue(ItemTemplateSelectorProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Disabled, so horizontal scrolling is off unless a binding or setter changes it.
    ''' </summary>
    Public Shared ReadOnly Property HorizontalScrollbarVisibilityProperty As DependencyProperty = DependencyProperty.Register("HorizontalScrollbarVisibility", GetType(ScrollBarVisibility), GetType(Timeline), New FrameworkPropertyMetadata(ScrollBarVisibility.Disabled))

    Public Property HorizontalScrollbarVisibility As ScrollBarVisibility
        Get
            Return GetValue(HorizontalScrollbarVisibilityProperty)
        End Get
        Set(value As ScrollBarVisibility)
            SetValue(HorizontalScrollbarVisibilityProperty, value)
        End Set
    End Property

    Private WithEvents _LookForTimer As DispatcherTimer

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _LookForTimer = New DispatcherTimer()
        ' TimeSpan arguments are days, hours, minutes, seconds and milliseconds, so the interval
        ' is 200 ms.
        _LookForTimer.Interval = New TimeSpan(0, 0, 0, 0, 200)
    End Sub

    Private Sub LookFor_TextChanged(sender As Object, e As TextChangedEventArgs)
        _LookForTimer.Start()
    End Sub

    Private Sub LookForTimer_Tick(sender As Object, e As EventArgs) Handles _LookForTimer.Tick
        ' Stopping first makes each Start produce one tick and one query.
        _LookForTimer.Stop()
        CType(DataContext, ITimelineViewModel).QueryTimeline()
    End Sub

    Private Sub FilterCombo_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Implicit conversion, so the DataContext must be a DetailViewModel here and also an
        ' ITimelineViewModel below.
        Dim Model As DetailViewModel = DataContext
        Dim sList As TimelineTypeList = DirectCast(sender, ComboWithCheckboxes).ItemsSource
        ' Only the first added item is handled, and a removed item is handled only when nothing
        ' was added.
        If e.AddedItems.Count > 0 Then
            Dim Item As TimelineType = DirectCast(e.AddedItems(0), ComboBoxItem).Content
            Model.TimelineTypeChecked(sList, Item)
        ElseIf e.RemovedItems.Count > 0 Then
            Dim Item As TimelineType = DirectCast(e.RemovedItems(0), ComboBoxItem).Content
            Model.TimelineTypeUnchecked(sList, Item)
        End If
        ' Built after the model call, so the ID list already reflects the item just checked or
        ' unchecked.
        CType(DataContext, ITimelineViewModel).TimelineTypeFilter = (From t In sList Where t.IsSelected Select t.ID).ToList
        _LookForTimer.Start()
    End Sub

End Class
