' Loads an order's timeline asynchronously for a virtualizing list. BeginFetchCount and
' BeginFetchRange each start a query built from the user, order, type filter and search text fixed
' at construction. Each query's task is wrapped so that a status callback runs when it settles.
' The callbacks turn success into CountLoaded or RangeLoaded, and a fault or cancellation into the
' matching failure event. Range rows get display columns before they are raised.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class OrderTimelineProvider

  Implements IItemsProviderAsync

  Private ReadOnly _User As IUser
  Private ReadOnly _GUIDOrder As Guid
  Private ReadOnly _TypeFilter As List(Of String)
  Private ReadOnly _LookFor As String
  Private ReadOnly _vm As OrderDetailViewModel

  Public Sub New(User As IUser,
                 GUIDOrder As Guid,
                 TypeFilter As List(Of String),
                 LookFor As String,
                 vm As OrderDetailViewModel)
    _User = User
    _GUIDOrder = GUIDOrder
    _TypeFilter = TypeFilter
    _LookFor = LookFor
    _vm = vm
  End Sub

  Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
    Dim q As New ACCTivate.DataPresentation.Queries(_User)
    Dim t As Threading.Tasks.Task(Of Object) = q.GetOrderTimelineCountAsync(_GUIDOrder, _TypeFilter, _LookFor)
    ' The wrapper is not kept, so the method returns at once and the result arrives only through
    ' CountStatusChanged.
    Dim ntc As NotifyTaskCompletion(Of Object) = New NotifyTaskCompletion(Of Object)(t, AddressOf CountStatusChanged)

  End Sub

  Private Sub CountStatusChanged(sender As Object, e As PropertyChangedEventArgs)
    Dim ntc As NotifyTaskCompletion(Of Object) = CType(sender, NotifyTaskCompletion(Of Object))
    ' Both the state flag and the notified property name are tested, so each outcome raises its
    ' event once, on the notification named after that state, rather than on every property
    ' change.
    If ntc.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
      ' Ideally we don't want to cast Object to a CInt. It's better node to pass the count as strongly typed Task(Of T) into the NotifyTasksCompletion(Of T). That way everything is generic.
      ' There is no way to fix issue now because of the task that has been started in the other method.
      ' The thing to do is pass a lambda into the BeginFetchCount that performes the method call. That way you can have and use strong types.
      RaiseEvent CountLoaded(CInt(ntc.Result))
    ElseIf (ntc.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (ntc.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
      ' Cancellation also counts as a failed load. The Exception event follows only for a fault
      ' that ListViewModel.IsRealSqlException accepts.
      RaiseEvent CountLoadFailed()
      If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(ntc.Exception) Then
        RaiseEvent Exception(ntc.Exception)
      End If
    End If
  End Sub

  Public Sub BeginFetchRange(index As Integer, count As Integer) Implements IItemsProviderAsync.BeginFetchRange
    Dim q As New ACCTivate.DataPresentation.Queries(_User)
    Dim t As Threading.Tasks.Task(Of DataView) = q.GetOrderTimelineAsync(_GUIDOrder, _TypeFilter, _LookFor, index, count)
    ' The start index is given to the wrapper so that RangeStatusChanged can read it back from
    ' Data and report which block arrived or failed.
    Dim ntc = New NotifyTaskCompletion(Of DataView)(t, index, AddressOf RangeStatusChanged)
  End Sub

  Private Sub RangeStatusChanged(sender As Object, e As PropertyChangedEventArgs)
    Dim ntc As NotifyTaskCompletion(Of DataView) = CType(sender, NotifyTaskCompletion(Of DataView))
    If ntc.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
      ' Columns are added before RangeLoaded so that handlers get rows that already carry icon and
      ' amount text.
      AddExtraTimelineColumns(ntc.Result)
      RaiseEvent RangeLoaded(CInt(ntc.Data), ntc.Result)
    ElseIf (ntc.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (ntc.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
      RaiseEvent RangeLoadFailed(CInt(ntc.Data))
      If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(ntc.Exception) Then
        RaiseEvent Exception(ntc.Exception)
      End If
    End If
  End Sub

  Public Sub Cancel() Implements IItemsProviderAsync.Cancel
  End Sub

  ''' <summary>
  ''' Adds three string columns to the table behind the view and fills them by RecordType.
  ''' Columns.Add throws on a duplicate name, so a table can pass through here only once. Rows of
  ''' any other RecordType keep DBNull in the new columns.
  ''' </summary>
  Private Sub AddExtraTimelineColumns(TimelineView As DataView)

    Dim t As DataTable = TimelineView.Table
    With t.Columns
      .Add("IconName", GetType(String))
      .Add("TotalAmountStr", GetType(String))
      .Add("AmtPaidStr", GetType(String))
    End With

    For Each row As DataRow In t.Rows
      Select Case row.Field(Of String)("RecordType")
        Case "I" ' line item
          ' For example, Type C gives document_pulse_orange, and any other Type, including null,
          ' gives document_pulse.
          row("IconName") = If(row.Field(Of String)("Type") = "C", "document_pulse_orange", "document_pulse")
          ' The amounts are read as nullable decimals, so a DBNull amount reaches FormatAmount as
          ' Nothing instead of failing the cast.
          row("TotalAmountStr") = _vm.FormatAmount(row.Field(Of Nullable(Of Decimal))("TotalAmount"))
          row("AmtPaidStr") = _vm.FormatAmount(row.Field(Of Nullable(Of Decimal))("AmtPaid"))
        Case "N" ' note
          row("IconName") = DetailViewModel.GetNoteIconName(row)
        Case "E" ' email
          row("IconName") = DetailViewModel.GetEmailIconName(row)
      End Select

    Next
  End Sub

  Public Event CountLoaded(count As Integer) Implements IItemsProviderAsync.CountLoaded
  Public Event CountLoadFailed() Implements IItemsProviderAsync.CountLoadFailed
  Public Event RangeLoaded(index As Integer, items As IList) Implements IItemsProviderAsync.RangeLoaded
  Public Event RangeLoadFailed(index As Integer) Implements IItemsProviderAsync.RangeLoadFailed
  Public Event Exception(ex As System.Exception) Implements IItemsProviderAsync.Exception

End Class
