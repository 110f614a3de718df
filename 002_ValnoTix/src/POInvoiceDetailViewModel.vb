' Loads one purchase invoice as a header row plus detail lines and shows amounts in either home or
' foreign currency. IDChanged starts an asynchronous query. When its Result arrives,
' Results_PropertyChanged picks the header and detail views, adds string columns to both tables
' and calls OnDisplayCurrencyChanged to fill them. Toggling ShowForeignAmounts later refills the
' same string columns from different source columns instead of switching grids. The headings read
' CurrencyCode from the header, so they follow the same toggle.
Imports System.ComponentModel
Imports System.Data
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivate.Common
Imports ACCTivateApp.ACCTivate.DataPresentation
Public Class POInvoiceDetailViewModel
    Inherits DetailViewModel

    Private _IDNativeType As Guid
    Private _Header As DataRowView
    Private _Detail As DataView
    Private _ShowForeignAmounts As Boolean

    Public ReadOnly Property Header As DataRowView
        Get
            Return _Header
        End Get
    End Property

    Public ReadOnly Property Detail As DataView
        Get
            Return _Detail
        End Get
    End Property

    Public ReadOnly Property AmountHeading As String
        Get
            ' With foreign amounts on and no header loaded, _Header? yields Nothing, so the code
            ' falls back to an empty currency code.
            Dim CurrencyCode As String = If(ShowForeignAmounts, DefaultIfNull(_Header?("CurrencyCode"), ""), HomeCurrencyCode)
            Return AddCurrencyCode("Amount", CurrencyCode)
        End Get
    End Property

    Public ReadOnly Property TotalHeading As String
        Get
            Dim CurrencyCode As String = If(ShowForeignAmounts, DefaultIfNull(_Header?("CurrencyCode"), ""), HomeCurrencyCode)
            Return AddCurrencyCode("Total", CurrencyCode)
        End Get
    End Property

    Public Property ShowForeignAmounts As Boolean
        Get
            Return _ShowForeignAmounts
        End Get
        Set(value As Boolean)
            _ShowForeignAmounts = value
            ' Refilling waits until both a result and a header exist, because
            ' OnDisplayCurrencyChanged reads the result tables and the added string columns
            ' directly.
            If _Header IsNot Nothing AndAlso Results.Result IsNot Nothing Then OnDisplayCurrencyChanged()
        End Set
    End Property

    Public Sub New(User As ACCTivateAppInterfaces.IUser, GUIDPOInvoice As Guid)
        MyBase.New(User, ACCTivateAppInterfaces.DataPresentationTypes.PurchaseInvoice)
        Me.ID = GUIDPOInvoice
    End Sub

    Protected Overrides Sub IDChanged()
        ' CType throws if _ID holds anything other than a Guid; the converted key is kept for the
        ' query call.
        _IDNativeType = CType(_ID, Guid)
        Dim Queries As New Queries(_User)
        ' Replacing _Results moves the Handles subscription to the new task, so only the latest
        ' query's completion reaches Results_PropertyChanged.
        _Results = New NotifyTaskCompletion(Of DataSet)(Queries.GetPOInvoiceDetailAsync(_IDNativeType))
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        If e.PropertyName = "Result" Then
            If Results.Result.Tables("POInvoice").Rows.Count > 0 Then
                ' Only the first row of the POInvoice table's default view becomes the header.
                _Header = Results.Result.Tables("POInvoice").DefaultView(0)
                _Detail = Results.Result.Tables("POInvoiceDetail").DefaultView
                _Caption = $"Purchase Invoice {_Header("InvoiceNumber")} - {_Header("VendorID")}"
            Else
                _Header = Nothing
                _Detail = Nothing
                _Caption = Nothing
            End If
            ' The string columns must exist before OnDisplayCurrencyChanged writes to them. These
            ' calls run even when no header row came back, because the detail loop still writes to
            ' every detail row.
            AddExtraHeaderColumns()
            AddExtraDetailColumns()
            OnDisplayCurrencyChanged()
            Dim PropertyArray As String() = {NameOf(Caption), NameOf(ShowSpinner), NameOf(Header), NameOf(Detail)}
            For Each S In PropertyArray ' Fire for each property that we clear
                OnPropertyChanged(New PropertyChangedEventArgs(S))
            Next
        End If
    End Sub

    Private Sub OnDisplayCurrencyChanged()
        ' Copy the proper amounts into the existing set of amount columns so we don't need a second set of grid column definitions
        Dim Prefix As String = ""
        If ShowForeignAmounts Then
            Prefix = "Foreign"
        End If
        If Results.Result.Tables("POInvoice").Rows.Count > 0 Then
            Dim POhr As DataRow = Results.Result.Tables("POInvoice").Rows(0)
            ' Example: with ShowForeignAmounts on, Prefix is Foreign, so AmountStr is formatted
            ' from ForeignAmount; with it off, AmountStr comes from Amount. A missing source value
            ' reaches FormatAmount as a null Decimal.
            POhr("AmountStr") = FormatAmount(POhr.Field(Of Decimal?)(Prefix & "Amount"))
            POhr("DiscountAmountStr") = FormatAmount(POhr.Field(Of Decimal?)(Prefix & "DiscountAmount"))
            POhr("BalanceStr") = FormatAmount(POhr.Field(Of Decimal?)(Prefix & "Balance"))
        End If
        Dim POdt As DataTable = Results.Result.Tables("POInvoiceDetail")
        For Each POdr As DataRow In POdt.Rows
            POdr("PriceStr") = FormatPrice(POdr.Field(Of Decimal?)(Prefix & "Price"))
            POdr("LineAmountStr") = FormatAmount(POdr.Field(Of Decimal?)(Prefix & "LineAmount"))
        Next
        ' Fire change events that the columns have changed (slightly)
        Dim PropertyArray As String() = {NameOf(AmountHeading), NameOf(TotalHeading), NameOf(Header), NameOf(Detail)}
        For Each S As String In PropertyArray
            OnPropertyChanged(New PropertyChangedEventArgs(S))
        Next
    End Sub

    Private Sub AddExtraHeaderColumns()
        Dim POInvoiceTable As DataTable = Results.Result.Tables("POInvoice")
        With POInvoiceTable.Columns
            ' Columns.Add throws DuplicateNameException if the name already exists, so this may
            ' run only once per loaded table.
            .Add("AmountStr", GetType(String))
            .Add("DiscountAmountStr", GetType(String))
            .Add("BalanceStr", GetType(String))
        End With
    End Sub

    Private Sub AddExtraDetailColumns()
        Dim POInvoiceDetailTable As DataTable = Results.Result.Tables("POInvoiceDetail")
        With POInvoiceDetailTable.Columns
            .Add("PriceStr", GetType(String))
            .Add("LineAmountStr", GetType(String))
        End With
    End Sub


End Class
