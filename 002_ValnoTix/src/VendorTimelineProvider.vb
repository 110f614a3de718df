' Supplies a vendor's timeline to a list asynchronously. BeginFetchCount and BeginFetchRange start
' queries filtered by vendor, type IDs and search text, wrap each query in a NotifyTaskCompletion,
' and report through the interface events when the wrapper signals a status change. Before
' RangeLoaded fires, range results get extra display columns computed per row, with amounts
' formatted by the view model. Failed or canceled tasks raise the matching failure event, and
' faults accepted by ListViewModel.IsRealSqlException also go out through Exception. The
' constructor arguments are stored read-only, so every fetch from one instance uses the same
' filter.
Imports System.Threading.Tasks
Imports System.Collections

Public Class VendorTimelineProvider
    Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync

    Private ReadOnly _User As ACCTivateApp.ACCTivateAppInterfaces.IUser
    Private ReadOnly _IDVendor As Guid
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String
    ''' <summary>
    ''' Used only to format amounts in the string columns added to each range.
    ''' </summary>
    Private ReadOnly _vm As VendorDetailViewModel

    Sub New(
        User As ACCTivateApp.ACCTivateAppInterfaces.IUser,
        GUIDVendor As Guid, TypeFilter As List(Of String), LookFor As String,
        vm As VendorDetailViewModel
    )
        _User = User
        _IDVendor = GUIDVendor
        _TypeFilter = TypeFilter
        _LookFor = LookFor
        _vm = vm
    End Sub

    Public Sub BeginFetchCount() Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.BeginFetchCount
        ' A new Queries object is built for each fetch from the stored user.
        Dim Q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)

        ' The wrapper is not kept, so the count arrives only through the CountStatusChanged
        ' callback passed here.
        Dim CountTask = New NotifyTaskCompletion(Of Object)(
                Q.GetVendorTimelineCountAsync(_IDVendor, _TypeFilter, _LookFor),
                AddressOf CountStatusChanged
            )
    End Sub

    Private Sub CountStatusChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Dim Task = DirectCast(sender, NotifyTaskCompletion(Of Object))
        ' Requiring both the state and the matching property name ensures each outcome is reported
        ' only for the notification that names it; any other property notification is ignored.
        If Task.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' The query returns the count as Object, and CInt converts it to the integer the event
            ' needs.
            RaiseEvent CountLoaded(CInt(Task.Result))
        ElseIf (Task.IsFaulted AndAlso e.PropertyName = "IsFaulted") _
                OrElse (Task.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent CountLoadFailed()
            ' The Exception event follows the failure event only for faults that
            ' IsRealSqlException accepts; canceled tasks never raise it.
            If e.PropertyName = "IsFaulted" _
                    AndAlso ListViewModel.IsRealSqlException(Task.Exception) Then
                RaiseEvent Exception(Task.Exception)
            End If
        End If
    End Sub

    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.BeginFetchRange
        Dim Q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' The start index is passed as the wrapper's Data, so the handler can tell which range
        ' finished.
        Dim RangeTask = New NotifyTaskCompletion(Of DataView)(
            Q.GetVendorTimelineAsync(_IDVendor, _TypeFilter, _LookFor, index, count),
            index,
            AddressOf RangeStatusChanged
        )
    End Sub

    Private Sub RangeStatusChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Dim Task = DirectCast(sender, NotifyTaskCompletion(Of DataView))
        If Task.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' The columns are added and filled before RangeLoaded, so consumers receive a complete
            ' view.
            AddExtraTimelineColumns(Task.Result)
            ' Task.Data holds the index from BeginFetchRange; for example, a fetch at index 100
            ' reports RangeLoaded(100, view).
            RaiseEvent RangeLoaded(CInt(Task.Data), Task.Result)
        ElseIf (Task.IsFaulted AndAlso e.PropertyName = "IsFaulted") _
                OrElse (Task.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent RangeLoadFailed(CInt(Task.Data))
            If e.PropertyName = "IsFaulted" _
                    AndAlso ListViewModel.IsRealSqlException(Task.Exception) Then
                RaiseEvent Exception(Task.Exception)
            End If
        End If
    End Sub

    Public Sub Cancel() Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.Cancel

    End Sub

    ''' <summary>
    ''' Adds display columns to the view's underlying table and fills them by RecordType; columns a
    ''' row's type does not use stay DBNull. Each table should pass through here only once, because
    ''' Columns.Add rejects duplicate column names.
    ''' </summary>
    Private Sub AddExtraTimelineColumns(TimelineView As DataView)
        Dim Table = TimelineView.Table
        With Table.Columns
            .Add("PriorityDate", GetType(Tuple(Of String, Windows.Media.SolidColorBrush)))
            .Add("IconName", GetType(String))
            .Add("TotalAmountStr", GetType(String))
            .Add("AmountStr", GetType(String))
            .Add("DiscountAmountStr", GetType(String))
            .Add("BalanceStr", GetType(String))
        End With
        Dim Row As DataRow
        For Each Row In Table.Rows
            Select Case Row.Field(Of String)("RecordType")
                Case "N"
                    ' The note and email helpers on DetailViewModel receive the whole row and
                    ' choose the icon name from it.
                    Row("IconName") = DetailViewModel.GetNoteIconName(Row)
                Case "E"
                    Row("IconName") = DetailViewModel.GetEmailIconName(Row)
                Case "O"
                    'Add a colored status
                    Dim POStatus = Row.Field(Of String)("POStatus")
                    ' Each date is read as nullable, so a DBNull value arrives as Nothing.
                    Dim SortTimestamp = Row.Field(Of DateTime?)("SortTimestamp")
                    Dim StatusDate = Row.Field(Of DateTime?)("StatusDate")
                    Dim DateRequested = Row.Field(Of DateTime?)("DateRequested")
                    Dim PromisedDate = Row.Field(Of DateTime?)("PromisedDate")
                    Dim DontShipBefore = Row.Field(Of DateTime?)("DontShipBefore")
                    Dim DontShipAfter = Row.Field(Of DateTime?)("DontShipAfter")
                    ' The result is stored as a Tuple of text and brush, matching the column type
                    ' declared above.
                    Row("PriorityDate") = DetailViewModel.GetPriorityDate(POStatus,
                            SortTimestamp, StatusDate, DateRequested, PromisedDate,
                            DontShipBefore, DontShipAfter)
                    ' A missing total is passed to FormatAmount as Nothing rather than zero.
                    Row("TotalAmountStr") = _vm.FormatAmount(Row.Field(Of Decimal?)("TotalAmount"))
                Case "I"
                    'Formatted amounts
                    Row("AmountStr") = _vm.FormatAmount(Row.Field(Of Decimal?)("Amount"))
                    Row("DiscountAmountStr") = _vm.FormatAmount(Row.Field(Of Decimal?)("DiscountAmount"))
                    Row("BalanceStr") = _vm.FormatAmount(Row.Field(Of Decimal?)("Balance"))
                ' These record types fill only AmountStr; their other string columns stay empty.
                Case "R", "L"
                    'Formatted amounts
                    Row("AmountStr") = _vm.FormatAmount(Row.Field(Of Decimal?)("Amount"))
                ' Any other record type leaves every added column empty.
                Case Else
                    'No special formatting
            End Select
        Next
    End Sub

    Public Event CountLoaded(count As Integer) Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.CountLoaded
    Public Event CountLoadFailed() Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.CountLoadFailed
    Public Event RangeLoaded(index As Integer, range As IList) Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoaded
    Public Event RangeLoadFailed(index As Integer) Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoadFailed
    Public Event Exception(ByVal ex As Exception) Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync.Exception
End Class
