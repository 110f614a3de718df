' Hosts a DevExpress grid that shows query results: it binds a data source, builds and formats
' columns from the DataTable behind it, keeps a check state per row keyed by primary-key text, and
' turns the current columns, sort and filter into a SELECT statement. Layout, meaning columns,
' widths, sort, grouping, filter and group summaries, is written to and read back from a small
' "Grid" XML document. m_IgnoreEvents is raised around changes the code makes itself, so the
' view's handlers do not re-raise them as user events. The nested GroupSortInfo takes over sort
' and group-summary state when the source is a PagingResults, and then draws sort arrows and
' handles header clicks itself.
Option Strict On

Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' SetDataSource, ResetGrid, PopulateColumns, LoadLayout, WriteDefinition and GetDatasetSql
''' implement IQueryGrid; ColumnAndSortOrder, GetCheckedPrimaryKeyValues2 and
''' IDetailGrid_QuickFilters implement IDetailGrid.
''' </summary>
Public Class DetailGrid
    Implements IQueryGrid
    Implements IDetailGrid

    Public Event ExceptionThrownByEventHandler(ByVal Ex As Object)            ' exception object is passed as a parameter
    Public Event ColumnFilterChanged()
    ''' <summary>
    ''' ByUser is True when the view's EndSorting fires or GroupSortInfo handles a header click, and
    ''' False when ColumnAndSortOrder is assigned, so listeners can tell a restored order from one
    ''' the user chose.
    ''' </summary>
    Public Event SortChanged(ByVal ByUser As Boolean)
    Public Event OpenLookupWindow(ByVal ColumnName As String, ByRef Value As String, ByRef Selected As Boolean)
    Public Event ColumnAdded()
    Public Event RowCheckChangedByUser()
    ''' <summary>
    ''' Raised both by a double-click that lands inside a row and by pressing Enter in the view, so
    ''' both gestures lead to the same action.
    ''' </summary>
    Public Event RowDoubleClicked()
    ''' <summary>
    ''' Raised for column moves, column width changes and the view's own LayoutWasModifiedByUser
    ''' event; all three paths are skipped while m_IgnoreEvents is set.
    ''' </summary>
    Public Event LayoutWasModifiedByUser()
    Public Event ColumnChooserVisibilityChanged()
    Public Event RestoreSettingsClicked()
    ''' <summary>
    ''' Raised on every grid resize, and on top-row changes except while SetDataSource is restoring
    ''' the scroll position.
    ''' </summary>
    Public Event RowsShownChanged()

    Private m_User As User
    Private m_Locked As Boolean
    ''' <summary>
    ''' Set while the code changes the grid itself (binding, populating, loading layout, bulk
    ''' checking); handlers test it so they raise no user-facing events for those changes. UpdateUI
    ''' and ReadDefinition save and restore the prior value, but most other users reset it to False
    ''' when they finish.
    ''' </summary>
    Private m_IgnoreEvents As Boolean
    Private m_AllowColumnRename As Boolean
    Private m_AllowColumnDelete As Boolean
    Private m_AllowColumnMove As Boolean
    Private m_AllowColumnHiding As Boolean
    Private m_AllowGrouping As Boolean
    Private m_AllowFilter As Boolean
    Private m_AllowFilterEditor As Boolean
    Private m_AllowFindPanel As Boolean
    Private m_AllowSort As Boolean
    Private m_AllowColumnResizing As Boolean
    Private m_SelectByCell As Boolean
    Private m_ShowGroupSummary As Boolean
    Private m_ShowAutoFilterRow As Boolean
    Private m_ShowCheckbox As Boolean
    ''' <summary>
    ''' Nesting depth for BeginUpdate/EndUpdate; only the outermost pair reaches Grid.BeginUpdate
    ''' and Grid.EndUpdate.
    ''' </summary>
    Private m_BeginUpdateCount As Integer
    ''' <summary>
    ''' Field name whose value identifies a row. Checking, selection restore and key lists do
    ''' nothing, or return empty results, while it is empty.
    ''' </summary>
    Private m_PrimaryKey As String
    Private m_Metadata As DataTable
    Private m_DataSource As Object
    ''' <summary>
    ''' A DataView over the bound table sorted by the primary key. It exists only when the table has
    ''' the key column, and IsAnyChecked and GetCheckedDataRows return nothing while it is Nothing.
    ''' </summary>
    Private m_DataSourceByPrimaryKey As DataView
    ''' <summary>
    ''' Checked rows, keyed by the primary-key value as text. The Boolean value is always True; only
    ''' the presence of a key matters. Keeping it apart from the data lets checks survive a rebind,
    ''' and it is cleared when PrimaryKey changes.
    ''' </summary>
    Private m_CheckedRows As New Generic.Dictionary(Of String, Boolean)
    ''' <summary>
    ''' When True, GetColumnSelectList returns "*" instead of a column list, and
    ''' ColumnPositionChanged does not raise ColumnAdded.
    ''' </summary>
    Private m_SelectAllColumns As Boolean = False
    ''' <summary>
    ''' Field names removed from the generated SELECT list and dropped from the grid by
    ''' PopulateColumns.
    ''' </summary>
    Private m_ExcludeColumns As New List(Of String)
    ''' <summary>
    ''' Field names always added to the generated SELECT list, after exclusions have been applied.
    ''' </summary>
    Private m_IncludeColumns As New List(Of String)
    ''' <summary>
    ''' Filter kept outside the view; ReadDefinition clears the view's ActiveFilterString and stores
    ''' the filter here. FullFilterExpression ANDs it with the quick filters to build the SQL WHERE
    ''' clause.
    ''' </summary>
    Private m_Filter As DevExpress.Data.Filtering.CriteriaOperator
    Private m_QuickFilters As New AdhocFilters
    ''' <summary>
    ''' Follows the column chooser's real visibility. Only the ShowCustomizationForm and
    ''' HideCustomizationForm handlers set it, never the ColumnChooserVisible setter.
    ''' </summary>
    Private m_ColumnChooserVisible As Boolean

    Private WithEvents m_CheckboxEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents m_DateEdit As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    ''' <summary>
    ''' The unbound Boolean "__Checkbox" column. ResetGrid recreates it, and its cell values are
    ''' read from and written to m_CheckedRows through CustomUnboundColumnData.
    ''' </summary>
    Private WithEvents m_Checkbox As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents m_ScheduledIconEdit As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents m_WarningIconEdit As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents m_CreditWarningIconEdit As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents m_ShipmentWarningIconEdit As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents m_PaymentWarningIconEdit As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents m_View As OurGridView
    Private WithEvents m_Menu As DevExpress.XtraGrid.Menu.GridViewMenu
    ''' <summary>
    ''' Type of each DataTable column, filled by PopulateColumns; FieldType falls back to Object for
    ''' names that are not in it.
    ''' </summary>
    Private m_FieldTypes As New Generic.Dictionary(Of String, Type)
    ''' <summary>
    ''' Owns the sort and group-summary collections that layout code reads and writes. Depending on
    ''' Bound these are the view's own collections or detached copies.
    ''' </summary>
    Private WithEvents m_GroupSortInfo As GroupSortInfo
    ''' <summary>
    ''' Set while SetDataSource restores the focused and top rows, so TopRowChanged does not raise
    ''' RowsShownChanged for that move.
    ''' </summary>
    Private m_IgnoreShownChanged As Boolean

    Private Const THEME_GRIDBACKCOLORODD As Integer = 16771295
    Private Const THEME_GRIDBACKCOLOREVEN As Integer = 16777215

    ''' <summary>
    ''' Column under the pointer when the column menu opened; RenameGridColumn and DeleteGridColumn
    ''' act on it and then clear it.
    ''' </summary>
    Private GridColumnSelected As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' Win32 call that releases mouse capture held by a window of the current thread; the menu
    ''' CloseUp handler uses it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImportAttribute("user32.dll")> _
    Private Shared Function ReleaseCapture() As Boolean
    End Function

    Public Sub New()
        MyBase.New()

        Try

            ' Designer setup can fire view events; the flag keeps those handlers from raising
            ' events before construction is done.
            m_IgnoreEvents = True

            InitializeComponent()

            m_IgnoreEvents = False

            m_AllowColumnMove = True
            m_AllowColumnHiding = True
            m_AllowGrouping = True
            m_AllowFilter = True
            m_AllowFilterEditor = True
            m_AllowFindPanel = True
            m_SelectByCell = True
            m_ShowGroupSummary = True
            m_ShowAutoFilterRow = True
            m_AllowSort = True
            m_AllowColumnResizing = True

            ' set this here rather than LayoutUI so it isn't called too soon.
            Dim View As New OurGridView(Grid)
            ' GroupSortInfo stores references to this view's SortInfo, GroupSummary and
            ' GroupSummarySortInfo collections when it is constructed, so it must be built from
            ' the same view that becomes MainView.
            m_GroupSortInfo = New GroupSortInfo(Grid, View)

            m_View = View
            ' The Handles GridView1 clauses attach to whatever GridView1 holds, so this assignment
            ' connects every GridView1_* handler to the new view.
            GridView1 = View

            ' Limits the rows measured by best-fit column sizing to 25.
            View.BestFitMaxRowCount = 25

            ' With auto-population off, columns appear only through PopulateColumns,
            ' ReadDefinition, AddColumn or the checkbox column.
            View.OptionsBehavior.AutoPopulateColumns = False
            View.OptionsView.ShowFooter = True
            View.OptionsPrint.ExpandAllDetails = True
            View.OptionsPrint.PrintDetails = True

            Grid.ViewCollection.Clear()
            Grid.ViewCollection.Add(View)

            Grid.MainView = View

            View.IndicatorWidth = 40
            View.OptionsDetail.ShowDetailTabs = False
            View.OptionsFilter.UseNewCustomFilterDialog = True
            View.ShowRowNumber = True

            View.OptionsSelection.EnableAppearanceHideSelection = False

            ' Only odd rows get the theme colour; even-row appearance is turned off just below.
            View.Appearance.OddRow.BackColor = AcctivateColors.ThemeGridForeColorOdd()

            View.OptionsView.EnableAppearanceEvenRow = False
            View.OptionsView.EnableAppearanceOddRow = True
            View.OptionsView.ShowAutoFilterRow = m_ShowAutoFilterRow
            View.OptionsView.AllowHtmlDrawHeaders = True

            View.OptionsView.ShowChildrenInGroupPanel = True
            View.OptionsView.AutoCalcPreviewLineCount = True
            View.OptionsView.ShowPreview = True

            m_CheckboxEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit

            ' The check editor stores plain True/False, which CustomUnboundColumnData passes
            ' through CBool into RowSetChecked.
            m_CheckboxEdit.ValueChecked = True
            m_CheckboxEdit.ValueUnchecked = False
            Grid.RepositoryItems.Add(m_CheckboxEdit)
            Grid.RepositoryItems.Add(m_DateEdit)

            View.OptionsBehavior.ReadOnly = False           ' need to set this to false or else you can't set the EDITABLE flag on a column
            View.OptionsBehavior.Editable = True

            m_Filter = DevExpress.Data.Filtering.CriteriaOperator.Parse("")

            ' create the icon selector for when we have a scheduled field.
            m_ScheduledIconEdit = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            ' One ImageCollection is shared by every icon editor and only grows. Images 0-2 are
            ' the three schedule states, then warning is 3, credit 4, shipment 5 and payment 6,
            ' which is why later items point at those indexes.
            Dim Images As New DevExpress.Utils.ImageCollection
            Images.AddImage(Me.Images.Images("green"), "Scheduled")
            Images.AddImage(Me.Images.Images("yellow"), "Partially Backordered")
            Images.AddImage(Me.Images.Images("red"), "Backordered")
            m_ScheduledIconEdit.SmallImages = Images
            ' Each item maps a cell value to an image index; here the text values "Scheduled",
            ' "Partially Backordered" and "Backordered" show images 0, 1 and 2.
            m_ScheduledIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Scheduled", 0, 0))
            m_ScheduledIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Partially Backordered", 1, 1))
            m_ScheduledIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Backordered", 2, 2))
            m_ScheduledIconEdit.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            Grid.RepositoryItems.Add(m_ScheduledIconEdit)

            ' create the icon selector for having a warning
            m_WarningIconEdit = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Images.AddImage(Me.Images.Images("warning"), "Warning")
            m_WarningIconEdit.SmallImages = Images
            ' Value 0 shows no image (index -1) and value 1 shows image 3, the warning image
            ' appended just above.
            m_WarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, -1))
            m_WarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Warning", 1, 3))
            m_WarningIconEdit.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            Grid.RepositoryItems.Add(m_WarningIconEdit)

            m_CreditWarningIconEdit = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            ' Appended at index 4 of the shared collection, matching the ImageComboBoxItem that
            ' maps value 1 to image 4.
            Images.AddImage(CommandBarUtilities.GetImage(17065, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), "CreditWarning")
            m_CreditWarningIconEdit.SmallImages = Images
            m_CreditWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, -1))
            m_CreditWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("CreditWarning", 1, 4))
            m_CreditWarningIconEdit.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            Grid.RepositoryItems.Add(m_CreditWarningIconEdit)

            m_ShipmentWarningIconEdit = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Images.AddImage(CommandBarUtilities.GetImage(17067, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), "ShipmentWarning")
            m_ShipmentWarningIconEdit.SmallImages = Images
            m_ShipmentWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, -1))
            m_ShipmentWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("ShipmentWarning", 1, 5))
            m_ShipmentWarningIconEdit.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            Grid.RepositoryItems.Add(m_ShipmentWarningIconEdit)

            m_PaymentWarningIconEdit = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            Images.AddImage(CommandBarUtilities.GetImage(17066, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), "PaymentWarning")
            m_PaymentWarningIconEdit.SmallImages = Images
            m_PaymentWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, -1))
            m_PaymentWarningIconEdit.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("PaymentWarning", 1, 6))
            m_PaymentWarningIconEdit.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            Grid.RepositoryItems.Add(m_PaymentWarningIconEdit)


            ' m_ColumnChooserVisible is still False, so this collapses the column chooser panel.
            LayoutUI()

            OnCreateControl()

        Catch ex As Exception
            ' Logs the failure with its source and rethrows, so the caller still sees the
            ' construction error.
            ErrorLog.MsgLog("DetailGrid.New", ex, "")
            Throw
        End Try

    End Sub

    Public Property User() As User
        Get
            Return m_User
        End Get
        Set(ByVal Value As User)
            m_User = Value
        End Set
    End Property

    Property AllowColumnRename() As Boolean
        Get
            Return m_AllowColumnRename
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowColumnRename <> Value Then
                m_AllowColumnRename = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowColumnDelete() As Boolean
        Get
            Return m_AllowColumnDelete
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowColumnDelete <> Value Then
                m_AllowColumnDelete = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowColumnMove() As Boolean
        Get
            Return m_AllowColumnMove
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowColumnMove <> Value Then
                m_AllowColumnMove = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowColumnHiding() As Boolean
        Get
            Return m_AllowColumnHiding
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowColumnHiding <> Value Then
                m_AllowColumnHiding = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowGrouping() As Boolean
        Get
            Return m_AllowGrouping
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowGrouping <> Value Then
                m_AllowGrouping = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowFilter() As Boolean
        Get
            Return m_AllowFilter
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowFilter <> Value Then
                m_AllowFilter = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowFilterEditor() As Boolean
        Get
            Return m_AllowFilterEditor
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowFilterEditor <> Value Then
                m_AllowFilterEditor = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowFindPanel() As Boolean
        Get
            Return m_AllowFindPanel
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowFindPanel <> Value Then
                m_AllowFindPanel = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowSort() As Boolean
        Get
            Return m_AllowSort
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowSort <> Value Then
                m_AllowSort = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property AllowColumnResizing() As Boolean
        Get
            Return m_AllowColumnResizing
        End Get
        Set(ByVal Value As Boolean)
            If m_AllowColumnResizing <> Value Then
                m_AllowColumnResizing = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property ShowAutoFilterRow() As Boolean
        Get
            Return m_ShowAutoFilterRow
        End Get
        Set(ByVal Value As Boolean)
            If m_ShowAutoFilterRow <> Value Then
                m_ShowAutoFilterRow = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property SelectByCell() As Boolean
        Get
            Return m_SelectByCell
        End Get
        Set(ByVal Value As Boolean)
            If m_SelectByCell <> Value Then
                m_SelectByCell = Value
                UpdateUI()
            End If
        End Set
    End Property

    Property ShowGroupSummary() As Boolean
        Get
            Return m_ShowGroupSummary
        End Get
        Set(ByVal Value As Boolean)
            ' The footer row and the group footers follow this flag together: when True, group
            ' footers show while their group is expanded; when False they are hidden.
            If m_ShowGroupSummary <> Value Then
                m_ShowGroupSummary = Value
                GridView1.OptionsView.ShowFooter = m_ShowGroupSummary
                GridView1.OptionsView.GroupFooterShowMode = (If(Value, DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleIfExpanded, DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.Hidden))
            End If
        End Set
    End Property

    Property ShowRowIndicator() As Boolean
        Get
            Return CType(GridView1, OurGridView).ShowRowIndicator
        End Get
        Set(ByVal Value As Boolean)
            CType(GridView1, OurGridView).ShowRowIndicator = Value
        End Set
    End Property

    Property ShowRowNumber() As Boolean
        Get
            Return CType(GridView1, OurGridView).ShowRowNumber
        End Get
        Set(ByVal Value As Boolean)
            CType(GridView1, OurGridView).ShowRowNumber = Value
            ' The wider indicator leaves room for the row number; 16 is used when numbers are off.
            CType(GridView1, OurGridView).IndicatorWidth = If(Value, 40, 16)
        End Set
    End Property

    Public ReadOnly Property DataSource() As Object
        Get
            Return m_DataSource
        End Get
    End Property

    Public ReadOnly Property FilterExpression() As Object
        Get
            Return m_Filter
        End Get
    End Property

    ''' <summary>
    ''' Built from GroupSortInfo rather than the view, so it is correct when Bound. Example: Name
    ''' ascending then Date descending gives "[Name], [Date] DESC"; no sort gives an empty string.
    ''' </summary>
    Public ReadOnly Property SortColumnsString() As String
        Get
            Dim Result As New Text.StringBuilder

            For Each Info As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_GroupSortInfo.SortInfo
                If Result.Length > 0 Then Result.Append(", ")
                Result.Append("[" & Info.Column.FieldName & "]")
                If Info.SortOrder = DevExpress.Data.ColumnSortOrder.Descending Then Result.Append(" DESC")
            Next

            Return Result.ToString
        End Get
    End Property

    Public Property FilterString() As String
        Get
            ' Text form of m_Filter only; quick filters are not included.
            Return If(Me.m_Filter Is Nothing, "", Me.m_Filter.ToString)
        End Get
        Set(Value As String)
            ' Replaces only m_Filter; the view's active filter and the quick filters are left as
            ' they are.
            Me.m_Filter = DevExpress.Data.Filtering.CriteriaOperator.Parse(Value)
        End Set
    End Property

    ''' <summary>
    ''' Rebinds the grid to Value while keeping what the user sees. It records the focused row, top
    ''' row and selected primary keys, binds, rebuilds the key view, then, when Refresh is set and
    ''' rows exist, restores selection and scroll position, clamped to the new row count. Events are
    ''' suppressed for the whole operation.
    ''' </summary>
    Public Sub SetDataSource(ByVal Value As Object, ByVal Refresh As Boolean) Implements IQueryGrid.SetDataSource

        Dim FocusedRowIndex, TopRowIndex As Integer
        Dim SelectedKeys As String()

        m_IgnoreEvents = True
        Try

            FocusedRowIndex = GridView1.FocusedRowHandle
            TopRowIndex = GridView1.TopRowIndex

            '// Get selection
            SelectedKeys = Nothing
            If Me.m_PrimaryKey <> "" Then
                ' Commits a pending checkbox edit before the keys are read, so the rebind does not
                ' lose it.
                GridView1.PostEditor()      ' save changes to checked column
                SelectedKeys = Me.GetSelectedPrimaryKeyStringValues
            End If
            ' Must be set before the new source is bound: PagingResults sources move sort and
            ' summaries out of the view into GroupSortInfo's own collections, and other sources
            ' put them back.
            m_GroupSortInfo.Bound = (TypeOf (Value) Is PagingResults)
            m_DataSource = Value
            Grid.DataSource = Value

            ' Rebuilt after binding because it reads the table through Grid.DataSource.
            UpdatePrimaryKeyView()

            ' Without a primary key the rows cannot be matched again, so only the scroll position
            ' is restored.
            If Refresh AndAlso GridView1.RowCount > 0 Then
                If Me.m_PrimaryKey <> "" Then
                    '// Restore selection
                    SelectNone()
                    SelectByPrimaryKeyStrings(SelectedKeys)
                End If

                ' sometimes this code causes the refresh to reset the scroll bar to position 0
                ' I have put a check in to prevent this by ignoring the row shown changed event
                ' "RowsShownChanged" so the tool bar does not add padding when it is not suppose to
                ' in the toolbar code.
                m_IgnoreShownChanged = True
                Try
                    ' Clamped to the new row count. Example: focus was on row 120 and the new data
                    ' has 50 rows, so focus moves to row 49, the last one.
                    GridView1.FocusedRowHandle = Math.Min(GridView1.RowCount - 1, FocusedRowIndex)
                    GridView1.TopRowIndex = Math.Min(GridView1.RowCount - 1, TopRowIndex)

                Finally
                    m_IgnoreShownChanged = False
                End Try
            End If

        Finally
            m_IgnoreEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Keeps m_DataSourceByPrimaryKey in step with the bound table and PrimaryKey. It is set only
    ''' when a DataTable is bound and contains the key column, and is Nothing otherwise, which turns
    ''' off the checked-row queries.
    ''' </summary>
    Private Sub UpdatePrimaryKeyView()

        Dim Table As DataTable = Me.DataTable
        If Table IsNot Nothing AndAlso m_PrimaryKey <> "" AndAlso Table.Columns.Contains(m_PrimaryKey) Then
            m_DataSourceByPrimaryKey = New DataView(DataTable, "", m_PrimaryKey, DataViewRowState.CurrentRows)
        Else
            m_DataSourceByPrimaryKey = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Locked mode turns off moving, sorting, filtering, grouping, hiding, column menus and the
    ''' column chooser in UpdateUI, and empties the popup menu.
    ''' </summary>
    Public Property LockedMode() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            If m_Locked <> Value Then
                m_Locked = Value
                UpdateUI()
            End If
        End Set
    End Property

    Public Property ShowCheckbox() As Boolean
        Get
            Return m_ShowCheckbox
        End Get
        Set(ByVal Value As Boolean)
            If m_ShowCheckbox <> Value Then
                m_ShowCheckbox = Value
                UpdateUI()
            End If
        End Set
    End Property

    Public ReadOnly Property SelectAllColumns() As Boolean
        Get
            Return m_SelectAllColumns
        End Get
    End Property

    ''' <summary>
    ''' A plain click on the checkbox column header acts as check all / uncheck all; the hit test
    ''' confirms the click hit the header itself, not a cell.
    ''' </summary>
    Private Sub GridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.Click
        Dim Point As System.Drawing.Point
        Dim Info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo

        Point = GridView1.GridControl.PointToClient(System.Windows.Forms.Cursor.Position)
        Info = GridView1.CalcHitInfo(Point)
        If Info.InColumn AndAlso Info.Column Is m_Checkbox AndAlso Info.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.Column Then
            ' clicked on the column header, toggle all of the boxes
            If GetCheckedCount() > (GridView1.RowCount \ 2) Then
                UncheckAll()
            Else
                CheckAll()
            End If
            RaiseEvent RowCheckChangedByUser()
        End If
    End Sub

    ''' <summary>
    ''' Forwards the view's filter change unless the code itself is changing the grid.
    ''' </summary>
    Private Sub GridView1_ColumnFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.ColumnFilterChanged
        If Not m_IgnoreEvents Then
            RaiseEvent ColumnFilterChanged()
        End If
    End Sub

    ''' <summary>
    ''' Matches the caption text exactly, so the callers' literal English captions work only where
    ''' the menu shows those strings; the sort item is looked up through GridLocalizer instead.
    ''' </summary>
    Private Function FindMenuItem(ByVal Menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu, ByVal Caption As String) As DevExpress.Utils.Menu.DXMenuItem
        For Each Item As DevExpress.Utils.Menu.DXMenuItem In Menu.Items
            If Item.Caption = Caption Then Return Item
        Next
        Return Nothing
    End Function

    Private Sub RemoveMenuItem(ByVal Menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu, ByVal Caption As String)
        Dim Item As DevExpress.Utils.Menu.DXMenuItem = FindMenuItem(Menu, Caption)
        If Item IsNot Nothing Then Menu.Items.Remove(Item)
    End Sub

    Private Sub MenuItemSetBeginGroup(ByVal Menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu, ByVal Caption As String)
        Dim Item As DevExpress.Utils.Menu.DXMenuItem = FindMenuItem(Menu, Caption)
        If Item IsNot Nothing Then Item.BeginGroup = True
    End Sub

    ''' <summary>
    ''' ColumnAdded is raised when a visible bound column whose field is not in the current
    ''' DataTable is positioned in the grid, which means the current data cannot fill it.
    ''' </summary>
    Private Sub GridView1_ColumnPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.ColumnPositionChanged
        If Not m_IgnoreEvents Then
            With CType(sender, DevExpress.XtraGrid.Columns.GridColumn)
                If Not m_SelectAllColumns AndAlso .Visible AndAlso .UnboundType = DevExpress.Data.UnboundColumnType.Bound AndAlso DataTable IsNot Nothing AndAlso Not DataTable.Columns.Contains(.FieldName) Then
                    RaiseEvent ColumnAdded()
                End If
            End With
            RaiseEvent LayoutWasModifiedByUser()
        End If
    End Sub

    Private Sub GridView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles GridView1.ColumnWidthChanged
        If Not m_IgnoreEvents Then
            RaiseEvent LayoutWasModifiedByUser()
        End If
    End Sub

    ''' <summary>
    ''' Gets the DataRow behind a view row object, which is either a DataRowView or a dictionary
    ''' carrying the row under "__DataRow". Any other object, and a dictionary without that key,
    ''' gives Nothing.
    ''' </summary>
    Private Function RowObject(Value As Object) As DataRow
        Dim Dict As Generic.IDictionary(Of String, Object)
        Dim View As DataRowView
        If TypeOf Value Is DataRowView Then
            View = CType(Value, DataRowView)
            Return View.Row
        ElseIf TypeOf Value Is Generic.IDictionary(Of String, Object) Then
            Dict = CType(Value, Generic.IDictionary(Of String, Object))
            Return CType(If(Dict Is Nothing OrElse Not Dict.ContainsKey("__DataRow"), Nothing, Dict("__DataRow")), DataRow)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Columns set to custom sort mode in PopulateColumns sort by their companion
    ''' "&lt;FieldName&gt;Sort" column, compared as case-insensitive text. Rows without a DataRow
    ''' order before rows with one, and two such rows compare equal.
    ''' </summary>
    Private Sub GridView1_CustomColumnSort(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort

        Dim Table As DataTable = DataTable
        If Table IsNot Nothing Then
            If Table.Columns.Contains(e.Column.FieldName & "Sort") Then

                ' The companion value is converted with CStr, so the sort is textual: "10" sorts
                ' before "9" unless the companion column is padded.
                Dim Row1 As DataRow = RowObject(e.RowObject1)
                Dim Row2 As DataRow = RowObject(e.RowObject2)

                ' -- If Row1 is Nothing, the first row is a new row. 
                ' -- If Row2 is Nothing, the second row is a new row. 
                If Row1 Is Nothing Then e.Result = (If(Row2 Is Nothing, 0, -1)) Else If Row2 Is Nothing Then e.Result = 1 Else e.Result = String.Compare(CStr(Row1.Item(e.Column.FieldName & "Sort")), CStr(Row2.Item(e.Column.FieldName & "Sort")), True)

                ' -- If e.Result > 0 then Row1 is greater than Row2, 
                ' -- If e.Result < 0 then Row1 is less than Row2, 
                ' -- If e.Result = 0 then Row1 is equal to Row2. 
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Supplies and stores the unbound checkbox value. Reads come from m_CheckedRows and writes go
    ''' back to it, so the check state lives outside the data and outlives rebinding. Rows with no
    ''' DataRow always read as unchecked, and writes to them are ignored.
    ''' </summary>
    Private Sub GridView1_CustomUnboundColumnData(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData

        Dim Row As DataRow = RowObject(e.Row)
        If Row Is Nothing Then
            If e.Column Is m_Checkbox Then e.Value = False
            Exit Sub
        End If

        If e.IsGetData Then
            If e.Column Is m_Checkbox Then e.Value = RowIsChecked(Row)
        ElseIf e.IsSetData Then
            If e.Column Is m_Checkbox Then
                RowSetChecked(Row, CBool(e.Value))
                ' Bulk operations set m_IgnoreEvents and raise one RowCheckChangedByUser at the
                ' end, rather than one per row.
                If Not m_IgnoreEvents Then RaiseEvent RowCheckChangedByUser()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A row counts as checked when its primary-key text is in m_CheckedRows. Without a key column
    ''' every row reads as unchecked.
    ''' </summary>
    Private Function RowIsChecked(ByVal Row As DataRow) As Boolean
        If m_PrimaryKey <> "" AndAlso Row.Table.Columns.Contains(m_PrimaryKey) Then
            Return m_CheckedRows.ContainsKey(Common.CStr2(Row(m_PrimaryKey)))
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds or removes the row's key text; a repeated check or uncheck leaves the set as it is.
    ''' Rows from a table without the key column are ignored.
    ''' </summary>
    Private Sub RowSetChecked(ByVal Row As DataRow, ByVal Value As Boolean)
        Dim PrimaryKeyValue As String

        If m_PrimaryKey <> "" AndAlso Row.Table.Columns.Contains(m_PrimaryKey) Then
            PrimaryKeyValue = Common.CStr2(Row(m_PrimaryKey))

            If Value Then
                If Not m_CheckedRows.ContainsKey(PrimaryKeyValue) Then
                    Me.m_CheckedRows.Add(PrimaryKeyValue, True)
                End If
            Else
                If Me.m_CheckedRows.ContainsKey(PrimaryKeyValue) Then
                    Me.m_CheckedRows.Remove(PrimaryKeyValue)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the cursor's current position, so double-clicks on headers, the group panel or empty
    ''' space raise nothing.
    ''' </summary>
    Private Sub GridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        Dim Point As System.Drawing.Point
        Dim Info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo

        Point = GridView1.GridControl.PointToClient(System.Windows.Forms.Cursor.Position)
        Info = GridView1.CalcHitInfo(Point)
        If Info.InRow Then
            RaiseEvent RowDoubleClicked()
        End If
    End Sub

    ''' <summary>
    ''' A sort change from the code, such as a rebind or layout load, is not reported as a user
    ''' sort.
    ''' </summary>
    Private Sub GridView1_EndSorting(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.EndSorting
        If Not m_IgnoreEvents Then
            RaiseEvent SortChanged(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs when the chooser closes by any route, so flag, splitter panel and listeners stay in
    ''' step with the real form.
    ''' </summary>
    Private Sub GridView1_HideCustomizationForm(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.HideCustomizationForm
        m_ColumnChooserVisible = False
        LayoutUI()
        RaiseEvent ColumnChooserVisibilityChanged()
    End Sub

    ''' <summary>
    ''' The chooser form is hosted in Panel1 of the splitter, so collapsing the panel hides the
    ''' space it uses.
    ''' </summary>
    Private Sub LayoutUI()
        ConfigurationSplitter.Panel1Collapsed = Not m_ColumnChooserVisible
    End Sub

    ''' <summary>
    ''' Enter opens the row just as a double-click does.
    ''' </summary>
    Private Sub GridView1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridView1.KeyPress

        If e.KeyChar = vbCr Then RaiseEvent RowDoubleClicked()

    End Sub

    Private Sub GridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView1.MouseDown

        Dim Info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GridView1.CalcHitInfo(e.X, e.Y)
        Dim Edit As DevExpress.XtraEditors.CheckEdit
        Dim Args As DevExpress.Utils.DXMouseEventArgs

        ' make the checkbox check and uncheck when clicked instead of having to click twice.
        ' the checkbox is considered a "Toggle" so it toggles the value when activated just like you
        ' click and it toggles on being active.  The problem is that it requires 2 clicks to activate the
        ' checkbox.
        If Info.InRowCell Then
            ' Opens the editor on the clicked cell, toggles it at once and closes it again, so the
            ' new value is posted in the same click. Marking the mouse args handled keeps the grid
            ' from toggling the value a second time.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If TypeOf Info.Column.RealColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Then
                    GridView1.FocusedColumn = Info.Column
                    GridView1.FocusedRowHandle = Info.RowHandle
                    GridView1.ShowEditor()
                    Edit = CType(GridView1.ActiveEditor, DevExpress.XtraEditors.CheckEdit)
                    If Edit IsNot Nothing Then
                        Edit.Toggle()
                        Args = DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e)
                        Args.Handled = True
                        GridView1.CloseEditor()
                    End If
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' The "check selected / uncheck selected" popup is offered only when rows are
                ' selected, the checkbox column is shown and a primary key exists to store checks
                ' against.
                If GridView1.SelectedRowsCount > 0 AndAlso m_ShowCheckbox AndAlso PrimaryKey <> "" Then
                    CheckSelectedPopup.Show(Grid.PointToScreen(e.Location))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reshapes the column header menu. It is emptied in locked mode; items for grouping, hiding,
    ''' the auto filter row, the filter editor and clearing sort are removed when not allowed; and
    ''' Rename and Delete are added for user-created unbound columns. Any exception is passed out
    ''' through ExceptionThrownByEventHandler instead of being thrown.
    ''' </summary>
    Private Sub GridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing

        Try
            ' The menu is Nothing when you click on the group by box.
            ' The group by menus mess up the details view, so don't show anything.
            m_Menu = e.Menu
            If e.Menu Is Nothing Then Exit Sub

            ' hide the menu items in locked mode
            If m_Locked Then
                e.Menu.Items.Clear()
                Exit Sub
            End If

            Dim Menu As DevExpress.XtraGrid.Menu.GridViewColumnMenu
            If e.MenuType = DevExpress.XtraGrid.Views.Grid.GridMenuType.Column Then
                Menu = CType(e.Menu, DevExpress.XtraGrid.Menu.GridViewColumnMenu)
                MenuItemSetBeginGroup(Menu, "Best Fit")
                MenuItemSetBeginGroup(Menu, "Find")

                If Not m_AllowGrouping Then
                    RemoveMenuItem(Menu, "Show Group By Box")
                    RemoveMenuItem(Menu, "Hide Group By Box")
                    RemoveMenuItem(Menu, "Group By This Column")
                End If

                If Not m_AllowColumnHiding Then
                    RemoveMenuItem(Menu, "Hide This Column")
                    RemoveMenuItem(Menu, "Column Chooser")
                End If

                ' The auto filter row is set only through ShowAutoFilterRow, so its menu toggles
                ' are always removed.
                RemoveMenuItem(Menu, "Hide Auto Filter Row")
                RemoveMenuItem(Menu, "Show Auto Filter Row")

                If Not m_AllowSort Then
                    ' This item is looked up by its localized text so it is found whatever
                    ' language the grid uses.
                    RemoveMenuItem(Menu, DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.MenuColumnClearSorting))
                End If

                RemoveMenuItem(Menu, "Filter Editor...")

                ' Only expression columns the user can create (unbound, not the checkbox) can be
                ' renamed or deleted. The column is remembered in GridColumnSelected because the
                ' menu callbacks receive no column.
                If e.HitInfo.Column IsNot Nothing AndAlso e.HitInfo.Column.UnboundType <> DevExpress.Data.UnboundColumnType.Bound AndAlso Not e.HitInfo.Column Is m_Checkbox Then
                    GridColumnSelected = e.HitInfo.Column
                    Dim Renamer As New DevExpress.Utils.Menu.DXMenuItem("Rename...", AddressOf RenameGridColumn)
                    If Menu.Items.Count > 0 Then Renamer.BeginGroup = True
                    Menu.Items.Add(Renamer)
                    Menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Delete...", AddressOf DeleteGridColumn))
                End If

            End If

        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' An empty answer, which is also what a cancelled InputBox returns, keeps the old caption.
    ''' </summary>
    Private Sub RenameGridColumn(ByVal sender As Object, ByVal e As EventArgs)
        Try

            Dim NewName As String = InputBox("Rename column", Common.ProductName, GridColumnSelected.Caption)
            If NewName <> "" Then GridColumnSelected.Caption = NewName
            GridColumnSelected = Nothing

        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The column is removed only after a Yes answer; either way the remembered column is cleared.
    ''' </summary>
    Private Sub DeleteGridColumn(ByVal sender As Object, ByVal e As EventArgs)
        Try

            If MsgBox("Are you sure you want to delete this column?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Common.ProductName) = MsgBoxResult.Yes Then
                GridView1.Columns.Remove(GridColumnSelected)
            End If
            GridColumnSelected = Nothing

        Catch ex As Exception
            RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try

    End Sub

    Private Sub UpdateUI()
        Dim GroupedColumns, IgnoreEvents As Boolean
        Dim SortInfo As GridColumnSortInfo

        IgnoreEvents = m_IgnoreEvents
        m_IgnoreEvents = True
        Try

            GroupedColumns = False
            For Each SortInfo In m_GroupSortInfo.SortInfo
                If SortInfo.IsGrouped Then
                    GroupedColumns = True
                    Exit For
                End If
            Next

            ' With grouping disabled or the grid locked, the group panel shows only when some
            ' column is already grouped, so the existing grouping stays visible; otherwise it is
            ' always shown.
            GridView1.OptionsView.ShowGroupPanel = If(m_Locked OrElse Not AllowGrouping, GroupedColumns, True)
            GridView1.OptionsCustomization.AllowColumnMoving = Not m_Locked AndAlso m_AllowColumnMove
            GridView1.OptionsCustomization.AllowColumnResizing = Not m_Locked And m_AllowColumnResizing
            GridView1.OptionsCustomization.AllowSort = Not m_Locked AndAlso m_AllowSort
            GridView1.OptionsCustomization.AllowFilter = Not m_Locked And m_AllowFilter
            GridView1.OptionsCustomization.AllowGroup = Not m_Locked AndAlso AllowGrouping
            GridView1.OptionsCustomization.AllowQuickHideColumns = Not m_Locked AndAlso m_AllowColumnHiding

            GridView1.OptionsView.ShowAutoFilterRow = m_ShowAutoFilterRow

            GridView1.OptionsFilter.AllowFilterEditor = Not m_Locked And m_AllowFilterEditor
            GridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
            GridView1.OptionsFind.AllowFindPanel = Not m_Locked And m_AllowFindPanel
            GridView1.OptionsMenu.EnableGroupPanelMenu = Not m_Locked
            GridView1.OptionsMenu.EnableColumnMenu = Not m_Locked
            ' Closes an open column chooser when entering locked mode.
            If m_Locked Then GridView1.HideCustomization()

            ' SelectByCell chooses cell-range selection; otherwise whole rows are selected.
            GridView1.OptionsSelection.MultiSelectMode = If(m_SelectByCell, DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect, DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect)

            ' Keeps the checkbox as the first visible column whenever it is shown.
            If m_Checkbox IsNot Nothing Then
                m_Checkbox.Visible = m_ShowCheckbox
                If m_ShowCheckbox Then m_Checkbox.VisibleIndex = 0
            End If

        Finally
            m_IgnoreEvents = IgnoreEvents
        End Try
    End Sub

    ''' <summary>
    ''' The filter editor is not offered in locked mode.
    ''' </summary>
    Public Sub ShowFilterWindow()
        If Not m_Locked Then
            GridView1.ShowFilterEditor(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Finds the first free name in the form "Unbound Column N". Example: if 1 and 2 exist, N is 3
    ''' and the caption becomes "New Column 3". It then adds the column and opens the expression
    ''' editor on it.
    ''' </summary>
    Public Sub AddColumn()
        Dim Column As New DevExpress.XtraGrid.Columns.GridColumn
        Dim ColumnNumber As Integer = 1
        Dim ColumnName As String

        Do
            ColumnName = "Unbound Column " & CStr(ColumnNumber)
            If Me.GridView1.Columns.ColumnByName(ColumnName) Is Nothing Then
                Exit Do
            End If
            ColumnNumber += 1
        Loop

        Column.Name = ColumnName
        Column.Caption = "New Column " & CStr(ColumnNumber)
        Column.ShowUnboundExpressionMenu = True
        Column.Visible = True

        Me.GridView1.Columns.Add(Column)

        ' The unbound type is set only after the column belongs to the view's collection.
        Column.UnboundType = DevExpress.Data.UnboundColumnType.Object

        GridView1.MakeColumnVisible(Column)

        GridView1.ShowUnboundExpressionEditor(Column)

    End Sub

    ''' <summary>
    ''' Clears the binding, grouping, sort, summaries, filter and every column, then installs a
    ''' fresh checkbox column. ClearCheckedRows decides whether check marks survive; UpdateViews
    ''' decides whether the primary-key view is rebuilt, which with no source sets it to Nothing.
    ''' </summary>
    Public Overloads Sub ResetGrid(ByVal ClearCheckedRows As Boolean, ByVal UpdateViews As Boolean)

        If ClearCheckedRows Then m_CheckedRows.Clear()
        m_DataSource = Nothing
        Grid.DataSource = Nothing
        If UpdateViews Then UpdatePrimaryKeyView()
        ' Ungrouping before the sort collection is cleared leaves no column grouped without a sort
        ' entry.
        For Each Col As GridColumn In GridView1.GroupedColumns
            Col.UnGroup()
        Next
        m_GroupSortInfo.SortInfo.Clear()
        GridView1.Columns.Clear()
        m_Checkbox = Nothing
        m_GroupSortInfo.GroupSummary.Clear()
        m_GroupSortInfo.GroupSummarySortInfo.Clear()
        GridView1.ActiveFilterString = ""
        m_Filter = DevExpress.Data.Filtering.CriteriaOperator.Parse("")
        ' The old checkbox column went with Columns.Clear, so a new one is created with the
        ' current PrimaryKey deciding whether it is editable.
        m_Checkbox = CreateCheckboxColumn()
        GridView1.Columns.Add(m_Checkbox)

        UpdateUI()

    End Sub

    Public Overloads Sub ResetGrid() Implements IQueryGrid.ResetGrid
        ResetGrid(ClearCheckedRows:=False, UpdateViews:=True)
    End Sub

    ''' <summary>
    ''' The setter only asks the view to show or hide the chooser; m_ColumnChooserVisible changes
    ''' when the matching form event arrives.
    ''' </summary>
    Public Property ColumnChooserVisible() As Boolean
        Get
            Return m_ColumnChooserVisible
        End Get
        Set(ByVal Value As Boolean)
            If m_ColumnChooserVisible <> Value Then
                If Value Then
                    GridView1.ShowCustomization()
                Else
                    GridView1.HideCustomization()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the fixed 26-pixel checkbox column: unbound Boolean, no sort, filter, move, hide or
    ''' resize, editable only when a primary key exists. It starts hidden; UpdateUI shows it at
    ''' index 0 when ShowCheckbox is set.
    ''' </summary>
    Private Function CreateCheckboxColumn() As DevExpress.XtraGrid.Columns.GridColumn
        Dim Result As New DevExpress.XtraGrid.Columns.GridColumn

        Result.Name = "__Checkbox"
        Result.FieldName = "__Checkbox"
        Result.Caption = " 🗹"
        Result.MinWidth = 26
        Result.MaxWidth = 26
        Result.Width = 26
        Result.OptionsColumn.ShowCaption = True
        Result.OptionsColumn.ReadOnly = False
        Result.OptionsColumn.AllowEdit = PrimaryKey <> ""
        Result.OptionsColumn.AllowMove = False
        Result.OptionsColumn.AllowShowHide = False
        Result.OptionsFilter.AllowFilter = False
        Result.OptionsFilter.AllowAutoFilter = False
        Result.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
        Result.OptionsColumn.AllowSize = False
        Result.OptionsColumn.FixedWidth = True
        Result.UnboundType = DevExpress.Data.UnboundColumnType.Boolean
        Result.ColumnEdit = m_CheckboxEdit
        Result.Visible = False

        Return Result

    End Function

    ''' <summary>
    ''' Empty group footers are suppressed only while the preview is open; Finally turns them back
    ''' on even when the preview throws.
    ''' </summary>
    Public Sub ShowPrintPreview()
        CType(Grid.MainView, OurGridView).ShowEmptyGroupFooter = False
        Try
            Grid.ShowPrintPreview()
        Finally
            CType(Grid.MainView, OurGridView).ShowEmptyGroupFooter = True
        End Try

    End Sub


    Public Sub ExportToXlsx(ByVal Filepath As String)
        Grid.ExportToXlsx(Filepath)
    End Sub

    Private ReadOnly Property ActiveFilterEnabled() As Boolean
        Get
            Return GridView1.ActiveFilterEnabled
        End Get
    End Property

    Private ReadOnly Property ActiveFilterCriteria() As DevExpress.Data.Filtering.CriteriaOperator
        Get
            Return GridView1.ActiveFilterCriteria
        End Get
    End Property

    ''' <summary>
    ''' Resolves the DataTable behind a PagingResults, DataTable or DataView source; any other
    ''' source gives Nothing.
    ''' </summary>
    Public ReadOnly Property DataTable() As DataTable
        Get
            If TypeOf Grid.DataSource Is PagingResults Then
                Return CType(Grid.DataSource, PagingResults).Table
            ElseIf TypeOf Grid.DataSource Is DataTable Then
                Return CType(Grid.DataSource, DataTable)
            ElseIf TypeOf Grid.DataSource Is DataView Then
                Return CType(Grid.DataSource, DataView).Table
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Fields not seen by the last PopulateColumns report Object.
    ''' </summary>
    Public Function FieldType(ByVal FieldName As String) As System.Type
        If m_FieldTypes.ContainsKey(FieldName) Then
            Return m_FieldTypes(FieldName)
        Else
            Return GetType(Object)
        End If
    End Function

    ''' <summary>
    ''' Turns a numeric icon column into a narrow, caption-less image column when the table has the
    ''' field. The tooltip holds the friendly field name, so User must be set.
    ''' </summary>
    Private Sub ApplyIconCombo(ByVal Table As DataTable, ByVal FieldName As String, ByVal Combo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox, Optional ByVal HeaderIconId As Integer = -1)
        If Table IsNot Nothing AndAlso Table.Columns.Contains(FieldName) Then
            Dim Column As DevExpress.XtraGrid.Columns.GridColumn = GridView1.Columns.ColumnByFieldName(FieldName)
            Column.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            Column.OptionsColumn.ShowCaption = False
            If HeaderIconId >= 0 Then
                Column.Image = CommandBarUtilities.GetImage(HeaderIconId, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
                Column.ImageAlignment = StringAlignment.Center
            End If
            Column.ToolTip = User.Company.GenerateFriendlyName(Table.TableName, Column.FieldName)
            Column.ColumnEdit = Combo
            'the width should be 22, and we assume a display dpi of 96.  To account for different user settings,
            'use the panel x-width, which will be different if system dpi changes it
            Column.Width = ((If(HeaderIconId >= 0, 26, 22) * DPIBox.Width) \ 96)
            Column.OptionsColumn.AllowSize = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every column from the bound table: it resets the grid while keeping the source,
    ''' creates columns, sets date editors, friendly captions, exclusions, field types, icon columns
    ''' and formats, then re-adds the checkbox and makes all data columns read-only. It expects a
    ''' source that resolves to a DataTable and a User with a Company.
    ''' </summary>
    Public Sub PopulateColumns() Implements IQueryGrid.PopulateColumns

        Dim ExcludedColumns As List(Of DevExpress.XtraGrid.Columns.GridColumn)
        Dim DataSource As Object
        Dim Table As DataTable
        Dim GridColumn As DevExpress.XtraGrid.Columns.GridColumn

        ' A find panel left open would refer to columns that are about to be replaced.
        GridView1.HideFindPanel()

        m_IgnoreEvents = True
        BeginUpdate()
        Try
            ExcludedColumns = New List(Of DevExpress.XtraGrid.Columns.GridColumn)

            DataSource = Grid.DataSource

            '// Clear the grid completely.  Otherwise columns won't be appropriately removed.
            ResetGrid(ClearCheckedRows:=False, UpdateViews:=False)
            ' ResetGrid cleared the binding, so the source captured above is bound again before
            ' columns are generated from it.
            m_DataSource = DataSource
            Grid.DataSource = DataSource

            GridView1.PopulateColumns()

            For Each GridColumn In GridView1.Columns
                ' All DateTime columns share the one date editor in the repository.
                If GridColumn.ColumnType Is GetType(DateTime) Then
                    GridColumn.ColumnEdit = m_DateEdit
                End If
            Next

            Table = DataTable

            For Each GridColumn In GridView1.Columns
                ' Guid columns stay in the grid but cannot be shown through the column chooser.
                If Table.Columns.Contains(GridColumn.FieldName) Then
                    If Table.Columns(GridColumn.FieldName).DataType Is GetType(System.Guid) Then GridColumn.OptionsColumn.ShowInCustomizationForm = False
                End If


            Next

            For Each GridColumn In GridView1.Columns
                ' The caption comes from the table name and field name through the company's
                ' naming, replacing the raw field name.
                GridColumn.Caption = User.Company.GenerateFriendlyName(DataTable.TableName, GridColumn.FieldName)
            Next

            ' Excluded columns are collected first and removed afterwards, so the collection being
            ' enumerated is not changed.
            For Each GridColumn In GridView1.Columns
                If ExcludeColumns_Contains(GridColumn.FieldName) Then
                    ExcludedColumns.Add(GridColumn)
                End If
            Next GridColumn

            For Each GridColumn In ExcludedColumns
                GridView1.Columns.Remove(GridColumn)
            Next

            ' Rebuilt from the table's columns rather than the grid's, so excluded fields still
            ' have types.
            m_FieldTypes.Clear()
            For Each Column As DataColumn In Table.Columns
                If Not (m_FieldTypes.ContainsKey(Column.ColumnName)) Then
                    m_FieldTypes.Add(Column.ColumnName, Column.DataType)
                End If
            Next

            '/ Enable the grid view to display the images in grid
            ApplyIconCombo(Table, "ScheduledIcon", m_ScheduledIconEdit)
            ApplyIconCombo(Table, "WarningIcon", m_WarningIconEdit)
            ApplyIconCombo(Table, "CreditWarningIcon", m_CreditWarningIconEdit)
            ApplyIconCombo(Table, "ShipmentWarningIcon", m_ShipmentWarningIconEdit)
            ApplyIconCombo(Table, "PaymentWarningIcon", m_PaymentWarningIconEdit)
            If DataTable IsNot Nothing Then
                CType(GridView1, OurGridView).AutoFormatColumns(DataTable)

            End If

            For Each Column As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
                ' The custom format shows up to 29 decimal places and drops trailing zeros: 2.50
                ' shows "2.5" and 3 shows "3".
                If Column.FieldName = "StopNumber" Then
                    Column.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                    Column.DisplayFormat.FormatString = "0.#############################"
                End If
            Next

            ' The checkbox column made by ResetGrid is added after the data columns; UpdateUI then
            ' shows it and puts it first when ShowCheckbox is on.
            GridView1.Columns.Add(m_Checkbox)

            UpdateUI()

            ' Only the checkbox stays editable. A column whose companion "<FieldName>Sort" column
            ' exists switches to custom sorting, which GridView1_CustomColumnSort handles.
            For Each dr As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
                If Not dr Is m_Checkbox Then
                    dr.OptionsColumn.AllowEdit = False
                    dr.OptionsColumn.ReadOnly = True
                    Dim Sortcol = GridView1.Columns.ColumnByFieldName(dr.FieldName + "Sort")
                    If Not Sortcol Is Nothing Then
                        dr.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
                    End If
                End If
            Next
        Finally
            EndUpdate()
            m_IgnoreEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Applies a saved layout inside one update batch, then forces a layout recalculation. Events
    ''' are suppressed until the batch is closed.
    ''' </summary>
    Public Sub LoadLayout(ByVal Layout As System.Xml.XPath.XPathNavigator) Implements IQueryGrid.LoadLayout
        BeginUpdate()
        Try
            m_IgnoreEvents = True

            ReadDefinition(Layout)
            UpdateUI()
        Finally
            EndUpdate()
            GridView1.LayoutChanged()
            m_IgnoreEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Nested calls are counted. Example: Begin, Begin, End, End calls Grid.BeginUpdate on the
    ''' first call and Grid.EndUpdate only on the last.
    ''' </summary>
    Public Sub BeginUpdate()
        m_BeginUpdateCount += 1
        If m_BeginUpdateCount = 1 Then
            Grid.BeginUpdate()
        End If
    End Sub

    ''' <summary>
    ''' EndAll sets the count to zero at once and ends the grid batch whatever the nesting depth.
    ''' </summary>
    Public Sub EndUpdate(Optional ByVal EndAll As Boolean = False)
        If EndAll Then
            m_BeginUpdateCount = 0
        Else
            m_BeginUpdateCount -= 1
        End If
        If m_BeginUpdateCount = 0 Then
            Grid.EndUpdate()
        End If
    End Sub

    Public Sub WriteDefinition(ByVal Writer As System.Xml.XmlTextWriter) Implements IQueryGrid.WriteDefinition
        WriteDefinition(Writer, False)
    End Sub

    ''' <summary>
    ''' Writes the layout as &lt;Grid&gt; holding one &lt;Column&gt; per grid column (FieldName,
    ''' Width, Visible, and for unbound columns UnboundType, Name, Caption and UnboundExpression), a
    ''' &lt;Sort&gt; list, then the filter, group summaries and summary sort entries. With
    ''' SaveColumnAndSortOrderOnly, hidden columns, grouping, filter and summaries are left out.
    ''' </summary>
    Public Sub WriteDefinition(ByVal Writer As System.Xml.XmlTextWriter, ByVal SaveColumnAndSortOrderOnly As Boolean)

        ' Columns must be written in VisibleIndex order, with invisible columns last.
        Dim Columns As IOrderedEnumerable(Of GridColumn) = From Col As GridColumn In GridView1.Columns Order By Col.VisibleIndex
        Dim Summary As DevExpress.XtraGrid.GridSummaryItem
        Dim Column As GridColumn
        Dim Info As GridColumnSortInfo

        Writer.WriteStartElement("Grid")

        For Each Column In Columns
            ' The checkbox column is never saved; ResetGrid always recreates it.
            If Column Is m_Checkbox OrElse (SaveColumnAndSortOrderOnly AndAlso Column.VisibleIndex < 0) Then
                'Skip.
            Else
                With Column
                    Writer.WriteStartElement("Column")
                    Writer.WriteStartElement("FieldName")
                    Writer.WriteValue(.FieldName)
                    Writer.WriteEndElement()
                    Writer.WriteStartElement("Width")
                    Writer.WriteValue(.Width)
                    Writer.WriteEndElement()
                    Writer.WriteStartElement("Visible")
                    Writer.WriteValue((.VisibleIndex >= 0))
                    Writer.WriteEndElement()
                    ' Bound is the zero member of the unbound-type enum, so only user expression
                    ' columns get a type and a Name, which ReadDefinition uses to find or rebuild
                    ' them.
                    If .UnboundType <> 0 Then
                        Writer.WriteStartElement("UnboundType")
                        Writer.WriteValue(.UnboundType.ToString())
                        Writer.WriteEndElement()
                        Writer.WriteStartElement("Name")
                        Writer.WriteValue(.Name)
                        Writer.WriteEndElement()
                    End If
                    If .Caption <> "" Then
                        Writer.WriteStartElement("Caption")
                        Writer.WriteValue(.Caption)
                        Writer.WriteEndElement()
                    End If
                    If .UnboundExpression <> "" Then
                        Writer.WriteStartElement("UnboundExpression")
                        Writer.WriteValue(.UnboundExpression)
                        Writer.WriteEndElement()
                    End If
                    Writer.WriteEndElement()
                End With
            End If

        Next

        ' Sort entries come from GroupSortInfo, so a detached sort held while Bound is saved too.
        Writer.WriteStartElement("Sort")

        For Each Info In m_GroupSortInfo.SortInfo
            With Info
                Writer.WriteStartElement("Column")
                Writer.WriteStartElement("FieldName")
                Writer.WriteValue(.Column.FieldName)
                Writer.WriteEndElement()

                If Not SaveColumnAndSortOrderOnly Then
                    Writer.WriteStartElement("IsGrouped")
                    Writer.WriteValue(.IsGrouped.ToString())
                    Writer.WriteEndElement()
                End If

                Writer.WriteStartElement("SortOrder")
                Writer.WriteValue(.SortOrder.ToString())
                Writer.WriteEndElement()
                Writer.WriteEndElement()
            End With
        Next

        Writer.WriteEndElement()
        '// Sort
        If Not SaveColumnAndSortOrderOnly Then
            ' The stored filter is m_Filter only; quick filters are not saved.
            Writer.WriteStartElement("ActiveFilterString")
            Writer.WriteString(FilterString)
            Writer.WriteEndElement()
        End If

        If Not SaveColumnAndSortOrderOnly Then
            For Each Summary In m_GroupSortInfo.GroupSummary
                ' Summary items whose field name starts with "field," are skipped.
                If Summary.FieldName.StartsWith("field,") Then
                    ' this is just dummy data and we shouldn't save it
                Else
                    Writer.WriteStartElement("GridSummaryItem")
                    Writer.WriteStartElement("SummaryType")
                    Writer.WriteString(Summary.SummaryType.ToString())
                    Writer.WriteEndElement()
                    If Summary.FieldName <> "" Then
                        Writer.WriteStartElement("FieldName")
                        Writer.WriteString(Summary.FieldName)
                        Writer.WriteEndElement()
                    End If
                    Writer.WriteEndElement()
                End If
            Next

            ' Each entry records the grouping column, the order, and the summary it sorts by, in
            ' the shape ReadDefinition expects.
            For Each SortInfo As DevExpress.XtraGrid.Columns.GroupSummarySortInfo In m_GroupSortInfo.GroupSummarySortInfo
                Writer.WriteStartElement("GroupSummarySortInfo")
                Writer.WriteStartElement("GroupColumn")
                Writer.WriteStartElement("FieldName")
                Writer.WriteString(SortInfo.GroupColumn.FieldName)
                Writer.WriteEndElement()
                Writer.WriteEndElement()
                Writer.WriteStartElement("SortOrder")
                Writer.WriteString(SortInfo.SortOrder.ToString())
                Writer.WriteEndElement()
                Writer.WriteStartElement("SummaryItem")
                Writer.WriteStartElement("SummaryType")
                Writer.WriteString(SortInfo.SummaryItem.SummaryType.ToString())
                Writer.WriteEndElement()
                If SortInfo.SummaryItem.FieldName <> "" Then
                    Writer.WriteStartElement("FieldName")
                    Writer.WriteString(SortInfo.SummaryItem.FieldName)
                    Writer.WriteEndElement()
                End If
                Writer.WriteEndElement()
                Writer.WriteEndElement()
            Next
        End If

        Writer.WriteEndElement()
        '// Grid

    End Sub

    ''' <summary>
    ''' Applies a layout written by WriteDefinition. With RestoreColumnAndSortOrderOnly it changes
    ''' only the order and sort of columns that are already visible, and creates, shows and groups
    ''' nothing. Otherwise it hides every data column, shows and orders the listed ones, rebuilds
    ''' unbound columns, grouping, the filter, group summaries and summary sorts.
    ''' </summary>
    Private Sub ReadDefinition(ByVal Nav As System.Xml.XPath.XPathNavigator, Optional ByVal RestoreColumnAndSortOrderOnly As Boolean = False)
        Dim Columns As System.Xml.XPath.XPathNodeIterator
        Dim SortColumns As System.Xml.XPath.XPathNodeIterator
        Dim Summaries As System.Xml.XPath.XPathNodeIterator
        Dim SummarySortInfos As System.Xml.XPath.XPathNodeIterator
        Dim Column As DevExpress.XtraGrid.Columns.GridColumn
        Dim VisibleIndex As Integer

        ' Columns not listed as visible in the layout stay hidden after a full load.
        If Not RestoreColumnAndSortOrderOnly Then
            For Each Column In GridView1.Columns
                If Column IsNot m_Checkbox Then Column.Visible = False
            Next
        End If

        ' Sort is rebuilt entirely from the document's Sort section.
        m_GroupSortInfo.SortInfo.Clear()

        Columns = Nav.Select("Grid/Column")
        While Columns.MoveNext()

            Dim FieldName As String = Common.GetXPathValue(Columns.Current, "FieldName", Nothing)
            Dim Width As String = Common.GetXPathValue(Columns.Current, "Width", Nothing)
            Dim VisibleIndexValue As String = Common.GetXPathValue(Columns.Current, "VisibleIndex", Nothing)
            Dim UnboundType As String = Common.GetXPathValue(Columns.Current, "UnboundType", Nothing)

            Column = Nothing
            ' Unbound columns are matched by Name, bound columns by FieldName. A missing unbound
            ' column is recreated only in a full load, and its unbound type is set after it joins
            ' the view.
            If UnboundType <> "" Then
                Dim UnboundTypeEnum As DevExpress.Data.UnboundColumnType = CType([Enum].Parse(GetType(DevExpress.Data.UnboundColumnType), UnboundType), DevExpress.Data.UnboundColumnType)
                Dim ColumnName As String = Common.GetXPathValue(Columns.Current, "Name", Nothing)
                Dim Caption As String = Common.GetXPathValue(Columns.Current, "Caption", Nothing)
                Dim UnboundExpression As String = Common.GetXPathValue(Columns.Current, "UnboundExpression", Nothing)
                Dim ColumnsList = From Column2 As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns Where Column2.Name = ColumnName

                If ColumnsList.Count > 0 Then
                    Column = ColumnsList(0)
                Else
                    ' if Column Is nothing then the user has removed this column, so don't create it.
                    If Not RestoreColumnAndSortOrderOnly Then
                        Column = New DevExpress.XtraGrid.Columns.GridColumn
                        Column.Name = ColumnName
                        Column.Caption = Caption
                        Column.UnboundExpression = UnboundExpression
                        Column.ShowUnboundExpressionMenu = True
                        GridView1.Columns.Add(Column)
                        Column.UnboundType = UnboundTypeEnum
                    End If
                End If

            End If

            If UnboundType = "" Then
                ' When several columns share the FieldName, the first one wins.
                Dim Columns2 = From Column2 As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns Where Column2.FieldName = FieldName
                If Columns2.Count > 0 Then Column = Columns2(0)
            End If

            If Column IsNot Nothing Then

                ' A restore limited to order leaves hidden columns hidden by dropping them here.
                If RestoreColumnAndSortOrderOnly Then
                    ' Only want to update the grouping/sortings and column sequence.
                    If Column.VisibleIndex < 0 Then Column = Nothing
                End If
            End If

            If Column IsNot Nothing Then

                ' VisibleIndex is declared outside the loop, so in the Visible branch its value
                ' carries over from the previous column; only whether it is -1 matters further
                ' down.
                If VisibleIndexValue <> "" Then

                    ' This API does something that prevents us from defining a VisibleIndex < 0 unless
                    ' the column was already invisible.  Therefore, we need to make it visible, set the VisibleIndex,
                    ' then actually turn it off.
                    VisibleIndex = Integer.Parse(VisibleIndexValue, System.Globalization.CultureInfo.InvariantCulture)
                    ' Example: a stored index of 2 with the checkbox shown becomes 3; a stored -1
                    ' stays -1.
                    VisibleIndex = VisibleIndex + If(VisibleIndex < 0 OrElse Not m_ShowCheckbox, 0, 1)
                Else
                    Dim Visible As String = Common.GetXPathValue(Columns.Current, "Visible", Nothing)

                    If Common.CBoolean(Visible, False, False) Then
                        ' A visible column gets a non-negative value, and an invisible one gets
                        ' -1.
                        VisibleIndex = If(VisibleIndex >= 0, VisibleIndex + 1, If(m_ShowCheckbox, 1, 0))
                    Else
                        VisibleIndex = -1
                    End If


                End If
                If Column IsNot Nothing Then
                    ' Each Column element needs a Width holding an invariant-culture integer,
                    ' because it is parsed directly.
                    Column.Width = Integer.Parse(Width, System.Globalization.CultureInfo.InvariantCulture)

                    If VisibleIndex = -1 Then
                        Column.VisibleIndex = -1
                    Else
                        ' Visible columns are appended at the current end of the visible list, so
                        ' they take on the order of the XML elements.
                        Column.VisibleIndex = GridView1.VisibleColumns.Count()
                    End If
                End If
            End If
        End While

        ' Each sort entry needs a SortOrder naming a member of ColumnSortOrder; entries whose
        ' FieldName matches no column, or more than one, are skipped.
        SortColumns = Nav.Select("Grid/Sort/Column")
        While SortColumns.MoveNext()

            Dim FieldName As String = Common.GetXPathValue(SortColumns.Current, "FieldName", Nothing)

            Dim IsGrouped As String = Common.GetXPathValue(SortColumns.Current, "IsGrouped", Nothing)
            Dim SortOrder As String = Common.GetXPathValue(SortColumns.Current, "SortOrder", Nothing)
            Dim SortOrderEnum As DevExpress.Data.ColumnSortOrder = CType([Enum].Parse(GetType(DevExpress.Data.ColumnSortOrder), SortOrder), DevExpress.Data.ColumnSortOrder)

            Dim SortColumnList = From Column2 As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns Where Column2.FieldName = FieldName

            If SortColumnList.Count() = 1 Then
                ' Grouping is applied before the sort entry is added, and only in a full load.
                If Not RestoreColumnAndSortOrderOnly AndAlso Common.CBoolean(IsGrouped, False, False) Then
                    SortColumnList(0).Group()
                End If

                Dim IgnoreEvents As Boolean = m_IgnoreEvents
                m_IgnoreEvents = True

                m_GroupSortInfo.SortInfo.Add(New GridColumnSortInfo(SortColumnList(0), SortOrderEnum))
                m_IgnoreEvents = IgnoreEvents
            End If

        End While

        ' The saved filter goes to m_Filter for SQL generation, and the view's own filter is
        ' cleared so rows are not filtered a second time on the client.
        If (Not RestoreColumnAndSortOrderOnly) Then

            Dim strFilterString As String = Common.GetXPathValue(Nav, "Grid/ActiveFilterString", Nothing)

            Me.m_Filter = DevExpress.Data.Filtering.CriteriaOperator.Parse(strFilterString)
            Me.GridView1.ActiveFilterString = ""

        End If

        If Not RestoreColumnAndSortOrderOnly Then

            ' Summaries are replaced, not merged, so each saved GridSummaryItem becomes one group
            ' summary.
            m_GroupSortInfo.GroupSummary.Clear()

            Summaries = Nav.Select("Grid/GridSummaryItem")
            While Summaries.MoveNext()

                Dim FieldName As String = Common.GetXPathValue(Summaries.Current, "FieldName", Nothing)
                Dim SummaryType As String = Common.GetXPathValue(Summaries.Current, "SummaryType", Nothing)
                Dim SummaryTypeEnum As DevExpress.Data.SummaryItemType = CType([Enum].Parse(GetType(DevExpress.Data.SummaryItemType), SummaryType), DevExpress.Data.SummaryItemType)
                Dim GridSummaryItem As New DevExpress.XtraGrid.GridGroupSummaryItem
                GridSummaryItem.SummaryType = SummaryTypeEnum
                GridSummaryItem.FieldName = FieldName
                m_GroupSortInfo.GroupSummary.Add(GridSummaryItem)

            End While

        End If

        ' A summary sort entry is kept only when its grouping column exists in the grid.
        If Not RestoreColumnAndSortOrderOnly Then

            Me.m_GroupSortInfo.GroupSummarySortInfo.Clear()

            SummarySortInfos = Nav.Select("Grid/GroupSummarySortInfo")
            While SummarySortInfos.MoveNext()

                Dim GroupColumnFieldName As String = Common.GetXPathValue(SummarySortInfos.Current, "GroupColumn/FieldName", Nothing)
                Dim SortOrder As String = Common.GetXPathValue(SummarySortInfos.Current, "SortOrder", Nothing)
                Dim SortOrderEnum As DevExpress.Data.ColumnSortOrder = CType([Enum].Parse(GetType(DevExpress.Data.ColumnSortOrder), SortOrder), DevExpress.Data.ColumnSortOrder)
                Dim SummaryItemSummaryType As String = Common.GetXPathValue(SummarySortInfos.Current, "SummaryItem/SummaryType", Nothing)
                Dim SummaryItemSummaryTypeEnum As DevExpress.Data.SummaryItemType = CType([Enum].Parse(GetType(DevExpress.Data.SummaryItemType), SummaryItemSummaryType), DevExpress.Data.SummaryItemType)
                Dim SummaryItemFieldName As String = Common.GetXPathValue(SummarySortInfos.Current, "SummaryItem/FieldName", Nothing)
                Dim GroupSummarySortInfo As DevExpress.XtraGrid.Columns.GroupSummarySortInfo
                Dim Summary As New DevExpress.XtraGrid.GridSummaryItem
                Summary.SummaryType = SummaryItemSummaryTypeEnum
                Summary.FieldName = SummaryItemFieldName
                Dim GroupColumn = GridView1.Columns.ColumnByFieldName(GroupColumnFieldName)
                If GroupColumn IsNot Nothing Then
                    GroupSummarySortInfo = New DevExpress.XtraGrid.Columns.GroupSummarySortInfo(Summary, GroupColumn, SortOrderEnum)
                    m_GroupSortInfo.GroupSummarySortInfo.Add(GroupSummarySortInfo)
                End If

            End While

        End If

    End Sub

    ''' <summary>
    ''' The full layout serialized to a string, as LoadLayout and WriteDefinition use it.
    ''' </summary>
    Public ReadOnly Property GridDefinition() As String
        Get
            Using Output As New System.IO.StringWriter
                Using Writer As New System.Xml.XmlTextWriter(Output)
                    WriteDefinition(Writer)
                    Writer.Flush()
                End Using
                Output.Flush()
                Return Output.ToString
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Get writes the reduced layout of visible columns, order and sort. Set applies one with
    ''' events suppressed and then raises SortChanged(False) once.
    ''' </summary>
    Public Property ColumnAndSortOrder() As String Implements IDetailGrid.ColumnAndSortOrder
        Get
            Using Output As New System.IO.StringWriter
                Using Writer As New System.Xml.XmlTextWriter(Output)
                    WriteDefinition(Writer, True)
                    Writer.Flush()
                End Using
                Output.Flush()
                Return Output.ToString
            End Using
        End Get
        Set(value As String)
            Dim old As Boolean = m_IgnoreEvents
            m_IgnoreEvents = True
            ReadDefinition((New XPathParser(value)).Nav, True)
            m_IgnoreEvents = old
            RaiseEvent SortChanged(False)
        End Set
    End Property

    ''' <summary>
    ''' The schema table is passed on so the conversion can use column types.
    ''' </summary>
    Private Function ToWhereClause(ByVal Criteria As DevExpress.Data.Filtering.CriteriaOperator, ByVal Schema As DataTable) As String
        Return OurGridView.ToWhereClause(Criteria, Nothing, Schema)
    End Function

    ''' <summary>
    ''' Adds FieldName once, ignoring case: "OrderID" and "orderid" count as one, and the first
    ''' spelling is kept. LCaseColumns maps the lower-case name to that spelling so RemoveColumn can
    ''' find it.
    ''' </summary>
    Private Sub AddColumn(ByVal FieldName As String, ByVal LCaseColumns As Generic.Dictionary(Of String, String), ByVal Columns As List(Of String))
        If Not LCaseColumns.ContainsKey(LCase(FieldName)) Then
            Columns.Add(FieldName)
            LCaseColumns.Add(LCase(FieldName), FieldName)
        End If
    End Sub

    ''' <summary>
    ''' Removal also ignores case and removes the spelling that was stored first.
    ''' </summary>
    Private Sub RemoveColumn(ByVal FieldName As String, ByVal LCaseColumns As Generic.Dictionary(Of String, String), ByVal Columns As List(Of String))
        If LCaseColumns.ContainsKey(LCase(FieldName)) Then
            Columns.Remove(LCaseColumns(LCase(FieldName)))
            LCaseColumns.Remove(LCase(FieldName))
        End If
    End Sub

    ''' <summary>
    ''' Walks a filter expression tree and adds every property name it refers to, so the generated
    ''' SELECT fetches each field the filter needs. Operator types not listed here add nothing, and
    ''' Nothing subtrees end the recursion.
    ''' </summary>
    Private Sub GetCriteriaFieldNames(ByVal Filter As DevExpress.Data.Filtering.CriteriaOperator, ByVal LCaseColumns As Generic.Dictionary(Of String, String), ByVal Columns As List(Of String))
        Dim Aggregate As DevExpress.Data.Filtering.AggregateOperand
        Dim Between As DevExpress.Data.Filtering.BetweenOperator
        Dim Binary As DevExpress.Data.Filtering.BinaryOperator
        Dim Contains As DevExpress.Data.Filtering.ContainsOperator
        Dim Function_ As DevExpress.Data.Filtering.FunctionOperator
        Dim Group As DevExpress.Data.Filtering.GroupOperator
        Dim In_ As DevExpress.Data.Filtering.InOperator
        Dim Not_ As DevExpress.Data.Filtering.NotOperator
        Dim OperandProperty As DevExpress.Data.Filtering.OperandProperty
        Dim Unary As DevExpress.Data.Filtering.UnaryOperator

        If Filter Is Nothing Then Exit Sub

        If TypeOf Filter Is DevExpress.Data.Filtering.AggregateOperand Then
            Aggregate = CType(Filter, DevExpress.Data.Filtering.AggregateOperand)
            GetCriteriaFieldNames(Aggregate.AggregatedExpression, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.BetweenOperator Then
            Between = CType(Filter, DevExpress.Data.Filtering.BetweenOperator)
            GetCriteriaFieldNames(Between.TestExpression, LCaseColumns, Columns)
            GetCriteriaFieldNames(Between.BeginExpression, LCaseColumns, Columns)
            GetCriteriaFieldNames(Between.EndExpression, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.BinaryOperator Then
            Binary = CType(Filter, DevExpress.Data.Filtering.BinaryOperator)
            GetCriteriaFieldNames(Binary.LeftOperand, LCaseColumns, Columns)
            GetCriteriaFieldNames(Binary.RightOperand, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.ContainsOperator Then
            Contains = CType(Filter, DevExpress.Data.Filtering.ContainsOperator)
            GetCriteriaFieldNames(Contains.AggregatedExpression, LCaseColumns, Columns)
            GetCriteriaFieldNames(Contains.Condition, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.FunctionOperator Then
            Function_ = CType(Filter, DevExpress.Data.Filtering.FunctionOperator)
            Dim Operand As DevExpress.Data.Filtering.CriteriaOperator
            For Each Operand In Function_.Operands
                GetCriteriaFieldNames(Operand, LCaseColumns, Columns)
            Next
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.GroupOperator Then
            Group = CType(Filter, DevExpress.Data.Filtering.GroupOperator)
            Dim Operand As DevExpress.Data.Filtering.CriteriaOperator
            For Each Operand In Group.Operands
                GetCriteriaFieldNames(Operand, LCaseColumns, Columns)
            Next
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.InOperator Then
            In_ = CType(Filter, DevExpress.Data.Filtering.InOperator)
            GetCriteriaFieldNames(In_.LeftOperand, LCaseColumns, Columns)
            Dim Operand As DevExpress.Data.Filtering.CriteriaOperator
            For Each Operand In In_.Operands
                GetCriteriaFieldNames(Operand, LCaseColumns, Columns)
            Next
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.NotOperator Then
            Not_ = CType(Filter, DevExpress.Data.Filtering.NotOperator)
            GetCriteriaFieldNames(Not_.Operand, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.OperandProperty Then
            OperandProperty = CType(Filter, DevExpress.Data.Filtering.OperandProperty)
            AddColumn(OperandProperty.PropertyName, LCaseColumns, Columns)
        ElseIf TypeOf Filter Is DevExpress.Data.Filtering.UnaryOperator Then
            Unary = CType(Filter, DevExpress.Data.Filtering.UnaryOperator)
            GetCriteriaFieldNames(Unary.Operand, LCaseColumns, Columns)
        End If
    End Sub

    ''' <summary>
    ''' Builds the SELECT column list: visible bound columns, hidden Guid and "...Sort" columns
    ''' present in the table, fields used by the view filter and by FullFilterExpression, and sort
    ''' columns; then it removes exclusions and adds inclusions. When nothing is left it returns
    ''' "*".
    ''' </summary>
    Private Function GetColumnSelectList() As String

        Dim LCaseColumns As New Generic.Dictionary(Of String, String)
        Dim Columns As New List(Of String)
        Dim ColumnList As Text.StringBuilder
        Dim Column As DevExpress.XtraGrid.Columns.GridColumn
        Dim SortInfo As GridColumnSortInfo
        Dim ColumnName As String

        If m_SelectAllColumns Then Return "*"

        ' A bound column with a sort option has an extra field named <column>Sort.
        ' Only the column itself needs to be added to the column set here, since the sort field is
        ' included separately.  This only applies to the bound fields from the stored procedures.

        ' Add any columns not added automatically by OurGridView.DefineColumns
        For Each Column In GridView1.Columns
            If Column.UnboundType = 0 Then
                ' Hidden columns are still fetched when they are Guids or "...Sort" companions,
                ' because keys and custom sorting need them whether or not they are shown.
                If Column.Visible OrElse (DataTable IsNot Nothing AndAlso DataTable.Columns.Contains(Column.FieldName) AndAlso (DataTable.Columns(Column.FieldName).DataType Is GetType(System.Guid) OrElse Column.FieldName.EndsWith("Sort"))) Then
                    AddColumn(Column.FieldName, LCaseColumns, Columns)
                End If
            End If

        Next

        ' Add any columns referenced in the filters
        GetCriteriaFieldNames(GridView1.ActiveFilterCriteria, LCaseColumns, Columns)
        ' Fields named only in the stored or quick filters must be selected as well, or the WHERE
        ' clause would refer to data the grid lacks.
        GetCriteriaFieldNames(FullFilterExpression, LCaseColumns, Columns)

        For Each SortInfo In m_GroupSortInfo.SortInfo
            ' Need to add sort columns if we aren't using a DataSet as a datasource
            ' because the DataView will take care of sorting for us.
            AddColumn(SortInfo.Column.FieldName, LCaseColumns, Columns)
        Next

        ' Remove any columns explicitly excluded.
        For Each ColumnName In m_ExcludeColumns
            ' Exclusions run before inclusions, so a name in both lists ends up selected.
            RemoveColumn(ColumnName, LCaseColumns, Columns)
        Next

        ' Add any columns explicitly included.
        For Each ColumnName In m_IncludeColumns
            AddColumn(ColumnName, LCaseColumns, Columns)
        Next

        If Columns.Count = 0 Then Return "*"

        ' Example: Name, OrderID and a sort on Date give "[Name], [OrderID], [Date]".
        ColumnList = New Text.StringBuilder
        For Each ColumnName In Columns
            If ColumnList.Length > 0 Then
                ColumnList.Append(", ")
            End If
            ColumnList.Append("[")
            ColumnList.Append(ColumnName)
            ColumnList.Append("]")
        Next

        Return ColumnList.ToString

    End Function

    ''' <summary>
    ''' Adds each name at most once; ExcludeColumns_Set copies its array without that check.
    ''' </summary>
    Public Sub ExcludeColumns_Add(ByVal FieldName As String)
        ' Tell the grid to NOT request a field from the Database even though it is included an Excluded Column.
        ' This gets used process the Greater/Less Code that is selected in the Most used codes button on the
        ' screen.
        If Not m_ExcludeColumns.Contains(FieldName) Then m_ExcludeColumns.Add(FieldName)
    End Sub

    Public Sub ExcludeColumns_Remove(ByVal FieldName As String)
        If m_ExcludeColumns.Contains(FieldName) Then m_ExcludeColumns.Remove(FieldName)
    End Sub

    Public Sub ExcludeColumns_Clear()
        m_ExcludeColumns.Clear()
    End Sub

    Public Function ExcludeColumns_Contains(ByVal FieldName As String) As Boolean
        Return m_ExcludeColumns.Contains(FieldName)
    End Function

    ''' <summary>
    ''' The array is only read, despite being passed ByRef; Nothing empties the list.
    ''' </summary>
    Public Sub ExcludeColumns_Set(ByRef Fieldnames() As String)
        m_ExcludeColumns.Clear()
        If Fieldnames IsNot Nothing Then
            For Each FieldName As String In Fieldnames
                m_ExcludeColumns.Add(FieldName)
            Next
        End If
    End Sub

    Public Sub IncludeColumns_Add(ByVal FieldName As String)
        If Not m_IncludeColumns.Contains(FieldName) Then m_IncludeColumns.Add(FieldName)
    End Sub

    Public Sub IncludeColumns_Remove(ByVal FieldName As String)
        If m_IncludeColumns.Contains(FieldName) Then m_IncludeColumns.Remove(FieldName)
    End Sub

    Public Sub IncludeColumns_Clear()
        m_IncludeColumns.Clear()
    End Sub

    Public Function IncludeColumns_Contains(ByVal FieldName As String) As Boolean
        Return m_IncludeColumns.Contains(FieldName)
    End Function

    Public Sub IncludeColumns_Set(ByRef Fieldnames() As String)
        m_IncludeColumns.Clear()
        If Fieldnames IsNot Nothing Then
            For Each FieldName As String In Fieldnames
                m_IncludeColumns.Add(FieldName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Example: ("TOP 51 *", "Orders", "Total &gt; 5") gives "SELECT TOP 51 * FROM Orders WHERE
    ''' Total &gt; 5". An empty FROM gives an empty string, and an empty WHERE leaves the clause
    ''' out.
    ''' </summary>
    Private Shared Function GetSql(ByVal WhatToReturnClause As String, ByVal FromClause As String, ByVal WhereClause As String) As String
        If FromClause = "" Then Return ""
        Return "SELECT " & WhatToReturnClause & " FROM " & FromClause &
            If(WhereClause <> "", " WHERE " & WhereClause, "")
    End Function

    Friend Function GetSummarySql(ByVal Columns As String, ByVal FromClause As String, ByVal Criteria As DevExpress.Data.Filtering.CriteriaOperator, ByVal Schema As DataTable) As String
        If FromClause = "" Then Return ""
        Return GetSql(Columns, FromClause, ToWhereClause(Criteria, Schema))
    End Function

    ''' <summary>
    ''' Parses the criteria text and builds the WHERE clause against the bound table's schema.
    ''' </summary>
    Public Function GetSummarySql(ByVal Columns As String, ByVal FromClause As String, ByVal CriteriaString As String) As String
        Dim C As DevExpress.Data.Filtering.CriteriaOperator = DevExpress.Data.Filtering.CriteriaOperator.Parse(CriteriaString)
        Return GetSummarySql(Columns, FromClause, C, DataTable)
    End Function

    ''' <summary>
    ''' Builds the data query. A negative RowCount means no TOP limit; zero gives "SELECT TOP 0 *
    ''' FROM ..." with no WHERE clause; a positive count asks for one extra row. Example: RowCount
    ''' 50 with the filter on gives "SELECT TOP 51 [cols] FROM x WHERE ...".
    ''' </summary>
    Private Function GetDatasetSql(ByVal FromClause As String, ByVal RowCount As Integer, ByVal Schema As DataTable) As String Implements IQueryGrid.GetDatasetSql
        Dim ColumnList As String
        Dim WhereClause As String = ""

        ' For the purposes of updating the count, we have to = 0 here.
        ' If we set rowcount the same as we do for getting data, we will not properly refresh the count and visible # of rows will be off.

        If FromClause = "" Then
            Return ""
        End If

        ' The WHERE clause is used only while the view's filter is enabled, and it is built from
        ' the combined stored and quick filters.
        If ActiveFilterEnabled AndAlso (RowCount <> 0) Then
            WhereClause = ToWhereClause(FullFilterExpression, Schema)
        End If

        ColumnList = If(RowCount < 0, "", "TOP " & CStr(If(RowCount = 0, 0, RowCount + 1)) & " ")

        ColumnList = ColumnList & If((RowCount <> 0), GetColumnSelectList(), "*")


        Return GetSql(ColumnList, FromClause, WhereClause)

    End Function

    ''' <summary>
    ''' CheckSelected suppresses per-row events, so a single notification is raised here.
    ''' </summary>
    Private Sub CheckSelectedItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSelectedItem.Click
        CheckSelected()
        RaiseEvent RowCheckChangedByUser()
    End Sub

    Private Sub UncheckSelectedItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncheckSelectedItem.Click
        UncheckSelected()
        RaiseEvent RowCheckChangedByUser()
    End Sub

    ''' <summary>
    ''' Sets every selected row's checkbox, going through CustomUnboundColumnData into m_CheckedRows
    ''' inside one data update. m_IgnoreEvents is set back to False afterwards, not to its previous
    ''' value.
    ''' </summary>
    Public Sub CheckSelected()
        Dim Ix As Integer

        m_IgnoreEvents = True
        GridView1.BeginDataUpdate()

        Try

            For Each Ix In GridView1.GetSelectedRows
                GridView1.SetRowCellValue(Ix, m_Checkbox, True)
            Next

        Finally
            GridView1.EndDataUpdate()
            m_IgnoreEvents = False
        End Try
    End Sub

    Public Sub UncheckSelected()
        Dim Ix As Integer

        m_IgnoreEvents = True
        GridView1.BeginDataUpdate()

        Try

            For Each Ix In GridView1.GetSelectedRows
                GridView1.SetRowCellValue(Ix, m_Checkbox, False)
            Next

        Finally
            GridView1.EndDataUpdate()
            m_IgnoreEvents = False
        End Try
    End Sub

    Public Sub SelectAll()
        GridView1.SelectAll()
    End Sub

    Public Sub SelectNone()
        GridView1.ClearSelection()
    End Sub

    Public Sub CheckAll()
        SetCheckAll(True)
    End Sub

    Public Sub UncheckAll()
        SetCheckAll(False)
    End Sub

    ''' <summary>
    ''' Clears the visible check marks first, then the whole key set, so keys of rows not shown are
    ''' dropped too.
    ''' </summary>
    Public Sub ClearAllSelections()
        SetCheckAll(False)
        m_CheckedRows.Clear()
    End Sub

    ''' <summary>
    ''' Walks the data row handles 0 to DataRowCount-1, so it covers rows that pass the current
    ''' filter and skips group rows. Check marks for rows not in the grid are kept.
    ''' </summary>
    Private Sub SetCheckAll(ByVal Value As Boolean)
        Dim Ix As Integer

        If m_Checkbox Is Nothing Then Exit Sub

        m_IgnoreEvents = True
        GridView1.BeginDataUpdate()

        Try

            ' Each write goes through the unbound set path, so the rows are added to or removed
            ' from m_CheckedRows.
            For Ix = 0 To GridView1.DataRowCount - 1
                GridView1.SetRowCellValue(Ix, m_Checkbox, Value)
            Next

        Finally
            GridView1.EndDataUpdate()
            m_IgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Makes the OrderNumber column sort and group by its OrderNumberSort companion. Both columns
    ''' are looked up by Name, not FieldName, so both must carry those names.
    ''' </summary>
    Public Sub OrderMgmt_SortOrderByOrderNumberSort()
        If GridView1.Columns.ColumnByName("OrderNumber") IsNot Nothing AndAlso
            GridView1.Columns.ColumnByName("OrderNumberSort") IsNot Nothing Then
            GridView1.Columns.Item("OrderNumber").FieldNameSortGroup = "OrderNumberSort"
        End If
    End Sub

    ''' <summary>
    ''' Returns the distinct one-letter type codes of the checked rows in the grid, in the order
    ''' first met: "Order" is O, "Quote" Q, "Service Order" S, "Credit Memo" C, and other types are
    ''' skipped. Example: Order, Quote, Order gives "O,Q". The rows must have a "Type" column.
    ''' </summary>
    Public Function OrderMgmt_CheckedTypes() As String
        Dim Types As New List(Of String)
        Dim Type As String
        Dim IX As Integer
        Dim Row As DataRow
        Dim OrderMgmtType As String

        If m_CheckedRows.Count = 0 Then Return ""

        ' for speed, we will not call GetCheckedDataRows because that function 
        ' has to check EVERY row. We will only check the rows displayed in the grid
        ' and get the rest later.
        For IX = 0 To GridView1.DataRowCount() - 1
            Row = GetDataRow(IX)
            If RowIsChecked(Row) Then

                Type = Common.CStr2(Row("Type"))

                Select Case Type
                    Case "Order"
                        OrderMgmtType = "O"
                    Case "Quote"
                        OrderMgmtType = "Q"
                    Case "Service Order"
                        OrderMgmtType = "S"
                    Case "Credit Memo"
                        ' new credit function
                        OrderMgmtType = "C"
                    Case Else
                        OrderMgmtType = ""
                End Select

                If OrderMgmtType <> "" AndAlso Not Types.Contains(OrderMgmtType) Then
                    Types.Add(OrderMgmtType)
                End If
            End If
        Next
        Return Join(Types.ToArray, ",")

    End Function

    ''' <summary>
    ''' Returns the distinct status codes of the checked rows in the grid: Booked B, Completed C,
    ''' Backordered K, Quoted Q, Rejected R, Scheduled S, Cancelled X; others are skipped. Example:
    ''' Booked, Cancelled, Booked gives "B,X". The rows must have an "OrderStatus" column.
    ''' </summary>
    Public Function OrderMgmt_CheckedOrderStatuses() As String
        Dim OrderStatuses As New List(Of String)

        If m_CheckedRows.Count = 0 Then Return ""

        ' for speed, we will not call GetCheckedDataRows because that function 
        ' has to check EVERY row. We will only check the rows displayed in the grid
        ' and get the rest later.


        Dim Ix As Integer
        Dim DataRow As DataRow
        Dim OrderStatus As String
        Dim Type As String

        For Ix = 0 To GridView1.DataRowCount - 1
            DataRow = GetDataRow(Ix)
            If RowIsChecked(DataRow) Then


                OrderStatus = Common.CStr2(DataRow("OrderStatus"))

                Select Case OrderStatus

                    Case "Booked"
                        Type = "B"
                    Case "Completed"
                        Type = "C"
                    Case "Backordered"
                        Type = "K"
                    Case "Quoted"
                        Type = "Q"
                    Case "Rejected"
                        Type = "R"
                    Case "Scheduled"
                        Type = "S"
                    Case "Cancelled"
                        Type = "X"
                    Case Else
                        Type = ""
                End Select

                If Type <> "" AndAlso Not OrderStatuses.Contains(Type) Then
                    OrderStatuses.Add(Type)
                End If
            End If
        Next
        Return Join(OrderStatuses.ToArray, ",")

    End Function

    ''' <summary>
    ''' Comma-joined OrderNumber text of every checked row present in the grid.
    ''' </summary>
    Public Function OrderMgmt_CheckedOrderNumbers() As String
        Dim Rows = GetCheckedDataRows()
        Return Join(Rows.Map(Function(Row) Common.CStr2(Row("OrderNumber"))), ",")
    End Function


    ''' <summary>
    ''' Changing the key drops all check marks, because the stored key text would refer to a
    ''' different field, and makes the checkbox editable only while a key is set.
    ''' </summary>
    Public Property PrimaryKey() As String
        Get
            Return m_PrimaryKey
        End Get
        Set(ByVal Value As String)
            If Value <> m_PrimaryKey Then
                m_PrimaryKey = Value
                UpdatePrimaryKeyView()
                m_CheckedRows.Clear()
                If m_Checkbox IsNot Nothing Then
                    m_Checkbox.OptionsColumn.AllowEdit = PrimaryKey <> ""
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' True when at least one row in the grid is checked. The cheap tests come first: no key view,
    ''' no key, or an empty set return False before any row is scanned. A pending checkbox edit is
    ''' posted first so it counts.
    ''' </summary>
    Public Function IsAnyChecked() As Boolean
        Dim IX As Integer
        Dim Row As DataRow

        ' If the data is not linked to the Database, does not go through the checked data
        If m_DataSourceByPrimaryKey Is Nothing Then Return False

        If m_PrimaryKey = "" Then
            Return False
        End If
        GridView1.PostEditor()

        If m_CheckedRows.Count = 0 Then Return False

        For IX = 0 To GridView1.DataRowCount() - 1
            Row = GetDataRow(IX)
            If Row IsNot Nothing AndAlso RowIsChecked(Row) Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Same resolution as RowObject, applied to the view row at a given handle; group row handles
    ''' give Nothing.
    ''' </summary>
    Private Function GetDataRow(ByVal Index As Integer) As DataRow

        Dim Value As Object
        Dim Dict As Generic.IDictionary(Of String, Object)
        Dim View As System.Data.DataRowView

        Value = GridView1.GetRow(Index)
        If TypeOf Value Is System.Data.DataRowView Then
            View = CType(Value, System.Data.DataRowView)
            Return View.Row
        ElseIf TypeOf Value Is Generic.IDictionary(Of String, Object) Then
            Dict = CType(Value, Generic.IDictionary(Of String, Object))
            Return CType(If(Dict Is Nothing OrElse Not Dict.ContainsKey("__DataRow"), Nothing, Dict("__DataRow")), DataRow)
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the checked rows that the grid currently holds, in view order. m_CheckedRows can
    ''' hold more keys than this returns; GetTotalCheckedCount counts those.
    ''' </summary>
    Public Function GetCheckedDataRows() As DataRow()
        Dim Result As New List(Of DataRow)
        Dim IX As Integer
        Dim Row As DataRow

        ' If the data is not linked to the Database, does not go through the checked data
        If m_DataSourceByPrimaryKey Is Nothing Then Return Result.ToArray

        If m_PrimaryKey = "" Then
            Return Result.ToArray
        End If
        GridView1.PostEditor()

        If m_CheckedRows.Count = 0 Then Return Result.ToArray

        For IX = 0 To GridView1.DataRowCount() - 1
            Row = GetDataRow(IX)
            If Row IsNot Nothing AndAlso RowIsChecked(Row) Then Result.Add(Row)
        Next

        Return Result.ToArray()

    End Function

    ''' <summary>
    ''' Returns the focused row's field as text, with Guids in their string form; there is no
    ''' focused row, or the field is missing, it returns an empty string.
    ''' </summary>
    Public Function GetFocusedDataRowValue(ByVal FieldName As String) As String

        Dim Row As DataRow
        Dim Value As Object

        Row = GridView1.GetFocusedDataRow
        If Row Is Nothing OrElse Not Row.Table.Columns.Contains(FieldName) Then Return ""

        Value = Row(FieldName)
        If TypeOf Value Is Guid Then Value = Common.ToStringGuid(Value)

        Return Common.CStr2(Value)

    End Function

    ''' <summary>
    ''' Needs a primary key. A selected group row produces a Nothing entry, which GetPrimaryKeyValue
    ''' turns into Nothing and ToStringValue into "".
    ''' </summary>
    Public Function GetSelectedDataRows() As DataRow()
        Dim Result As New List(Of DataRow)
        Dim SelectedRows() As Integer
        Dim IX As Integer

        If m_PrimaryKey = "" Then Return Result.ToArray
        If GridView1.SelectedRowsCount = 0 Then Return Result.ToArray

        SelectedRows = GridView1.GetSelectedRows
        For IX = 0 To UBound(SelectedRows)
            Result.Add(GetDataRow(SelectedRows(IX)))
        Next

        Return Result.ToArray()
    End Function

    ''' <summary>
    ''' Adds matching rows to m_CheckedRows directly, without going through the view, so the grid
    ''' shows the marks on its next repaint. Matching compares key text exactly.
    ''' </summary>
    Public Sub CheckByPrimaryKeyStrings(ByVal Values() As String)
        Dim Values2 As New List(Of String)
        Dim Value As Object
        Dim IX As Integer
        Dim Row As DataRow

        If m_PrimaryKey = "" Then Exit Sub
        If Values Is Nothing Then Exit Sub
        For Each Value In Values
            Values2.Add(CStr(Value))
        Next

        For IX = 0 To GridView1.DataRowCount() - 1
            Row = GetDataRow(IX)
            If Values2.Contains(Common.CStr2(Row(m_PrimaryKey))) Then
                RowSetChecked(Row, True)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds each row in the grid whose key text is listed to the selection, without clearing the
    ''' existing selection; SetDataSource calls SelectNone before it.
    ''' </summary>
    Public Sub SelectByPrimaryKeyStrings(ByVal Values() As String)
        Dim Values2 As New List(Of String)
        Dim Value As Object
        Dim IX As Integer
        Dim Row As DataRow

        If m_PrimaryKey = "" Then Exit Sub
        If Values Is Nothing Then Exit Sub
        For Each Value In Values
            Values2.Add(CStr(Value))
        Next

        If Values2.Count = 0 Then Exit Sub

        For IX = 0 To GridView1.DataRowCount() - 1
            Row = GetDataRow(IX)
            If Row IsNot Nothing AndAlso Values2.Contains(Common.CStr2(Row(m_PrimaryKey))) Then
                GridView1.SelectRows(IX, IX)
            End If
        Next

    End Sub

    Public Function GetCheckedPrimaryKeyValues() As Object()
        Dim DataRows As DataRow() = GetCheckedDataRows()
        Return DataRows.Map(AddressOf GetPrimaryKeyValue)
    End Function

    ''' <summary>
    ''' Guids become their string form, and Nothing or DBNull becomes "".
    ''' </summary>
    Public Function GetCheckedPrimaryKeyStringValues() As String()
        Dim Values As Object()
        Values = GetCheckedPrimaryKeyValues()
        Return Values.Map(AddressOf ToStringValue)
    End Function

    Public Function GetSelectedPrimaryKeyValues() As Object()
        Dim Rows As DataRow()
        Rows = GetSelectedDataRows()
        Return Rows.Map(AddressOf GetPrimaryKeyValue)
    End Function

    ''' <summary>
    ''' This interface member returns the keys of the checked rows.
    ''' </summary>
    Private Function GetCheckedPrimaryKeyValues2() As Object() Implements IDetailGrid.GetCheckedPrimaryKeyValues
        Return GetCheckedPrimaryKeyValues()
    End Function

    Public Function GetSelectedPrimaryKeyStringValues() As String()
        Dim Values As Object()
        Values = GetSelectedPrimaryKeyValues()
        Return Values.Map(AddressOf ToStringValue)
    End Function

    ''' <summary>
    ''' Counts checked rows present in the grid, scanning them all; GetTotalCheckedCount just
    ''' returns the size of the key set.
    ''' </summary>
    Public Function GetCheckedCount() As Integer
        Return GetCheckedDataRows().Count()
    End Function

    Public Function GetTotalCheckedCount() As Integer
        Return m_CheckedRows.Count
    End Function

    ''' <summary>
    ''' Reads the key through the PrimaryKey property; Nothing rows give Nothing.
    ''' </summary>
    Private Function GetPrimaryKeyValue(ByVal Row As DataRow) As Object
        Return If(Row Is Nothing, Nothing, Row(PrimaryKey))
    End Function

    Private Function ToStringValue(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return ""
        ElseIf TypeOf (Value) Is Guid Then
            Return Common.ToStringGuid(Value)
        Else
            Return Common.CStr2(Value)
        End If
    End Function

    ''' <summary>
    ''' Turns a key into a SQL literal: Nothing or DBNull becomes NULL, a Guid a quoted string, a
    ''' Date "CAST('2020-01-31T08:00:00' AS DATETIME)" in the sortable invariant format, a String is
    ''' quoted after passing through PrepLIKEString, and anything else its plain text.
    ''' </summary>
    Private Function ToSqlValue(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return "NULL"
        ElseIf TypeOf (Value) Is Guid Then
            Return "'" & Common.ToStringGuid(Value) & "'"
        ElseIf TypeOf (Value) Is Date Then
            Return "CAST('" & CDate(Value).ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "' AS DATETIME)"
        ElseIf TypeOf (Value) Is String Then
            Return "'" & Common.PrepLIKEString(Common.CStr2(Value)) & "'"
        Else
            Return Common.CStr2(Value)
        End If
    End Function

    ''' <summary>
    ''' Example: checked keys 12 and 15 give "12, 15", ready for an IN (...) clause.
    ''' </summary>
    Public Function GetCheckedSqlValueList() As String
        Return Join(GetCheckedPrimaryKeyValues.Map(AddressOf ToSqlValue), ", ")
    End Function

    ''' <summary>
    ''' Exposes the inner GridControl; AddFilterColumns reads its main view through this.
    ''' </summary>
    Public ReadOnly Property SourceControl() As Object
        Get
            Return Grid
        End Get
    End Property

    Private Sub m_View_LayoutWasModifiedByUser() Handles m_View.LayoutWasModifiedByUser
        If Not m_IgnoreEvents Then
            RaiseEvent LayoutWasModifiedByUser()
        End If
    End Sub

    ''' <summary>
    ''' Releases mouse capture when a grid menu closes, so the next click reaches the grid.
    ''' </summary>
    Private Sub m_Menu_CloseUp(sender As Object, e As EventArgs) Handles m_Menu.CloseUp

        ReleaseCapture()

    End Sub


#Region "Column chooser resizing event"
    ''' <summary>
    ''' Sizes the embedded column chooser to fill the splitter's first panel, both for the next time
    ''' it opens and, when open, right away.
    ''' </summary>
    Private Sub UpdateColumnChooserBounds()

        ' set the size for Column Chooser Panel
        GridView1.CustomizationFormBounds = New Rectangle(Point.Empty, ConfigurationSplitter.Panel1.ClientSize)

        ' if Column Chooser exist, set the size as down scaling from above
        If GridView1.CustomizationForm IsNot Nothing Then
            GridView1.CustomizationForm.Bounds = GridView1.CustomizationFormBounds
        End If
    End Sub

#End Region

    Private Sub ColumnChooserPanel_Resize(sender As Object, e As EventArgs) Handles ColumnChooserPanel.Resize
        UpdateColumnChooserBounds()
    End Sub

    ''' <summary>
    ''' Embeds the chooser in the panel instead of a floating window: it becomes a borderless child
    ''' control, and the panel is expanded before it is sized to fit.
    ''' </summary>
    Private Sub GridView1_ShowCustomizationForm(sender As Object, e As EventArgs) Handles GridView1.ShowCustomizationForm
        m_ColumnChooserVisible = True
        LayoutUI()

        If GridView1.CustomizationForm IsNot Nothing Then
            GridView1.CustomizationForm.TopLevel = False
            GridView1.CustomizationForm.FormBorderStyle = FormBorderStyle.None
            GridView1.CustomizationForm.Parent = ColumnChooserPanel
        End If

        UpdateColumnChooserBounds()

        RaiseEvent ColumnChooserVisibilityChanged()
    End Sub

    ''' <summary>
    ''' Hands the view to the Excel helper, which opens its content in Excel.
    ''' </summary>
    Private Sub SendToExcelItem_Click(sender As System.Object, e As System.EventArgs) Handles SendToExcelItem.Click

        Excel.OpenExcel(GridView1, "", Nothing)

    End Sub

    Public ReadOnly Property QuickFilters() As AdhocFilters
        Get
            Return m_QuickFilters
        End Get
    End Property

    Private ReadOnly Property IDetailGrid_QuickFilters() As IAdhocFilters Implements IDetailGrid.QuickFilters
        Get
            Return QuickFilters
        End Get
    End Property

    ''' <summary>
    ''' The stored filter ANDed with the quick filters; SQL generation and GetColumnSelectList use
    ''' this combined expression.
    ''' </summary>
    Public ReadOnly Property FullFilterExpression() As DevExpress.Data.Filtering.CriteriaOperator
        Get
            Return AdhocFilters.CriteriaOperatorAnd(m_Filter, m_QuickFilters.AsExpression)
        End Get
    End Property

    ''' <summary>
    ''' Adds a filter-editor field for each bound, non-Guid column. A "...Sort" companion is offered
    ''' only when its base column is absent; for example "OrderNumberSort" is skipped while
    ''' "OrderNumber" exists. A blank caption falls back to a name generated from the field, and the
    ''' clause set depends on whether the type is String, Date or other.
    ''' </summary>
    Public Sub AddFilterColumns(ByVal FilterColumns As DevExpress.XtraEditors.Filtering.FilterColumnCollection)
        Dim Grid As DevExpress.XtraGrid.GridControl = CType(SourceControl, DevExpress.XtraGrid.GridControl)
        Dim Column As DevExpress.XtraGrid.Columns.GridColumn
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = If(Grid Is Nothing, Nothing, CType(Grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView))

        For Each Column In GridView.Columns
            Dim IncludeField As Boolean
            Dim ColumnType = Me.FieldType(Column.FieldName)
            IncludeField = (ColumnType IsNot GetType(Guid) AndAlso Column.UnboundType = 0)
            If IncludeField AndAlso Column.FieldName.EndsWith("Sort") Then
                ' Cuts the four-character "Sort" suffix off to find the base field name.
                IncludeField = (GridView.Columns.ColumnByFieldName(Strings.Left(Column.FieldName, Len(Column.FieldName) - 4)) Is Nothing)
            End If
            ' send the size of the column to the filter field
            If IncludeField Then
                FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(If(Trim(Column.Caption) = "", Common.GenerateFriendlyName(Column.FieldName), Column.Caption), Column.FieldName, ColumnType, Column.ColumnEdit, If(ColumnType Is GetType(String), DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.String, If(ColumnType Is GetType(Date), DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.DateTime, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.Generic))))
            End If
        Next
    End Sub

    Private Sub RestoreSettingsItem_Click(sender As System.Object, e As System.EventArgs) Handles RestoreSettingsItem.Click
        RaiseEvent RestoreSettingsClicked()
    End Sub

    Public ReadOnly Property TopRowIndex As Integer
        Get
            Return GridView1.TopRowIndex
        End Get
    End Property

    ''' <summary>
    ''' Reads the view's non-public "fViewInfo" field by reflection, so it depends on that field
    ''' name existing in the grid library.
    ''' </summary>
    Public Function GetGridViewInfo(ByVal View As DevExpress.XtraGrid.Views.Grid.GridView) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Dim Field As System.Reflection.FieldInfo = GetType(DevExpress.XtraGrid.Views.Grid.GridView).GetField("fViewInfo", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        Return CType(Field.GetValue(View), DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo)
    End Function

    ' this needs to be a number to prevent the error from the grid not being properly sized.
    Public ReadOnly Property VisibleRowCount As Integer
        Get
            Return 100
        End Get
    End Property

    ''' <summary>
    ''' Top-row moves made while SetDataSource restores the scroll position are not reported.
    ''' </summary>
    Private Sub GridView1_TopRowChanged(sender As Object, e As EventArgs) Handles GridView1.TopRowChanged
        If Not m_IgnoreShownChanged Then
            RaiseEvent RowsShownChanged()
        End If
    End Sub

    Private Sub Grid_Resize(sender As Object, e As EventArgs) Handles Grid.Resize
        RaiseEvent RowsShownChanged()
    End Sub

    ''' <summary>
    ''' Header clicks handled by GroupSortInfo are user sorts, so ByUser is True.
    ''' </summary>
    Private Sub m_GroupSortInfo_SortChanged() Handles m_GroupSortInfo.SortChanged
        RaiseEvent SortChanged(True)
    End Sub

    ''' <summary>
    ''' Holds the sort, group-summary and summary-sort collections. While Bound is False they are
    ''' the view's own collections. While Bound is True they are detached copies, so the view does
    ''' not sort rows itself; header clicks then change the copy, and custom header drawing shows
    ''' the arrows.
    ''' </summary>
    Public Class GroupSortInfo


        Private WithEvents m_Grid As OurGrid
        Private WithEvents m_GridView As OurGridView
        Private m_SortInfo As DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection
        Private m_GroupSummary As DevExpress.XtraGrid.GridGroupSummaryItemCollection
        Private m_GroupSummarySortInfo As DevExpress.XtraGrid.Columns.GroupSummarySortInfoCollection
        ''' <summary>
        ''' True while the grid shows a PagingResults source; set by SetDataSource.
        ''' </summary>
        Private m_Bound As Boolean

        Public Event SortChanged()

        ''' <summary>
        ''' Starts unbound, holding references to the view's live collections.
        ''' </summary>
        Public Sub New(ByVal Grid As OurGrid, ByVal View As OurGridView)
            m_Grid = Grid
            m_GridView = View
            m_SortInfo = m_GridView.SortInfo
            m_GroupSummary = m_GridView.GroupSummary
            m_GroupSummarySortInfo = m_GridView.GroupSummarySortInfo
        End Sub

        Property Bound() As Boolean
            Get
                Return m_Bound
            End Get
            Set(ByVal Value As Boolean)
                ' Switching only on a real change keeps entries from being copied twice.
                If Value = m_Bound Then
                    Exit Property
                End If

                m_Bound = Value

                ' Each item is copied into a new collection tied to the view, then the view's
                ' collections are emptied, so the grid keeps no client-side sort or summaries
                ' while the paged source is shown.
                If m_Bound Then
                    ' Move from the view's variables to "local" variables
                    m_SortInfo = New DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection(m_GridView)
                    For Each Info As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_GridView.SortInfo
                        m_SortInfo.Add(New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Info.Column, Info.SortOrder))
                    Next

                    m_GridView.SortInfo.Clear()
                    m_GroupSummary = New DevExpress.XtraGrid.GridGroupSummaryItemCollection(m_GridView)

                    For Each Summary As DevExpress.XtraGrid.GridGroupSummaryItem In m_GridView.GroupSummary
                        m_GroupSummary.Add(New DevExpress.XtraGrid.GridGroupSummaryItem(Summary.SummaryType, Summary.FieldName, Summary.ShowInGroupColumnFooter, Summary.DisplayFormat, Summary.Tag))
                    Next

                    m_GridView.GroupSummary.Clear()

                    m_GroupSummarySortInfo = New DevExpress.XtraGrid.Columns.GroupSummarySortInfoCollection(m_GridView)
                    For Each SummaryInfo As DevExpress.XtraGrid.Columns.GroupSummarySortInfo In m_GridView.GroupSummarySortInfo
                        m_GroupSummarySortInfo.Add(New DevExpress.XtraGrid.Columns.GroupSummarySortInfo(SummaryInfo.SummaryItem, SummaryInfo.GroupColumn, SummaryInfo.SortOrder))
                    Next

                    m_GridView.GroupSummarySortInfo.Clear()
                Else
                    ' Move from "local" variables back to the view's ones.
                    m_GridView.SortInfo.Clear()

                    For Each Info As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_SortInfo
                        m_GridView.SortInfo.Add(New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Info.Column, Info.SortOrder))
                    Next

                    m_SortInfo = m_GridView.SortInfo

                    m_GridView.GroupSummary.Clear()

                    For Each Summary As DevExpress.XtraGrid.GridGroupSummaryItem In m_GroupSummary
                        m_GridView.GroupSummary.Add(New DevExpress.XtraGrid.GridGroupSummaryItem(Summary.SummaryType, Summary.FieldName, Summary.ShowInGroupColumnFooter, Summary.DisplayFormat, Summary.Tag))
                    Next

                    m_GroupSummary = m_GridView.GroupSummary
                    m_GridView.GroupSummarySortInfo.Clear()

                    For Each SummaryInfo As DevExpress.XtraGrid.Columns.GroupSummarySortInfo In m_GroupSummarySortInfo
                        m_GridView.GroupSummarySortInfo.Add(New DevExpress.XtraGrid.Columns.GroupSummarySortInfo(SummaryInfo.SummaryItem, SummaryInfo.GroupColumn, SummaryInfo.SortOrder))
                    Next

                    m_GroupSummarySortInfo = m_GridView.GroupSummarySortInfo
                End If
            End Set
        End Property

        Public ReadOnly Property SortInfo() As DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection
            Get
                Return m_SortInfo
            End Get
        End Property

        Public ReadOnly Property GroupSummary() As DevExpress.XtraGrid.GridGroupSummaryItemCollection
            Get
                Return m_GroupSummary
            End Get
        End Property

        Public ReadOnly Property GroupSummarySortInfo() As DevExpress.XtraGrid.Columns.GroupSummarySortInfoCollection
            Get
                Return m_GroupSummarySortInfo
            End Get
        End Property


        ''' <summary>
        ''' Checks by reference against the current collection, live or detached.
        ''' </summary>
        Private Function IsSorted(ByVal Col As DevExpress.XtraGrid.Columns.GridColumn) As Boolean
            For Each SortInfo As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_SortInfo
                If SortInfo.Column Is Col Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Any order other than Descending counts as ascending; a column not in the collection
        ''' gives False.
        ''' </summary>
        Private Function IsAscending(ByVal Col As DevExpress.XtraGrid.Columns.GridColumn) As Boolean
            For Each SortInfo As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_SortInfo
                If SortInfo.Column Is Col Then Return (SortInfo.SortOrder <> DevExpress.Data.ColumnSortOrder.Descending)
            Next
            Return False
        End Function

        ''' <summary>
        ''' While Bound, the view has no sort info, so this replaces any stock sort glyph with one
        ''' drawn from the detached collection and narrows the caption to leave room. Unbound
        ''' headers use the default drawing.
        ''' </summary>
        Private Sub m_GridView_CustomDrawColumnHeader(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.ColumnHeaderCustomDrawEventArgs) Handles m_GridView.CustomDrawColumnHeader
            If Bound AndAlso e.Column IsNot Nothing Then

                Dim Sorted As Boolean = IsSorted(e.Column)
                Dim SortedElements As List(Of DevExpress.Utils.Drawing.DrawElementInfo) = (From Elt In e.Info.InnerElements.OfType(Of DevExpress.Utils.Drawing.DrawElementInfo)() Where TypeOf Elt.ElementInfo Is DevExpress.Utils.Drawing.SortedShapeObjectInfoArgs).ToList()
                SortedElements.ForEach(Sub(X) e.Info.InnerElements.Remove(X))

                If Sorted Then
                    Dim Painter As New DevExpress.Utils.Drawing.SortedShapeObjectPainter()
                    Dim SortInfo As New DevExpress.Utils.Drawing.SortedShapeObjectInfoArgs()
                    SortInfo.Ascending = IsAscending(e.Column)
                    SortInfo.Cache = e.Cache
                    SortInfo.Graphics = e.Graphics
                    ' The glyph is an 8x4 box placed 14 pixels in from the right edge and centred
                    ' vertically. Example: a header at X=100, width 80, Y=0, height 20 puts it at
                    ' (166, 8).
                    SortInfo.Bounds = New System.Drawing.Rectangle(e.Bounds.X + e.Bounds.Width - 14, e.Bounds.Y + (e.Bounds.Height \ 2) - 2, 8, 4)
                    e.Info.InnerElements.Add(Painter, SortInfo)
                End If

                Dim Bounds As Rectangle = e.Info.Bounds
                Dim CaptionRect As Rectangle = e.Info.CaptionRect
                ' The caption keeps equal left and right margins and, when sorted, gives up 14
                ' more pixels on the right for the glyph.
                e.Info.CaptionRect = New Rectangle(CaptionRect.X, CaptionRect.Y, Bounds.Width - ((CaptionRect.X - Bounds.X) * 2) - If(Sorted, 14, 0), CaptionRect.Height)

                e.Painter.DrawObject(e.Info)
                e.Handled = True

            End If
        End Sub

        ''' <summary>
        ''' Flips the column's order in place and returns True, or returns False when the column is
        ''' not in the sort.
        ''' </summary>
        Private Function InvertSort(Column As DevExpress.XtraGrid.Columns.GridColumn) As Boolean
            For Each SortInfo As DevExpress.XtraGrid.Columns.GridColumnSortInfo In m_SortInfo
                If SortInfo.Column Is Column Then
                    SortInfo.SortOrder = If(SortInfo.SortOrder <> DevExpress.Data.ColumnSortOrder.Descending, DevExpress.Data.ColumnSortOrder.Descending, DevExpress.Data.ColumnSortOrder.Ascending)
                    Return True
                End If
            Next
            Return False
        End Function


        ''' <summary>
        ''' Sort handling while Bound. A plain click inverts the sort when the column is the only
        ''' sort column; otherwise it clears everything and sorts this column ascending. A
        ''' Shift-click inverts the column when it is already sorted, or else appends it ascending.
        ''' Example: sorted by A, a Shift-click on B gives A, B; a plain click on B then gives B
        ''' alone.
        ''' </summary>
        Private Sub m_Grid_ColumnHeaderClick(ByVal sender As Object, ByVal e As OurGrid.ColumnHeaderClickArgs) Handles m_Grid.ColumnHeaderClick
            Dim Shift, Result As Boolean

            If e.Column Is Nothing Then Exit Sub

            If Bound Then
                Shift = (Control.ModifierKeys = Keys.Shift)
                Result = False

                If Not Shift Then
                    If m_SortInfo.Count = 1 Then Result = InvertSort(e.Column)
                    If Not Result Then m_SortInfo.Clear()
                Else
                    Result = InvertSort(e.Column)
                End If
                If Not Result Then m_SortInfo.Add(e.Column, DevExpress.Data.ColumnSortOrder.Ascending)
                RaiseEvent SortChanged()
                e.Handled = True
            End If
        End Sub

    End Class

End Class
End Namespace
