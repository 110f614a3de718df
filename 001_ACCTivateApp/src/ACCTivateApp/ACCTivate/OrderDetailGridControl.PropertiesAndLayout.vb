' Builds and reconfigures the order detail grid: the constructor sets formats, a fixed line-number
' sort and row colours, then saves the grid's first layout as XML. Later changes to order type or
' user call RestoreLayout, which replays that saved layout through ResetView and FromXml and then
' hides or resizes columns for quotes, the edition check and bin-location settings. UpdateUI
' recomputes edit rights, the find panel and the Amount column's caption and expression from the
' read-only flag, the bound order, the currency flag and the scheduled-amount flag. Binding a
' sales order takes over its user and order type, reloads permissions and layout, swaps the data
' source, and keeps scroll and focus when the same order is bound again.
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Tables
Imports System.ComponentModel
Imports system.Text
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports XtremeCommandBars
Imports XtremeSuiteControls
Imports bl = MobileBusinessLogic
Imports System.Xml.Linq

Namespace ACCTivateApp.ACCTivate

    Partial Public Class OrderDetailGridControl
        Inherits UserControlAcct

#Region "Public Events"


#End Region

        ''' <summary>
        ''' Order matters here: the layout snapshot is taken only after the sort is fixed and the
        ''' grid is initialized, because ResetView later replays it, and UpdateUI runs with no order
        ''' bound, so the grid starts locked.
        ''' </summary>
        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Price always shows at least two decimals and keeps further significant digits, so
            ' 1.5 shows as 1.50 and 1.23456 as 1.23456.
            SetNumericFormat("0.00######################", PriceColumn)
            ' Amount uses a composite format with group separators and two decimals, and weight
            ' and length show at most three decimals with no trailing zeros, so 2.5 stays 2.5.
            SetNumericFormat("{0:n2}", AmountColumn)
            SetNumericFormat("0.###", WeightColumn, LengthColumn)


            ' We must set the sort here and never apply it again elsewhere.  Although we might 
            ' want to change it dynamically in the future, doing so would have the unwanted effect of changing
            ' the sort of the ViewLayout data which we are using to store the standard column widths.
            View.SortInfo.Clear()
            View.SortInfo.Add(New GridColumnSortInfo(LineNumberColumn, DevExpress.Data.ColumnSortOrder.Ascending))

            '  Get Column Widths to Reset back to original size
            '  Do NOT change this sequence:  If you don't EndInit, don't do SaveColumnWidths If you
            '  SaveColumnWidths before the Grid is initialized you don't get column width assignments
            '  A rather subtle handling of the Devexpress sequencing.
            Grid.ForceInitialize()
            ' The snapshot is stored unscaled, so ResetView replays it with FromXml(…, False) and
            ' no DPI conversion.
            m_InitialGridConfiguration = ToXml(False)
            SetColumnLocks()
            UpdateUI()
            View.SaveColumnWidths()

            ' The menu icons come from the shared command bar image set at 16 pixels.
            InsertRowMenuItem.Image = CommandBarUtilities.GetImage(10021, 16, XTPImageState.xtpImageNormal)
            MoveRowUpMenuItem.Image = CommandBarUtilities.GetImage(10041, 16, XTPImageState.xtpImageNormal)
            MoveRowDownMenuItem.Image = CommandBarUtilities.GetImage(10042, 16, XTPImageState.xtpImageNormal)
            DeleteRowMenuItem.Image = CommandBarUtilities.GetImage(10010, 16, XTPImageState.xtpImageNormal)

            InsertRowMenuItem.Image = CommandBarUtilities.GetImage(10021, 16, XTPImageState.xtpImageNormal)


            ' Alternate row colours take effect only because the even and odd row appearances are
            ' switched on just below.
            View.Appearance.OddRow.BackColor = AcctivateColors.ThemeGridForeColorEven
            View.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd
            View.Appearance.EvenRow.Options.UseBackColor = True
            View.OptionsView.EnableAppearanceEvenRow = True
            View.OptionsView.EnableAppearanceOddRow = True
            View.OptionsSelection.EnableAppearanceFocusedCell = False
            View.OptionsSelection.EnableAppearanceFocusedRow = False

            View.Appearance.FocusedRow.BackColor = AcctivateColors.AcctivateBlue
            View.Appearance.FocusedRow.ForeColor = Color.White
            ' we want to be able to see the focus for read only enabled grids 
            View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus

            ' The helper that highlights a row when its indicator is clicked is kept in a field
            ' for the life of the control.
            HandleRowIndicatorClick = New OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked(View)

        End Sub

        ''' <summary>
        ''' F1 and Ctrl+Tab, including Ctrl+Shift+Tab because the Ctrl test comes first, go on to
        ''' the form. Plain Tab and Shift+Tab stay with the control, so the grid moves between cells
        ''' instead of the form moving focus.
        ''' </summary>
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean

            If keyData = Keys.F1 Then
                Return False  ' allow the F1 key to be passed to the containing form.
            ElseIf (keyData And (Keys.KeyCode Or Keys.Control)) = (Keys.Tab Or Keys.Control) Then
                Return False
            ElseIf (keyData And (Keys.KeyCode Or Keys.Shift)) = (Keys.Tab Or Keys.Shift) Then
                Return True
            ElseIf (keyData And Keys.KeyCode) = Keys.Tab And (keyData And Keys.Control) = 0 Then
                Return True
            Else
                Return MyBase.IsInputKey(keyData)
            End If
        End Function

        ''' <summary>
        ''' Converts a width given at 96 DPI to the current scale. At 144 DPI, 100 becomes 150.
        ''' </summary>
        Public Function ScaleWidth(ByVal Width As Integer) As Integer
            Return CInt(Width * CurrentAutoScaleDimensions.Width / 96)
        End Function

        ''' <summary>
        ''' Reverses ScaleWidth: at 144 DPI, 150 becomes 100. Because CInt rounds, a round trip can
        ''' be off by one pixel.
        ''' </summary>
        Public Function DeScaleWidth(ByVal Width As Integer) As Integer
            Return CInt((Width * 96) / CurrentAutoScaleDimensions.Width)
        End Function

        ''' <summary>
        ''' Defaults to True, so a new control is locked until a caller turns this off and binds an
        ''' order.
        ''' </summary>
        Private m_ReadOnly As Boolean = True

        Public Property [ReadOnly]() As Boolean
            Get
                Return m_ReadOnly
            End Get
            Set(ByVal value As Boolean)
                ' UpdateUI runs only when the value really changes.
                If value <> m_ReadOnly Then
                    m_ReadOnly = value
                    UpdateUI()
                End If
            End Set
        End Property

        Private m_MultipleBinLocations As Boolean = False

        ''' <summary>
        ''' Kept upper case; RestoreLayout tests it against "O", "S", "C" and "Q".
        ''' </summary>
        Private m_OrderType As String = "O" ' normal order

        Public Property OrderType() As String
            Get
                Return m_OrderType
            End Get
            Set(ByVal value As String)
                'reset the grid to remove the addtional full sales order columns or bin location if bin locations not avaiable 
                If value = m_OrderType Then Exit Property

                'if this control is bound to an order, the order type is readonly
                If m_SalesOrder Is Nothing Then
                    ' The equality test above is case-sensitive, so setting "o" while "O" is
                    ' stored still stores "O" again and redoes the layout.
                    m_OrderType = UCase(value)
                    RestoreLayout()
                    UpdateUI()
                Else
                    Throw New ArgumentException("Cannot change Order Type on detail grid when bound to a sales order")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Changing this reloads the rows through RefreshData; setting the same value does nothing.
        ''' </summary>
        Public Property HideCompletedDetails() As Boolean
            Get
                Return m_HideCompletedDetails
            End Get
            Set(ByVal value As Boolean)

                If value = m_HideCompletedDetails Then
                    Exit Property
                End If

                m_HideCompletedDetails = value

                RefreshData()

            End Set

        End Property

        ''' <summary>
        ''' Affects only the Amount caption and expression, both rebuilt by UpdateUI.
        ''' </summary>
        Public Property InForeignCurrency() As Boolean
            Get
                Return m_InForeignCurrency
            End Get
            Set(ByVal value As Boolean)
                If value = m_InForeignCurrency Then Exit Property
                m_InForeignCurrency = value
                UpdateUI()
            End Set

        End Property

        Public Property ShowScheduledAmounts() As Boolean
            Get
                Return m_ShowScheduledAmounts
            End Get
            Set(ByVal value As Boolean)
                If value = m_ShowScheduledAmounts Then Exit Property
                m_ShowScheduledAmounts = value
                UpdateUI()
            End Set

        End Property

        ''' <summary>
        ''' setup the UI to :
        ''' * have the user add rows only if unlocked
        ''' * have the user delete rows only if unlocked
        ''' * set editable or not based on if the document is locked
        ''' * hide the "New Row" edit position if document is locked
        ''' * make the find panel visible if there is a salesorder on read only
        ''' * put the foreign currency code in the Amount caption
        ''' </summary>
        Public Sub UpdateUI()

            ' Locked covers both read-only mode and having no order, so an unbound grid can never
            ' add, delete or edit rows.
            View.OptionsBehavior.AllowAddRows = If(Locked, DefaultBoolean.False, DefaultBoolean.True)
            View.OptionsBehavior.AllowDeleteRows = If(Locked, DefaultBoolean.False, DefaultBoolean.True)
            View.OptionsBehavior.Editable = Not Locked
            View.OptionsView.NewItemRowPosition = If(Locked, NewItemRowPosition.None, NewItemRowPosition.Bottom)
            ' The find panel is allowed only for a read-only grid bound to an order, and an open
            ' panel is closed when it is not allowed.
            View.OptionsFind.AllowFindPanel = m_ReadOnly AndAlso m_SalesOrder IsNot Nothing
            If Not View.OptionsFind.AllowFindPanel Then View.HideFindPanel()
            Dim ForeignAmount As Boolean = m_InForeignCurrency AndAlso m_SalesOrder IsNot Nothing
            ' With a foreign-currency order whose code is "EUR", the caption becomes "Amount
            ' [EUR]". An empty code leaves plain "Amount".
            AmountColumn.Caption = "Amount" & _
                               If(ForeignAmount AndAlso m_SalesOrder.CurrencyCode <> "",
                                   " [" & m_SalesOrder.CurrencyCode & "]", "")
            ' Example: scheduled amounts shown, tax included, not foreign, exchange rate 1.25
            ' gives "(SchedAmount + SchedLineTaxAmount) * 1.25". Unscheduled and foreign gives
            ' "(DisplayAmount)". With no order the multiplier is 1. The invariant culture keeps a
            ' dot as the decimal point under any locale.
            AmountColumn.UnboundExpression = "(" & _
                                  If(m_ShowScheduledAmounts,
                                    "SchedAmount" & If(m_SalesOrder IsNot Nothing AndAlso m_SalesOrder.TaxIncluded, " + SchedLineTaxAmount", ""),
                                     "DisplayAmount"
                                    ) & ")" &
                                If(Not ForeignAmount, " * " & Convert.ToString(If(m_SalesOrder Is Nothing, 1D, m_SalesOrder.ExchangeRate), System.Globalization.CultureInfo.InvariantCulture), "")

        End Sub

        ''' <summary>
        ''' Simulate a key press with the tab key
        ''' </summary>
        Public Sub SimulateTab()
            ' Does nothing unless a cell editor is open.
            If View.ActiveEditor IsNot Nothing Then
                View.ActiveEditor.SendKey(New KeyEventArgs(Keys.Tab))
            End If
        End Sub

        ''' <summary>
        ''' Simulate a key press with the shift-tab key
        ''' </summary>
        Public Sub SimulateShiftTab()
            If View.ActiveEditor IsNot Nothing Then
                View.ActiveEditor.SendKey(New KeyEventArgs(CType(Keys.Tab Or Keys.Shift, Keys)))
            End If
        End Sub

        ''' <summary>
        ''' returns True if read only or there is no sales Order
        ''' </summary>
        ''' <value>True if read only or there is no sales Order</value>
        ''' <remarks></remarks>
        Public ReadOnly Property Locked() As Boolean
            Get

                ' True with no order even when ReadOnly is False.
                Return m_ReadOnly Or m_SalesOrder Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Setting a new user reloads permissions, layout and column locks. It is refused while an
        ''' order is bound, because binding takes the user from the order's session.
        ''' </summary>
        Public Property User() As User

            Get
                Return m_User
            End Get

            Set(ByVal User As User)

                If User Is m_User Then Exit Property

                If m_SalesOrder Is Nothing Then

                    m_User = User
                    ReadPermissions()
                    RestoreLayout()
                    SetColumnLocks()

                Else

                    Throw New ArgumentException("Cannot change User property on detail grid when bound to a sales order")

                End If

            End Set
        End Property

        Public Property SalesOrder() As SalesOrder

            Get

                Return m_SalesOrder

            End Get

            Set(value As SalesOrder)

                ' Rebinding the identical object does nothing. A different object for the same
                ' order still goes through the full rebind below.
                If value Is m_SalesOrder Then Exit Property

                Try

                    ' The previous order's id is captured before the field is replaced, so the
                    ' same order can be recognised when it is bound again.
                    Dim OldOrderId As System.Nullable(Of Guid) =
                        New System.Nullable(Of Guid)(If(m_SalesOrder IsNot Nothing, ToGuid(m_SalesOrder.GUIDOrder), New Guid()))

                    m_SalesOrder = value

                    If m_SalesOrder IsNot Nothing Then
                        ' Writes the fields directly, because the User and OrderType setters throw
                        ' once an order is bound.
                        m_User = m_SalesOrder.Session.User
                        m_OrderType = UCase(m_SalesOrder.OrderType)
                    End If

                    ' Any open cell editor is closed before the data source changes.
                    View.CloseEditor()

                    ReadPermissions()

                    ' Only when the same order comes back are the top row and the focused row
                    ' saved here and restored after the data source is set.
                    Dim ReturningToSameOrder As Boolean = value IsNot Nothing AndAlso
                                                          OldOrderId.Equals(ToGuid(value.GUIDOrder))

                    Dim topRowHndl As Integer, FocusedRowHandle As Integer

                    If ReturningToSameOrder Then

                        topRowHndl = View.TopRowIndex
                        FocusedRowHandle = View.FocusedRowHandle

                    End If

                    ' The update is ended in Finally, so the grid repaints once and is not left
                    ' suspended if layout or binding throws.
                    Grid.BeginUpdate()
                    Try

                        RestoreLayout()

                        Grid.DataSource = If(value Is Nothing, Nothing, value.SalesOrderDetails)   ' Order Object for Details Grid Source

                        If ReturningToSameOrder Then

                            View.TopRowIndex = topRowHndl
                            View.FocusedRowHandle = FocusedRowHandle

                        End If

                        ' This simulates clicking on the detail grid
                        View_FocusedRowChanged(View, Nothing)

                    Finally
                        Grid.EndUpdate()
                    End Try
                    ' Dropdown lists are filled after the new data source and layout are in place.
                    SetDropdownLists()

                    UpdateUI()

                Catch ex As Exception

                    ' Logged with the order's user, or with no user when no order is bound, then
                    ' rethrown to the caller.
                    ErrorLog.MsgLog(m_SalesOrder?.Session.User, GetAllExceptionMessages(ex, " --> "), ex, "")

                    Throw

                End Try

            End Set

        End Property

        ''' <summary>
        ''' With no user, the permission flags keep their previous values.
        ''' </summary>
        Private Sub ReadPermissions()

            If m_User Is Nothing Then Exit Sub

            m_bCanOverrideScheduledQty = m_User.GetAccessPermission("OrderProcessing", "OverrideScheduledQty") = AccessPermissionType.AllowPermission
            m_CanOverrideInvoiceDiscount = m_User.GetAccessPermission("OrderProcessing", "OverrideInvoiceDiscount") = AccessPermissionType.AllowPermission
            m_bPriceOverrideAllowed = m_User.GetAccessPermission("OrderProcessing", "PriceOverride") = AccessPermissionType.AllowPermission
            m_bCanOverridePriceCode = m_User.GetAccessPermission("OrderProcessing", "PriceCodeOverride") = AccessPermissionType.AllowPermission
            m_AllowProdDescChange = m_User.Company.GetOptionBool("OrderProcessing", "AllowProdDescChange")

        End Sub

        ''' <summary>
        ''' Two update blocks: the first returns to the saved first layout, and the second adjusts
        ''' it. Returning early with no user still ends the update in Finally, but it skips
        ''' SaveColumnWidths.
        ''' </summary>
        Public Sub RestoreLayout()

            View.BeginUpdate()
            Try
                ResetView()
            Finally
                View.EndUpdate()
            End Try

            View.BeginUpdate()
            Try

                If m_User Is Nothing Then Exit Sub

                m_MultipleBinLocations = m_User.Company.IsMultipleBinLocationsEnabled

                ' Quotes and "C" orders hide the scheduled and backordered columns and widen the
                ' second-row columns into the freed space. The band width is then put back so the
                ' overall width does not change.
                If Common.IsIn(OrderType, "Q", "C") Then

                    'Resize the combined column widths for Quote Form
                    Dim bandW As Integer = View.Bands(0).Width

                    QtyScheduledColumn.Visible = False
                    QtyBackorderedColumn.Visible = False

                    QtyOrderedColumn.Caption = "Qty"

                    InstructionsColumn.Width = WarehouseColumn.Width + QtyOrderedColumn.Width
                    ReferenceColumn.Width = UnitColumn.Width + PriceCodeColumn.Width
                    LocationColumn.Width = PriceColumn.Width + PriceUnitColumn.Width
                    LengthColumn.Width = DiscountPercentColumn.Width
                    WeightColumn.Width = QtyInvoicedColumn.Width
                    ClassColumn.Width = TaxCodeColumn.Width + AmountColumn.Width

                    View.Bands(0).Width = bandW

                End If

                ' This edition replaces the tax code lookup with a checkbox bound to Taxable, 20
                ' pixels wide at 96 DPI. Amount takes the remainder so the pair keeps its width:
                ' Tax 60 plus Amount 100 at 96 DPI becomes Tax 20 plus Amount 140.
                If Common.Edition = "VELVATRA" Then

                    Dim colw As Integer = TaxCodeColumn.Width + AmountColumn.Width

                    TaxCodeColumn.Caption = "T"
                    TaxCodeColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                    TaxCodeColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                    TaxCodeColumn.ColumnEdit = VelvatraTaxCheckEdit
                    TaxCodeColumn.Width = ScaleWidth(20)
                    TaxCodeColumn.FieldName = "Taxable"
                    AmountColumn.Width = colw - TaxCodeColumn.Width

                End If

                ' Without multiple bin locations, or for quotes, the location column is hidden and
                ' the instructions column is widened across the columns named below, according to
                ' the order type.
                If Not m_MultipleBinLocations OrElse Common.IsIn(OrderType, "Q") Then

                    LocationColumn.Visible = False
                    InstructionsColumn.Caption = "Special Instructions"

                    If Common.IsIn(OrderType, "O", "S") Then

                        InstructionsColumn.Width = UnitColumn.Width + QtyScheduledColumn.Width + QtyBackorderedColumn.Width + PriceCodeColumn.Width

                    ElseIf Common.IsIn(OrderType, "C", "Q") Then

                        InstructionsColumn.Width = WarehouseColumn.Width + QtyOrderedColumn.Width + UnitColumn.Width
                        ReferenceColumn.Width = PriceCodeColumn.Width + PriceColumn.Width + PriceUnitColumn.Width

                    End If

                End If

            Finally
                View.EndUpdate()
            End Try

            ' The adjusted widths become the grid's standard widths.
            View.SaveColumnWidths()


        End Sub

        ''' <summary>
        ''' Resets the caption, alignment, editor and field that RestoreLayout may change, then
        ''' replays the saved first layout.
        ''' </summary>
        Private Sub ResetView()
            TaxCodeColumn.Caption = "Tax"
            TaxCodeColumn.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Default
            TaxCodeColumn.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Default
            TaxCodeColumn.ColumnEdit = TaxCodeLookup   'TaxCodeLookup
            TaxCodeColumn.FieldName = "TaxCode"
            InstructionsColumn.Caption = "Instructions"
            QtyOrderedColumn.Caption = "Ordered"

            FromXml(m_InitialGridConfiguration, False)
        End Sub

        Public Function ToXml(ByVal ScaleToStandardDPI As Boolean) As XDocument
            ' When asked, widths are converted back to 96 DPI so a saved layout does not depend on
            ' the current scale.
            Return OurAdvBandedGridView.ToXML(View, If(ScaleToStandardDPI, Function(X As Integer) DeScaleWidth(X), Nothing))
        End Function

        Public Sub FromXml(ByVal Definition As XDocument, ByVal ScaleFromStandardDPI As Boolean)
            ' Events are suppressed while the layout loads. The previous flag is restored rather
            ' than cleared, so nested calls keep the outer suppression. Load errors are logged and
            ' rethrown.
            Dim OldIgnoreEvents As Boolean = m_IgnoreEvents
            m_IgnoreEvents = True
            Try
                Try
                    OurAdvBandedGridView.FromXml(View, Definition, If(ScaleFromStandardDPI, Function(X As Integer) ScaleWidth(X), Nothing))
                Catch ex As Exception
                    ErrorLog.MsgLog(m_SalesOrder?.Session.User, GetAllExceptionMessages(ex, " --> "), ex, "")
                    Throw
                End Try
            Finally
                m_IgnoreEvents = OldIgnoreEvents
            End Try
        End Sub

        ''' <summary>
        ''' Applies one numeric display format to any number of columns.
        ''' </summary>
        Private Sub SetNumericFormat(ByVal Format As String, ByVal ParamArray Columns() As BandedGridColumn)
            For Each col As BandedGridColumn In Columns
                col.DisplayFormat.FormatType = FormatType.Numeric
                col.DisplayFormat.FormatString = Format
            Next
        End Sub

        ''' <summary>
        ''' Appends each non-empty message to Msg on its own line. Starting from "", the messages
        ''' "A", "" and "B" give "A", a line break, then "B".
        ''' </summary>
        Protected Sub AppendMessages(ByRef Msg As String, ParamArray Msgs As String())

            For Each msg1 As String In Msgs
                If msg1 <> "" Then
                    Msg = (If(Msg <> "", Msg & vbCrLf, "")) & msg1
                End If
            Next
        End Sub

    End Class

End Namespace
