' Lets a control's keyboard and mouse input bindings work from its outermost UserControl ancestor
' instead of only when the control itself has focus. Setting the attached property to True
' subscribes to Loaded and Unloaded. On Loaded, the element's bindings are copied onto the
' outermost UserControl in its logical tree and cleared from the element. On Unloaded, or when the
' property is set back to False, they are moved back. Two shared dictionaries keyed by the
' element's hash code remember the moved bindings and the element that received them, so later
' calls can undo the move.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class InputBindingBehavior
    ''' <summary>
    ''' Holds the top element found by the most recent Loaded call and is overwritten on every call.
    ''' </summary>
    Private Shared _TopElement As FrameworkElement
    Public Shared ReadOnly Property PropagateInputBindingsToWindowProperty As DependencyProperty = DependencyProperty.RegisterAttached("PropagateInputBindingsToWindow", GetType(Boolean), GetType(InputBindingBehavior), New PropertyMetadata(False, AddressOf OnPropagateInputBindingsToWindowChanged))

    ''' <summary>
    ''' Weak references let tracked elements be garbage collected. Once the element's own collection
    ''' is cleared, this list is the only record of its bindings.
    ''' </summary>
    Shared ReadOnly trackedFrameWorkElementsToBindings As New Dictionary(Of Integer, Tuple(Of WeakReference(Of FrameworkElement), List(Of InputBinding)))

    ''' <summary>
    ''' The top element each tracked element's bindings were moved to, keyed the same way.
    ''' </summary>
    Shared ReadOnly trackedTopElements As New Dictionary(Of Integer, WeakReference(Of FrameworkElement))

    Public Shared Function GetPropagateInputBindingsToWindow(obj As FrameworkElement) As Boolean
        Return obj.GetValue(PropagateInputBindingsToWindowProperty)
    End Function

    Public Shared Sub SetPropagateInputBindingsToWindow(obj As FrameworkElement, value As Boolean)
        obj.SetValue(PropagateInputBindingsToWindowProperty, value)
    End Sub

    Private Shared Sub OnPropagateInputBindingsToWindowChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim frameworkElement = CType(d, FrameworkElement)

        ' Removing first means setting True twice still leaves a single subscription to each
        ' event.
        RemoveHandler frameworkElement.Loaded, AddressOf FrameworkElement_Loaded
        RemoveHandler frameworkElement.Unloaded, AddressOf FrameworkElement_Unloaded
        If CBool(e.NewValue) Then
            AddHandler frameworkElement.Loaded, AddressOf FrameworkElement_Loaded
            AddHandler frameworkElement.Unloaded, AddressOf FrameworkElement_Unloaded
        Else
            ' Switching the property off restores the bindings at once. The handler never reads
            ' its event args, so passing Nothing is fine.
            FrameworkElement_Unloaded(frameworkElement, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Keeps overwriting the match while walking up to the logical root, so the outermost
    ''' UserControl wins. Returns Nothing if there is none.
    ''' </summary>
    Private Shared Function GetTopUserControl(Element As FrameworkElement) As UserControl
        Dim userControl As UserControl = Nothing
        Dim parent As DependencyObject = Element

        Do Until parent Is Nothing
            If TypeOf parent Is UserControl Then
                userControl = parent
            End If

            parent = LogicalTreeHelper.GetParent(parent)
        Loop

        Return userControl
    End Function
    Private Shared Sub FrameworkElement_Loaded(sender As Object, e As RoutedEventArgs)
        Dim frameworkElement = CType(sender, FrameworkElement)
        _TopElement = GetTopUserControl(frameworkElement)

        ' With no UserControl ancestor, nothing is tracked and the element keeps its own bindings.
        If _TopElement Is Nothing Then
            Return
        End If

        Dim inputBindings As Tuple(Of WeakReference(Of FrameworkElement), List(Of InputBinding)) = Nothing
        ' A second Loaded without an Unloaded in between must reuse the stored list, because the
        ' element's collection is already empty. For example, bindings A and B are captured on the
        ' first load, and on the next load the stored list still holds A and B to re-add.
        If Not trackedFrameWorkElementsToBindings.TryGetValue(frameworkElement.GetHashCode(), inputBindings) Then
            inputBindings = Tuple.Create(New WeakReference(Of FrameworkElement)(frameworkElement), frameworkElement.InputBindings.Cast(Of InputBinding).ToList())
            trackedFrameWorkElementsToBindings.Add(frameworkElement.GetHashCode(), inputBindings)
        End If

        For Each binding In inputBindings.Item2
            _TopElement.InputBindings.Add(binding)
        Next
        trackedTopElements(frameworkElement.GetHashCode()) = New WeakReference(Of FrameworkElement)(_TopElement)

        frameworkElement.InputBindings.Clear()
    End Sub

    Private Shared Sub FrameworkElement_Unloaded(sender As Object, e As RoutedEventArgs)
        Dim frameworkElement = CType(sender, FrameworkElement)
        Dim frameworkElementHash = frameworkElement.GetHashCode()
        Dim inputBindings As Tuple(Of WeakReference(Of FrameworkElement), List(Of InputBinding)) = Nothing

        If Not trackedFrameWorkElementsToBindings.TryGetValue(frameworkElementHash, inputBindings) Then Return

        Dim topElementReference As WeakReference(Of FrameworkElement) = Nothing
        Dim topElement As FrameworkElement = Nothing
        ' If no top element was recorded, or it has been collected, topElement stays Nothing and
        ' the bindings are only restored to the element.
        If trackedTopElements.TryGetValue(frameworkElementHash, topElementReference) Then topElementReference.TryGetTarget(topElement)

        For Each binding In inputBindings.Item2
            frameworkElement.InputBindings.Add(binding)
            If topElement IsNot Nothing Then topElement.InputBindings.Remove(binding)
        Next

        ' Once the bindings are back on the element, its tracking is dropped. The sweep then
        ' handles other elements that were collected without ever unloading.
        inputBindings.Item2.Clear()
        trackedFrameWorkElementsToBindings.Remove(frameworkElementHash)
        trackedTopElements.Remove(frameworkElementHash)
        CleanupBindingsDictionary(topElement, trackedFrameWorkElementsToBindings)
    End Sub

    Private Shared Sub CleanupBindingsDictionary(TopElement As FrameworkElement, bindingsDictionary As Dictionary(Of Integer, Tuple(Of WeakReference(Of FrameworkElement), List(Of InputBinding))))
        ' Iterates over a snapshot of the keys because entries are removed inside the loop.
        For Each key In bindingsDictionary.Keys.ToList()
            Dim frameworkElementWithBindings As Tuple(Of WeakReference(Of FrameworkElement), List(Of InputBinding)) = Nothing
            Dim frameworkElement As FrameworkElement = Nothing


            If bindingsDictionary.TryGetValue(key, frameworkElementWithBindings) Then
                If Not frameworkElementWithBindings.Item1.TryGetTarget(frameworkElement) Then
                    Debug.WriteLine("InputBindingBehavior: FrameWorkElement {0} never unloaded, but was GCed; cleaning up leftover KeyBindings", key)

                    Dim ownTopReference As WeakReference(Of FrameworkElement) = Nothing
                    Dim ownTop As FrameworkElement = Nothing
                    ' Uses the recorded top element when one exists, otherwise the one passed in.
                    ' A recorded but collected target leaves ownTop as Nothing, so no removal
                    ' happens.
                    If trackedTopElements.TryGetValue(key, ownTopReference) Then ownTopReference.TryGetTarget(ownTop) Else ownTop = TopElement

                    For Each binding In frameworkElementWithBindings.Item2
                        If ownTop IsNot Nothing Then ownTop.InputBindings.Remove(binding)
                    Next

                    frameworkElementWithBindings.Item2.Clear()
                    bindingsDictionary.Remove(key)
                    trackedTopElements.Remove(key)
                End If
            End If
        Next
    End Sub

End Class
