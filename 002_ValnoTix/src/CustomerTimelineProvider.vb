' Supplies customer timeline rows to an asynchronous paging consumer. BeginFetchCount and
' BeginFetchRange start query tasks through Queries and wrap each one in NotifyTaskCompletion.
' That wrapper calls back a status handler, which raises CountLoaded or RangeLoaded on success, or
' the matching failure event on fault or cancellation. Faults that
' ListViewModel.IsRealSqlException accepts are also raised as Exception. Fetched ranges get
' computed display columns before they are handed on.
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ComponentModel

Public Class CustomerTimelineProvider
    Implements ACCTivateApp.ACCTivateAppInterfaces.IItemsProviderAsync
    ''' <summary>
    ''' These fields are set once in the constructor and reused by every fetch, so changing the
    ''' filter or search text needs a new provider.
    ''' </summary>
    Private ReadOnly _User As IUser
    Private ReadOnly _IDCustomer As Guid
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String
    ''' <summary>
    ''' The view model is used only for FormatAmount when building the amount text columns.
    ''' </summary>
    Private ReadOnly _vm As CustomerDetailViewModel

    Public Event CountLoaded(count As Integer) Implements IItemsProviderAsync.CountLoaded
    Public Event CountLoadFailed() Implements IItemsProviderAsync.CountLoadFailed
    Public Event RangeLoaded(index As Integer, items As IList) Implements IItemsProviderAsync.RangeLoaded
    Public Event RangeLoadFailed(index As Integer) Implements IItemsProviderAsync.RangeLoadFailed
    Public Event [Exception](Exception As System.Exception) Implements IItemsProviderAsync.Exception

    Public Sub New(User As IUser, GUIDCustomer As Guid, TypeFilter As List(Of String), LookFor As String, vm As CustomerDetailViewModel)
        _User = User
        _IDCustomer = GUIDCustomer
        _TypeFilter = TypeFilter
        _LookFor = LookFor
        _vm = vm
    End Sub ' New

    Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
        Dim queries As New Queries(_User)
        ' The wrapper is not stored. Its progress reaches CountStatusChanged through the callback,
        ' which receives the wrapper as sender.
        Dim f = New NotifyTaskCompletion(Of Object)(queries.GetCustomerTimelineCountAsync(_IDCustomer, _TypeFilter, _LookFor), AddressOf Me.CountStatusChanged)
    End Sub ' BeginFetchCount

    Private Sub CountStatusChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim TaskObject As NotifyTaskCompletion(Of Object) = DirectCast(sender, NotifyTaskCompletion(Of Object))
        ' The handler runs on every property change. Pairing each state with its property name
        ' means an outcome is handled only on the notification that reports it, not on other
        ' notifications raised while that state holds.
        If TaskObject.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' The count comes back boxed as Object, and CInt throws if it cannot be converted to
            ' an Integer.
            RaiseEvent CountLoaded(CInt(TaskObject.Result))
        ElseIf (TaskObject.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (TaskObject.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            ' Fault and cancellation both raise CountLoadFailed. Only a fault can go on to raise
            ' Exception, and only when IsRealSqlException accepts it.
            RaiseEvent CountLoadFailed()
            If e.PropertyName = "IsFaulted" Then
                If ListViewModel.IsRealSqlException(TaskObject.Exception) Then
                    RaiseEvent [Exception](TaskObject.Exception)
                End If
            End If
        End If
    End Sub ' CountStatusChanged

    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements IItemsProviderAsync.BeginFetchRange
        Dim queries As New Queries(_User)
        ' The start index travels as the wrapper's extra data and is read back as TaskObject.Data.
        ' This is how RangeLoaded and RangeLoadFailed tell the consumer which page they belong to.
        Dim f = New NotifyTaskCompletion(Of Data.DataView)(queries.GetCustomerTimelineAsync(_IDCustomer, _TypeFilter, _LookFor, index, count), index, AddressOf Me.RangeStatusChanged)
    End Sub ' BeginFetchRange

    Private Sub RangeStatusChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim TaskObject As NotifyTaskCompletion(Of Data.DataView) = DirectCast(sender, NotifyTaskCompletion(Of Data.DataView))
        If TaskObject.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' The derived columns are filled before RangeLoaded, so consumers see them at once;
            ' the same DataView is then passed on as the item list.
            AddExtraTimelineColumns(TaskObject.Result)
            RaiseEvent RangeLoaded(CInt(TaskObject.Data), TaskObject.Result)
        ElseIf (TaskObject.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse
            (TaskObject.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent RangeLoadFailed(CInt(TaskObject.Data))
            If e.PropertyName = "IsFaulted" Then
                If ListViewModel.IsRealSqlException(TaskObject.Exception) Then
                    RaiseEvent [Exception](TaskObject.Exception)
                End If
            End If
        End If
    End Sub ' RangeStatusChanged

    Public Sub Cancel() Implements IItemsProviderAsync.Cancel
    End Sub ' Cancel

    Private Sub AddExtraTimelineColumns(TimelineView As Data.DataView)
        Dim TimelineTable As DataTable = TimelineView.Table
        With TimelineTable.Columns
            ' These columns are added to each freshly fetched table. Adding them to the same table
            ' a second time would throw, because the column names would already exist.
            .Add("PriorityDate", GetType(Tuple(Of String, Windows.Media.SolidColorBrush)))
            .Add("IconName", GetType(String))
            ' ContactInfo is an expression column that the DataTable computes itself. Contact "X"
            ' with Phone "Y" gives "X, Y", and an empty Phone gives just "X". The column is added
            ' only when both source columns exist.
            If .Contains("Contact") AndAlso .Contains("Phone") Then .Add("ContactInfo", GetType(String), "Contact + IIF(Contact<>'' AND Phone<>'', ', ', '') + Phone")
            .Add("PastDue", GetType(Boolean))
            .Add("TotalAmountStr", GetType(String))
            .Add("BalanceStr", GetType(String))
        End With

        For Each r As DataRow In TimelineTable.Rows

            ' RecordType decides which derived columns a row gets. Columns not set for a row stay
            ' DBNull, and unrecognized types get none.
            Select Case r.Field(Of String)("RecordType")
                Case "N"
                    r.Item("IconName") = DetailViewModel.GetNoteIconName(r)
                Case "E"
                    r.Item("IconName") = DetailViewModel.GetEmailIconName(r)
                Case "O"
                    Dim OrderStatus As String = r.Field(Of String)("OrderStatus")
                    Dim EntryDate As Date? = r.Field(Of Date?)("EntryDate")
                    Dim StatusDate As Date? = r.Field(Of Date?)("StatusDate")
                    Dim RequestedShipDate As Date? = r.Field(Of Date?)("RequestedShipDate")
                    Dim ShipmentPromisedDate As Date? = r.Field(Of Date?)("ShipmentPromisedDate")
                    Dim DontShipBefore As Date? = r.Field(Of Date?)("DontShipBefore")
                    Dim DontShipAfter As Date? = r.Field(Of Date?)("DontShipAfter")
                    ' The priority date comes from DetailViewModel, using the order status and six
                    ' order dates, and is stored in the tuple-typed PriorityDate column.
                    r.Item("PriorityDate") = DetailViewModel.GetPriorityDate(OrderStatus, EntryDate, StatusDate, RequestedShipDate, ShipmentPromisedDate, DontShipBefore, DontShipAfter)
                    r.Item("IconName") = GetOrderIconName(r.Field(Of String)("Type"))
                    r.Item("TotalAmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("TotalAmount"))
                Case "I"
                    Dim DueDate As Date? = r.Field(Of Date?)("DueDate")
                    If DueDate.HasValue Then
                        ' An invoice is past due only when its due date is strictly before today:
                        ' due today gives False, due yesterday gives True.
                        r.Item("PastDue") = DueDate.Value < Date.Today
                    Else
                        ' A missing due date counts as not past due.
                        r.Item("PastDue") = False
                    End If
                    r.Item("TotalAmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("TotalAmount"))
                    r.Item("BalanceStr") = _vm.FormatAmount(r.Field(Of Decimal?)("Balance"))
                ' These record types get the same amount text as invoices but leave PastDue as
                ' DBNull.
                Case "P", "C", "CR"
                    r.Item("TotalAmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("TotalAmount"))
                    r.Item("BalanceStr") = _vm.FormatAmount(r.Field(Of Decimal?)("Balance"))
                Case "A"
                    ' Activity rows are handed whole to ActivityDetailViewModel, and no icon or
                    ' amount columns are set for them here.
                    ActivityDetailViewModel.PopulateActivityPriorityDate(r)
            End Select
        Next ' r
    End Sub ' AddExtraTimelineColumns

    ''' <summary>
    ''' Maps an order's Type code to an icon name. "O" and any unrecognized code, including Nothing,
    ''' share the plain document icon, so every order row gets an icon.
    ''' </summary>
    Private Function GetOrderIconName(OrderType As String) As String
        Select Case OrderType
            Case "O"
                Return ("document_text")
            Case "C"
                Return ("document_text_orange")
            Case "S"
                Return ("document_text_green")
            Case "Q"
                Return ("document_text_yellow")
            Case Else
                Return ("document_text")
        End Select ' OrderType
    End Function ' GetOrderIconName

End Class ' CustomerTimelineProvider
