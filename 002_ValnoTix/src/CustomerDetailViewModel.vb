' Loads one customer's detail data set asynchronously and exposes its row, ship locations,
' products, jobs, contact list and custom fields for binding, alongside a report list and an
' activity timeline. IDChanged starts the detail query and the timeline query. When the detail
' task's Result arrives, Results_PropertyChanged takes views from the returned tables, adds
' formatted display columns, builds the heading and caption, and raises change notifications for
' every dependent property. The report list and timeline finish on their own through separate
' handlers, and their failures go to ProviderException. JobsFilter and FilterProducts narrow views
' that are already loaded by setting DataView.RowFilter.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp.ACCTivateAppInterfaces
Public Class CustomerDetailViewModel
	Inherits DetailViewModel
	Implements ITimelineViewModel, ICustomFieldViewModel

	Private m_Customer As DataRowView
	Private m_CustomerShip As DataView
	''' <summary>
	''' Set on each load to the PKLocation of the first ship location, and kept unchanged when the
	''' loaded customer has none.
	''' </summary>
	Public Property SelectedPKLocation As Object
	''' <summary>
	''' Declared WithEvents, so each assignment in QueryTimeline moves the Handles wiring from the
	''' old collection to the new one.
	''' </summary>
	Private WithEvents m_Timeline As NotifyTaskCompletionCollection

#Region "Reports"
	''' <summary>
	''' Used both as the report ID for the report query and as the name of the customer table in the
	''' detail data set, and also raised as a property name after loading.
	''' </summary>
	Const _DefaultReportID = "Customer"

	' You can fill this list with >1 entries to trigger the display of a menu in the UI
	Private WithEvents _ReportList As NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))
	Public Property ProductLookFor As String
