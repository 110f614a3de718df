' Loads picklists into a grid from a SQL filter, keeps a per-GUID cache of Picklist objects, and
' tracks which picklist, detail line, lot and order are focused so the rest of the control can
' read them. The ShowFor methods set the order context and pass a WHERE clause to Populate.
' Populate rebinds the picklist grid, restores the previous scroll positions and focused keys, and
' replays the focus-changed handlers. UpdateUI then sets column visibility, editability and panel
' layout from the focused picklist and detail line, and the Locked property switches sorting and
' editing. Writes go through the cached Picklist objects via UpdateDatabase and AcceptChanges, and
' the "being picked" status is set and reverted as a pair.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate
Partial Public Class PicklistsControl
    Inherits UserControl

    'Redesign: DO NOT DECLARE SESSION WITH "WithEvents" !!! Cause of memory leak
    Private m_Order As SalesOrder

    ''' <summary>
    ''' Cache of Picklist objects keyed by GUID, filled lazily by the private GetPicklist overload
    ''' and emptied on every Populate. UpdateDatabase, AcceptChanges and the index-based GetPicklist
    ''' see only the entries loaded since then.
    ''' </summary>
    Private m_Picklists As New Dictionary(Of Guid, Picklist)

    ''' <summary>
    ''' Starts as a NullDPIScaler so the field is never Nothing; the constructor swaps in a real
    ''' DPIScaler after InitializeComponent.
    ''' </summary>
    Private m_Scaler As DPIScaler = New NullDPIScaler(Me)

    Private ShownEditorAdjustmentGUIDINVLotSerial As Guid? = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Decimal gives zero, so this starts at 0 rather than an unset value.
    ''' </summary>
    Private ShownEditorAdjustmentQtyPicked As Decimal = Nothing

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The status codes and icon IDs are parallel arrays: entry i of each belongs together, and
        ' i also becomes the image index of the combo item, so both arrays must keep the same
        ' length and order.
        Dim StatusCodes() As String = {
                "O", "C", "P", "I", "X", "H", "B"
                                      }
        Dim IconIds() As Integer = {
            18008, 18007, 14003, 14003,
            15034, 20005, 17042
                                   }

        Dim ImageCollection As New DevExpress.Utils.ImageCollection()
        PicklistStatusCombo.SmallImages = ImageCollection
        PicklistStatusCombo.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center

        For i = 0 To UBound(StatusCodes)
            Dim StatusCode As String = StatusCodes(i)
            ' The description, not the code, is used both as the image key and as the combo item
            ' value, so the grid's combo matches on description text.
            Dim StatusDescription As String = Picklist.PicklistStatusToDescription(StatusCode)
            Dim IconID As Integer = IconIds(i)
            ImageCollection.AddImage(CommandBarUtilities.GetImage(IconID, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), StatusDescription)
            'Needed to set ImageIndex of RepositoryImageComboBoxItem on GridControl
            PicklistStatusCombo.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(StatusDescription, StatusDescription, i))
        Next


        InfoTabs.TabCollectionFinished()

        DetailInfoSplitter.BackColor = AcctivateColors.Control
        DetailInfo.BackColor = SystemColors.Window


        With OrderInfoSplitter
            .Panel1MinSize = 360
            .Panel2MinSize = 150
            .Panel1.BackColor = AcctivateColors.Control
            .Panel2.BackColor = AcctivateColors.Control
        End With

        m_Scaler = New DPIScaler(Me)
        m_Scaler.ScaleColumns = True
        m_Scaler.Scale()
        ' Widths are saved only after Scale has run, so the stored values are the DPI-adjusted
        ' ones.
        PicklistView.SaveColumnWidths()
        DetailView.SaveColumnWidths()
        LotView.SaveColumnWidths()
        OrderView.SaveColumnWidths()

        ' Must be set before UpdateUI, which returns immediately while this flag is False.
        m_UIInitialized = True

        DetailInfo.Scaler = m_Scaler

        UpdateUI()            'Don't refer x-point for X-tra Grid toolbars: Therefore moved behind "ScaleControl"

        'Select first column for sort order (Which corresponds with correct lot selection logic)
        'If already selected, revert back to the original <Sequence #> sort (and NOT <Requested Date>), so that new lots/serials are <displayed at the top>
        DetailView.ClearSorting()
        ' Sorting is reset to the sequence column alone, ascending; the Locked setter repeats the
        ' same two steps when the lock is released.
        DetailSequenceColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

        PicklistView.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd
        DetailView.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd
        LotView.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd
        OrderView.Appearance.EvenRow.BackColor = AcctivateColors.ThemeGridForeColorOdd

        UpdateRemainingLabel()

        HandleDetailRowIndicatorClick = New OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked(DetailView)
        HandleLotRowIndicatorClick = New OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked(LotView)

        'Force initialize, because it may still crash on some pc's
        'https://www.devexpress.com/Support/Center/Question/Details/Q341487/q341487-occasional-random-crash-on-grid
        Me.DetailGrid.ForceInitialize()

        'Store detail view  layout (IF it is adjusted, store it in the Registry)
        Me.m_InitialDetailView = Me.DetailViewToXml(False)
    End Sub

    Public Property ShowPicklistPanel As Boolean
        Get
            Return m_ShowPicklistPanel
        End Get
        Set(value As Boolean)
            ' Setting the flag recomputes the panel at once; the getter just returns the flag.
            m_ShowPicklistPanel = value
            UpdatePicklistPanel()
        End Set
    End Property

    Private ReadOnly Property PicklistCount As Integer
        Get
            Dim DT = PicklistDataTable
            ' No table bound yet, as before the first Populate, counts as zero.
            Return If(DT Is Nothing, 0, DT.Rows.Count)
        End Get
    End Property

    Private ReadOnly Property PicklistDataTable As DataTable
        Get
            'the datasource is of type System.Data.Datatable, but is itself allways of type System.Data.DatatableView
            If TypeOf PicklistGrid.DataSource Is DataTable Then
                Return PicklistGrid.DataSource

            ElseIf TypeOf PicklistGrid.DataSource Is DataView Then
                ' A DataView source is unwrapped to its Table, so the count includes rows the view
                ' may filter out.
                Return PicklistGrid.DataSource.Table

            Else
                Return Nothing

            End If

        End Get
    End Property

    Private Sub UpdatePicklistPanel()
        ' The picklist list is shown when ShowPicklistPanel is True or there is more than one
        ' picklist; e.g. with the flag False, one row collapses the panel and two rows show it.
        PickDetailSplitter.Panel1Collapsed = Not (m_ShowPicklistPanel OrElse PicklistCount > 1)
    End Sub

    Private Function PicklistSQL(ByVal WhereClause As String) As String

        ' An empty clause omits WHERE entirely. Rows sort with statuses C and X last and newest
        ' CreatedDate first within each group, e.g. an X picklist created today still lists after
        ' an O picklist from last year.
        Return ("SELECT * " &
            "FROM Picklist pl" &
            If(WhereClause <> "", " WHERE " & WhereClause, "") &
            " ORDER BY " &
              "CASE WHEN PicklistStatus IN ('C', 'X') THEN 1 ELSE 0 END, " &
              "CreatedDate DESC")

    End Function

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Keeps the outer splitter filling the whole client area on every resize.
        PickDetailSplitter.Size = Me.ClientSize
    End Sub

    Protected Function Populate(ByVal Session As Session, ByVal PicklistWhereClause As String) As Boolean

        'LOAD 
        m_Session = Session

        ' Dropdown data is rebuilt for the given session on every load.
        m_DropdownData = New PicklistDropdownData(m_Session)

        ' Cleared before rebinding so objects from a previous load are not reused; entries are
        ' recreated on demand by the private GetPicklist.
        m_Picklists.Clear()

        ' Scroll positions and focused keys are captured before the data source changes, so they
        ' can be reapplied after the new table is bound.
        Dim PicklistTopRowIndex As Integer = PicklistView.TopRowIndex
        Dim DetailTopRowIndex As Integer = DetailView.TopRowIndex
        Dim LotTopRowIndex As Integer = LotView.TopRowIndex
        'It is possible that the <focused RowID> is accidentally the SECOND RowID
        'With this simple statement, the correct focused rowID will be <kept>
        Dim GUIDPicklistOld = GUIDPicklist
        Dim GUIDPicklistDetailOld = GUIDPicklistDetail
        Dim GUIDPicklistDetailLotOld = GUIDPicklistDetailLot

        'Active Picklist Summary for selected Order
        Dim DT As DataTable
        Dim sqlPicklist As String = PicklistSQL(PicklistWhereClause)
        DT = Session.Connections.ReturnDataTable(sqlPicklist, "tbPicklist", False)
        PicklistGrid.DataSource = DT

        'LOAD 
        m_LocationTable = Session.Company.WHLocation


        ' Top row indexes are restored before the focus keys; setting focus afterwards can scroll
        ' further, since the GUIDPicklist setter makes the focused row visible.
        PicklistView.TopRowIndex = PicklistTopRowIndex
        DetailView.TopRowIndex = DetailTopRowIndex
        LotView.TopRowIndex = LotTopRowIndex

        'Keep the "focused RowID" of the AREA that was <Active> during the Mouse <RIGHT-Click> 
        GUIDPicklist = GUIDPicklistOld
        ' The focus handlers are called directly with Nothing as event arguments, in the order
        ' picklist, detail, lot, then order, each right after its saved key is reapplied, so each
        ' level is handled after the one above it.
        PicklistView_FocusedRowChanged(PicklistView, Nothing)

        GUIDPicklistDetail = GUIDPicklistDetailOld
        DetailView_FocusedRowChanged(DetailView, Nothing)

        GUIDPicklistDetailLot = GUIDPicklistDetailLotOld
        LotView_FocusedRowChanged(LotView, Nothing)

        OrderView_FocusedRowChanged(Nothing, Nothing)

        UpdatePicklistPanel()

        ' True only when the filter matched at least one picklist.
        Return DT.Rows.Count > 0
    End Function

    Public Function GetPicklistCount() As Integer
        Dim DT = PicklistDataTable
        Return If(DT Is Nothing, 0, DT.Rows.Count)
    End Function

    Public Function GetPicklist(ByVal Index As Integer) As Picklist
        Dim DT = PicklistDataTable
        If DT IsNot Nothing AndAlso Index >= 0 AndAlso Index < DT.Rows.Count Then
            ' Reads only from the cache; the row's picklist must already have been loaded through
            ' the private GetPicklist overload.
            Dim GUIDPicklist As Guid = Common.ToGuid(DT.Rows(Index)("GUIDPicklist"))
            Return m_Picklists(GUIDPicklist)
        Else
            Return Nothing
        End If
    End Function

    Public Function ShowForOrder(ByVal Session As Session, ByVal GUIDOrder As Guid) As Boolean
        ' No order object is passed, so m_Order becomes Nothing and only the GUID drives the
        ' query.
        Return Init(Session, Nothing, GUIDOrder)
    End Function

    Public Function ShowForOrderObject(ByVal Session As Session, ByVal Order As SalesOrder) As Boolean
        ' Order must not be Nothing, since its GUIDOrder is read before Init runs.
        Return Init(Session, Order, Common.ToGuid(Order.GUIDOrder))
    End Function

    Protected Function Init(ByVal Session As Session, ByVal Order As SalesOrder, ByVal GUIDOrder As Guid) As Boolean
        ' Clearing the revert data lets MarkBeingPicked act again for the newly shown picklists.
        m_BeingPickedRevertData = Nothing
        'We may get a (cloned) version of the order <before> the data is reloaded. 
        'In that case, do NOT reset the order in the picklist display
        m_Order = Order
        m_GUIDOrder = GUIDOrder

        ' Cancelled (X) picklists are excluded, and only picklists linked to this order through
        ' tbPicklistOrder are loaded; the order GUID is embedded as a quoted string.
        Return Populate(Session, " NOT pl.PicklistStatus IN ('X') " &
                                 "AND pl.GUIDPicklist IN " &
                                 "(SELECT GUIDPicklist " &
                                 "FROM tbPicklistOrder plo " &
                                 "LEFT JOIN tbOrders o " &
                                 "ON o.GUIDOrder = plo.GUIDOrder " &
                                 "WHERE plo.GUIDOrder = '" & Common.ToStringGuid(GUIDOrder) & "')")
    End Function

    Public Function ShowForPicklist(ByVal Session As Session, ByVal ID As String, Optional ByVal ByGUID As Boolean = True) As Boolean
        ' Clearing the order GUID marks the control as not bound to one order, which lets UpdateUI
        ' show the order panel and order column for multi-order picklists.
        m_GUIDOrder = Nothing
        ' ByGUID picks the key column: True matches GUIDPicklist, False matches PicklistID; the
        ' value goes through Common.PrepLIKEString before being quoted.
        Return Populate(Session, " pl." & If(ByGUID, "GUIDPicklist", "PicklistID") & " = '" & Common.PrepLIKEString(ID) & "'")
    End Function

    Public Property Locked As Boolean
        Get
            Return m_Locked
        End Get
        Set(value As Boolean)
            'Store LOCK setting
            m_Locked = value
            'On release of lock, remove the sorting icons
            If Not m_Locked Then
                ' Only unlocking resets the sort to sequence ascending; locking keeps whatever
                ' sort the user chose, since UpdateUI enables column sorting only while locked.
                DetailView.ClearSorting()
                'Then only set Seq# ascending
                DetailSequenceColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            End If

            'Update User Interface accordingly
            UpdateUI()
        End Set
    End Property

    Public ReadOnly Property Session As Session
        Get
            Return m_Session
        End Get
    End Property

    Public Sub UpdateDatabase()
        For Each Picklist As Picklist In m_Picklists.Values
            ' Only picklists loaded into the cache are written; a listed picklist that was never
            ' fetched is not in it.
            Picklist.Update()
        Next
    End Sub

    Public Sub AcceptChanges()
        For Each Picklist As Picklist In m_Picklists.Values
            Picklist.AcceptChanges()
        Next
    End Sub

    Protected Sub MarkBeingPicked()
        'Save original status, alter to "Being Picked" to show that the picklist was opened
        If m_BeingPickedRevertData Is Nothing AndAlso m_Picklist IsNot Nothing Then
            ' Runs once until RevertBeingPickedStatus clears the revert data, so a second call
            ' does not overwrite the saved original status; the returned data is what
            ' RevertBeingPickedStatus later hands back.
            m_BeingPickedRevertData = Picklist.MarkBeingPicked(Me.Session, m_Picklist, m_Order, "'" & m_Picklist.PicklistID & "'", False)
            ' The matching grid row is patched in place with the new status and description, so
            ' the list reflects the change without reloading from the database.
            Dim SinglePicklist() As DataRow = PicklistDataTable.Select("GUIDPicklist = '" & New Guid(Picklist.GUIDPicklist).ToString & "'")
            If SinglePicklist IsNot Nothing AndAlso SinglePicklist.Length > 0 Then
                SinglePicklist(0)("PicklistStatus") = m_Picklist.PicklistStatus
                SinglePicklist(0)("StatusDescription") = m_Picklist.StatusDescription
            End If
            PicklistView.RefreshData()
        End If
    End Sub

    Public Sub RevertBeingPickedStatus()
        Picklist.RevertBeingPicked(Me.Session, m_BeingPickedRevertData)
        ' Clearing the data lets MarkBeingPicked run again.
        m_BeingPickedRevertData = Nothing
    End Sub
    Public Function GetOpenCount() As Integer
        'Get the number of open picklists
        Dim DT = PicklistDataTable
        If DT IsNot Nothing Then
            ' The function name serves as the counter, starting at zero. Each row's Picklist is
            ' fetched through the caching overload, so counting also loads every listed picklist
            ' into the cache; e.g. rows with statuses O, C and H give 2.
            For Each UReader As DataRow In DT.Rows
                'Pickup the selected picklist
                Dim m_Picklist As Picklist = GetPicklist(CType(UReader("GUIDPicklist"), Guid))
                'Open = New, Open by Another user, Hold
                If Common.IsIn(m_Picklist.PicklistStatus, "O", "B", "H") Then
                    GetOpenCount += 1
                End If
            Next
        End If

        Return GetOpenCount
    End Function

    Private Sub UpdateUI()
        If Not m_UIInitialized Then
            Exit Sub
        End If

        ' Events are suppressed while controls change, and the previous flag is restored in
        ' Finally so a nested call does not turn suppression off for its caller.
        Dim OldIgnoreEvents As Boolean = m_IgnoreEvents
        m_IgnoreEvents = True
        Try
            Dim P = Picklist
            Dim IsPicklistEditable = P IsNot Nothing AndAlso P.IsEditable

            Dim Detail As PicklistDetail = PicklistDetail
            Dim GUIDOrderDetail As Guid? = Me.GUIDOrderDetail
            ' With no focused detail the control type is empty, and DeletionAllowed and
            ' SplittingAllowed default to False.
            Dim InventoryControlType As String = If(Detail IsNot Nothing, Detail.InventoryControlType, "")
            Dim IsNumbered As Boolean = Product.IsNumbered(InventoryControlType)
            'Non-Numbered AND Non-Bulk items (AKA: Dropship items)
            Dim IsNonBulk As Boolean = Common.IsIn(InventoryControlType, "#")
            Dim DeletionAllowed As Boolean = If(Detail IsNot Nothing, Detail.DeletionAllowed, False)
            Dim SplittingAllowed As Boolean = If(Detail IsNot Nothing, Detail.SplittingAllowed, False)
            Dim IsSerial As Boolean = Common.IsIn(InventoryControlType, "N")

            'PICKLIST LINES ---------------------------------------------------------------
            DetailView.OptionsBehavior.Editable = Not m_Locked AndAlso IsPicklistEditable
            DetailView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
            DetailView.OptionsBehavior.AllowDeleteRows = If(m_Locked OrElse Not DeletionAllowed, DevExpress.Utils.DefaultBoolean.False, DevExpress.Utils.DefaultBoolean.True)
            DetailView.OptionsCustomization.AllowSort = m_Locked     '<<Allow the fast way to add serial/lot numbers to the picklist 
            '& for a Drill-down Technique to SELECT/UNSELECT an entire line quickly
            DetailView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None

            'Picklist SERIALS & LOTS -------------------------------------------------------
            If InfoTabs.IsPageVisible(LotsTabPage) <> IsNumbered Then
                Dim Enabled As Boolean = InfoTabs.Enabled
                InfoTabs.Enabled = False
                Try
                    InfoTabs.SetPageVisibility(LotsTabPage, IsNumbered)
                    If IsNumbered Then
                        InfoTabs.SelectedTab = LotsTabPage
                    End If
                Finally
                    InfoTabs.Enabled = Enabled
                End Try
            End If

            LotView.OptionsBehavior.Editable = Not m_Locked
            ' The lot grid accepts added and deleted rows, and shows its new-item row at the
            ' bottom, only when unlocked and the line is numbered.
            LotView.OptionsBehavior.AllowAddRows = If(m_Locked OrElse Not IsNumbered, DevExpress.Utils.DefaultBoolean.False, DevExpress.Utils.DefaultBoolean.True)
            LotView.OptionsBehavior.AllowDeleteRows = If(m_Locked OrElse Not IsNumbered, DevExpress.Utils.DefaultBoolean.False, DevExpress.Utils.DefaultBoolean.True)
            LotView.OptionsView.NewItemRowPosition = If(m_Locked OrElse Not IsNumbered, DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None, DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Bottom)

            SelectRow(DetailView, DetailView.FocusedRowHandle)

            ' Picked quantity is typed on the line only for non-numbered items; weight and length
            ' also need the detail's variable flags.
            DetailQtyPickedColumn.OptionsColumn.AllowEdit = Not IsNumbered
            DetailWeightPickedColumn.OptionsColumn.AllowEdit = Detail IsNot Nothing AndAlso Not IsNumbered AndAlso Detail.VariableWeight
            DetailLengthPickedColumn.OptionsColumn.AllowEdit = Detail IsNot Nothing AndAlso Not IsNumbered AndAlso Detail.VariableLength
            DetailLocationColumn.OptionsColumn.AllowEdit = True     'ALWAYS show to notify user that stock is taken from this location.

            'DROPSHIP DISPLAY
            LotQtyPickedColumn.OptionsColumn.AllowEdit = Not IsNonBulk

            'Enable/Disable DETAIL columns based on product characteristics at first line
            'VariableLengthToPickColumn & VariableWeightToPickColumn can also occur in NUMBERED version,
            'Because mono-directional ordering for Float-Rolls can be done without any ReceiveDirection or available RollProperties
            'When this mono-directional rule holds, one cannot obviously Pick or Adjust
            DetailWeightPickedColumn.Visible = P IsNot Nothing AndAlso P.HasVariableWeightDetails
            DetailWeightToPickColumn.Visible = P IsNot Nothing AndAlso P.HasVariableWeightDetails
            DetailPriceUnitColumn.Visible = P IsNot Nothing AndAlso (P.HasPricedByWeightDetails OrElse P.HasPricedByLengthDetails)
            DetailLengthPickedColumn.Visible = P IsNot Nothing AndAlso P.HasVariableLengthDetails
            DetailLengthToPickColumn.Visible = P IsNot Nothing AndAlso P.HasVariableLengthDetails

            'Enable/Disable LOT columns based on product characteristics at first line
            LotWeightPickedColumn.Visible = Detail IsNot Nothing AndAlso Detail.VariableWeight
            ' Detail columns follow the whole picklist's flags while lot columns follow the
            ' focused line, so a detail column can show while its lot counterpart is hidden.
            LotWeightUnitColumn.Visible = Detail IsNot Nothing AndAlso Detail.VariableWeight AndAlso Detail.PricedByWeight
            LotLengthPickedColumn.Visible = Detail IsNot Nothing AndAlso Detail.VariableLength
            LotLengthUnitColumn.Visible = Detail IsNot Nothing AndAlso Detail.VariableLength AndAlso Detail.PricedByLength

            'Important columns for Serialized items
            LotExpDateColumn.Visible = IsSerial
            LotReferenceColumn.Visible = IsSerial
            LotSpecificationColumn.Visible = IsSerial

            ' Serial numbers use a plain text editor, lot numbers a lookup editor.
            LotLotNumberColumn.ColumnEdit = If(IsSerial, LotTextEdit, LotGridLookupEdit)


            ' ORDER INFO PANEL (Displayed to the right of the PicklistForm) =============================================
            Dim ShowOrderColumn As Boolean = P IsNot Nothing AndAlso P.Orders.Count > 1
            ' The current splitter distance is remembered so toggling the order panel does not
            ' move it, except when the panel opens from collapsed.
            Dim OldSplitterDistance As Integer = OrderInfoSplitter.SplitterDistance
            'The order panel is hidden for a single order, or if the form is opened for one order
            Dim HideOrderPanel As Boolean = Not ShowOrderColumn OrElse m_GUIDOrder.HasValue
            Dim ResizeOrderPanel As Boolean = (OrderInfoSplitter.Panel2Collapsed AndAlso Not HideOrderPanel)
            If ResizeOrderPanel Then
                ' Opening the panel places the splitter 180 pixels from the right edge, e.g. a
                ' 1000-pixel-wide splitter gets distance 820.
                OldSplitterDistance = OrderInfoSplitter.Width - 180
            End If
            OrderInfoSplitter.Panel2Collapsed = HideOrderPanel
            If OrderInfoSplitter.SplitterDistance <> OldSplitterDistance Then OrderInfoSplitter.SplitterDistance = OldSplitterDistance

            'Orderno column is visible if more than order AND NOT form filtering on one order
            DetailOrderColumn.Visible = ShowOrderColumn AndAlso m_GUIDOrder Is Nothing

            ' Captions follow the focused detail: "Serial" for serial items, "Lot" otherwise, and
            ' the neutral "Lot/Serial" when nothing is focused.
            LotLotNumberColumn.Caption = If(Detail Is Nothing, "Lot/Serial", If(Detail.IsSerial, "Serial", "Lot"))
            LotsTabPage.Text = If(Detail Is Nothing, "Lot/Serial", If(Detail.IsSerial, "Serial #s", "Lot #s"))

            ' The order check column shows only for statuses C, P and I.
            OrderCheckColumn.Visible = (P IsNot Nothing AndAlso P.PicklistStatus.IsIn("C", "P", "I"))
        Finally
            m_IgnoreEvents = OldIgnoreEvents
        End Try

    End Sub

    Private Function Escape(ByVal Text As String) As String
        ' Each "<" becomes "<<", e.g. "a<b" yields "a<<b"; other characters pass unchanged.
        Return Replace(Text, "<", "<<")
    End Function

    Private Sub UpdateInfo()
        ' The info panel mirrors the focused detail line, or Nothing when none is focused.
        DetailInfo.Detail = PicklistDetail
    End Sub

    Private Sub UpdateRemainingLabel()

        Dim Detail As PicklistDetail = PicklistDetail

        'Place label at same height as row on Lot grid
        RemainingLabel.Top = 0
        ' Height goes through ScaleHeight so the label matches the DPI-scaled lot grid row.
        RemainingLabel.Height = ScaleHeight(15)

        ' The label is shown only for picklists with status O or B.
        If Detail Is Nothing OrElse Not Picklist.PicklistStatus.IsIn("O", "B") Then
            RemainingLabel.Text = ""
        Else

            ' Quantities cover the whole order detail, not just this line: to pick 10 with 7.5
            ' picked gives "2.5 Remaining", and 12 picked gives "2 Over", both in red. The format
            ' drops trailing zeros.
            Dim TotalPickedQty As Decimal = Detail.QtyPickedForOrderDetail
            Dim QtyToPick As Decimal = Detail.QtyToPickForOrderDetail
            If TotalPickedQty = QtyToPick Then
                RemainingLabel.Text = "Picked in full" : RemainingLabel.ForeColor = Color.Black
            ElseIf TotalPickedQty < QtyToPick Then
                RemainingLabel.Text = (QtyToPick - TotalPickedQty).ToString("0.#############################") &
                            " Remaining" : RemainingLabel.ForeColor = Color.Red
            Else
                RemainingLabel.Text = (TotalPickedQty - QtyToPick).ToString("0.#############################") &
                            " Over" : RemainingLabel.ForeColor = Color.Red
            End If

        End If

    End Sub

    Private Function GetPicklist(ByVal GUIDPicklist As Guid?) As Picklist

        ' Without a key, or before any Populate has set the session, there is nothing to load, so
        ' Nothing is returned.
        If Not GUIDPicklist.HasValue OrElse m_Session Is Nothing Then
            Return Nothing
        End If

        ' The first request constructs and caches the Picklist; later calls return the same
        ' instance until Populate clears the cache.
        If Not m_Picklists.ContainsKey(GUIDPicklist.Value) Then
            Dim tmpPicklist = New Picklist(m_Session, GUIDPicklist.Value)
            m_Picklists.Add(GUIDPicklist.Value, tmpPicklist)
        End If

        Return m_Picklists(GUIDPicklist.Value)


    End Function
    Public ReadOnly Property Picklist As Picklist
        Get
            Return m_Picklist
        End Get
    End Property

    Private ReadOnly Property PicklistRow As DataRowView
        Get
            ' Nothing when no valid row is focused, e.g. an empty grid.
            If PicklistView.IsValidRowHandle(PicklistView.FocusedRowHandle) Then
                Return PicklistView.GetRow(PicklistView.FocusedRowHandle)
            Else
                Return Nothing
            End If
        End Get
    End Property

    'This property (Array of one picklist) was never tested.
    'Why do we select ONE order from more possible orders ==> and then we offer the possibility to change?
    Public Property PicklistOrder As PicklistOrder
        Get
            Return m_PicklistOrder
        End Get
        Set(value As PicklistOrder)
            ' Only moves grid focus; m_PicklistOrder is not assigned here, and a value not found
            ' in the order grid leaves focus unchanged.
            SelectRow(OrderView, OrderView.FindRow(value))
        End Set
    End Property
    Public Property GUIDOrder As String
        Get
            Dim O As PicklistOrder = PicklistOrder
            ' Empty string when no order is focused; the setter does nothing without a focused
            ' picklist.
            Return If(O Is Nothing, "", O.GUIDOrder)
        End Get
        Set(value As String)
            Dim P As Picklist = Picklist
            If P IsNot Nothing Then
                PicklistOrder = P.Orders.GetByGUIDOrder(value)
            End If
        End Set
    End Property

    Public Property PicklistDetail As PicklistDetail
        Get
            Return m_PicklistDetail
        End Get
        Set(value As PicklistDetail)
            ' Like PicklistOrder, assigning moves focus in the detail grid rather than storing the
            ' value.
            SelectRow(DetailView, DetailView.FindRow(value))
        End Set
    End Property
    Private Sub SelectRow(ByVal View As DevExpress.XtraGrid.Views.Grid.GridView, ByVal RowHandle As Integer)
        ' Invalid handles, such as a not-found result from FindRow, are ignored.
        If View.IsValidRowHandle(RowHandle) Then
            View.FocusedRowHandle = RowHandle
            View.MakeRowVisible(RowHandle)
        End If
    End Sub
    Private ReadOnly Property DetailRow As DataRow
        Get
            If DetailView.IsValidRowHandle(DetailView.FocusedRowHandle) Then
                ' Each detail grid row is a PicklistDetail object; this unwraps it to its
                ' underlying DataRow.
                Return CType(DetailView.GetRow(DetailView.FocusedRowHandle), PicklistDetail).DataRow.DataRow
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PicklistDetailLot As PicklistDetailLot
        Get
            Return m_PicklistDetailLot
        End Get
    End Property

    Private Property GUIDPicklist As Guid?
        Get
            Dim PicklistRow As DataRowView = Me.PicklistRow
            ' A missing focus or a DBNull key both yield Nothing.
            If PicklistRow Is Nothing OrElse IsDBNull(PicklistRow("GUIDPicklist")) Then
                Return Nothing
            Else
                Return PicklistRow("GUIDPicklist")
            End If
        End Get
        Set(value As Guid?)
            If Not value.HasValue OrElse PicklistView.DataSource Is Nothing Then
                Exit Property
            End If

            ' Linear scan over row handles 0 to RowCount-1. The first match gets focus and is
            ' scrolled into view, and no match leaves focus where it was.
            For i As Integer = 0 To PicklistView.RowCount - 1
                Dim DataRowView = CType(PicklistView.GetRow(i), DataRowView)
                Dim GUIDPicklist As Guid = DataRowView("GUIDPicklist")

                If GUIDPicklist.Equals(value.Value) Then
                    PicklistView.FocusedRowHandle = i
                    PicklistView.MakeRowVisible(i)
                    Exit For
                End If
            Next
        End Set
    End Property

    Private ReadOnly Property GUIDOrderDetail As Guid?
        Get
            Dim Detail As PicklistDetail = PicklistDetail
            ' Derived from the focused detail; Nothing when no line is focused.
            Return If(Detail Is Nothing, Nothing, Common.ToNullableGuid(Detail.GUIDOrderDetail))
        End Get
    End Property

End Class
End Namespace
