' Builds a selectable list of timeline types from ID/description pairs, each starting selected,
' and turns the current selection into a display summary or a comma-joined ID string that
' LoadSelections can read back. The first element is treated as an "All" entry: ToString reports
' "All" while it is selected, and LoadSelections re-derives its state from the other items that
' have IDs. TimelineType raises PropertyChanged on every IsSelected set so bound views refresh.
Imports System.ComponentModel

Public Class TimelineTypeList
    Inherits List(Of TimelineType)

    Sub New(TimelineTypeList As List(Of Tuple(Of String, String)))
        For Each Item As Tuple(Of String, String) In TimelineTypeList
            Me.Add(New TimelineType(Item.Item1, Item.Item2))
        Next
    End Sub

    Public Overrides Function ToString() As String
        Dim SelectedItems = From i In Me
            Where i.IsSelected
        ' Precondition: the list holds at least one item, because Me(0) is read first; a selected
        ' first item wins over any count of other selections.
        If Me(0).IsSelected Then
            Return "All"
        ElseIf SelectedItems.Any Then
            If SelectedItems.Count = 1 _
                    Then Return SelectedItems.First.ToString _
                    Else Return "Multiple types"
        Else
            Return "None"
        End If
    End Function

    Public Function SaveSelections() As String
        ' Items with no ID are never saved; for example, selected IDs "A" and "C" produce "A,C".
        Dim SaveList = From i In Me
            Where i.IsSelected And i.ID IsNot Nothing
            Select i.ID
        Return String.Join(",", SaveList)
    End Function

    Public Sub LoadSelections(Definition As String)
        If Me.Count = 0 Then Exit Sub

        If Definition Is Nothing Then Definition = ""
        Dim Parts() As String = Definition.Split(","c)

        For Each Item As TimelineType In Me
            If Item.ID IsNot Nothing Then
                ' With Definition "A,C", items A and C become selected and B is cleared; a Nothing
                ' or empty definition clears every item that has an ID.
                Item.IsSelected = Parts.Contains(Item.ID)
            End If
        Next
        ' The first item ends up selected only when no item with an ID was left unselected,
        ' overriding whatever the loop set for it.
        Me(0).IsSelected = Not Me.Where(Function(i) i.ID IsNot Nothing _
            AndAlso Not i.IsSelected).Any()
    End Sub

End Class

Public Class TimelineType
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Property ID As String
    Public Property Description As String
    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            _IsSelected = value
            ' Raised on every set, even when the value does not change.
            RaiseEvent PropertyChanged(Me,
                New PropertyChangedEventArgs("IsSelected"))
        End Set
    End Property

    Public Sub New(ID As String, Description As String)
        Me.ID = ID
        Me.Description = Description
        ' The backing field is set directly, so construction raises no PropertyChanged.
        Me._IsSelected = True
    End Sub

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class
