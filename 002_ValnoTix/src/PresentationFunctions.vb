' Supplies a purchase order timeline to a paged, asynchronous list, and defines the shared routed
' commands used by presentation screens. BeginFetchCount and BeginFetchRange start a query through
' Queries, wrap the task in NotifyTaskCompletion, and return at once. The wrapper's
' property-change callbacks then turn the task outcome into the provider's events. A successful
' range has formatted amount columns added, using the view model, before it is handed on. Filter,
' search text, purchase order key and user are fixed at construction, so the count and every range
' come from the same criteria.
Imports System.ComponentModel
Imports System.Windows.Input
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.DataPresentation

''' <summary>
''' Implements the asynchronous items-provider contract. Results reach the consumer only through the
''' five events, never through return values.
''' </summary>
Public Class POTimelineProvider
    Implements ACCTivateAppInterfaces.IItemsProviderAsync

    Private ReadOnly _User As ACCTivateAppInterfaces.IUser
    Private ReadOnly _GUIDPO As System.Guid
    ''' <summary>
    ''' Passed unchanged to both the count query and the range query, so the total count and the
    ''' fetched pages are filtered alike. The same holds for _LookFor.
    ''' </summary>
    Private ReadOnly _TypeFilter As List(Of String)
    Private ReadOnly _LookFor As String
    ''' <summary>
    ''' Used only for FormatAmount when building the display string columns.
    ''' </summary>
    Private ReadOnly _vm As PODetailViewModel

    Public Sub New(User As ACCTivateAppInterfaces.IUser, GUIDPO As System.Guid, TypeFilter As List(Of String), LookFor As String, vm As PODetailViewModel)
        _User = User
        _GUIDPO = GUIDPO
        _TypeFilter = TypeFilter
        _LookFor = LookFor
        _vm = vm
    End Sub

    Public Event CountLoaded As ACCTivateAppInterfaces.IItemsProviderAsync.CountLoadedEventHandler Implements ACCTivateAppInterfaces.IItemsProviderAsync.CountLoaded
    Public Event CountLoadFailed As ACCTivateAppInterfaces.IItemsProviderAsync.CountLoadFailedEventHandler Implements ACCTivateAppInterfaces.IItemsProviderAsync.CountLoadFailed
    Public Event RangeLoaded As ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoadedEventHandler Implements ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoaded
    Public Event RangeLoadFailed As ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoadFailedEventHandler Implements ACCTivateAppInterfaces.IItemsProviderAsync.RangeLoadFailed
    Public Event Exception As ACCTivateAppInterfaces.IItemsProviderAsync.ExceptionEventHandler Implements ACCTivateAppInterfaces.IItemsProviderAsync.Exception

    ''' <summary>
    ''' Builds a new Queries bound to the user for each call. The count arrives later through
    ''' CountStatusChanged, which is registered here as the wrapper's change callback.
    ''' </summary>
    Public Sub BeginFetchCount() Implements ACCTivateAppInterfaces.IItemsProviderAsync.BeginFetchCount
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        Dim ctc As New NotifyTaskCompletion(Of Object)(queries.GetPOTimelineCountAsync(_GUIDPO, _TypeFilter, _LookFor), AddressOf CountStatusChanged)
    End Sub

    ''' <summary>
    ''' Can be called for several property notifications from one task. Each branch therefore tests
    ''' both the task state and the notified property name, so a given outcome raises its event only
    ''' on its own matching notification. Notifications for any other property fall through both
    ''' branches. For example, a successful count of 42 raises CountLoaded(42) once, when
    ''' "IsSuccessfullyCompleted" is notified.
    ''' </summary>
    Private Sub CountStatusChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

        Dim nt As NotifyTaskCompletion(Of Object) = DirectCast(sender, NotifyTaskCompletion(Of Object))

        If nt.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            RaiseEvent CountLoaded(CInt(nt.Result))
        ElseIf (nt.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (nt.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            ' A fault and a cancellation both report a failed count. Only a fault can go on to
            ' raise Exception, and only when IsRealSqlException accepts it, so cancellations never
            ' reach the Exception event.
            RaiseEvent CountLoadFailed()
            If e.PropertyName = "IsFaulted" Then
                If ListViewModel.IsRealSqlException(nt.Exception) Then
                    RaiseEvent Exception(nt.Exception)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The start index is given to the wrapper as extra data, and RangeStatusChanged reads it back
    ''' from nt.Data. This lets each result or failure name the range it belongs to when several
    ''' fetches are outstanding.
    ''' </summary>
    Public Sub BeginFetchRange(index As Integer, count As Integer) Implements ACCTivateAppInterfaces.IItemsProviderAsync.BeginFetchRange
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        Dim ctc As New NotifyTaskCompletion(Of DataView)(queries.GetPOTimelineAsync(_GUIDPO, _TypeFilter, _LookFor, index, count), index, AddressOf RangeStatusChanged)
    End Sub

    ''' <summary>
    ''' Follows the same state and property-name checks as CountStatusChanged. The difference is
    ''' that both outcomes carry the original start index.
    ''' </summary>
    Private Sub RangeStatusChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

        Dim nt As NotifyTaskCompletion(Of DataView) = DirectCast(sender, NotifyTaskCompletion(Of DataView))

        If nt.IsSuccessfullyCompleted AndAlso e.PropertyName = "IsSuccessfullyCompleted" Then
            ' Must run before RangeLoaded is raised, so listeners receive rows whose string
            ' columns are already filled in.
            AddExtraTimelineColumns(nt.Result)
            RaiseEvent RangeLoaded(CInt(nt.Data), nt.Result)
        ElseIf (nt.IsFaulted AndAlso e.PropertyName = "IsFaulted") OrElse (nt.IsCanceled AndAlso e.PropertyName = "IsCanceled") Then
            ' A failed range still reports its start index, so the consumer can tell which page
            ' failed to load.
            RaiseEvent RangeLoadFailed(CInt(nt.Data))
            If e.PropertyName = "IsFaulted" Then
                If ListViewModel.IsRealSqlException(nt.Exception) Then
                    RaiseEvent Exception(nt.Exception)
                End If
            End If
        End If
    End Sub

    Public Sub Cancel() Implements ACCTivateAppInterfaces.IItemsProviderAsync.Cancel
    End Sub

    ''' <summary>
    ''' Changes the table underneath the returned view in place, adding three string columns. Adding
    ''' a column name that already exists throws, so this must run at most once per table. It is
    ''' called once per successful range result.
    ''' </summary>
    Private Sub AddExtraTimelineColumns(TimelineView As DataView)
        Dim tbl As DataTable = TimelineView.Table
        With tbl.Columns
            .Add("AmountStr", GetType(String))
            .Add("DiscountAmountStr", GetType(String))
            .Add("BalanceStr", GetType(String))
        End With
        ' Newly added columns start as DBNull in every row. Only the record types handled below
        ' get values, and all other rows keep DBNull in all three columns.
        For Each r As DataRow In tbl.Rows
            ' A null RecordType matches neither case, so that row is left unformatted.
            Select Case r.Field(Of String)("RecordType")
                ' Type "I" rows get amount, discount and balance strings. Type "R" rows get only
                ' the amount string, leaving their discount and balance strings DBNull.
                Case "I"
                    ' Field(Of Decimal?) returns Nothing for a DBNull cell instead of throwing, so
                    ' FormatAmount may receive Nothing.
                    r("AmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("Amount"))
                    r("DiscountAmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("DiscountAmount"))
                    r("BalanceStr") = _vm.FormatAmount(r.Field(Of Decimal?)("Balance"))
                Case "R"
                    r("AmountStr") = _vm.FormatAmount(r.Field(Of Decimal?)("Amount"))
            End Select
        Next
    End Sub
End Class

''' <summary>
''' Each field is one shared command instance, created once with a name and PresentationCommands as
''' owner type. Bindings and command sources match on these instances, so each field must keep
''' referring to the same object.
''' </summary>
Public Module PresentationCommands
    ''' <summary>
    ''' Plain RoutedCommand fields carry no display text. Only the RoutedUICommand fields supply
    ''' text, as their first constructor argument.
    ''' </summary>
    Public SetCaption As RoutedCommand = New RoutedCommand("SetCaption", GetType(PresentationCommands))
    Public Reload As RoutedCommand = New RoutedCommand("Reload", GetType(PresentationCommands))
    Public OpenFilter As RoutedCommand = New RoutedCommand("OpenFilter", GetType(PresentationCommands))
    Public OpenActivity As RoutedCommand = New RoutedCommand("OpenActivity", GetType(PresentationCommands))
    Public OpenCustomer As RoutedCommand = New RoutedCommand("OpenCustomer", GetType(PresentationCommands))
    Public OpenOrder As RoutedCommand = New RoutedCommand("OpenOrder", GetType(PresentationCommands))
    Public OpenProduct As RoutedCommand = New RoutedCommand("OpenProduct", GetType(PresentationCommands))
    Public OpenPO As RoutedCommand = New RoutedCommand("OpenPO", GetType(PresentationCommands))
    Public OpenVendor As RoutedCommand = New RoutedCommand("OpenVendor", GetType(PresentationCommands))
    Public OpenContactVendor As RoutedCommand = New RoutedCommand("OpenContactVendor", GetType(PresentationCommands))
    Public OpenTransaction As RoutedCommand = New RoutedCommand("OpenTransaction", GetType(PresentationCommands))
    Public OpenInvoice As RoutedCommand = New RoutedCommand("OpenInvoice", GetType(PresentationCommands))
    Public OpenPOInvoice As RoutedCommand = New RoutedCommand("OpenPOInvoice", GetType(PresentationCommands))
    Public NewItem As RoutedCommand = New RoutedCommand("NewItem", GetType(PresentationCommands))
    Public DisplayMap As RoutedCommand = New RoutedCommand("DisplayMap", GetType(PresentationCommands))
    Public OpenBrowser As RoutedCommand = New RoutedCommand("OpenBrowser", GetType(PresentationCommands))
    ''' <summary>
    ''' Unlike its neighbours, this is a RoutedUICommand, so it carries the display text "Note"
    ''' alongside its name.
    ''' </summary>
    Public NewNote As RoutedUICommand = New RoutedUICommand("Note", "NewNote", GetType(PresentationCommands))
    Public EditNote As RoutedCommand = New RoutedCommand("EditNote", GetType(PresentationCommands))
    Public EditPicklist As RoutedCommand = New RoutedCommand("EditPicklist", GetType(PresentationCommands))
    Public EditEmail As RoutedCommand = New RoutedCommand("EditEmail", GetType(PresentationCommands))
    Public EditCustomer As RoutedCommand = New RoutedCommand("EditCustomer", GetType(PresentationCommands))
    Public EmailCustomer As RoutedCommand = New RoutedCommand("EmailCustomer", GetType(PresentationCommands))
    Public PrintCustomer As RoutedCommand = New RoutedCommand("PrintCustomer", GetType(PresentationCommands))
    Public EditOrder As RoutedCommand = New RoutedCommand("EditOrder", GetType(PresentationCommands))
    Public CopyOrder As RoutedCommand = New RoutedCommand("CopyOrder", GetType(PresentationCommands))
    Public EmailOrder As RoutedCommand = New RoutedCommand("EmailOrder", GetType(PresentationCommands))
    Public PrintOrder As RoutedCommand = New RoutedCommand("PrintOrder", GetType(PresentationCommands))
    Public EditInvoice As RoutedCommand = New RoutedCommand("EditInvoice", GetType(PresentationCommands))
    Public VoidInvoice As RoutedCommand = New RoutedCommand("VoidInvoice", GetType(PresentationCommands))
    Public EmailInvoice As RoutedCommand = New RoutedCommand("EmailInvoice", GetType(PresentationCommands))
    Public PrintInvoice As RoutedCommand = New RoutedCommand("PrintInvoice", GetType(PresentationCommands))
    Public EditProduct As RoutedCommand = New RoutedCommand("EditProduct", GetType(PresentationCommands))
    Public EmailProduct As RoutedCommand = New RoutedCommand("EmailProduct", GetType(PresentationCommands))
    Public PrintProduct As RoutedCommand = New RoutedCommand("PrintProduct", GetType(PresentationCommands))
    Public EditPO As RoutedCommand = New RoutedCommand("EditPO", GetType(PresentationCommands))
    Public PrintPO As RoutedCommand = New RoutedCommand("PrintPO", GetType(PresentationCommands))
    Public EmailPO As RoutedCommand = New RoutedCommand("EmailPO", GetType(PresentationCommands))
    Public EditTransaction As RoutedCommand = New RoutedCommand("EditTransaction", GetType(PresentationCommands))
    Public EditActivity As RoutedCommand = New RoutedCommand("EditActivity", GetType(PresentationCommands))
    Public EmailActivity As RoutedCommand = New RoutedCommand("EmailActivity", GetType(PresentationCommands))
    Public PrintActivity As RoutedCommand = New RoutedCommand("PrintActivity", GetType(PresentationCommands))
    ''' <summary>
    ''' The Create commands are RoutedUICommands whose text reads as the item to create. Several
    ''' share the same text, such as "Business activity" or "Credit memo", but they differ in name
    ''' and instance, so they are separate commands. A handler for one does not respond to another.
    ''' </summary>
    Public CreateSalesOrderForCustomer As RoutedUICommand = New RoutedUICommand("Sales order", "CreateSalesOrderForCustomer", GetType(PresentationCommands))
    Public CreateCreditMemoForCustomer As RoutedUICommand = New RoutedUICommand("Credit memo", "CreateCreditMemoForCustomer", GetType(PresentationCommands))
    Public CreateQuoteForCustomer As RoutedUICommand = New RoutedUICommand("Sales quote", "CreateQuoteForCustomer", GetType(PresentationCommands))
    Public CreateBAFromCustomer As RoutedUICommand = New RoutedUICommand("Business activity", "CreateBAFromCustomer", GetType(PresentationCommands))
    Public CreateCreditMemoFromOrder As RoutedUICommand = New RoutedUICommand("Credit memo", "CreateCreditMemoFromOrder", GetType(PresentationCommands))
    Public CreateDropShipPOFromOrder As RoutedUICommand = New RoutedUICommand("Drop ship PO", "CreateDropShipPOFromOrder", GetType(PresentationCommands))
    Public CreateSpecialOrderPOFromOrder As RoutedUICommand = New RoutedUICommand("Special order PO", "CreateSpecialOrderPOFromOrder", GetType(PresentationCommands))
    Public CreateAssemblyFromOrder As RoutedUICommand = New RoutedUICommand("Assembly session", "CreateAssemblyFromOrder", GetType(PresentationCommands))
    Public CreateBAFromOrder As RoutedUICommand = New RoutedUICommand("Business activity", "CreateBAFromOrder", GetType(PresentationCommands))
    Public CreateBAFromProduct As RoutedUICommand = New RoutedUICommand("Business activity", "CreateBAFromProduct", GetType(PresentationCommands))
    Public CreateReceiptFromPO As RoutedUICommand = New RoutedUICommand("Receipt", "CreateReceiptFromPO", GetType(PresentationCommands))
    Public CreateInvoiceFromPO As RoutedUICommand = New RoutedUICommand("Invoice", "CreateInvoiceFromPO", GetType(PresentationCommands))
    Public CreateBAFromPO As RoutedUICommand = New RoutedUICommand("Business activity", "CreateBAFromPO", GetType(PresentationCommands))
    Public CreateBAFromActivity As RoutedUICommand = New RoutedUICommand("Related business activity", "CreateBAFromActivity", GetType(PresentationCommands))
    Public CreateQuoteFromActivity As RoutedUICommand = New RoutedUICommand("Sales quote", "CreateQuoteFromActivity", GetType(PresentationCommands))
    Public CreateSalesOrderFromActivity As RoutedUICommand = New RoutedUICommand("Sales order", "CreateSalesOrderFromActivity", GetType(PresentationCommands))
    Public CreateServiceOrderFromActivity As RoutedUICommand = New RoutedUICommand("Service order", "CreateServiceOrderFromActivity", GetType(PresentationCommands))
    Public CreateCreditMemoFromActivity As RoutedUICommand = New RoutedUICommand("Credit memo", "CreateCreditMemoFromActivity", GetType(PresentationCommands))
    Public CreatePOForVendor As RoutedUICommand = New RoutedUICommand("Purchase order", "CreatePOForVendor", GetType(PresentationCommands))
    Public CreateBAFromVendor As RoutedUICommand = New RoutedUICommand("Business activity", "CreateBAFromVendor", GetType(PresentationCommands))
End Module
