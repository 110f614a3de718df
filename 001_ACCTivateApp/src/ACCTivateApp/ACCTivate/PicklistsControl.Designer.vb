Namespace ACCTivateApp.ACCTivate
Partial Class PicklistsControl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PicklistGrid = New ACCTivateApp.ACCTivate.OurGrid()
        Me.PicklistView = New ACCTivateApp.ACCTivate.OurAdvBandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.PicklistStatusColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PicklistStatusCombo = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.PicklistIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PicklistDescriptionColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PicklistWarehouseColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.CompletedCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.PicklistToolTipController = New DevExpress.Utils.ToolTipController(Me.components)
        Me.DetailGrid = New ACCTivateApp.ACCTivate.OurGrid()
        Me.DetailView = New ACCTivateApp.ACCTivate.OurAdvBandedGridView()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.DetailSequenceColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailOrderColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailProductIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailDescriptionColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailQtyToPickColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailWeightToPickColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailWeightLengthTextEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.DetailLengthToPickColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailPriceUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailQtyPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailQtyTextEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.DetailWeightPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailLengthPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailLocationColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DetailLocationGridLookUpEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurGridLookUpEdit()
        Me.DetailLocationLookupView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LocationDescriptionColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocationAvailableColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocationOnHandColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DetailToolTipController = New DevExpress.Utils.ToolTipController(Me.components)
        Me.LotGrid = New ACCTivateApp.ACCTivate.OurGrid()
        Me.LotView = New ACCTivateApp.ACCTivate.OurAdvBandedGridView()
        Me.GridBand3 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.LotLotNumberColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotTextEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.LotQtyPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotQtyPickedTextEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.LotUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotWeightPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotWeightTextEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.LotWeightUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotLengthPickedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotLengthUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotExpDateColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotReferenceColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotSpecificationColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LotGridLookupEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurGridLookUpEdit()
        Me.LotGridLookupEditView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LotNumberDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotExpDateDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotOnHandDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotAvailableDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotLocationDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotReferenceDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LotSpecificationDropDownColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DetailPopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SplitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteDetailMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailMenuToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DetailRestoreLayoutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PickDetailSplitter = New ACCTivateApp.ACCTivate.SplitContainerEx()
        Me.DetailInfoSplitter = New ACCTivateApp.ACCTivate.SplitContainerEx()
        Me.OrderInfoSplitter = New ACCTivateApp.ACCTivate.SplitContainerEx()
        Me.RemainingLabel = New System.Windows.Forms.Label()
        Me.InfoTabs = New ACCTivateApp.ACCTivate.TabControlAcct()
        Me.LotsTabPage = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.InfoTabPage = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.DetailInfo = New ACCTivateApp.ACCTivate.PicklistDetailControl()
        Me.OrderGrid = New ACCTivateApp.ACCTivate.OurGrid()
        Me.OrderView = New ACCTivateApp.ACCTivate.OurAdvBandedGridView()
        Me.GridBand4 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.OrderCheckColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.OrderCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.OrderIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.OrderNumberColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        CType(Me.PicklistGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicklistView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicklistStatusCombo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CompletedCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailWeightLengthTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailQtyTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailLocationGridLookUpEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailLocationLookupView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotQtyPickedTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotWeightTextEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotGridLookupEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LotGridLookupEditView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailPopupMenu.SuspendLayout()
        CType(Me.PickDetailSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PickDetailSplitter.Panel1.SuspendLayout()
        Me.PickDetailSplitter.Panel2.SuspendLayout()
        Me.PickDetailSplitter.SuspendLayout()
        CType(Me.DetailInfoSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailInfoSplitter.Panel1.SuspendLayout()
        Me.DetailInfoSplitter.Panel2.SuspendLayout()
        Me.DetailInfoSplitter.SuspendLayout()
        CType(Me.OrderInfoSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OrderInfoSplitter.Panel1.SuspendLayout()
        Me.OrderInfoSplitter.Panel2.SuspendLayout()
        Me.OrderInfoSplitter.SuspendLayout()
        Me.InfoTabs.SuspendLayout()
        Me.LotsTabPage.SuspendLayout()
        Me.InfoTabPage.SuspendLayout()
        CType(Me.OrderGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrderView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OrderCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicklistGrid
        '
        Me.PicklistGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicklistGrid.Location = New System.Drawing.Point(0, 0)
        Me.PicklistGrid.MainView = Me.PicklistView
        Me.PicklistGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.PicklistGrid.Name = "PicklistGrid"
        Me.PicklistGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.CompletedCheckEdit, Me.PicklistStatusCombo})
        Me.PicklistGrid.Size = New System.Drawing.Size(222, 346)
        Me.PicklistGrid.TabIndex = 0
        Me.PicklistGrid.ToolTipController = Me.PicklistToolTipController
        Me.PicklistGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.PicklistView})
        '
        'PicklistView
        '
        Me.PicklistView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1})
        Me.PicklistView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.PicklistStatusColumn, Me.PicklistIDColumn, Me.PicklistDescriptionColumn, Me.PicklistWarehouseColumn})
        Me.PicklistView.GridControl = Me.PicklistGrid
        Me.PicklistView.Name = "PicklistView"
        Me.PicklistView.OptionsBehavior.AutoPopulateColumns = False
        Me.PicklistView.OptionsBehavior.Editable = False
        Me.PicklistView.OptionsCustomization.AllowBandMoving = False
        Me.PicklistView.OptionsCustomization.AllowBandResizing = False
        Me.PicklistView.OptionsCustomization.AllowFilter = False
        Me.PicklistView.OptionsCustomization.AllowGroup = False
        Me.PicklistView.OptionsCustomization.AllowQuickHideColumns = False
        Me.PicklistView.OptionsCustomization.AllowSort = False
        Me.PicklistView.OptionsDetail.EnableMasterViewMode = False
        Me.PicklistView.OptionsFind.AllowFindPanel = False
        Me.PicklistView.OptionsMenu.EnableColumnMenu = False
        Me.PicklistView.OptionsNavigation.UseAdvHorzNavigation = False
        Me.PicklistView.OptionsNavigation.UseAdvVertNavigation = False
        Me.PicklistView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.PicklistView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.PicklistView.OptionsView.ColumnAutoWidth = True
        Me.PicklistView.OptionsView.EnableAppearanceEvenRow = True
        Me.PicklistView.OptionsView.ShowBands = False
        Me.PicklistView.OptionsView.ShowGroupPanel = False
        '
        'GridBand1
        '
        Me.GridBand1.Caption = "GridBand1"
        Me.GridBand1.Columns.Add(Me.PicklistStatusColumn)
        Me.GridBand1.Columns.Add(Me.PicklistIDColumn)
        Me.GridBand1.Columns.Add(Me.PicklistDescriptionColumn)
        Me.GridBand1.Columns.Add(Me.PicklistWarehouseColumn)
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.VisibleIndex = 0
        Me.GridBand1.Width = 175
        '
        'PicklistStatusColumn
        '
        Me.PicklistStatusColumn.Caption = "Completed"
        Me.PicklistStatusColumn.ColumnEdit = Me.PicklistStatusCombo
        Me.PicklistStatusColumn.FieldName = "StatusDescription"
        Me.PicklistStatusColumn.MinWidth = 22
        Me.PicklistStatusColumn.Name = "PicklistStatusColumn"
        Me.PicklistStatusColumn.OptionsColumn.AllowEdit = False
        Me.PicklistStatusColumn.OptionsColumn.AllowSize = False
        Me.PicklistStatusColumn.OptionsColumn.FixedWidth = True
        Me.PicklistStatusColumn.OptionsColumn.ShowCaption = False
        Me.PicklistStatusColumn.Visible = True
        Me.PicklistStatusColumn.Width = 22
        '
        'PicklistStatusCombo
        '
        Me.PicklistStatusCombo.AutoHeight = False
        Me.PicklistStatusCombo.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PicklistStatusCombo.Name = "PicklistStatusCombo"
        '
        'PicklistIDColumn
        '
        Me.PicklistIDColumn.Caption = "ID"
        Me.PicklistIDColumn.FieldName = "PicklistID"
        Me.PicklistIDColumn.Name = "PicklistIDColumn"
        Me.PicklistIDColumn.Visible = True
        Me.PicklistIDColumn.Width = 59
        '
        'PicklistDescriptionColumn
        '
        Me.PicklistDescriptionColumn.Caption = "Description"
        Me.PicklistDescriptionColumn.FieldName = "Description"
        Me.PicklistDescriptionColumn.Name = "PicklistDescriptionColumn"
        Me.PicklistDescriptionColumn.Visible = True
        Me.PicklistDescriptionColumn.Width = 59
        '
        'PicklistWarehouseColumn
        '
        Me.PicklistWarehouseColumn.Caption = "W/H"
        Me.PicklistWarehouseColumn.FieldName = "Warehouse"
        Me.PicklistWarehouseColumn.Name = "PicklistWarehouseColumn"
        Me.PicklistWarehouseColumn.OptionsColumn.FixedWidth = True
        Me.PicklistWarehouseColumn.ToolTip = "Warehouse"
        Me.PicklistWarehouseColumn.Visible = True
        Me.PicklistWarehouseColumn.Width = 35
        '
        'CompletedCheckEdit
        '
        Me.CompletedCheckEdit.Name = "CompletedCheckEdit"
        Me.CompletedCheckEdit.ValueChecked = 1
        Me.CompletedCheckEdit.ValueUnchecked = 0
        '
        'DetailGrid
        '
        Me.DetailGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailGrid.Location = New System.Drawing.Point(0, 0)
        Me.DetailGrid.MainView = Me.DetailView
        Me.DetailGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.DetailGrid.Name = "DetailGrid"
        Me.DetailGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.DetailLocationGridLookUpEdit, Me.DetailQtyTextEdit, Me.DetailWeightLengthTextEdit})
        Me.DetailGrid.Size = New System.Drawing.Size(499, 148)
        Me.DetailGrid.TabIndex = 1
        Me.DetailGrid.ToolTipController = Me.DetailToolTipController
        Me.DetailGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DetailView})
        '
        'DetailView
        '
        Me.DetailView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand2})
        Me.DetailView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.DetailSequenceColumn, Me.DetailOrderColumn, Me.DetailProductIDColumn, Me.DetailDescriptionColumn, Me.DetailQtyToPickColumn, Me.DetailWeightToPickColumn, Me.DetailLengthToPickColumn, Me.DetailQtyPickedColumn, Me.DetailUnitColumn, Me.DetailWeightPickedColumn, Me.DetailLengthPickedColumn, Me.DetailPriceUnitColumn, Me.DetailLocationColumn})
        Me.DetailView.GridControl = Me.DetailGrid
        Me.DetailView.Name = "DetailView"
        Me.DetailView.OptionsBehavior.AutoPopulateColumns = False
        Me.DetailView.OptionsCustomization.AllowBandMoving = False
        Me.DetailView.OptionsCustomization.AllowBandResizing = False
        Me.DetailView.OptionsCustomization.AllowFilter = False
        Me.DetailView.OptionsCustomization.AllowGroup = False
        Me.DetailView.OptionsCustomization.AllowQuickHideColumns = False
        Me.DetailView.OptionsCustomization.AllowSort = False
        Me.DetailView.OptionsDetail.EnableMasterViewMode = False
        Me.DetailView.OptionsFind.AllowFindPanel = False
        Me.DetailView.OptionsMenu.EnableColumnMenu = False
        Me.DetailView.OptionsNavigation.UseAdvHorzNavigation = False
        Me.DetailView.OptionsNavigation.UseAdvVertNavigation = False
        Me.DetailView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.DetailView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.DetailView.OptionsView.ColumnAutoWidth = True
        Me.DetailView.OptionsView.EnableAppearanceEvenRow = True
        Me.DetailView.OptionsView.ShowBands = False
        Me.DetailView.OptionsView.ShowGroupPanel = False
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "GridBand2"
        Me.GridBand2.Columns.Add(Me.DetailSequenceColumn)
        Me.GridBand2.Columns.Add(Me.DetailOrderColumn)
        Me.GridBand2.Columns.Add(Me.DetailProductIDColumn)
        Me.GridBand2.Columns.Add(Me.DetailDescriptionColumn)
        Me.GridBand2.Columns.Add(Me.DetailQtyToPickColumn)
        Me.GridBand2.Columns.Add(Me.DetailUnitColumn)
        Me.GridBand2.Columns.Add(Me.DetailWeightToPickColumn)
        Me.GridBand2.Columns.Add(Me.DetailLengthToPickColumn)
        Me.GridBand2.Columns.Add(Me.DetailPriceUnitColumn)
        Me.GridBand2.Columns.Add(Me.DetailQtyPickedColumn)
        Me.GridBand2.Columns.Add(Me.DetailWeightPickedColumn)
        Me.GridBand2.Columns.Add(Me.DetailLengthPickedColumn)
        Me.GridBand2.Columns.Add(Me.DetailLocationColumn)
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 0
        Me.GridBand2.Width = 594
        '
        'DetailSequenceColumn
        '
        Me.DetailSequenceColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailSequenceColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailSequenceColumn.Caption = "#"
        Me.DetailSequenceColumn.FieldName = "Sequence"
        Me.DetailSequenceColumn.Name = "DetailSequenceColumn"
        Me.DetailSequenceColumn.OptionsColumn.AllowEdit = False
        Me.DetailSequenceColumn.OptionsColumn.FixedWidth = True
        Me.DetailSequenceColumn.Visible = True
        Me.DetailSequenceColumn.Width = 24
        '
        'DetailOrderColumn
        '
        Me.DetailOrderColumn.AppearanceCell.Options.UseTextOptions = True
        Me.DetailOrderColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.DetailOrderColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailOrderColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.DetailOrderColumn.Caption = "Order"
        Me.DetailOrderColumn.FieldName = "OrderID"
        Me.DetailOrderColumn.FieldNameSortGroup = "OrderSequence"
        Me.DetailOrderColumn.Name = "DetailOrderColumn"
        Me.DetailOrderColumn.OptionsColumn.AllowEdit = False
        Me.DetailOrderColumn.OptionsColumn.FixedWidth = True
        Me.DetailOrderColumn.Visible = True
        Me.DetailOrderColumn.Width = 40
        '
        'DetailProductIDColumn
        '
        Me.DetailProductIDColumn.Caption = "Product ID"
        Me.DetailProductIDColumn.FieldName = "ProductID"
        Me.DetailProductIDColumn.Name = "DetailProductIDColumn"
        Me.DetailProductIDColumn.OptionsColumn.AllowEdit = False
        Me.DetailProductIDColumn.OptionsColumn.FixedWidth = True
        Me.DetailProductIDColumn.Visible = True
        Me.DetailProductIDColumn.Width = 80
        '
        'DetailDescriptionColumn
        '
        Me.DetailDescriptionColumn.Caption = "Description"
        Me.DetailDescriptionColumn.FieldName = "Description"
        Me.DetailDescriptionColumn.Name = "DetailDescriptionColumn"
        Me.DetailDescriptionColumn.OptionsColumn.AllowEdit = False
        Me.DetailDescriptionColumn.Visible = True
        Me.DetailDescriptionColumn.Width = 20
        '
        'DetailQtyToPickColumn
        '
        Me.DetailQtyToPickColumn.AppearanceCell.Options.UseTextOptions = True
        Me.DetailQtyToPickColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailQtyToPickColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailQtyToPickColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailQtyToPickColumn.Caption = "Qty"
        Me.DetailQtyToPickColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailQtyToPickColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailQtyToPickColumn.FieldName = "QtyToPick"
        Me.DetailQtyToPickColumn.Name = "DetailQtyToPickColumn"
        Me.DetailQtyToPickColumn.OptionsColumn.AllowEdit = False
        Me.DetailQtyToPickColumn.OptionsColumn.FixedWidth = True
        Me.DetailQtyToPickColumn.ToolTip = "Quantity To Pick"
        Me.DetailQtyToPickColumn.Visible = True
        Me.DetailQtyToPickColumn.Width = 50
        '
        'DetailUnitColumn
        '
        Me.DetailUnitColumn.Caption = "Unit"
        Me.DetailUnitColumn.FieldName = "Unit"
        Me.DetailUnitColumn.Name = "DetailUnitColumn"
        Me.DetailUnitColumn.OptionsColumn.AllowEdit = False
        Me.DetailUnitColumn.OptionsColumn.FixedWidth = True
        Me.DetailUnitColumn.Visible = True
        Me.DetailUnitColumn.Width = 35
        '
        'DetailWeightToPickColumn
        '
        Me.DetailWeightToPickColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailWeightToPickColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailWeightToPickColumn.Caption = "Weight"
        Me.DetailWeightToPickColumn.ColumnEdit = Me.DetailWeightLengthTextEdit
        Me.DetailWeightToPickColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailWeightToPickColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailWeightToPickColumn.FieldName = "Weight"
        Me.DetailWeightToPickColumn.Name = "DetailWeightToPickColumn"
        Me.DetailWeightToPickColumn.OptionsColumn.FixedWidth = True
        Me.DetailWeightToPickColumn.ToolTip = "Total Weight To Pick"
        Me.DetailWeightToPickColumn.Visible = True
        Me.DetailWeightToPickColumn.Width = 50
        '
        'DetailWeightLengthTextEdit
        '
        Me.DetailWeightLengthTextEdit.AutoHeight = False
        Me.DetailWeightLengthTextEdit.DisplayFormat.FormatString = "0.########################"
        Me.DetailWeightLengthTextEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailWeightLengthTextEdit.EditFormat.FormatString = "0.########################"
        Me.DetailWeightLengthTextEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailWeightLengthTextEdit.Name = "DetailWeightLengthTextEdit"
        '
        'DetailLengthToPickColumn
        '
        Me.DetailLengthToPickColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailLengthToPickColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailLengthToPickColumn.Caption = "Length"
        Me.DetailLengthToPickColumn.ColumnEdit = Me.DetailWeightLengthTextEdit
        Me.DetailLengthToPickColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailLengthToPickColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailLengthToPickColumn.FieldName = "Length"
        Me.DetailLengthToPickColumn.Name = "DetailLengthToPickColumn"
        Me.DetailLengthToPickColumn.OptionsColumn.FixedWidth = True
        Me.DetailLengthToPickColumn.ToolTip = "Total Length To Pick"
        Me.DetailLengthToPickColumn.Visible = True
        Me.DetailLengthToPickColumn.Width = 50
        '
        'DetailPriceUnitColumn
        '
        Me.DetailPriceUnitColumn.Caption = "P/U"
        Me.DetailPriceUnitColumn.FieldName = "PriceUnit"
        Me.DetailPriceUnitColumn.Name = "DetailPriceUnitColumn"
        Me.DetailPriceUnitColumn.OptionsColumn.AllowEdit = False
        Me.DetailPriceUnitColumn.OptionsColumn.FixedWidth = True
        Me.DetailPriceUnitColumn.ToolTip = "Price Unit"
        Me.DetailPriceUnitColumn.Visible = True
        Me.DetailPriceUnitColumn.Width = 35
        '
        'DetailQtyPickedColumn
        '
        Me.DetailQtyPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailQtyPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailQtyPickedColumn.Caption = "Picked"
        Me.DetailQtyPickedColumn.ColumnEdit = Me.DetailQtyTextEdit
        Me.DetailQtyPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailQtyPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailQtyPickedColumn.FieldName = "QtyPicked"
        Me.DetailQtyPickedColumn.Name = "DetailQtyPickedColumn"
        Me.DetailQtyPickedColumn.OptionsColumn.FixedWidth = True
        Me.DetailQtyPickedColumn.Visible = True
        Me.DetailQtyPickedColumn.Width = 50
        '
        'DetailQtyTextEdit
        '
        Me.DetailQtyTextEdit.AutoHeight = False
        Me.DetailQtyTextEdit.DisplayFormat.FormatString = "0.########################"
        Me.DetailQtyTextEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailQtyTextEdit.EditFormat.FormatString = "0.########################"
        Me.DetailQtyTextEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailQtyTextEdit.Name = "DetailQtyTextEdit"
        '
        'DetailWeightPickedColumn
        '
        Me.DetailWeightPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailWeightPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailWeightPickedColumn.Caption = "Weight"
        Me.DetailWeightPickedColumn.ColumnEdit = Me.DetailWeightLengthTextEdit
        Me.DetailWeightPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailWeightPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailWeightPickedColumn.FieldName = "WeightPicked"
        Me.DetailWeightPickedColumn.Name = "DetailWeightPickedColumn"
        Me.DetailWeightPickedColumn.OptionsColumn.FixedWidth = True
        Me.DetailWeightPickedColumn.ToolTip = "Total Weight Picked"
        Me.DetailWeightPickedColumn.Visible = True
        Me.DetailWeightPickedColumn.Width = 50
        '
        'DetailLengthPickedColumn
        '
        Me.DetailLengthPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DetailLengthPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DetailLengthPickedColumn.Caption = "Length"
        Me.DetailLengthPickedColumn.ColumnEdit = Me.DetailWeightLengthTextEdit
        Me.DetailLengthPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.DetailLengthPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DetailLengthPickedColumn.FieldName = "LengthPicked"
        Me.DetailLengthPickedColumn.Name = "DetailLengthPickedColumn"
        Me.DetailLengthPickedColumn.OptionsColumn.FixedWidth = True
        Me.DetailLengthPickedColumn.ToolTip = "Total Length Picked"
        Me.DetailLengthPickedColumn.Visible = True
        Me.DetailLengthPickedColumn.Width = 50
        '
        'DetailLocationColumn
        '
        Me.DetailLocationColumn.Caption = "Location"
        Me.DetailLocationColumn.ColumnEdit = Me.DetailLocationGridLookUpEdit
        Me.DetailLocationColumn.FieldName = "LocationOrDBNull"
        Me.DetailLocationColumn.Name = "DetailLocationColumn"
        Me.DetailLocationColumn.OptionsColumn.FixedWidth = True
        Me.DetailLocationColumn.Visible = True
        Me.DetailLocationColumn.Width = 60
        '
        'DetailLocationGridLookUpEdit
        '
        Me.DetailLocationGridLookUpEdit.AcceptEditorTextAsNewValue = DevExpress.Utils.DefaultBoolean.[True]
        Me.DetailLocationGridLookUpEdit.AutoHeight = False
        Me.DetailLocationGridLookUpEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DetailLocationGridLookUpEdit.DisplayMember = "Description"
        Me.DetailLocationGridLookUpEdit.Name = "DetailLocationGridLookUpEdit"
        Me.DetailLocationGridLookUpEdit.NullText = ""
        Me.DetailLocationGridLookUpEdit.PopupView = Me.DetailLocationLookupView
        Me.DetailLocationGridLookUpEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.DetailLocationGridLookUpEdit.ValueMember = "Description"
        '
        'DetailLocationLookupView
        '
        Me.DetailLocationLookupView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.LocationDescriptionColumn, Me.LocationAvailableColumn, Me.LocationOnHandColumn})
        Me.DetailLocationLookupView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.DetailLocationLookupView.Name = "DetailLocationLookupView"
        Me.DetailLocationLookupView.OptionsBehavior.AutoPopulateColumns = False
        Me.DetailLocationLookupView.OptionsCustomization.AllowColumnMoving = False
        Me.DetailLocationLookupView.OptionsCustomization.AllowFilter = False
        Me.DetailLocationLookupView.OptionsCustomization.AllowGroup = False
        Me.DetailLocationLookupView.OptionsCustomization.AllowQuickHideColumns = False
        Me.DetailLocationLookupView.OptionsCustomization.AllowSort = False
        Me.DetailLocationLookupView.OptionsFind.AllowFindPanel = False
        Me.DetailLocationLookupView.OptionsMenu.EnableColumnMenu = False
        Me.DetailLocationLookupView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.DetailLocationLookupView.OptionsView.ShowGroupPanel = False
        Me.DetailLocationLookupView.OptionsView.ShowIndicator = False
        '
        'LocationDescriptionColumn
        '
        Me.LocationDescriptionColumn.Caption = "Location"
        Me.LocationDescriptionColumn.FieldName = "Location"
        Me.LocationDescriptionColumn.Name = "LocationDescriptionColumn"
        Me.LocationDescriptionColumn.Visible = True
        Me.LocationDescriptionColumn.VisibleIndex = 0
        '
        'LocationAvailableColumn
        '
        Me.LocationAvailableColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LocationAvailableColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LocationAvailableColumn.Caption = "Available"
        Me.LocationAvailableColumn.DisplayFormat.FormatString = "0.########################"
        Me.LocationAvailableColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LocationAvailableColumn.FieldName = "Available"
        Me.LocationAvailableColumn.Name = "LocationAvailableColumn"
        Me.LocationAvailableColumn.Visible = True
        Me.LocationAvailableColumn.VisibleIndex = 1
        '
        'LocationOnHandColumn
        '
        Me.LocationOnHandColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LocationOnHandColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LocationOnHandColumn.Caption = "On Hand"
        Me.LocationOnHandColumn.DisplayFormat.FormatString = "0.########################"
        Me.LocationOnHandColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LocationOnHandColumn.FieldName = "OnHand"
        Me.LocationOnHandColumn.Name = "LocationOnHandColumn"
        Me.LocationOnHandColumn.Visible = True
        Me.LocationOnHandColumn.VisibleIndex = 2
        '
        'LotGrid
        '
        Me.LotGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LotGrid.Location = New System.Drawing.Point(0, 0)
        Me.LotGrid.MainView = Me.LotView
        Me.LotGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.LotGrid.Name = "LotGrid"
        Me.LotGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.LotQtyPickedTextEdit, Me.LotWeightTextEdit, Me.LotTextEdit, Me.LotGridLookupEdit})
        Me.LotGrid.Size = New System.Drawing.Size(309, 165)
        Me.LotGrid.TabIndex = 2
        Me.LotGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LotView})
        '
        'LotView
        '
        Me.LotView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand3})
        Me.LotView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.LotLotNumberColumn, Me.LotQtyPickedColumn, Me.LotUnitColumn, Me.LotWeightPickedColumn, Me.LotWeightUnitColumn, Me.LotLengthPickedColumn, Me.LotLengthUnitColumn, Me.LotExpDateColumn, Me.LotReferenceColumn, Me.LotSpecificationColumn})
        Me.LotView.GridControl = Me.LotGrid
        Me.LotView.Name = "LotView"
        Me.LotView.OptionsBehavior.AutoPopulateColumns = False
        Me.LotView.OptionsCustomization.AllowBandMoving = False
        Me.LotView.OptionsCustomization.AllowBandResizing = False
        Me.LotView.OptionsCustomization.AllowFilter = False
        Me.LotView.OptionsCustomization.AllowGroup = False
        Me.LotView.OptionsCustomization.AllowQuickHideColumns = False
        Me.LotView.OptionsCustomization.AllowSort = False
        Me.LotView.OptionsDetail.EnableMasterViewMode = False
        Me.LotView.OptionsFind.AllowFindPanel = False
        Me.LotView.OptionsMenu.EnableColumnMenu = False
        Me.LotView.OptionsNavigation.UseAdvHorzNavigation = False
        Me.LotView.OptionsNavigation.UseAdvVertNavigation = False
        Me.LotView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.LotView.OptionsView.ColumnAutoWidth = True
        Me.LotView.OptionsView.EnableAppearanceEvenRow = True
        Me.LotView.OptionsView.ShowBands = False
        Me.LotView.OptionsView.ShowGroupPanel = False
        '
        'GridBand3
        '
        Me.GridBand3.Caption = "GridBand3"
        Me.GridBand3.Columns.Add(Me.LotLotNumberColumn)
        Me.GridBand3.Columns.Add(Me.LotQtyPickedColumn)
        Me.GridBand3.Columns.Add(Me.LotUnitColumn)
        Me.GridBand3.Columns.Add(Me.LotWeightPickedColumn)
        Me.GridBand3.Columns.Add(Me.LotWeightUnitColumn)
        Me.GridBand3.Columns.Add(Me.LotLengthPickedColumn)
        Me.GridBand3.Columns.Add(Me.LotLengthUnitColumn)
        Me.GridBand3.Columns.Add(Me.LotExpDateColumn)
        Me.GridBand3.Columns.Add(Me.LotReferenceColumn)
        Me.GridBand3.Columns.Add(Me.LotSpecificationColumn)
        Me.GridBand3.Name = "GridBand3"
        Me.GridBand3.VisibleIndex = 0
        Me.GridBand3.Width = 376
        '
        'LotLotNumberColumn
        '
        Me.LotLotNumberColumn.Caption = "Lot/Serial"
        Me.LotLotNumberColumn.ColumnEdit = Me.LotTextEdit
        Me.LotLotNumberColumn.FieldName = "LotNumber"
        Me.LotLotNumberColumn.Name = "LotLotNumberColumn"
        Me.LotLotNumberColumn.Visible = True
        Me.LotLotNumberColumn.Width = 121
        '
        'LotTextEdit
        '
        Me.LotTextEdit.AutoHeight = False
        Me.LotTextEdit.Name = "LotTextEdit"
        '
        'LotQtyPickedColumn
        '
        Me.LotQtyPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LotQtyPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotQtyPickedColumn.Caption = "Qty"
        Me.LotQtyPickedColumn.ColumnEdit = Me.LotQtyPickedTextEdit
        Me.LotQtyPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.LotQtyPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotQtyPickedColumn.FieldName = "QtyPicked"
        Me.LotQtyPickedColumn.Name = "LotQtyPickedColumn"
        Me.LotQtyPickedColumn.OptionsColumn.FixedWidth = True
        Me.LotQtyPickedColumn.Visible = True
        Me.LotQtyPickedColumn.Width = 50
        '
        'LotQtyPickedTextEdit
        '
        Me.LotQtyPickedTextEdit.AutoHeight = False
        Me.LotQtyPickedTextEdit.DisplayFormat.FormatString = "0.########################"
        Me.LotQtyPickedTextEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotQtyPickedTextEdit.EditFormat.FormatString = "0.########################"
        Me.LotQtyPickedTextEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotQtyPickedTextEdit.Name = "LotQtyPickedTextEdit"
        '
        'LotUnitColumn
        '
        Me.LotUnitColumn.Caption = "Unit"
        Me.LotUnitColumn.FieldName = "Unit"
        Me.LotUnitColumn.Name = "LotUnitColumn"
        Me.LotUnitColumn.OptionsColumn.AllowEdit = False
        Me.LotUnitColumn.OptionsColumn.FixedWidth = True
        Me.LotUnitColumn.Visible = True
        Me.LotUnitColumn.Width = 35
        '
        'LotWeightPickedColumn
        '
        Me.LotWeightPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LotWeightPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotWeightPickedColumn.Caption = "Weight"
        Me.LotWeightPickedColumn.ColumnEdit = Me.LotWeightTextEdit
        Me.LotWeightPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.LotWeightPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotWeightPickedColumn.FieldName = "WeightPicked"
        Me.LotWeightPickedColumn.Name = "LotWeightPickedColumn"
        Me.LotWeightPickedColumn.OptionsColumn.FixedWidth = True
        Me.LotWeightPickedColumn.ToolTip = "Total Weight Picked"
        Me.LotWeightPickedColumn.Visible = True
        Me.LotWeightPickedColumn.Width = 50
        '
        'LotWeightTextEdit
        '
        Me.LotWeightTextEdit.AutoHeight = False
        Me.LotWeightTextEdit.DisplayFormat.FormatString = "0.########################"
        Me.LotWeightTextEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotWeightTextEdit.EditFormat.FormatString = "0.########################"
        Me.LotWeightTextEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotWeightTextEdit.Name = "LotWeightTextEdit"
        '
        'LotWeightUnitColumn
        '
        Me.LotWeightUnitColumn.Caption = "W/U"
        Me.LotWeightUnitColumn.FieldName = "PriceUnit"
        Me.LotWeightUnitColumn.Name = "LotWeightUnitColumn"
        Me.LotWeightUnitColumn.OptionsColumn.AllowEdit = False
        Me.LotWeightUnitColumn.OptionsColumn.FixedWidth = True
        Me.LotWeightUnitColumn.ToolTip = "Weight Unit"
        Me.LotWeightUnitColumn.Visible = True
        Me.LotWeightUnitColumn.Width = 35
        '
        'LotLengthPickedColumn
        '
        Me.LotLengthPickedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LotLengthPickedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotLengthPickedColumn.Caption = "Length"
        Me.LotLengthPickedColumn.DisplayFormat.FormatString = "0.########################"
        Me.LotLengthPickedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotLengthPickedColumn.FieldName = "LengthPicked"
        Me.LotLengthPickedColumn.Name = "LotLengthPickedColumn"
        Me.LotLengthPickedColumn.OptionsColumn.FixedWidth = True
        Me.LotLengthPickedColumn.ToolTip = "Total Length Picked"
        Me.LotLengthPickedColumn.Visible = True
        Me.LotLengthPickedColumn.Width = 50
        '
        'LotLengthUnitColumn
        '
        Me.LotLengthUnitColumn.Caption = "L/U"
        Me.LotLengthUnitColumn.FieldName = "PriceUnit"
        Me.LotLengthUnitColumn.Name = "LotLengthUnitColumn"
        Me.LotLengthUnitColumn.OptionsColumn.AllowEdit = False
        Me.LotLengthUnitColumn.OptionsColumn.FixedWidth = True
        Me.LotLengthUnitColumn.ToolTip = "Length Unit"
        Me.LotLengthUnitColumn.Visible = True
        Me.LotLengthUnitColumn.Width = 35
        '
        'LotExpDateColumn
        '
        Me.LotExpDateColumn.Caption = "Exp Date"
        Me.LotExpDateColumn.FieldName = "ExpirationDate"
        Me.LotExpDateColumn.Name = "LotExpDateColumn"
        Me.LotExpDateColumn.RowIndex = 1
        Me.LotExpDateColumn.Visible = True
        '
        'LotReferenceColumn
        '
        Me.LotReferenceColumn.Caption = "Reference"
        Me.LotReferenceColumn.FieldName = "Reference"
        Me.LotReferenceColumn.Name = "LotReferenceColumn"
        Me.LotReferenceColumn.RowIndex = 1
        Me.LotReferenceColumn.Visible = True
        '
        'LotSpecificationColumn
        '
        Me.LotSpecificationColumn.Caption = "Specification"
        Me.LotSpecificationColumn.FieldName = "Specification"
        Me.LotSpecificationColumn.Name = "LotSpecificationColumn"
        Me.LotSpecificationColumn.RowIndex = 1
        Me.LotSpecificationColumn.Visible = True
        '
        'LotGridLookupEdit
        '
        Me.LotGridLookupEdit.AcceptEditorTextAsNewValue = DevExpress.Utils.DefaultBoolean.[True]
        Me.LotGridLookupEdit.AutoHeight = False
        Me.LotGridLookupEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LotGridLookupEdit.DisplayMember = "Number"
        Me.LotGridLookupEdit.Name = "LotGridLookupEdit"
        Me.LotGridLookupEdit.NullText = ""
        Me.LotGridLookupEdit.PopupView = Me.LotGridLookupEditView
        Me.LotGridLookupEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.LotGridLookupEdit.ValueMember = "Number"
        '
        'LotGridLookupEditView
        '
        Me.LotGridLookupEditView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.LotNumberDropDownColumn, Me.LotExpDateDropDownColumn, Me.LotOnHandDropDownColumn, Me.LotAvailableDropDownColumn, Me.LotLocationDropDownColumn, Me.LotReferenceDropDownColumn, Me.LotSpecificationDropDownColumn})
        Me.LotGridLookupEditView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.LotGridLookupEditView.Name = "LotGridLookupEditView"
        Me.LotGridLookupEditView.OptionsBehavior.AutoPopulateColumns = False
        Me.LotGridLookupEditView.OptionsCustomization.AllowColumnMoving = False
        Me.LotGridLookupEditView.OptionsCustomization.AllowFilter = False
        Me.LotGridLookupEditView.OptionsCustomization.AllowGroup = False
        Me.LotGridLookupEditView.OptionsCustomization.AllowQuickHideColumns = False
        Me.LotGridLookupEditView.OptionsCustomization.AllowSort = False
        Me.LotGridLookupEditView.OptionsFind.AllowFindPanel = False
        Me.LotGridLookupEditView.OptionsMenu.EnableColumnMenu = False
        Me.LotGridLookupEditView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.LotGridLookupEditView.OptionsView.ShowGroupPanel = False
        Me.LotGridLookupEditView.OptionsView.ShowIndicator = False
        '
        'LotNumberDropDownColumn
        '
        Me.LotNumberDropDownColumn.Caption = "Lot / Serial #"
        Me.LotNumberDropDownColumn.FieldName = "Number"
        Me.LotNumberDropDownColumn.Name = "LotNumberDropDownColumn"
        Me.LotNumberDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotNumberDropDownColumn.Visible = True
        Me.LotNumberDropDownColumn.VisibleIndex = 0
        Me.LotNumberDropDownColumn.Width = 131
        '
        'LotExpDateDropDownColumn
        '
        Me.LotExpDateDropDownColumn.Caption = "Expiration"
        Me.LotExpDateDropDownColumn.DisplayFormat.FormatString = "d"
        Me.LotExpDateDropDownColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.LotExpDateDropDownColumn.FieldName = "ExpirationDate"
        Me.LotExpDateDropDownColumn.Name = "LotExpDateDropDownColumn"
        Me.LotExpDateDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotExpDateDropDownColumn.Visible = True
        Me.LotExpDateDropDownColumn.VisibleIndex = 1
        '
        'LotOnHandDropDownColumn
        '
        Me.LotOnHandDropDownColumn.AppearanceCell.Options.UseTextOptions = True
        Me.LotOnHandDropDownColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotOnHandDropDownColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LotOnHandDropDownColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotOnHandDropDownColumn.Caption = "On Hand"
        Me.LotOnHandDropDownColumn.DisplayFormat.FormatString = "0.########################"
        Me.LotOnHandDropDownColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotOnHandDropDownColumn.FieldName = "OnHand"
        Me.LotOnHandDropDownColumn.Name = "LotOnHandDropDownColumn"
        Me.LotOnHandDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotOnHandDropDownColumn.Visible = True
        Me.LotOnHandDropDownColumn.VisibleIndex = 2
        Me.LotOnHandDropDownColumn.Width = 60
        '
        'LotAvailableDropDownColumn
        '
        Me.LotAvailableDropDownColumn.AppearanceCell.Options.UseTextOptions = True
        Me.LotAvailableDropDownColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotAvailableDropDownColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LotAvailableDropDownColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LotAvailableDropDownColumn.Caption = "Available"
        Me.LotAvailableDropDownColumn.DisplayFormat.FormatString = "0.########################"
        Me.LotAvailableDropDownColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LotAvailableDropDownColumn.FieldName = "AdjustedAvailable"
        Me.LotAvailableDropDownColumn.Name = "LotAvailableDropDownColumn"
        Me.LotAvailableDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotAvailableDropDownColumn.Visible = True
        Me.LotAvailableDropDownColumn.VisibleIndex = 3
        Me.LotAvailableDropDownColumn.Width = 60
        '
        'LotLocationDropDownColumn
        '
        Me.LotLocationDropDownColumn.Caption = "Location"
        Me.LotLocationDropDownColumn.FieldName = "Location"
        Me.LotLocationDropDownColumn.Name = "LotLocationDropDownColumn"
        Me.LotLocationDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotLocationDropDownColumn.Visible = True
        Me.LotLocationDropDownColumn.VisibleIndex = 4
        Me.LotLocationDropDownColumn.Width = 74
        '
        'LotReferenceDropDownColumn
        '
        Me.LotReferenceDropDownColumn.Caption = "Reference"
        Me.LotReferenceDropDownColumn.FieldName = "Reference"
        Me.LotReferenceDropDownColumn.Name = "LotReferenceDropDownColumn"
        Me.LotReferenceDropDownColumn.OptionsColumn.FixedWidth = True
        Me.LotReferenceDropDownColumn.Visible = True
        Me.LotReferenceDropDownColumn.VisibleIndex = 5
        Me.LotReferenceDropDownColumn.Width = 105
        '
        'LotSpecificationDropDownColumn
        '
        Me.LotSpecificationDropDownColumn.Caption = "Specification"
        Me.LotSpecificationDropDownColumn.FieldName = "Specification"
        Me.LotSpecificationDropDownColumn.Name = "LotSpecificationDropDownColumn"
        Me.LotSpecificationDropDownColumn.Visible = True
        Me.LotSpecificationDropDownColumn.VisibleIndex = 6
        Me.LotSpecificationDropDownColumn.Width = 520
        '
        'DetailPopupMenu
        '
        Me.DetailPopupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SplitMenuItem, Me.DeleteDetailMenuItem, Me.DetailMenuToolStripSeparator1, Me.DetailRestoreLayoutMenuItem})
        Me.DetailPopupMenu.Name = "DetailPopupMenu"
        Me.DetailPopupMenu.Size = New System.Drawing.Size(153, 76)
        '
        'SplitMenuItem
        '
        Me.SplitMenuItem.Name = "SplitMenuItem"
        Me.SplitMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SplitMenuItem.Text = "Split"
        '
        'DeleteDetailMenuItem
        '
        Me.DeleteDetailMenuItem.Name = "DeleteDetailMenuItem"
        Me.DeleteDetailMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DeleteDetailMenuItem.Text = "Delete"
        '
        'DetailMenuToolStripSeparator1
        '
        Me.DetailMenuToolStripSeparator1.Name = "DetailMenuToolStripSeparator1"
        Me.DetailMenuToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'DetailRestoreLayoutMenuItem
        '
        Me.DetailRestoreLayoutMenuItem.Name = "DetailRestoreLayoutMenuItem"
        Me.DetailRestoreLayoutMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DetailRestoreLayoutMenuItem.Text = "Restore Layout"
        '
        'PickDetailSplitter
        '
        Me.PickDetailSplitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PickDetailSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.PickDetailSplitter.Location = New System.Drawing.Point(0, 0)
        Me.PickDetailSplitter.Name = "PickDetailSplitter"
        '
        'PickDetailSplitter.Panel1
        '
        Me.PickDetailSplitter.Panel1.Controls.Add(Me.PicklistGrid)
        '
        'PickDetailSplitter.Panel2
        '
        Me.PickDetailSplitter.Panel2.Controls.Add(Me.DetailInfoSplitter)
        Me.PickDetailSplitter.Size = New System.Drawing.Size(725, 346)
        Me.PickDetailSplitter.SplitterDistance = 222
        Me.PickDetailSplitter.TabIndex = 3
        '
        'DetailInfoSplitter
        '
        Me.DetailInfoSplitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DetailInfoSplitter.Location = New System.Drawing.Point(0, 0)
        Me.DetailInfoSplitter.Name = "DetailInfoSplitter"
        Me.DetailInfoSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'DetailInfoSplitter.Panel1
        '
        Me.DetailInfoSplitter.Panel1.Controls.Add(Me.DetailGrid)
        '
        'DetailInfoSplitter.Panel2
        '
        Me.DetailInfoSplitter.Panel2.Controls.Add(Me.OrderInfoSplitter)
        Me.DetailInfoSplitter.Size = New System.Drawing.Size(499, 346)
        Me.DetailInfoSplitter.SplitterDistance = 148
        Me.DetailInfoSplitter.TabIndex = 2
        '
        'OrderInfoSplitter
        '
        Me.OrderInfoSplitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrderInfoSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.OrderInfoSplitter.Location = New System.Drawing.Point(0, 0)
        Me.OrderInfoSplitter.Name = "OrderInfoSplitter"
        '
        'OrderInfoSplitter.Panel1
        '
        Me.OrderInfoSplitter.Panel1.Controls.Add(Me.RemainingLabel)
        Me.OrderInfoSplitter.Panel1.Controls.Add(Me.InfoTabs)
        '
        'OrderInfoSplitter.Panel2
        '
        Me.OrderInfoSplitter.Panel2.Controls.Add(Me.OrderGrid)
        Me.OrderInfoSplitter.Size = New System.Drawing.Size(499, 194)
        Me.OrderInfoSplitter.SplitterDistance = 317
        Me.OrderInfoSplitter.TabIndex = 3
        '
        'RemainingLabel
        '
        Me.RemainingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemainingLabel.BackColor = System.Drawing.Color.Transparent
        Me.RemainingLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemainingLabel.ForeColor = System.Drawing.Color.Red
        Me.RemainingLabel.Location = New System.Drawing.Point(160, 3)
        Me.RemainingLabel.Name = "RemainingLabel"
        Me.RemainingLabel.Size = New System.Drawing.Size(155, 15)
        Me.RemainingLabel.TabIndex = 3
        Me.RemainingLabel.Text = "5 Remaining"
        Me.RemainingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'InfoTabs
        '
        Me.InfoTabs.Controls.Add(Me.LotsTabPage)
        Me.InfoTabs.Controls.Add(Me.InfoTabPage)
        Me.InfoTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoTabs.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.InfoTabs.Location = New System.Drawing.Point(0, 0)
        Me.InfoTabs.Name = "InfoTabs"
        Me.InfoTabs.SelectedIndex = 0
        Me.InfoTabs.Size = New System.Drawing.Size(317, 194)
        Me.InfoTabs.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.InfoTabs.TabIndex = 0
        '
        'LotsTabPage
        '
        Me.LotsTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.LotsTabPage.Controls.Add(Me.LotGrid)
        Me.LotsTabPage.Location = New System.Drawing.Point(4, 25)
        Me.LotsTabPage.Name = "LotsTabPage"
        Me.LotsTabPage.Size = New System.Drawing.Size(309, 165)
        Me.LotsTabPage.TabIndex = 0
        Me.LotsTabPage.Text = "Lots"
        Me.LotsTabPage.UseVisualStyleBackColor = True
        '
        'InfoTabPage
        '
        Me.InfoTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.InfoTabPage.Controls.Add(Me.DetailInfo)
        Me.InfoTabPage.Location = New System.Drawing.Point(4, 25)
        Me.InfoTabPage.Name = "InfoTabPage"
        Me.InfoTabPage.Size = New System.Drawing.Size(309, 165)
        Me.InfoTabPage.TabIndex = 1
        Me.InfoTabPage.Text = "Info"
        Me.InfoTabPage.UseVisualStyleBackColor = True
        '
        'DetailInfo
        '
        Me.DetailInfo.Detail = Nothing
        Me.DetailInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetailInfo.Location = New System.Drawing.Point(0, 0)
        Me.DetailInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.DetailInfo.Name = "DetailInfo"
        Me.DetailInfo.Size = New System.Drawing.Size(309, 165)
        Me.DetailInfo.TabIndex = 0
        '
        'OrderGrid
        '
        Me.OrderGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrderGrid.Location = New System.Drawing.Point(0, 0)
        Me.OrderGrid.MainView = Me.OrderView
        Me.OrderGrid.Name = "OrderGrid"
        Me.OrderGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.OrderCheckEdit})
        Me.OrderGrid.Size = New System.Drawing.Size(178, 194)
        Me.OrderGrid.TabIndex = 0
        Me.OrderGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.OrderView})
        '
        'OrderView
        '
        Me.OrderView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand4})
        Me.OrderView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.OrderCheckColumn, Me.OrderIDColumn, Me.OrderNumberColumn})
        Me.OrderView.GridControl = Me.OrderGrid
        Me.OrderView.Name = "OrderView"
        Me.OrderView.OptionsBehavior.AutoPopulateColumns = False
        Me.OrderView.OptionsCustomization.AllowBandMoving = False
        Me.OrderView.OptionsCustomization.AllowBandResizing = False
        Me.OrderView.OptionsCustomization.AllowFilter = False
        Me.OrderView.OptionsCustomization.AllowGroup = False
        Me.OrderView.OptionsCustomization.AllowQuickHideColumns = False
        Me.OrderView.OptionsCustomization.AllowSort = False
        Me.OrderView.OptionsDetail.EnableMasterViewMode = False
        Me.OrderView.OptionsFind.AllowFindPanel = False
        Me.OrderView.OptionsMenu.EnableColumnMenu = False
        Me.OrderView.OptionsNavigation.UseAdvHorzNavigation = False
        Me.OrderView.OptionsNavigation.UseAdvVertNavigation = False
        Me.OrderView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.OrderView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.OrderView.OptionsView.ColumnAutoWidth = True
        Me.OrderView.OptionsView.EnableAppearanceEvenRow = True
        Me.OrderView.OptionsView.ShowBands = False
        Me.OrderView.OptionsView.ShowGroupPanel = False
        '
        'GridBand4
        '
        Me.GridBand4.Caption = "GridBand4"
        Me.GridBand4.Columns.Add(Me.OrderCheckColumn)
        Me.GridBand4.Columns.Add(Me.OrderIDColumn)
        Me.GridBand4.Columns.Add(Me.OrderNumberColumn)
        Me.GridBand4.Name = "GridBand4"
        Me.GridBand4.VisibleIndex = 0
        Me.GridBand4.Width = 180
        '
        'OrderCheckColumn
        '
        Me.OrderCheckColumn.Caption = "Invoiced"
        Me.OrderCheckColumn.ColumnEdit = Me.OrderCheckEdit
        Me.OrderCheckColumn.FieldName = "Invoiced"
        Me.OrderCheckColumn.Name = "OrderCheckColumn"
        Me.OrderCheckColumn.OptionsColumn.AllowEdit = False
        Me.OrderCheckColumn.OptionsColumn.AllowSize = False
        Me.OrderCheckColumn.OptionsColumn.FixedWidth = True
        Me.OrderCheckColumn.OptionsColumn.ShowCaption = False
        Me.OrderCheckColumn.ToolTip = "Invoiced"
        Me.OrderCheckColumn.Visible = True
        Me.OrderCheckColumn.Width = 20
        '
        'OrderCheckEdit
        '
        Me.OrderCheckEdit.AutoHeight = False
        Me.OrderCheckEdit.Name = "OrderCheckEdit"
        '
        'OrderIDColumn
        '
        Me.OrderIDColumn.AppearanceCell.Options.UseTextOptions = True
        Me.OrderIDColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.OrderIDColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.OrderIDColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.OrderIDColumn.FieldName = "OrderID"
        Me.OrderIDColumn.Name = "OrderIDColumn"
        Me.OrderIDColumn.OptionsColumn.AllowEdit = False
        Me.OrderIDColumn.OptionsColumn.FixedWidth = True
        Me.OrderIDColumn.OptionsColumn.ShowCaption = False
        Me.OrderIDColumn.Visible = True
        Me.OrderIDColumn.Width = 40
        '
        'OrderNumberColumn
        '
        Me.OrderNumberColumn.Caption = "Order #"
        Me.OrderNumberColumn.FieldName = "OrderNumber"
        Me.OrderNumberColumn.Name = "OrderNumberColumn"
        Me.OrderNumberColumn.OptionsColumn.AllowEdit = False
        Me.OrderNumberColumn.Visible = True
        Me.OrderNumberColumn.Width = 120
        '
        'PicklistsControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.PickDetailSplitter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "PicklistsControl"
        Me.Size = New System.Drawing.Size(725, 346)
        CType(Me.PicklistGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicklistView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicklistStatusCombo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CompletedCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailWeightLengthTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailQtyTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailLocationGridLookUpEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailLocationLookupView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotQtyPickedTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotWeightTextEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotGridLookupEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LotGridLookupEditView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailPopupMenu.ResumeLayout(False)
        Me.PickDetailSplitter.Panel1.ResumeLayout(False)
        Me.PickDetailSplitter.Panel2.ResumeLayout(False)
        CType(Me.PickDetailSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PickDetailSplitter.ResumeLayout(False)
        Me.DetailInfoSplitter.Panel1.ResumeLayout(False)
        Me.DetailInfoSplitter.Panel2.ResumeLayout(False)
        CType(Me.DetailInfoSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailInfoSplitter.ResumeLayout(False)
        Me.OrderInfoSplitter.Panel1.ResumeLayout(False)
        Me.OrderInfoSplitter.Panel2.ResumeLayout(False)
        CType(Me.OrderInfoSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OrderInfoSplitter.ResumeLayout(False)
        Me.InfoTabs.ResumeLayout(False)
        Me.LotsTabPage.ResumeLayout(False)
        Me.InfoTabPage.ResumeLayout(False)
        CType(Me.OrderGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrderView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OrderCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
