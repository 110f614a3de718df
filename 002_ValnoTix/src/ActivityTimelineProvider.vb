Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

''' <summary>
''' Supplies timeline rows to a paged list: first the total count, then pages by start index and
''' size. Results arrive only through the events, never as return values.
''' </summary>
Public Class ActivityTimelineProvider
    Implements IItemsProviderAsync

    ' Keep these stored since we'll need them when we get a fetch request
    Private ReadOnly _User As IUser
    Private ReadOnly _GUIDCustomer As Guid
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String

    ' Our events that the ListView uses.
    Public Event CountLoaded(count As Integer) Implements IItemsProviderAsync.CountLoaded
    Public Event CountLoadFailed() Implements IItemsProviderAsync.CountLoadFailed
    Public Event RangeLoaded(index As Integer, listItems As IList) Implements IItemsProviderAsync.RangeLoaded
    Public Event RangeLoadFailed(index As Integer) Implements IItemsProviderAsync.RangeLoadFailed
    Public Event Exception(e As System.Exception) Implements IItemsProviderAsync.Exception

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="User">ACCTivate User object</param>
    ''' <param name="GUIDCustomer">Customer Key</param>
    ''' <param name="TypeFilter">List of filtered items</param>
    Sub New(User As IUser, GUIDCustomer As Guid, TypeFilter As List(Of String), LookFor As String)
        _User = User
        _GUIDCustomer = GUIDCustomer
        _TypeFilter = TypeFilter
        _LookFor = LookFor
    End Sub

    ''' <summary>
    ''' Count is called inside of an async suborutie.
    ''' </summary>
    Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
        ' Create an async call to get the count of lines 
        Dim qAsync As New ACCTivate.DataPresentation.Queries(_User)
        ' NotifyTaskCompletion calls CountStatusChanged for each property notification while the
        ' query runs.
        Dim TaskCount = New NotifyTaskCompletion(Of Object)(qAsync.GetActivityTimelineCountAsync(_GUIDCustomer, _TypeFilter, _LookFor),
                                               AddressOf CountStatusChanged)
    End Sub

    ''' <summary>
    ''' If our async task gets completed then pass the ContactCount to our event that called us.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CountStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim TaskCount As NotifyTaskCompletion(Of Object) = DirectCast(sender, NotifyTaskCompletion(Of Object))

        ' Each branch also checks the property name, so an outcome is raised once for its own
        ' notification and not again for other properties reported on the same task.
        If TaskCount.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' Task completed succesfully
            RaiseEvent CountLoaded(CType(TaskCount.Result, Integer))
        ElseIf TaskCount.IsFaulted AndAlso e.PropertyName = "IsFaulted" OrElse
                TaskCount.IsCanceled AndAlso e.PropertyName = "IsCanceled" Then
            ' Both a fault and a cancel report CountLoadFailed. Only a fault goes on to the
            ' exception check.
            RaiseEvent CountLoadFailed()

            If e.PropertyName = "IsFaulted" Then
                ' Exception is raised only when IsRealSqlException accepts the error. Any other
                ' fault ends with CountLoadFailed alone.
                If ListViewModel.IsRealSqlException(TaskCount.Exception) Then
                    RaiseEvent Exception(TaskCount.Exception)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Get the line item.  Takes our current top location and returns the correct Activity Timeline lines and we take
    ''' the Count of line items to retrieve.
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="count"></param>
    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements IItemsProviderAsync.BeginFetchRange

        ' Create an async call to get the timeline lines 
        Dim qAsync As New ACCTivate.DataPresentation.Queries(_User)
        ' The start index is stored as the wrapper's Data, so the completion handler can tell the
        ' list which page has arrived.
        Dim TaskRange = New NotifyTaskCompletion(Of DataView)(qAsync.GetActivityTimelineAsync(_GUIDCustomer, _TypeFilter, _LookFor, index, count),
                                                index, AddressOf RangeStatusChanged)
    End Sub

    ''' <summary>
    ''' The fetch range has been compelted call the RangeLoaded event so our listview will show the new data
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub RangeStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim TaskRange As NotifyTaskCompletion(Of DataView) = DirectCast(sender, NotifyTaskCompletion(Of DataView))

        If TaskRange.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' Task completed succesfully
            AddExtraTimelineColumns(TaskRange.Result)
            ' IconName is added before RangeLoaded, so the list gets the icon column along with
            ' the rows.
            RaiseEvent RangeLoaded(CType(TaskRange.Data, Integer), TaskRange.Result)

        ElseIf TaskRange.IsFaulted AndAlso e.PropertyName = "IsFaulted" OrElse
                TaskRange.IsCanceled AndAlso e.PropertyName = "IsCanceled" Then
            ' The start index lets the list mark that particular page as failed.
            RaiseEvent RangeLoadFailed(CType(TaskRange.Data, Integer))

            If e.PropertyName = "IsFaulted" Then
                If ListViewModel.IsRealSqlException(TaskRange.Exception) Then
                    RaiseEvent Exception(TaskRange.Exception)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Cancel the fetch call
    ''' </summary>
    Public Sub Cancel() Implements IItemsProviderAsync.Cancel

    End Sub

    ''' <summary>
    ''' Set the ICON name
    ''' </summary>
    ''' <param name="TimelineView"></param>
    Private Sub AddExtraTimelineColumns(TimelineView As DataView)
        ' Columns.Add throws if IconName already exists, so each result table must pass through
        ' here only once.
        Dim dtTimeline As DataTable = TimelineView.Table

        ' Add extra column to timeline to show icon name for the activity
        dtTimeline.Columns.Add("IconName", GetType(String))

        ' Set the icon name for notes and emails
        For Each rTimeline As DataRow In dtTimeline.Rows
            ' Field(Of String) returns Nothing for a DBNull. Rows whose RecordType is neither "N"
            ' nor "E" keep IconName as DBNull.
            Select Case rTimeline.Field(Of String)("RecordType")
                Case "N"
                    rTimeline("IconName") = DetailViewModel.GetNoteIconName(rTimeline)
                Case "E"
                    rTimeline("IconName") = DetailViewModel.GetEmailIconName(rTimeline)
            End Select
        Next

    End Sub

End Class
