' Supplies the invoice detail timeline to a list that loads asynchronously, first a row count and
' then pages of rows on demand. Each Begin call builds a fresh Queries object for the user and
' wraps its query task in a NotifyTaskCompletion whose property-change callback reports success,
' failure or cancellation through the interface events. The invoice, type filter, search text and
' view model are fixed at construction, so every count and page query uses the same criteria.
' Loaded pages get display-only columns filled in before RangeLoaded hands them on.
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class InvoiceTimelineProvider
    Implements IItemsProviderAsync
    Private ReadOnly _User As IUser
    Private ReadOnly _GUIDInvoice As Guid
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String
    ''' <summary>
    ''' Used only to format payment amounts in loaded rows.
    ''' </summary>
    Private ReadOnly _vm As InvoiceDetailViewModel

    Public Sub New(User As IUser, GUIDInvoice As Guid, TypeFilter As List(Of String), LookFor As String, vm As InvoiceDetailViewModel)
        _User = User
        _GUIDInvoice = GUIDInvoice
        _TypeFilter = TypeFilter
        _LookFor = LookFor
        _vm = vm
    End Sub

    Public Event CountLoaded(Count As Integer) Implements IItemsProviderAsync.CountLoaded

    Public Event CountLoadFailed() Implements IItemsProviderAsync.CountLoadFailed

    Public Event RangeLoaded(index As Integer, items As System.Collections.IList) Implements IItemsProviderAsync.RangeLoaded

    Public Event RangeLoadFailed(index As Integer) Implements IItemsProviderAsync.RangeLoadFailed

    Public Event Exception(Ex As Exception) Implements IItemsProviderAsync.Exception

    Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
        Dim query As New Queries(_User)

        ' The wrapper is not kept, so the count reaches callers only through CountStatusChanged.
        Dim CountResult As New NotifyTaskCompletion(Of Object)(query.GetInvoiceTimelineCountAsync(_GUIDInvoice, _TypeFilter, _LookFor), AddressOf CountStatusChanged)
    End Sub

    ' Handle completion of the count async method
    Private Sub CountStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

        Dim task = CType(sender, NotifyTaskCompletion(Of Object))
        ' The callback fires for several property changes, so each branch also checks the property
        ' name and one completion raises one event.
        If task.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            RaiseEvent CountLoaded(CInt(task.Result))
        ElseIf (task.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (task.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent CountLoadFailed()
            ' Failure is always reported, but the exception is forwarded only when the task
            ' faulted and IsRealSqlException accepts it.
            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(task.Exception) Then
                RaiseEvent [Exception](task.Exception)
            End If
        End If

    End Sub

    ' Request a range of items from the database (one page's worth of rows)
    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements IItemsProviderAsync.BeginFetchRange
        Dim query As New Queries(_User)
        ' The start index travels with the task as its Data so the handler knows which page
        ' finished. For example, BeginFetchRange(40, 20) ends in RangeLoaded(40, rows).
        Dim RowResult = New NotifyTaskCompletion(Of DataView)(query.GetInvoiceTimelineAsync(_GUIDInvoice, _TypeFilter, _LookFor, index, count),
                                                 index, AddressOf RangeStatusChanged)


    End Sub

    ' Handle completion of the items in a range async method
    Private Sub RangeStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

        Dim task = CType(sender, NotifyTaskCompletion(Of DataView))
        If task.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' Columns are filled before RangeLoaded so consumers see IconName and TotalAmountStr
            ' already set.
            AddExtraTimelineColumns(task.Result)
            RaiseEvent RangeLoaded(CInt(task.Data), task.Result)
        ElseIf (task.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (task.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent RangeLoadFailed(CInt(task.Data))
            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(task.Exception) Then
                RaiseEvent [Exception](task.Exception)
            End If
        End If

    End Sub

    Public Sub Cancel() Implements IItemsProviderAsync.Cancel

    End Sub

    Private Sub AddExtraTimelineColumns(TimelineView As DataView)
        With TimelineView.Table
            With .Columns
                .Add("IconName", GetType(String))
                .Add("TotalAmountStr", GetType(String))
            End With
            For Each RowItem As DataRow In .Rows
                ' Notes and emails get an icon name, payment rows get a formatted amount, and
                ' other record types leave both new columns null.
                Select Case RowItem.Field(Of String)("RecordType")
                    Case "N"
                        RowItem("IconName") = DetailViewModel.GetNoteIconName(RowItem)
                    Case "E"
                        RowItem("IconName") = DetailViewModel.GetEmailIconName(RowItem)
                    Case "P"
                        RowItem("TotalAmountStr") = _vm.FormatAmount(RowItem.Field(Of Decimal?)("TotalAmount"))
                End Select
            Next
        End With
    End Sub

End Class