#End Region

	Private m_Products As DataView
	Private _Jobs As DataView
	''' <summary>
	''' The Guid form of the base _ID, set in IDChanged and passed to the detail query and the
	''' timeline provider.
	''' </summary>
	Private _IDNativeType As Guid

	''' <summary>
	''' Kept apart from the view so the choice survives a reload and can be applied again once Jobs
	''' exists; it starts as "1".
	''' </summary>
	Private _JobsFilter As String
	Private _Heading As String


	Public ReadOnly Property Customer As DataRowView
		Get
			Return m_Customer
		End Get
	End Property

	Public ReadOnly Property CustomerShip As DataView
		Get
			Return m_CustomerShip
		End Get
	End Property

	Public ReadOnly Property Timeline As NotifyTaskCompletionCollection Implements ITimelineViewModel.Timeline
		Get
			Return m_Timeline
		End Get
	End Property

	Public ReadOnly Property Products As DataView
		Get
			Return m_Products
		End Get
	End Property

	Public ReadOnly Property Jobs As DataView
		Get
			Return _Jobs
		End Get
	End Property

	Public ReadOnly Property Heading As String
		Get
			Return _Heading
		End Get
	End Property

	''' <summary>
	''' Each tuple is (number or address, display label, True only for the Email column).
	''' </summary>
	Private _PhoneEmailList As List(Of Tuple(Of String, String, Boolean))

	Public ReadOnly Property PhoneEmailList As List(Of Tuple(Of String, String, Boolean))
		Get
			Return _PhoneEmailList
		End Get
	End Property

	Public ReadOnly Property HaveCreditPermission As Boolean
		Get
			Return _User.GetAccessPermission("CustomerInfo", "CreditInfo")
		End Get
	End Property

	Public ReadOnly Property HaveSalesHistoryPermission As Boolean
		Get
			Return _User.GetAccessPermission("CustomerInfo", "SalesHistory") = Common.AccessPermissionType.All
		End Get
	End Property

	Public ReadOnly Property AmountHeading As String
		Get
			' An empty code is passed when no customer is loaded or its CurrencyCode is DBNull.
			Return AddCurrencyCode("Amount", Common.DefaultIfNull(m_Customer?("CurrencyCode"), ""))
		End Get
	End Property

	Public ReadOnly Property BalanceHeading As String
		Get
			Return AddCurrencyCode("Balance", Common.DefaultIfNull(m_Customer?("CurrencyCode"), ""))
		End Get
	End Property

	Public ReadOnly Property PriceHeading As String
		Get
			Return AddCurrencyCode("Price", Common.DefaultIfNull(m_Customer?("CurrencyCode"), ""))
		End Get
	End Property

	Public ReadOnly Property SalesSummaryHeading As String
		Get
			Return AddCurrencyCode("Sales Summary", Common.DefaultIfNull(m_Customer?("CurrencyCode"), ""))
		End Get
	End Property


	''' <summary>
	''' Needs m_Customer to be loaded. For example, CustID "ACME01" with CompanyName "Acme Corp"
	''' gives "ACME01 — Acme Corp", while a blank company name, or one equal to the ID, gives just
	''' "ACME01".
	''' </summary>
	Private Function GetHeading() As String
		Dim CustID = CStr(m_Customer("CustID"))
		Dim tmp = Common.DefaultIfNull(m_Customer("CompanyName"), "")
		If Not String.IsNullOrWhiteSpace(tmp) AndAlso CustID <> tmp Then
			Return String.Format("{0} — {1}", CustID, tmp)
		Else
			Return CustID
		End If
	End Function

	''' <summary>
	''' Walks six fixed columns in display order, and each column X has a companion XDesc. For
	''' example, Phone "555-0100" with PhoneDesc "Office" is added as ("555-0100", "Phone (Office)",
	''' False), and a blank PhoneDesc gives the label "Phone". Columns that are blank or DBNull are
	''' left out.
	''' </summary>
	Private Sub GetPhoneEmailList()
		_PhoneEmailList = New List(Of Tuple(Of String, String, Boolean))
		Const EmailMarker = "Email"
		Dim r = m_Customer.Row
		For Each col In {New With {.Name = "Phone", .Desc = "Phone"},
			New With {.Name = "Fax", .Desc = "Fax"},
			New With {.Name = EmailMarker, .Desc = "Email"},
			New With {.Name = "AltPhone", .Desc = "Alt. Phone"},
			New With {.Name = "Mobile", .Desc = "Mobile"},
			New With {.Name = "Pager", .Desc = "Pager"}}

			Dim numberOrAddress = r.Field(Of String)(col.Name)

			Dim desc = r.Field(Of String)(col.Name & "Desc")
			If Not String.IsNullOrWhiteSpace(numberOrAddress) Then
				If String.IsNullOrWhiteSpace(desc) Then
					desc = col.Desc
				Else
					desc = String.Format("{0} ({1})", col.Desc, desc)
				End If
				_PhoneEmailList.Add(Tuple.Create(numberOrAddress, desc, col.Name = EmailMarker))
			End If
		Next
	End Sub

	Public ReadOnly Property ReportList As List(Of Tuple(Of String, String))
		Get
			' Nothing while the report task is still running or has faulted.
			Return If(_ReportList.IsSuccessfullyCompleted,
			_ReportList.Result,
			Nothing)
		End Get
	End Property

	Public ReadOnly Property DefaultReportID As String
		Get
			' The ID of the first report, or Nothing when the list is not ready or is empty.
			Return If(ReportList?.Count > 0,
					ReportList.Item(0).Item1,
					Nothing)
		End Get
	End Property

	Public ReadOnly Property HaveReportMenu As Boolean
		Get
			Return ReportList?.Count > 1
		End Get
	End Property

	Public ReadOnly Property DefaultReportName As String
		Get
			Return If(ReportList?.Count > 0,
					ReportList.Item(0).Item2,
					Nothing)
		End Get
	End Property

	Public Property JobsFilter As String
		Get
			Return _JobsFilter
		End Get
		Set(ByVal Value As String)
			' The value is stored even when Jobs is Nothing, so that it can be applied after
			' loading. A value other than "*", "0" or "1" leaves the current RowFilter as it is,
			' but still raises the notification.
			_JobsFilter = Value
			If Jobs IsNot Nothing Then
				'Show all, pending, or current jobs
				Select Case _JobsFilter
					Case "*"
						Jobs.RowFilter = ""
					Case "0"
						Jobs.RowFilter = "Status=0"
					Case "1"
						Jobs.RowFilter = "Status=1"
				End Select
				OnPropertyChanged(New PropertyChangedEventArgs("Jobs"))
			End If
		End Set
	End Property

	Public Sub New(ByVal User As IUser, ByVal IDCustomer As Guid)
		MyBase.New(User, Nothing)

		' Queue up the loading of reports
		Dim dpq As New ACCTivateApp.ACCTivate.DataPresentation.Queries(User)

		' The report list loads on its own. ReportList and the properties that depend on it return
		' Nothing until this task succeeds.
		_ReportList = New NotifyTaskCompletion(Of List(Of Tuple(Of String, String)))(dpq.GetReportListAsync(_DefaultReportID, _DefaultReportID))

		' TimelineTypes is a read-only auto property, so it is set through its backing field.
		_TimelineTypes = New TimelineTypeList(dpq.GetCustomerTimelineTypes())
		' Assigned to the field rather than the property, so the restored selection is not saved
		' back through SaveTimelineTypeSelections.
		_TimelineTypeFilter = RestoreTimelineTypeSelections(TimelineTypes)
		_JobsFilter = "1"

		ID = IDCustomer

		OnPropertyChanged(New PropertyChangedEventArgs("HaveCreditPermission"))
		OnPropertyChanged(New PropertyChangedEventArgs("HaveOrderPermission"))
	End Sub

	''' <summary>
	''' CType fails unless _ID holds a Guid. The detail task goes into _Results, whose Result change
	''' is handled by Results_PropertyChanged. After that, the timeline is queried again for the new
	''' ID.
	''' </summary>
	Protected Overrides Sub IDChanged()
		_IDNativeType = CType(_ID, Guid)
		Dim dpq As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
		_Results = New NotifyTaskCompletion(Of DataSet)(dpq.GetCustomerDetailAsync(_IDNativeType))
		QueryTimeline()
	End Sub

	Private _CustomFields As List(Of CustomFieldInfo)

	''' <summary>
	''' Only the "Result" change is handled. The data set must contain the Customer, CustomerShip,
	''' Products, Jobs and CustomFields tables.
	''' </summary>
	Private Sub Results_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Results.PropertyChanged
		If e.PropertyName = "Result" Then
			If Results.Result.Tables(_DefaultReportID).Rows.Count > 0 Then
				m_Customer = Results.Result.Tables(_DefaultReportID).DefaultView(0)
				m_CustomerShip = Results.Result.Tables("CustomerShip").DefaultView
				If m_CustomerShip.Count > 0 Then
					'First location = preferred ship location
					SelectedPKLocation = m_CustomerShip(0)("PKLocation")
				End If
				m_Products = Results.Result.Tables("Products").DefaultView
				_Jobs = Results.Result.Tables("Jobs").DefaultView
				If _Jobs.Count = 0 Then
					' An empty jobs view becomes Nothing, so the JobsFilter setter below skips
					' filtering and Jobs reads as Nothing.
					_Jobs = Nothing
				End If
				' Runs the setter again so the remembered filter applies to the new view.
				JobsFilter = _JobsFilter
				_CustomFields = GetCustomFieldInfo(Results.Result.Tables("CustomFields"))
				' Columns.Add fails on a name that already exists, so these run only once for each
				' loaded data set.
				AddExtraCustomerColumns()
				AddExtraProductColumns()

				GetPhoneEmailList()

				_Heading = GetHeading()
				' The caption uses a plain hyphen in place of the heading's em dash.
				_Caption = String.Format("Customer {0}", _Heading.Replace("—", "-"))
			Else
				m_Customer = Nothing
				m_CustomerShip = Nothing
				m_Products = Nothing
				_Jobs = Nothing
				_CustomFields = Nothing
				_Caption = Nothing
				_Heading = Nothing
				_PhoneEmailList = Nothing
			End If
			' Raised in both branches, so a customer with no row clears the bound UI.
			' _DefaultReportID here notifies the "Customer" property.
			For Each pname In {"Caption", "ShowSpinner", _DefaultReportID, "Heading", "ContactFullName", "AmountHeading", "BalanceHeading", "PriceHeading", "SalesSummaryHeading", "CustomerShip", "HaveShipLocations", "SelectedPKLocation",
"Products", "Jobs", "PhoneEmailList", "CustomFields"}

				OnPropertyChanged(New PropertyChangedEventArgs(pname))
			Next
		End If
	End Sub

	Public ReadOnly Property ContactFullName As String
		Get
			If m_Customer Is Nothing Then
				Return Nothing
			Else
				' Joins the parts that are neither DBNull nor blank, with single spaces. For
				' example, "Dr.", "Jane", DBNull, "Doe" and "" give "Dr. Jane Doe".
				Dim nameparts = {m_Customer("Salutation"), m_Customer("FirstName"),
							m_Customer("MiddleName"), m_Customer("LastName"),
							m_Customer("Suffix")}

				Dim joined As IEnumerable(Of String) =
		            (From Part In nameparts
		            Where Not IsDBNull(Part) AndAlso Not String.IsNullOrWhiteSpace(CStr(Part))).Cast(Of String)()
				Return String.Join(" ", joined)
			End If
		End Get
	End Property

	Public ReadOnly Property HaveShipLocations As Boolean
		Get
			If m_CustomerShip Is Nothing Then
				Return False
			Else
				Return m_CustomerShip.Count > 0
			End If
		End Get
	End Property

	Private _TimelineTypeFilter As List(Of String) 'Which types are selected, or nothing for "All"
	Public Property TimelineTypeFilter As List(Of String) Implements ITimelineViewModel.TimelineTypeFilter
		Get
			Return _TimelineTypeFilter
		End Get
		Set(ByVal Value As List(Of String))
			' Setting the filter saves it but does not query again. QueryTimeline must be called
			' to apply it.
			_TimelineTypeFilter = Value
			SaveTimelineTypeSelections(Value)
		End Set
	End Property

	Public Property TimelineLookFor As String Implements ITimelineViewModel.TimelineLookFor

	Public ReadOnly Property TimelineTypes As TimelineTypeList Implements ITimelineViewModel.TimelineTypes

	Public ReadOnly Property CustomFields As List(Of CustomFieldInfo) Implements ICustomFieldViewModel.CustomFields
		Get
			Return _CustomFields
		End Get
	End Property

	''' <summary>
	''' Adds string display columns and fills only the first row, which is the one bound as
	''' Customer. Each count is read as a non-nullable Integer and passed to ToPlural.
	''' </summary>
	Private Sub AddExtraCustomerColumns()
		Dim tblCust = Results.Result.Tables(_DefaultReportID)
		With tblCust.Columns
			.Add("BalDueStr", GetType(String))
			.Add("TotalInvoiceCountStr", GetType(String))
			.Add("TotalInvoiceAmountStr", GetType(String))
			.Add("TotalChargeCountStr", GetType(String))
			.Add("TotalChargeAmountStr", GetType(String))
			.Add("TotalCreditCountStr", GetType(String))
			.Add("TotalCreditAmountStr", GetType(String))
			.Add("NetSalesStr", GetType(String))
		End With


		With tblCust.Rows(0)
			.Item("BalDueStr") = FormatAmount(.Field(Of Decimal?)("BalDue"))
			.Item("TotalInvoiceCountStr") = "invoice".ToPlural(.Field(Of Integer)("TotalInvoiceCount"), True)
			.Item("TotalInvoiceAmountStr") = FormatAmount(.Field(Of Decimal?)("TotalInvoiceAmount"))
			.Item("TotalCreditCountStr") = "credit".ToPlural(.Field(Of Integer)("TotalCreditCount"), True)
			.Item("TotalCreditAmountStr") = FormatAmount(.Field(Of Decimal?)("TotalCreditAmount"))
			.Item("TotalChargeCountStr") = "charge".ToPlural(.Field(Of Integer)("TotalChargeCount"), True)
			.Item("TotalChargeAmountStr") = FormatAmount(.Field(Of Decimal?)("TotalChargeAmount"))
			' Credits are added, not subtracted, so this is net only if TotalCreditAmount is
			' stored negative: 1000 + 50 + (-200) = 850. A null total counts as
			' zero.
			Dim nsa As Decimal = .Field(Of Decimal?)("TotalInvoiceAmount").GetValueOrDefault() + .Field(Of Decimal?)("TotalChargeAmount").GetValueOrDefault() + .Field(Of Decimal?)("TotalCreditAmount").GetValueOrDefault() 'calculate net sales amount
			.Item("NetSalesStr") = FormatAmount(nsa)
		End With
	End Sub

	''' <summary>
	''' For example, DisplayQtyShipped 12.5 with DisplayUnit "EA" gives "12.50 EA", and a PriceUnit
	''' of "CS" appends "/CS" to FormatPrice's text. An empty unit adds nothing.
	''' </summary>
	Private Sub AddExtraProductColumns()
		Dim tblProd = Results.Result.Tables("Products")
		With tblProd.Columns
			.Add("QtyAndUnit", GetType(String))
			.Add("PriceAndUnit", GetType(String))
		End With
		For Each r As DataRow In tblProd.Rows
			Dim Qty = r.Field(Of Decimal?)("DisplayQtyShipped")
			Dim Unit = r.Field(Of String)("DisplayUnit")
			r.Item("QtyAndUnit") = CStr(If(Qty.HasValue, Qty.Value.ToString("f"), "")) & CStr(If(Not String.IsNullOrEmpty(Unit), " " & Unit, ""))

			Dim Price = r.Field(Of Decimal?)("Price")
			Dim PriceUnit = r.Field(Of String)("PriceUnit")
			r.Item("PriceAndUnit") = FormatPrice(Price) & CStr(If(Not String.IsNullOrEmpty(PriceUnit), "/" & PriceUnit, ""))
			' Accepts the computed values so each row holds no pending change.
			r.AcceptChanges()
		Next
	End Sub

	''' <summary>
	''' The timeline and spinner are refreshed only once IsLoading turns false.
	''' </summary>
	Private Sub m_Timeline_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles m_Timeline.PropertyChanged
		If e.PropertyName = "IsLoading" Then
			If Not m_Timeline.IsLoading Then
				OnPropertyChanged(New PropertyChangedEventArgs("Timeline"))
				OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
			End If
		End If
	End Sub

	Private Sub _ReportList_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ReportList.PropertyChanged
		If e.PropertyName = "Result" Then
			OnPropertyChanged(New PropertyChangedEventArgs("ReportList"))
			OnPropertyChanged(New PropertyChangedEventArgs("HaveReportMenu"))
			OnPropertyChanged(New PropertyChangedEventArgs("DefaultReportName"))
		ElseIf _ReportList.IsFaulted AndAlso e.PropertyName = "IsFaulted" Then
			ProviderException(_ReportList.Exception)
		End If
	End Sub

	Private Sub m_Timeline_Exception(ex As Exception) Handles m_Timeline.Exception
		ProviderException(ex)
	End Sub

	''' <summary>
	''' Builds a new collection from the current ID, TimelineTypeFilter and TimelineLookFor.
	''' Timeline itself is announced later, by m_Timeline_PropertyChanged.
	''' </summary>
	Public Sub QueryTimeline() Implements ITimelineViewModel.QueryTimeline
		Dim dpq As New Queries(_User)

		'Queue up the loading of timeline entries
		m_Timeline = New NotifyTaskCompletionCollection(New CustomerTimelineProvider(_User, _IDNativeType, TimelineTypeFilter, TimelineLookFor, Me))

		Dim NumTimeline = m_Timeline.Count

		OnPropertyChanged(New PropertyChangedEventArgs("ShowSpinner"))
	End Sub

	''' <summary>
	''' For example, ProductLookFor "ab" gives "ProductID LIKE '%ab%' OR PO LIKE '%ab%' OR ..."
	''' across all eleven columns, with the text first passed through EscapeDotNetLIKE. An empty
	''' search clears the filter.
	''' </summary>
	Public Sub FilterProducts()
		'Filter products based on any of a set of columns
		If Products Is Nothing Then
			Return
		End If

		Dim SearchCols = {"ProductID", "PO", "LotNumber", "Description", "SalespersonID", "ContractID", "LocationID", "MarketingCode", "InvoiceNumber", "OrderNumber", "ProductClass"}
		Dim FilterText As String
		If String.IsNullOrEmpty(ProductLookFor) Then
			FilterText = ""
		Else
			Dim EscapedLookFor = Common.EscapeDotNetLIKE(ProductLookFor)
			FilterText = String.Join(" OR ", SearchCols.Select(Function(Column) String.Format("{0} LIKE '%{1}%'", Column, EscapedLookFor)))
		End If

		m_Products.RowFilter = FilterText
		OnPropertyChanged(New PropertyChangedEventArgs("Products"))
	End Sub

	''' <summary>
	''' The layout is stored as a user option string under SettingName. An empty value leaves the
	''' list's current layout in place.
	''' </summary>
	Public Sub LoadListViewLayout(lv As ListViewEx, SettingName As String)
		Dim Layout = _User.GetOptionStr(SettingName)
		If Not String.IsNullOrEmpty(Layout) Then
			lv.ColumnLayout = Layout
		End If
	End Sub

	Public Sub SaveListViewLayout(lv As ListViewEx, SettingName As String)
		_User.SetOption(SettingName, lv.ColumnLayout)
	End Sub
End Class
