Imports System.Windows.Media
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces

''' <summary>
''' Provider for asynch loading of the product timeline.
''' </summary>
''' <remarks></remarks>
Public Class ProductTimelineProvider
    Implements IItemsProviderAsync


    Private ReadOnly _User As IUser 'ACCtivate user


    'GuidProduct to display timeline for => used only in count or range fetch, that's why we can have multiple ViewModels displaying the same timeline information.
    Private ReadOnly _GUIDProduct As Guid
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String

    Public Event CountLoaded As IItemsProviderAsync.CountLoadedEventHandler Implements IItemsProviderAsync.CountLoaded
    Public Event CountLoadFailed As IItemsProviderAsync.CountLoadFailedEventHandler Implements IItemsProviderAsync.CountLoadFailed

    Public Event RangeLoaded As IItemsProviderAsync.RangeLoadedEventHandler Implements IItemsProviderAsync.RangeLoaded
    Public Event RangeLoadFailed As IItemsProviderAsync.RangeLoadFailedEventHandler Implements IItemsProviderAsync.RangeLoadFailed


    'Raised when encountering a true SQL exception
    Public Event Exception As IItemsProviderAsync.ExceptionEventHandler Implements IItemsProviderAsync.Exception

    ''' <summary>
    ''' TypeFilter is stored by reference, so later changes by the caller affect every subsequent
    ''' fetch.
    ''' </summary>
    Public Sub New(User As IUser, GUIDProduct As Guid, TypeFilter As List(Of String), LookFor As String)
        _User = User
        _GUIDProduct = GUIDProduct
        _TypeFilter = TypeFilter
        _LookFor = LookFor
    End Sub

    ''' <summary>
    ''' Start loading the record count.
    ''' </summary>
    ''' <remarks>When done raises one of the following load outcomes: <see cref="CountLoaded"/>, <see cref="CountLoadFailed"/></remarks>
    Public Sub BeginFetchCount() Implements IItemsProviderAsync.BeginFetchCount
        ' Each fetch builds its own Queries object for this user, so count and range requests
        ' share no query state.
        Dim queries As New Queries(_User)
        Dim CountLoadTask As New NotifyTaskCompletion(Of Object)(queries.GetProductTimelineCountAsync(_GUIDProduct, _TypeFilter, _LookFor), AddressOf CountStatusChanged)
    End Sub

    Private Sub CountStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim TaskObject As NotifyTaskCompletion(Of Object) = CType(sender, NotifyTaskCompletion(Of Object))
        ' PropertyChanged fires once per changed property, so checking the name as well as the
        ' state makes each outcome raise exactly one event.
        If TaskObject.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then                'Only act on completed event
            RaiseEvent CountLoaded(CType(TaskObject.Result, Integer))
        ElseIf (TaskObject.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (TaskObject.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent CountLoadFailed()
            ' CountLoadFailed is always raised first. Exception follows only for faulted tasks
            ' whose error counts as a real SQL exception; cancellations never raise it.
            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(TaskObject.Exception) Then RaiseEvent [Exception](TaskObject.Exception)
        End If
    End Sub

    ''' <summary>
    ''' Start loading a range of records.
    ''' </summary>
    ''' <param name="index">Zero based index of first record to be fetched.</param>
    ''' <param name="count">Number of record to be fetched (less than count requested if index + count would exceed total count).</param>
    ''' <remarks>When done raises one of the following load outcomes: <see cref="RangeLoaded"/>, <see cref="RangeLoadFailed"/></remarks>
    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements IItemsProviderAsync.BeginFetchRange
        Dim queries As New Queries(_User)
        Dim RangeLoadTask As New NotifyTaskCompletion(Of DataView)(queries.GetProductTimelineAsync(_GUIDProduct, _TypeFilter, _LookFor, index, count), index, AddressOf RangeStatusChanged)
    End Sub


    Private Sub RangeStatusChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim TaskObject As NotifyTaskCompletion(Of DataView) = CType(sender, NotifyTaskCompletion(Of DataView))  'Get Handle to Task
        If TaskObject.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then                'Only act on completed event
            ' Columns are added before RangeLoaded so handlers always receive rows with the
            ' display fields filled in.
            AddExtraTimelineColumns(TaskObject.Result)
            RaiseEvent RangeLoaded(CType(TaskObject.Data, Integer), TaskObject.Result)
        ElseIf (TaskObject.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (TaskObject.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            RaiseEvent RangeLoadFailed(CType(TaskObject.Data, Integer))
            If e.PropertyName = "IsFaulted" AndAlso ListViewModel.IsRealSqlException(TaskObject.Exception) Then RaiseEvent [Exception](TaskObject.Exception)
        End If
    End Sub

    ''' <summary>
    ''' Don't really cancel; just let already started queries to finish
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Cancel() Implements IItemsProviderAsync.Cancel         'Cancel notifications are handled on the WaitVC level.
    End Sub


    ''' <summary>
    ''' Add extra columns needed to display the data on a timeline
    ''' </summary>
    ''' <param name="TimelineView"></param>
    ''' <remarks></remarks>
    Private Sub AddExtraTimelineColumns(TimelineView As DataView)
        ' Adding a column name that already exists throws, so this must run only once per table.
        With TimelineView.Table
            With .Columns
                'Add to all entries
                .Add("PriorityDate", GetType(Tuple(Of String, SolidColorBrush)))
                .Add("IconName", GetType(String))
                .Add("QuantityAndUnit", GetType(String))

                If .Contains("Contact") AndAlso .Contains("Phone") Then
                    ' This is a computed column, so it stays current as Contact or Phone change.
                    ' The separator appears only when both are non-empty.
                    .Add("ContactInfo", GetType(String), "Contact + IIF(Contact<>'' AND Phone<>'', ', ', '') + Phone")
                End If
            End With

            For Each row As DataRow In .Rows
                Dim RecordType As String = row.Field(Of String)("RecordType")
                Select Case RecordType
                    Case "N"
                        row("IconName") = DetailViewModel.GetNoteIconName(row)
                    Case "E"
                        row("IconName") = DetailViewModel.GetEmailIconName(row)
                    Case "O"
                        Dim OrderStatus As String = row.Field(Of String)("OrderStatus")
                        Dim EntryDate As Date? = row.Field(Of Date?)("EntryDate")
                        Dim StatusDate As Date? = row.Field(Of Date?)("StatusDate")
                        Dim RequestedShipDate As Date? = row.Field(Of Date?)("RequestedShipDate")
                        Dim ShipmentPromisedDate As Date? = row.Field(Of Date?)("ShipmentPromisedDate")
                        Dim DontShipBefore As Date? = row.Field(Of Date?)("DontShipBefore")
                        Dim DontShipAfter As Date? = row.Field(Of Date?)("DontShipAfter")
                        row("PriorityDate") = DetailViewModel.GetPriorityDate(OrderStatus, EntryDate, StatusDate, RequestedShipDate, ShipmentPromisedDate, DontShipBefore, DontShipAfter)
                    Case "P"
                        Dim POStatus As String = row.Field(Of String)("POStatus")
                        ' Purchase orders take their entry date from SortTimestamp, not from an
                        ' EntryDate column.
                        Dim EntryDate As Date? = row.Field(Of Date?)("SortTimestamp")
                        Dim StatusDate As Date? = row.Field(Of Date?)("StatusDate")
                        Dim DateRequested As Date? = row.Field(Of Date?)("DateRequested")
                        Dim PromisedDate As Date? = row.Field(Of Date?)("PromisedDate")
                        Dim DontShipBefore As Date? = row.Field(Of Date?)("DontShipBefore")
                        Dim DontShipAfter As Date? = row.Field(Of Date?)("DontShipAfter")
                        row("PriorityDate") = DetailViewModel.GetPriorityDate(POStatus, EntryDate, StatusDate, DateRequested, PromisedDate, DontShipBefore, DontShipAfter)
                    Case "A"
                        ' The activity helper writes its result into the row itself.
                        ActivityDetailViewModel.PopulateActivityPriorityDate(row)
                    Case Else
                        ' Record types starting with "T" are stock transactions. Their second
                        ' character picks the icon.
                        If row.Field(Of String)("RecordType").StartsWith("T") Then
                            row("IconName") = GetTransactionIconName(row.Field(Of String)("RecordType"))
                            ' Examples: 1234.5 shows as "1,234.5", 2 as "2", and 0.12345 is
                            ' rounded to "0.123". The unit is appended after a space only when it
                            ' is non-empty, so there is never a trailing space.
                            If Not IsDBNull(row("Quantity")) Then row("QuantityAndUnit") = row.Field(Of Decimal)("Quantity").ToString("#,0.###") & If(String.IsNullOrEmpty(row.Field(Of String)("Unit")), "", " " & row.Field(Of String)("Unit"))
                        End If
                End Select
            Next
        End With
    End Sub

    Private Function GetTransactionIconName(RecordType As String) As String

        ' Only a single character after the "T" matches. A bare "T" or a longer suffix falls
        ' through.
        Select Case RecordType.Substring(1)
            Case "A"
                Return "compress2"
            Case "P"
                Return "objects_transform2"
            Case "C"
                Return "object_cone"
            Case "V"
                Return "compress"
            Case "N"
                Return "document_page_number"
            Case "I"
                Return "box_out"       'Icon for transaction moving inventory in (i.e. transfer in);
            Case "L"
                Return "airplane"
            Case "R"
                Return "box_into"
            Case "X"
                Return "forklift"       'only used for local transfers, not between two different sites (legacy feature)
        End Select
        ' Unknown transaction types return Nothing and get no icon.
        Return Nothing

    End Function
End Class
