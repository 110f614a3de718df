' Loads one invoice and its timeline and exposes them for binding. Setting ID runs IDChanged,
' which starts an asynchronous detail query and a timeline query. When the detail DataSet arrives,
' Results_PropertyChanged takes the header row, detail view and custom fields from it, adds
' display-string columns and fills them through OnDisplayCurrencyChanged. It then raises change
' notifications for every derived property. ShowForeignAmounts rewrites those strings in place
' between the home and foreign currency columns, and the timeline reports completion through its
' own IsLoading notification.
Imports System.ComponentModel
Imports ACCTivateApp

Public Class InvoiceDetailViewModel
    Inherits DetailViewModel
    Implements ITimelineViewModel
    Implements ICustomFieldViewModel

    Private _IDNativeType As Guid
    Private _Header As DataRowView
    Public ReadOnly Property Header As DataRowView
        Get
            Return _Header
        End Get
    End Property
    Private _Detail As DataView
    Public ReadOnly Property Detail As DataView
        Get
            Return _Detail
        End Get
    End Property
    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private _CustomFields As List(Of CustomFieldInfo)
    Private _CustomDetailDefs As DataTable
    Private _TimelineTypeFilter As List(Of String)
    Private _ShowForeignAmounts As Boolean = True

    Public Sub New(User As ACCTivateAppInterfaces.IUser, GUIDInvoice As Guid)
        MyBase.New(User, ACCTivateAppInterfaces.DataPresentationTypes.Invoice)
        ' Timeline types and the saved filter are set up before ID is assigned, so
        ' TimelineTypeFilter is already filled when QueryTimeline reads it from IDChanged.
        Dim queries As New ACCTivate.DataPresentation.Queries(User)
        _TimelineTypes = New TimelineTypeList(queries.GetInvoiceTimelineTypes)
        _TimelineTypeFilter = RestoreTimelineTypeSelections(TimelineTypes)

        ID = GUIDInvoice
    End Sub

    Protected Overrides Sub IDChanged()
        ' The boxed ID is unboxed to a Guid, so an ID of any other type fails here with an invalid
        ' cast.
        _IDNativeType = CType(_ID, Guid)
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        ' A new task wrapper replaces the previous one, and its data is picked up later in
        ' Results_PropertyChanged rather than here.
        _Results = New NotifyTaskCompletion(Of DataSet)(queries.GetInvoiceDetailAsync(_IDNativeType))
        QueryTimeline()
    End Sub

    ''' <summary>
    ''' Only the "Result" notification is acted on. If the query returns no invoice row, every
    ''' header-derived field is cleared so the screen does not keep showing the previous invoice.
    ''' </summary>
    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        If e.PropertyName = "Result" Then
            If Results.Result.Tables("Invoice").Rows.Count > 0 Then
                _Header = Results.Result.Tables("Invoice").DefaultView(0)
                _Detail = Results.Result.Tables("InvoiceDetail").DefaultView
                _CustomFields = DetailViewModel.GetCustomFieldInfo(Results.Result.Tables("CustomFields"))
                ' _CustomDetailDefs must be assigned before AddExtraInvoiceDetailColumns, which
                ' reads it to fill each detail row's custom fields.
                _CustomDetailDefs = Results.Result.Tables("CustomDetailDefinitions")
                ' For example, type "Invoice", number 1001 and customer CUST01 give the caption
                ' "Invoice 1001 - CUST01".
                _Caption = String.Format("{0} {1} - {2}", _Header("InvoiceTypeDesc"), _Header("InvoiceNumber"), _Header("CustomerID"))
                ' The string columns must exist before OnDisplayCurrencyChanged writes into them.
                AddExtraInvoiceColumns()
                AddExtraInvoiceDetailColumns()
                OnDisplayCurrencyChanged()
            Else
                _Header = Nothing
                _Detail = Nothing
                _CustomFields = Nothing
                _CustomDetailDefs = Nothing
                _Caption = Nothing
            End If

            ' One notification is raised per derived property, because TaxDescription, ReportID
            ' and the others are computed from _Header and have no setters to notify on their own.
            For Each prop As String In {NameOf(Caption), NameOf(ShowSpinner), NameOf(Header), NameOf(Detail), NameOf(TaxDescription), NameOf(HaveOrderDiscount), NameOf(ReportID), NameOf(EmailTemplate), NameOf(CustomFields)}
                OnPropertyChanged(New PropertyChangedEventArgs(prop))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each call builds a fresh provider from the current filter and search text, so changing
    ''' TimelineTypeFilter or TimelineLookFor has no effect until this runs again.
    ''' </summary>
    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        Dim queries As New ACCTivate.DataPresentation.Queries(_User)
        _Timeline =
            New NotifyTaskCompletionCollection(
                New InvoiceTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor, Me))
        Dim count As Integer = _Timeline.Count
        OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ShowSpinner)))
    End Sub

    Private Sub _Timeline_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timeline.PropertyChanged
        ' Timeline and ShowSpinner are re-announced only when loading finishes, not when it
        ' starts.
        If e.PropertyName = NameOf(_Timeline.IsLoading) Then
            If Not _Timeline.IsLoading Then
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Timeline)))
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ShowSpinner)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The result always begins with a space before the tax ID. A taxable invoice with TaxPct 7.25
    ''' and FrtTaxPct 0 gives " CA (7.25%)", while FrtTaxPct 5 gives " CA (7.25% / 5.00%)". The
    ''' format shows two to four decimals, so 7.125 prints as 7.125. A non-taxable invoice gives
    ''' just " CA".
    ''' </summary>
    Public ReadOnly Property TaxDescription As String
        Get
            If _Header Is Nothing Then Return Nothing
            Dim rates As String = ""
            If CBool(_Header("Taxable")) Then
                ' A single rate is shown when the freight rate is zero or equals the sales rate.
                ' Null values count as zero for this test.
                If ACCTivate.Common.ZeroIfNull(_Header("TaxPct")) = ACCTivate.Common.ZeroIfNull(_Header("FrtTaxPct")) OrElse ACCTivate.Common.ZeroIfNull(_Header("FrtTaxPct")) = 0 Then
                    rates = String.Format("{0:0.00##}%", _Header("TaxPct"))
                Else
                    rates = String.Format("{0:0.00##}% / {1:0.00##}%", _Header("TaxPct"), _Header("FrtTaxPct"))
                End If
            End If
            Dim result As String = String.Format(" {0}", _Header("TaxID"))
            If Not String.IsNullOrWhiteSpace(rates) Then
                result &= String.Format(" ({0})", rates)
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property HaveOrderDiscount As Boolean
        Get
            If _Header Is Nothing Then Return False
            Return ACCTivate.Common.ZeroIfNull(_Header("DiscountAmount")) <> 0
        End Get
    End Property

    Public ReadOnly Property ReportID As String
        Get
            If _Header Is Nothing Then Return Nothing
            ' A format set on the invoice itself takes priority over the company default for its
            ' type.
            If Not String.IsNullOrWhiteSpace(ACCTivate.Common.DefaultIfNull(_Header("InvoiceFormat"), "")) Then Return CStr(_Header("InvoiceFormat"))
            ' Types O, S and C map to the company's default report for that type. Any other type,
            ' including a null one, returns Nothing.
            Select Case ACCTivate.Common.DefaultIfNull(_Header("Type"), "")
                Case "O"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultInvoice")
                Case "S"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultSvcInvoice")
                Case "C"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultCreditMemo")
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property EmailTemplate As String
        Get
            If _Header Is Nothing Then Return Nothing
            Select Case ACCTivate.Common.DefaultIfNull(_Header("Type"), "")
                Case "O"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultInvoiceTemplate")
                Case "S"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultSvcInvoiceTemplate")
                Case "C"
                    Return _User.Company.GetOptionStr("OrderProcessing", "DefaultCreditMemoTemplate")
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property AmountHeading As String
        Get
            ' The header is read with ?. so the heading can be built before data arrives, with an
            ' empty code in foreign mode.
            Return AddCurrencyCode("Amount", If(ShowForeignAmounts, ACCTivate.Common.DefaultIfNull(_Header?("CurrencyCode"), ""), HomeCurrencyCode))
        End Get
    End Property
    Public ReadOnly Property TotalHeading As String
        Get
            Return AddCurrencyCode("Total", If(ShowForeignAmounts, ACCTivate.Common.DefaultIfNull(_Header?("CurrencyCode"), ""), HomeCurrencyCode))
        End Get
    End Property
    Public Property ShowForeignAmounts As Boolean
        Get
            Return _ShowForeignAmounts
        End Get
        Set(value As Boolean)
            _ShowForeignAmounts = value
            ' Before data has loaded, only the flag is stored, and the first load applies it
            ' through OnDisplayCurrencyChanged.
            If _Header IsNot Nothing AndAlso Results.Result IsNot Nothing Then OnDisplayCurrencyChanged()
        End Set
    End Property

    Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
        Get
            Return _CustomFields
        End Get
    End Property

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property
    ''' <summary>
    ''' Assigned once in the constructor through its backing field.
    ''' </summary>
    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes
    Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set(value As List(Of String))
            _TimelineTypeFilter = value
            ' The selection is saved but the timeline is not re-queried here.
            SaveTimelineTypeSelections(value)
        End Set
    End Property
    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

    ''' <summary>
    ''' The prefix picks which source columns feed the display strings. With ShowForeignAmounts
    ''' True, ForeignTotalAmount fills TotalAmountStr; otherwise TotalAmount does. It needs the
    ''' invoice row and the extra string columns to exist. Both callers guarantee that: the Result
    ''' handler after its row check, and the setter through its _Header guard. Null amounts reach
    ''' the formatters as Nothing via Field(Of Decimal?).
    ''' </summary>
    Private Sub OnDisplayCurrencyChanged()
        Dim prefix As String = ""
        If ShowForeignAmounts Then prefix = "Foreign"
        Dim iRow As DataRow = Results.Result.Tables("Invoice").Rows(0)
        iRow("SubTotalStr") = FormatAmount(iRow.Field(Of Decimal?)(prefix & "SubTotal"))
        iRow("DiscountAmountStr") = FormatAmount(iRow.Field(Of Decimal?)(prefix & "DiscountAmount"))
        iRow("SalesTaxStr") = FormatAmount(iRow.Field(Of Decimal?)(prefix & "SalesTax"))
        iRow("TotalAmountStr") = FormatAmount(iRow.Field(Of Decimal?)(prefix & "TotalAmount"))
        iRow("BalanceStr") = FormatAmount(iRow.Field(Of Decimal?)(prefix & "Balance"))
        Dim idtTable As DataTable = Results.Result.Tables("InvoiceDetail")
        For Each idtRow As DataRow In idtTable.Rows
            idtRow("DisplayPriceStr") = FormatPrice(idtRow.Field(Of Decimal?)(prefix & "DisplayPrice"))
            idtRow("DisplayAmountStr") = FormatAmount(idtRow.Field(Of Decimal?)(prefix & "DisplayAmount"))
        Next

        ' Header and Detail are re-announced because their row values changed in place while the
        ' objects themselves stayed the same.
        For Each prop As String In {NameOf(AmountHeading), NameOf(TotalHeading), NameOf(Header), NameOf(Detail)}
            OnPropertyChanged(New PropertyChangedEventArgs(prop))
        Next
    End Sub

    ''' <summary>
    ''' DataColumnCollection.Add throws on a duplicate name, so this must run only once per loaded
    ''' table.
    ''' </summary>
    Private Sub AddExtraInvoiceColumns()
        Dim iTable As DataTable = Results.Result.Tables("Invoice")
        With iTable.Columns
            .Add("SubTotalStr", GetType(String))
            .Add("DiscountAmountStr", GetType(String))
            .Add("SalesTaxStr", GetType(String))
            .Add("TotalAmountStr", GetType(String))
            .Add("BalanceStr", GetType(String))
        End With
    End Sub

    Private Sub AddExtraInvoiceDetailColumns()
        Dim idtTable As DataTable = Results.Result.Tables("InvoiceDetail")
        With idtTable.Columns
            .Add("CustomFields", GetType(List(Of CustomFieldInfo)))
            .Add("DisplayPriceStr", GetType(String))
            .Add("DisplayAmountStr", GetType(String))
        End With
        ' With no custom detail definitions, the CustomFields column is left DBNull in every row.
        If _CustomDetailDefs Is Nothing OrElse _CustomDetailDefs.Rows.Count = 0 Then Exit Sub
        For Each idtRow As DataRow In idtTable.Rows
            idtRow("CustomFields") = GetCustomDetailFields(idtRow, _CustomDetailDefs)
        Next
    End Sub
End Class
