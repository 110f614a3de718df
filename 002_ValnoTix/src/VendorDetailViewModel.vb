' Shows one vendor's detail record, its products and an activity timeline, loading each
' asynchronously for the given vendor ID. The constructor sets up the timeline type list and the
' restored filter, then assigns ID; IDChanged starts the detail query and the timeline query. When
' the detail DataSet arrives, Results_PropertyChanged caches the vendor row, the products view and
' the derived text, adds formatted columns, and raises change notifications for every dependent
' property. Timeline reloads replace the WithEvents collection, and ShowSpinner is re-announced
' when a load starts and when it finishes.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class VendorDetailViewModel
    Inherits DetailViewModel
    Implements ITimelineViewModel
    ''' <summary>
    ''' Guid form of the base _ID, which the timeline provider is given.
    ''' </summary>
    Private _IDNativeType As Guid
    Private _Vendor As DataRowView
    ''' <summary>
    ''' WithEvents, so Timeline_PropertyChanged follows whichever collection QueryTimeline assigned
    ''' last.
    ''' </summary>
    Private WithEvents _Timeline As NotifyTaskCompletionCollection
    Private _Products As DataView
    ''' <summary>
    ''' Item1 is the contact value and Item2 is its display caption.
    ''' </summary>
    Private _phoneEmailList As List(Of Tuple(Of String, String))
    Private _Heading As String
    Private _TimelineTypeFilter As List(Of String)

    Public ReadOnly Property Vendor As DataRowView
        Get
            Return _Vendor
        End Get
    End Property

    Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
        Get
            Return _Timeline
        End Get
    End Property

    Public ReadOnly Property Products As DataView
        Get
            Return _Products
        End Get
    End Property

    Public ReadOnly Property Heading As String
        Get
            Return _Heading
        End Get
    End Property

    Private Function GetHeading() As String
        ' With ID "V100" and Name "Acme" the result is "V100 — Acme"; a blank name, or one equal
        ' to the ID, gives just "V100".
        Dim VendorID As String = CStr(_Vendor("VendorID"))
        Dim VendorName As String = Common.DefaultIfNull(_Vendor("Name"), "")
        If Not String.IsNullOrWhiteSpace(VendorName) AndAlso VendorID <> VendorName Then
            GetHeading = String.Format("{0} — {1}", VendorID, VendorName)
        Else
            GetHeading = VendorID
        End If
    End Function

    Public ReadOnly Property VendorStatus As String
        Get
            If _Vendor Is Nothing Then
                Return Nothing
            Else
                Return If(CBool(_Vendor("Active")), "Active", "Inactive")
            End If
        End Get
    End Property

    Public ReadOnly Property AmountHeading As String
        Get
            ' The null-conditional yields Nothing when no vendor row is loaded, so these headings
            ' can be read before results arrive. The same applies to the four headings below.
            Return AddCurrencyCode("Amount", Common.DefaultIfNull(_Vendor?("CurrencyCode"), ""))
        End Get
    End Property

    Public ReadOnly Property BalanceHeading As String
        Get
            Return AddCurrencyCode("Balance", Common.DefaultIfNull(_Vendor?("CurrencyCode"), ""))
        End Get
    End Property

    Public ReadOnly Property DiscountHeading As String
        Get
            Return AddCurrencyCode("Discount", Common.DefaultIfNull(_Vendor?("CurrencyCode"), ""))
        End Get
    End Property

    Public ReadOnly Property InvoiceTotalHeading As String
        Get
            Return AddCurrencyCode("Invoice Total", Common.DefaultIfNull(_Vendor?("CurrencyCode"), ""))
        End Get
    End Property

    Public ReadOnly Property PriceHeading As String
        Get
            Return AddCurrencyCode("Price", Common.DefaultIfNull(_Vendor?("CurrencyCode"), ""))
        End Get
    End Property

    Public Sub New(ByVal User As IUser, ByVal IDVendor As Guid)
        MyBase.New(User, DataPresentationTypes.Vendor)
        Dim Q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(User)
        _TimelineTypes = New TimelineTypeList(Q.GetVendorTimelineTypes)
        ' The filter is restored before ID is assigned because QueryTimeline, run from IDChanged,
        ' reads TimelineTypeFilter.
        _TimelineTypeFilter = RestoreTimelineTypeSelections(TimelineTypes)

        ID = IDVendor
    End Sub

    Protected Overrides Sub IDChanged()
        _IDNativeType = CType(_ID, Guid)

        Dim Q As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
        ' Replacing _Results starts a new detail query; its handler below runs when the Result is
        ' set.
        _Results = New NotifyTaskCompletion(Of DataSet)(Q.GetVendorDetailAsync(_IDNativeType))
        QueryTimeline()
    End Sub

    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Results.PropertyChanged
        If e.PropertyName = "Result" Then
            ' A missing vendor clears every cached value, so the bound properties read Nothing
            ' instead of data from a previous vendor.
            If Results.Result.Tables("Vendor").Rows.Count > 0 Then
                _Vendor = Results.Result.Tables("Vendor").DefaultView.Item(0)
                _Products = Results.Result.Tables("Products").DefaultView
                _Heading = GetHeading()
                ' The em dash becomes a hyphen, so the heading above gives the caption "Vendor
                ' V100 - Acme".
                _Caption = $"Vendor {_Heading.Replace("—", "-")}"

                GetPhoneEmailInfo()
                AddExtraVendorColumns()
                AddExtraProductColumns()
            Else
                _Vendor = Nothing
                _Caption = Nothing
                _Heading = Nothing
                _Products = Nothing
                _phoneEmailList = Nothing
            End If

            ' Every property derived from the row is raised here, including the currency headings,
            ' which have no fields of their own.
            Dim ChangedItems() As String = {"Caption", "Heading", "ShowSpinner", _
                                            "AmountHeading", "BalanceHeading", _
                                            "DiscountHeading", "InvoiceTotalHeading", _
                                            "PriceHeading", "Vendor", "ContactFullName", _
                                            "Products", "VendorStatus", "PhoneEmailList"}
            For Each Item As String In ChangedItems
                OnPropertyChanged(New PropertyChangedEventArgs(Item))
            Next
        End If
    End Sub

    Private Sub Timeline_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timeline.PropertyChanged
        ' Only the end of a load triggers this. The start of a load is announced by QueryTimeline.
        If e.PropertyName = "IsLoading" AndAlso Not _Timeline.IsLoading Then
            OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
            OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
        End If
    End Sub

    Public ReadOnly Property ContactFullName() As String
        Get
            If _Vendor Is Nothing Then
                Return Nothing
            Else
                ' DBNull and blank parts are dropped. For example, "Mr.", "Jo", DBNull, " "
                ' becomes "Mr. Jo".
                Dim Pieces = (From S In {_Vendor("Salutation"), _Vendor("FirstName"), _Vendor("LastName"), _Vendor("Suffix")}
                 Where Not IsDBNull(S) AndAlso Not String.IsNullOrWhiteSpace(CStr(S))).Cast(Of String)()
                Return String.Join(" ", Pieces)
            End If
        End Get
    End Property

    Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
        Get
            Return _TimelineTypeFilter
        End Get
        Set(value As List(Of String))
            ' The new selection is saved, but the timeline is not requeried here; QueryTimeline
            ' must be called to apply it.
            _TimelineTypeFilter = value
            SaveTimelineTypeSelections(value)
        End Set
    End Property

    Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

    Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes

    Public ReadOnly Property PhoneEmailList As List(Of Tuple(Of String, String))
        Get
            Return _phoneEmailList
        End Get
    End Property

    Private Sub GetPhoneEmailInfo()
        _phoneEmailList = New List(Of Tuple(Of String, String))

        Dim PossibleItems = New String() {"Phone", "Fax", "AltPhone", "Email"}

        ' The list follows this fixed order and skips any field that is null or blank.
        For Each P In PossibleItems
            If Not String.IsNullOrWhiteSpace(Common.DefaultIfNull(_Vendor(P), "")) Then
                Dim Caption As String
                ' Only AltPhone gets a different caption. The other field names are shown as they
                ' are.
                If P = "AltPhone" Then
                    Caption = "Alternate Phone"
                Else
                    Caption = P
                End If
                _phoneEmailList.Add(Tuple.Create(Of String, String)(CStr(_Vendor(P)), Caption))
            End If
        Next
    End Sub

    Private Sub AddExtraVendorColumns()
        Dim T As DataTable = Results.Result.Tables("Vendor")
        Dim R As DataRow

        With T.Columns
            ' This must run once per loaded DataSet, because Columns.Add throws when a column with
            ' that name already exists.
            .Add("BalanceStr", GetType(String))
        End With
        ' Only the first row is filled, which matches the single vendor row read by
        ' Results_PropertyChanged.
        R = T.Rows(0)
        R!BalanceStr = FormatAmount(R.Field(Of Decimal?)("Balance"))
    End Sub

    Private Sub AddExtraProductColumns()
        Dim T As DataTable = Results.Result.Tables("Products")

        With T.Columns
            .Add("VendorPriceAndUnit", GetType(String))
            .Add("LastReceiptInfo", GetType(String))
        End With
        For Each R As DataRow In T.Rows
            Dim p = R.Field(Of Decimal?)("VendorPrice")
            ' A price of 2.5 with unit "EA" becomes FormatPrice(2.5) followed by "/EA". A price
            ' without a unit shows just the price, and a missing price gives an empty string.
            If p.HasValue Then
                If String.IsNullOrEmpty(R.Field(Of String)("Unit")) Then
                    R!VendorPriceAndUnit = FormatPrice(p)
                Else
                    R!VendorPriceAndUnit = $"{FormatPrice(p)}/{R.Field(Of String)("Unit")}"
                End If
            Else
                R!VendorPriceAndUnit = ""
            End If

            ' The last receipt's quantity, price, unit and date are combined into one display
            ' string, and the multi-currency flag is passed along.
            R!LastReceiptInfo = FormatInfo(R.Field(Of Decimal?)("LastReceiptQty"), R.Field(Of Decimal?)("LastPrice"), R.Field(Of String)("LastReceiptUnit"), R.Field(Of Date?)("LastReceiptDate"), IsMultiCurrency)
        Next
    End Sub

    Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
        ' The provider takes the filter and search text as they are now, so later changes need
        ' another call to this method.
        Dim TimelineProvider As New VendorTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor, Me)
        _Timeline = New NotifyTaskCompletionCollection(TimelineProvider)
        ' Workaround to get the initial collection to be populated
        Dim c = _Timeline.Count
        ' Bound views can show the spinner while the new collection loads.
        ' Timeline_PropertyChanged raises it again when loading finishes.
        OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
    End Sub

End Class
