' Supplies a virtualized list with a total count and pages of ListItem rows by calling two
' injected async delegates with a filter string, filter expression and sort direction fixed at
' construction. Each call wraps the delegate's Task in a NotifyTaskCompletion whose
' property-change callback turns success, fault or cancellation into the interface's events. Range
' requests share one CancellationTokenSource, so each new request signals the previous one to
' stop, and Cancel ends the latest.
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Threading

Public Class PresentationListProvider
    Implements IItemsProviderAsync

    Private ReadOnly _User As IUser


    ''' <summary>
    ''' Belongs to the latest range request only; it is Nothing before the first request and after
    ''' Cancel.
    ''' </summary>
    Private _CTSource As CancellationTokenSource '  Cancellation token source from which tokens are issued


    Public Event CountLoaded(Count As Integer) Implements IItemsProviderAsync.CountLoaded
    Public Event RangeLoaded(Index As Integer, Items As System.Collections.IList) Implements IItemsProviderAsync.RangeLoaded
    Public Event CountLoadFailed() Implements IItemsProviderAsync.CountLoadFailed
    Public Event RangeLoadFailed(index As Integer) Implements IItemsProviderAsync.RangeLoadFailed
    Public Event [Exception](ex As System.Exception) Implements IItemsProviderAsync.Exception

    Private ReadOnly _filterString As String
    Private ReadOnly _filterExpression As IAdhocFilter

    Private ReadOnly _sortAscending As Boolean

    Public Sub New(User As IUser, FilterString As String, FilterExpression As IAdhocFilter, SortAscending As Boolean, GetCountAsync As GetCountAsyncDelegate, GetRangeAsync As GetRangeAsyncDelegate)
        _User = User
        _filterString = FilterString
        _filterExpression = FilterExpression
        _sortAscending = SortAscending
        _getCountAsync = GetCountAsync
        _getRangeAsync = GetRangeAsync
    End Sub

    Public Delegate Function GetCountAsyncDelegate(ByVal FilterString As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of Object)

    Public Delegate Function GetRangeAsyncDelegate(ByVal Index As Integer, Count As Integer, SortAscending As Boolean, ByVal SearchTerms As String, ByVal FilterExpression As IAdhocFilter, ByVal CancellationToken As CancellationToken) As Task(Of List(Of ListItem))

    Private ReadOnly _getCountAsync As GetCountAsyncDelegate
    Private ReadOnly _getRangeAsync As GetRangeAsyncDelegate

    ''' <summary>
    ''' This is the first call - when the list is created
    ''' </summary>
    Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
        ' The count request gets CancellationToken.None, so neither Cancel nor a new range request
        ' can stop it.
        Dim count As New NotifyTaskCompletion(Of Object)(_getCountAsync(_filterString, _filterExpression, System.Threading.CancellationToken.None), AddressOf Me.CountStatusChanged)
    End Sub

    Private Sub CountStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim StatusChanged As NotifyTaskCompletion(Of Object) = DirectCast(sender, NotifyTaskCompletion(Of Object))
        ' Checking both the flag and the property name raises the event only on the notification
        ' for that outcome, not on other property changes. The count arrives as Object and CInt
        ' converts it, e.g. a boxed Long 42 becomes 42.
        If StatusChanged.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            RaiseEvent CountLoaded(CInt(StatusChanged.Result))
        ElseIf (StatusChanged.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (StatusChanged.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent CountLoadFailed()

            ' A cancelled or faulted count always reports failure, but Exception is raised only
            ' for faults that ListViewModel.IsRealSqlException accepts.
            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(StatusChanged.Exception) Then
                RaiseEvent [Exception](StatusChanged.Exception)
            End If
        End If
    End Sub

    Public Sub BeginFetchRange(ByVal index As Integer, ByVal count As Integer) Implements IItemsProviderAsync.BeginFetchRange
        Dim Queries As New Queries(_User)

        ' If the previous delegate honours its token, it ends as cancelled and raises
        ' RangeLoadFailed for its own index.
        If _CTSource IsNot Nothing Then
            _CTSource.Cancel()  '  Signals cancellation to the pending request
            _CTSource.Dispose() '  Disposes of this cancellation token source
        End If
        _CTSource = New CancellationTokenSource

        ' The index travels as the wrapper's Data, so the callback can tell which page finished.
        ' For example, index 100 with count 50 raises RangeLoaded(100, items).
        Dim range As New NotifyTaskCompletion(Of List(Of ListItem))(_getRangeAsync(index, count, _sortAscending, _filterString, _filterExpression, _CTSource.Token), index, AddressOf Me.RangeStatusChanged)
    End Sub

    Private Sub RangeStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim StatusChanged As NotifyTaskCompletion(Of List(Of ListItem)) = DirectCast(sender, NotifyTaskCompletion(Of List(Of ListItem)))
        If StatusChanged.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            RaiseEvent RangeLoaded(CInt(StatusChanged.Data), StatusChanged.Result)
        ElseIf (StatusChanged.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (StatusChanged.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent RangeLoadFailed(CInt(StatusChanged.Data))

            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(StatusChanged.Exception) Then
                RaiseEvent [Exception](StatusChanged.Exception)
            End If
        End If
    End Sub

    Public Sub Cancel() Implements IItemsProviderAsync.Cancel
        If _CTSource IsNot Nothing Then
            _CTSource.Cancel()  '  Signals cancellation to the pending request
            _CTSource.Dispose() '  Disposes of this cancellation token source
            ' Clearing the field keeps a later BeginFetchRange or Cancel from cancelling or
            ' disposing this source a second time.
            _CTSource = Nothing
        End If
    End Sub

End Class
