' A drop-down of checkboxes that reports each checkbox click through a bubbling routed
' SelectionChanged event and keeps a summary string in Text. CheckBox_Click puts the clicked
' checkbox's Tag into either the added or the removed list, raises the event, then calls SetText.
' SetText is also run whenever ItemsSource changes. It takes ItemsSource's ToString, falling back
' to DefaultText when the source is Nothing or that string is empty.
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class ComboWithCheckboxes
    Inherits UserControl

    ''' <summary>
    ''' Registered with the Bubble strategy, so ancestor elements can handle SelectionChanged as
    ''' well as direct subscribers.
    ''' </summary>
    Public Shared ReadOnly SelectionChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectionChanged", RoutingStrategy.Bubble,
        GetType(SelectionChangedEventHandler), GetType(ComboWithCheckboxes))

    Public Custom Event SelectionChanged As SelectionChangedEventHandler
        AddHandler(ByVal value As SelectionChangedEventHandler)
            Me.AddHandler(SelectionChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As SelectionChangedEventHandler)
            Me.RemoveHandler(SelectionChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
            ' The sender argument is ignored; the routed source and the added and removed lists
            ' travel in the args alone.
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
       DependencyProperty.Register("ItemsSource", GetType(Object), GetType(ComboWithCheckboxes),
           New UIPropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf ItemsSourceChanged)))

    ''' <summary>
    ''' Every change of ItemsSource, including to Nothing, recomputes Text.
    ''' </summary>
    Private Shared Sub ItemsSourceChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        DirectCast(d, ComboWithCheckboxes).SetText()
    End Sub

    ''' <summary>
    ''' Text has no change callback; it is written by SetText rather than derived when read.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty =
       DependencyProperty.Register("Text", GetType(String), GetType(ComboWithCheckboxes),
           New UIPropertyMetadata(String.Empty))

    Public Shared ReadOnly DefaultTextProperty As DependencyProperty =
      DependencyProperty.Register("DefaultText", GetType(String), GetType(ComboWithCheckboxes),
          New UIPropertyMetadata(String.Empty))

    Public Property ItemsSource() As Object
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(ByVal value As Object)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Public Property Text() As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(ByVal value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Used by SetText only when ItemsSource is Nothing or its string form is empty; setting
    ''' DefaultText alone does not refresh Text.
    ''' </summary>
    Public Property DefaultText() As String
        Get
            Return GetValue(DefaultTextProperty)
        End Get
        Set(ByVal value As String)
            SetValue(DefaultTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The checkbox has been clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CheckBox_Click(sender As Object, e As RoutedEventArgs)
        ' The checkbox's Tag is the value reported in the event's item lists.
        Dim Checkbox As CheckBox = DirectCast(sender, CheckBox)
        Dim RemovedItems As New List(Of Object)
        Dim AddedItems As New List(Of Object)

        ' A null IsChecked counts as unchecked, so an indeterminate box places its Tag in
        ' RemovedItems.
        If Checkbox.IsChecked.GetValueOrDefault Then
            AddedItems.Add(Checkbox.Tag)
        Else
            RemovedItems.Add(Checkbox.Tag)
        End If

        ' Always raise our SelectionChanged - forcing an update of the selected IDs.
        Me.RaiseEvent(New SelectionChangedEventArgs(SelectionChangedEvent, RemovedItems, AddedItems))

        ' Update the selected text.
        SetText()
    End Sub

    ''' <summary>
    ''' Sets the text for the combobox that holds all the checkboxes.  This shows a list of checked items
    ''' or some default text if nothing is checked.
    ''' </summary>
    Private Sub SetText()
        ' Set the text
        Me.Text = If(Me.ItemsSource Is Nothing, Me.DefaultText, Me.ItemsSource.ToString())
        ' If no items are checked, set the default text
        If String.IsNullOrEmpty(Me.Text) Then Me.Text = Me.DefaultText
    End Sub

End Class
