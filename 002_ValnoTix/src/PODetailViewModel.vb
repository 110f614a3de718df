' Loads one purchase order by its GUID and presents it for a detail view. Assigning the ID starts
' an async dataset query, and when its Result arrives the handler caches the PO header row and
' detail view, starts a report-list query chosen by PO status, adds local display columns and
' fills formatted amounts. Column headings and formatted strings follow ShowForeignAmounts, and
' changing it rewrites those strings in place and raises change notifications. A timeline
' collection is queried alongside the main load and reports its own loading state and exceptions
' through handlers here.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Common
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class PODetailViewModel : Inherits DetailViewModel : Implements ITimelineViewModel
    Implements ICustomFieldViewModel
    ''' <summary>
    ''' Guid copy of the base _ID, passed to both the PO detail query and the timeline provider.
    ''' </summary>
    Private _IDNativeType As Guid
    Private _PO As DataRowView
    Private _PODetail As DataView
    ''' <summary>
    ''' WithEvents so its completion can be relayed as ReportList changes; a new instance replaces
    ''' it on every load.
    ''' </summary>
    Private WithEvents _ReportList As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
    Private _CustomFields As List(Of CustomFieldInfo)
    Private _CustomDetailDefs As DataTable
    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private _TimelineTypeFilter As List(Of String)
    ''' <summary>
    ''' Defaults to True, so headings use the PO's own CurrencyCode rather than the home currency.
    ''' </summary>
    Private _ShowForeignAmounts As Boolean = True   'We'll always show foreign currencies if applicable
    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes 'property stand-alone (not private _var) because we won't need a change notifier

    Public ReadOnly Property PO As DataRowView
        Get
            Return _PO
        End Get
    End Property

    Public ReadOnly Property PODetail As DataView
        Get
            Return _PODetail
        End Get
    End Property

    Public ReadOnly Property DefaultReportID As String
        Get
            ' Item1 of the first tuple is the report ID; this is Nothing while the report query is
            ' pending, has faulted or returned an empty list.
            Return If(Me.ReportList?.Count > 0, Me.ReportList(0).Item1, Nothing)
        End Get
    End Property

    Public ReadOnly Property ReportList() As List(Of Tuple(Of String, String))
        Get
            ' The inner If turns a missing task into False, so callers see Nothing until the task
            ' completes successfully.
            Return If(If(Me._ReportList?.IsSuccessfullyCompleted, False), Me._ReportList.Result, Nothing)
        End Get
    End Property

    Public ReadOnly Property HaveReportMenu As Boolean
        Get
            ' Coalesces the nullable comparison to False, so the menu appears only with two or
            ' more reports; a single report needs no menu.
            Return If(Me.ReportList?.Count > 1, False)
        End Get
    End Property

    Public ReadOnly Property DefaultReportName() As String
        Get
            Return If(Me.ReportList?.Count > 0, Me.ReportList(0).Item2, Nothing)
        End Get
    End Property

    Public ReadOnly Property AmountHeading() As String
        Get
            ' Example: with ShowForeignAmounts True and a PO whose CurrencyCode is "EUR", the code
            ' passed is "EUR"; before a PO is loaded it is an empty string.
            Dim CurrencyCode = If(Me.ShowForeignAmounts, DefaultIfNull(_PO?("CurrencyCode"), ""), Me.HomeCurrencyCode)
            Return AddCurrencyCode("Amount", CurrencyCode)
        End Get
    End Property

    Public ReadOnly Property BalanceHeading() As String
        Get
            Dim CurrencyCode = If(Me.ShowForeignAmounts, DefaultIfNull(_PO?("CurrencyCode"), ""), Me.HomeCurrencyCode)
            Return AddCurrencyCode("Balance", CurrencyCode)
        End Get
    End Property

    Public ReadOnly Property DiscountHeading() As String
        Get
            Dim CurrencyCode = If(Me.ShowForeignAmounts, DefaultIfNull(_PO?("CurrencyCode"), ""), Me.HomeCurrencyCode)
            Return AddCurrencyCode("Discount", CurrencyCode)
        End Get
    End Property

    Public ReadOnly Property TotalHeading() As String
        Get
            Dim CurrencyCode = If(Me.ShowForeignAmounts, DefaultIfNull(_PO?("CurrencyCode"), ""), Me.HomeCurrencyCode)
            Return AddCurrencyCode("Total", CurrencyCode)
        End Get
    End Property

    Public Property ShowForeignAmounts As Boolean
        Get
            Return _ShowForeignAmounts
        End Get
        Set(NewValue As Boolean)
            _ShowForeignAmounts = NewValue
            ' Before the first load this only stores the flag; the Result handler later applies it
            ' through OnDisplayCurrencyChanged.
            If _PO IsNot Nothing AndAlso Results.Result IsNot Nothing Then OnDisplayCurrencyChanged()
        End Set
    End Property

    Public Sub New(User As IUser, GUIDPO As Guid)
        MyBase.New(User, DataPresentationTypes.Purchase_Detail)
        Dim q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(User)
        Me.TimelineTypes = New TimelineTypeList(q.GetPOTimelineTypes())
        ' The filter is restored before ID is assigned because QueryTimeline, started from
        ' IDChanged, reads TimelineTypeFilter.
        _TimelineTypeFilter = RestoreTimelineTypeSelections(Me.TimelineTypes)
        Me.ID = GUIDPO
    End Sub

    Protected Overrides Sub IDChanged()
        _IDNativeType = _ID
        'THIS FIXES THE "5-SECOND DELAY" ISSUE
        Dim q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' Replacing _Results with a new task object is what later raises its Result notification
        ' to Results_PropertyChanged.
        _Results = New NotifyTaskCompletion(Of DataSet)(q.GetPODetailAsync(_IDNativeType))
        QueryTimeline() ' start query for information to be shown at the bottom
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
        Handles _Results.PropertyChanged
        ' Only the Result notification matters here; other task state changes are ignored.
        If e.PropertyName = "Result" Then
            'General data needed for all types
            If Me.Results.Result.Tables("PO").Rows.Count > 0 Then
                ' The header is taken as the first row of the default view, so bindings see later
                ' edits such as TotalAmountStr.
                _PO = Me.Results.Result.Tables("PO").DefaultView(0)
                _PODetail = Me.Results.Result.Tables("PODetail").DefaultView
                _Caption = String.Format("Purchase Order {0} - {1}", _PO("PONumber"), _PO("VendorID"))
                ' Must follow the _PO assignment because the report document type is chosen from
                ' POStatus.
                _ReportList = GetPOReportList()
                _CustomFields = GetCustomFieldInfo(Me.Results.Result.Tables("CustomFields"))
                _CustomDetailDefs = Me.Results.Result.Tables("CustomDetailDefinitions")

                ' Order matters: the columns must exist before OnDisplayCurrencyChanged writes
                ' them, and the detail columns need _CustomDetailDefs set just above.
                AddExtraPOColumns()
                AddExtraPODetailColumns()
                OnDisplayCurrencyChanged()
            Else
                'don't know if/when we will get a PO doc that doesn't exist (ACCTivate returns Canceled?!), but this
                '  will ensure that at least we don't crash...
                _PO = Nothing
                _PODetail = Nothing
                _ReportList = Nothing
                _Caption = Nothing
                _CustomFields = Nothing
                _CustomDetailDefs = Nothing
            End If

            'Notify that all data has changed
            Dim PropsChanged() As String = {"Caption", "ShowSpinner", "PO", "PODetail",
                                            "RequestedPastDue", "PromisedPastDue", "ReportList",
                                            "HaveReportMenu", "DefaultReportName", "CustomFields"}
            ' Raised after either branch so bound controls refresh both for a loaded PO and for an
            ' empty result; ShowSpinner is included because loading has ended.
            For Each PropChanged As String In PropsChanged
                OnPropertyChanged(New PropertyChangedEventArgs(PropChanged))
            Next
        End If
    End Sub

    Private Function GetPOReportList() As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
        Dim DocType As String
        ' Maps POStatus to a report document type; for example "X" gives "POCan" and a missing
        ' status gives "PO", while any unmapped code returns Nothing, leaving ReportList Nothing
        ' and no report menu.
        Select Case CStr(DefaultIfNull(_PO("POStatus"), ""))
            Case "Q"
                DocType = "PORFQ"
            Case "A"
                DocType = "POReq"
            Case "E"
                DocType = "POPrf"
            Case "I", "C", ""
                DocType = "PO"
            Case "X"
                DocType = "POCan"
            Case Else
                Return Nothing
        End Select

        Dim q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' Reports are requested for both the status-specific type and the generic "PO" type.
        Dim ReportNotificationObject As New NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))(
            q.GetReportListAsync({DocType, "PO"}, ""))
        Return ReportNotificationObject
    End Function

    Private Sub _ReportList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
        Handles _ReportList.PropertyChanged
        If e.PropertyName = "Result" Then
            OnPropertyChanged(New PropertyChangedEventArgs("ReportList"))
            OnPropertyChanged(New PropertyChangedEventArgs("HaveReportMenu"))
            OnPropertyChanged(New PropertyChangedEventArgs("DefaultReportName"))
        ElseIf _ReportList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
            ProviderException(_ReportList.Exception)
        End If
    End Sub

    Public ReadOnly Property RequestedPastDue() As Boolean
        Get
            If _PO Is Nothing Then Return False
            '  customer definitions are: never show past due if PO is Completed
            If IsDBNull(_PO("DateRequested")) OrElse DefaultIfNull(_PO("POStatus"), "") = "C" Then Return False
            ' Example: a status "I" PO requested for yesterday gives True; one requested for today
            ' gives False because the comparison is strict.
            Return (CDate(_PO("DateRequested")) < Date.Today)
        End Get
    End Property

    Public ReadOnly Property PromisedPastDue() As Boolean
        Get
            If _PO Is Nothing Then Return False
            '  customer definitions are: never show past due if PO is Completed
            If IsDBNull(_PO("PromisedDate")) OrElse DefaultIfNull(_PO("POStatus"), "") = "C" Then Return False
            Return (CDate(_PO("PromisedDate")) < Date.Today)
        End Get
    End Property

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property

    Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
        Get
            Return _CustomFields
        End Get
    End Property

    Public Function Validate_CreateReceiptFromPO(ByRef ErrorMessage As String) As Boolean
        ' Requires a loaded PO. Returns True only for a PO that is not a quote ("Q") and has a
        ' warehouse; on success ErrorMessage is left unchanged.
        If DefaultIfNull(_PO("POStatus"), "") = "Q" Then
            ErrorMessage = String.Format("Purchase order {0} has not been issued yet.", _PO("PONumber"))
        ElseIf IsDBNull(_PO("GUIDWarehouse")) Then
            ErrorMessage = String.Format("Purchase order {0} does not have a warehouse set. " &
                                         "Please select a warehouse before receiving.", _PO("PONumber"))
        Else
            Return True
        End If
        Return False
    End Function

    Protected Friend Sub MarkPOAsPrinted(GUIDPO As Guid)
        ' Opens its own connection for each call and stamps the server time through GetDate(); it
        ' acts on the GUID passed in, not on the loaded PO.
        Using Connect = _User.OpenDBConnectionADODotNet
            Using CmdUpdate = New SqlCommand("UPDATE tbPO SET Printed=1, DatePrinted=GetDate() " &
                                             "WHERE GUIDPO=@GUIDPO", Connect)
                CmdUpdate.Parameters.AddWithValue("@GUIDPO", GUIDPO)
                CmdUpdate.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub _Timeline_Exception(ex As Exception) Handles _Timeline.Exception
        ProviderException(ex)
    End Sub

    Private Sub Timeline_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
        Handles _Timeline.PropertyChanged
        ' Refreshes only when loading finishes, so intermediate notifications don't rebind the
        ' list.
        If e.PropertyName = "IsLoading" AndAlso Not _Timeline.IsLoading Then
            OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
            OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
        End If
    End Sub

    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        'set to start acquiring timeline data
        Dim q As New Queries(_User)
        ' The provider captures the current filter and look-for text, so changes to either take
        ' effect only on the next QueryTimeline call.
        Me._Timeline = New NotifyTaskCompletionCollection(
            New POTimelineProvider(_User, Me._IDNativeType, Me.TimelineTypeFilter, Me.TimelineLookFor, Me))
        Dim Count = Me._Timeline.Count   'reading this count causes the provider to be called (does everything)
        ' Raised now because a timeline load has just started.
        OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
    End Sub

    Public Property TimelineTypeFilter() As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set(Value As List(Of String))
            _TimelineTypeFilter = Value
            ' Persists the selection but does not re-query; QueryTimeline must be called to apply
            ' it.
            SaveTimelineTypeSelections(Value)
        End Set
    End Property

    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

    Private Sub OnDisplayCurrencyChanged()
        ' The prefix picks which source columns are read: "Foreign" & "TotalAmount" reads
        ' ForeignTotalAmount, while an empty prefix reads TotalAmount.
        Dim Currency = If(Me.ShowForeignAmounts, "Foreign", "")
        ' This assumes results have arrived with at least one PO row. The ShowForeignAmounts
        ' setter calls it only then; otherwise the load applies the setting.
        Dim r = Me.Results.Result.Tables("PO").Rows(0)
        r("TotalAmountStr") = Me.FormatAmount(r.Field(Of Decimal?)(Currency & "TotalAmount"))

        'Update the PODetail table
        Dim PODetail = Me.Results.Result.Tables("PODetail")
        ' Every detail row is rewritten in place, reusing r as the row variable.
        For Each PODetailRow As DataRow In PODetail.Rows
            r = PODetailRow
            r("DisplayPriceStr") = Me.FormatPrice(r.Field(Of Decimal?)(Currency & "DisplayPrice"))
            r("DisplayAmountStr") = Me.FormatAmount(r.Field(Of Decimal?)(Currency & "DisplayAmount"))
        Next

        ' PO and PODetail are raised so bound views reread the rewritten string columns along with
        ' the new headings.
        Dim PropsChanged() As String = {"AmountHeading", "BalanceHeading", "DiscountHeading", "TotalHeading",
                                        "PO", "PODetail"}
        For Each PropChanged As String In PropsChanged
            OnPropertyChanged(New PropertyChangedEventArgs(PropChanged))
        Next
    End Sub

    Private Sub AddExtraPOColumns()
        Dim t = Me.Results.Result.Tables("PO")
        ' Runs once per loaded dataset; adding a column whose name already exists in the table
        ' throws.
        With t.Columns
            'Add additional columns to the PO table
            .Add("TotalAmountStr", GetType(String))
        End With
    End Sub

    ''' <summary>Add extra columns that we will use locally</summary>
    Private Sub AddExtraPODetailColumns()
        Dim t = Me.Results.Result.Tables("PODetail")
        With t.Columns
            'Add additional columns to the PODetail table
            .Add("CustomFields", GetType(List(Of CustomFieldInfo)))
            .Add("DisplayPriceStr", GetType(String))
            .Add("DisplayAmountStr", GetType(String))
        End With

        ' Without any custom detail definitions the CustomFields column stays DBNull in every row.
        If _CustomDetailDefs IsNot Nothing AndAlso _CustomDetailDefs.Rows.Count > 0 Then
            'fill in the custom fields for each row of the PO detail
            For Each r As DataRow In t.Rows
                r("CustomFields") = GetCustomDetailFields(r, _CustomDetailDefs)
            Next
        End If
    End Sub
End Class
