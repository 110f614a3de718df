Namespace ACCTivateApp.ACCTivate
Partial Class OrderDetailGridControl
    Inherits UserControlAcct

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Grid = New ACCTivateApp.ACCTivate.OurGrid()
        Me.View = New ACCTivateApp.ACCTivate.OurAdvBandedGridView()
        Me.Band0 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.LineNumberColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LineTypeColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LineTypeLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurLookUpEdit()
        Me.ProductIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ProductButtonEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurButtonEdit()
        Me.WarehouseColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.WarehouseLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurGridLookUpEdit()
        Me.WarehouseLookupView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.WarehouseLookupWarehouseColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupOnHandColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupAvailableColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupScheduledColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupBackorderedQtyColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupRequiredColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupReservedColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.WarehouseLookupOnOrderColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.QtyOrderedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NumberEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.UnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DisplayUnitLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurLookUpEdit()
        Me.QtyScheduledColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.QtyBackorderedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PriceCodeColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PriceCodeButtonEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurButtonEdit()
        Me.PriceColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PriceEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.PriceUnitColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PriceUnitLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurLookUpEdit()
        Me.DiscountPercentColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.QtyInvoicedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.TaxCodeColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.TaxCodeLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurLookUpEdit()
        Me.AmountColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DescriptionColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.DescriptionText = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.InstructionsColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.InstructionsButtonEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurButtonEdit()
        Me.ReferenceColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ReferenceText = New ACCTivateApp.ACCTivate.RepositoryItemOurTextEdit()
        Me.LocationColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.LocationLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurGridLookUpEdit()
        Me.LocationLookupView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LocationLookupLocationColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocationLookupAvailableColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LocationLookupOnHandColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LengthColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.WeightColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ClassColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ProductClassLookup = New ACCTivateApp.ACCTivate.RepositoryItemOurLookUpEdit()
        Me.VelvatraTaxCheckEdit = New ACCTivateApp.ACCTivate.RepositoryItemOurCheckEdit()
        Me.DetailToolTipController = New DevExpress.Utils.ToolTipController(Me.components)
        Me.ContextPopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveRowUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveRowDownMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteRowMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SendToExcelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RestoreSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.View, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LineTypeLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WarehouseLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WarehouseLookupView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumberEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayUnitLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PriceCodeButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PriceEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PriceUnitLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TaxCodeLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescriptionText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InstructionsButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReferenceText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LocationLookupView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductClassLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VelvatraTaxCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextPopupMenu.SuspendLayout()
        Me.SuspendLayout()
        'Grid
        Me.Grid.Location = New System.Drawing.Point(0, 0)
        Me.Grid.LookAndFeel.SkinName = "Acctivate"
        Me.Grid.LookAndFeel.UseWindowsXPTheme = True
        Me.Grid.MainView = Me.View
        Me.Grid.Margin = New System.Windows.Forms.Padding(0)
        Me.Grid.Name = "Grid"
        Me.Grid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ProductButtonEdit, Me.PriceUnitLookup, Me.DisplayUnitLookup, Me.TaxCodeLookup, Me.LineTypeLookup, Me.ProductClassLookup, Me.PriceCodeButtonEdit, Me.NumberEdit, Me.WarehouseLookup, Me.LocationLookup, Me.VelvatraTaxCheckEdit, Me.DescriptionText, Me.ReferenceText, Me.InstructionsButtonEdit, Me.PriceEdit})
        Me.Grid.Size = New System.Drawing.Size(754, 267)
        Me.Grid.TabIndex = 0
        Me.Grid.ToolTipController = Me.DetailToolTipController
        Me.Grid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.View})
        'View
        Me.View.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.Band0})
        Me.View.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.LineNumberColumn, Me.LineTypeColumn, Me.ProductIDColumn, Me.WarehouseColumn, Me.QtyOrderedColumn, Me.UnitColumn, Me.QtyScheduledColumn, Me.QtyBackorderedColumn, Me.PriceCodeColumn, Me.PriceColumn, Me.PriceUnitColumn, Me.DiscountPercentColumn, Me.QtyInvoicedColumn, Me.TaxCodeColumn, Me.AmountColumn, Me.DescriptionColumn, Me.InstructionsColumn, Me.ReferenceColumn, Me.LocationColumn, Me.LengthColumn, Me.WeightColumn, Me.ClassColumn})
        Me.View.GridControl = Me.Grid
        Me.View.Name = "View"
        Me.View.OptionsBehavior.AutoPopulateColumns = False
        Me.View.OptionsCustomization.AllowBandMoving = False
        Me.View.OptionsCustomization.AllowBandResizing = False
        Me.View.OptionsCustomization.AllowFilter = False
        Me.View.OptionsCustomization.AllowGroup = False
        Me.View.OptionsCustomization.AllowQuickHideColumns = False
        Me.View.OptionsCustomization.AllowSort = False
        Me.View.OptionsFind.AllowFindPanel = False
        Me.View.OptionsMenu.EnableColumnMenu = False
        Me.View.OptionsNavigation.UseAdvHorzNavigation = False
        Me.View.OptionsNavigation.UseAdvVertNavigation = False
        Me.View.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.View.OptionsSelection.EnableAppearanceHideSelection = False
        Me.View.OptionsView.ColumnAutoWidth = True
        Me.View.OptionsView.EnableAppearanceEvenRow = True
        Me.View.OptionsView.ShowBands = False
        Me.View.OptionsView.ShowGroupPanel = False
        'Band0
        Me.Band0.Columns.Add(Me.LineNumberColumn)
        Me.Band0.Columns.Add(Me.LineTypeColumn)
        Me.Band0.Columns.Add(Me.ProductIDColumn)
        Me.Band0.Columns.Add(Me.WarehouseColumn)
        Me.Band0.Columns.Add(Me.QtyOrderedColumn)
        Me.Band0.Columns.Add(Me.UnitColumn)
        Me.Band0.Columns.Add(Me.QtyScheduledColumn)
        Me.Band0.Columns.Add(Me.QtyBackorderedColumn)
        Me.Band0.Columns.Add(Me.PriceCodeColumn)
        Me.Band0.Columns.Add(Me.PriceColumn)
        Me.Band0.Columns.Add(Me.PriceUnitColumn)
        Me.Band0.Columns.Add(Me.DiscountPercentColumn)
        Me.Band0.Columns.Add(Me.QtyInvoicedColumn)
        Me.Band0.Columns.Add(Me.TaxCodeColumn)
        Me.Band0.Columns.Add(Me.AmountColumn)
        Me.Band0.Columns.Add(Me.DescriptionColumn)
        Me.Band0.Columns.Add(Me.InstructionsColumn)
        Me.Band0.Columns.Add(Me.ReferenceColumn)
        Me.Band0.Columns.Add(Me.LocationColumn)
        Me.Band0.Columns.Add(Me.LengthColumn)
        Me.Band0.Columns.Add(Me.WeightColumn)
        Me.Band0.Columns.Add(Me.ClassColumn)
        Me.Band0.Name = "Band0"
        Me.Band0.VisibleIndex = 0
        Me.Band0.Width = 685
        'LineNumberColumn
        Me.LineNumberColumn.FieldName = "LineNumber"
        Me.LineNumberColumn.Name = "LineNumberColumn"
        Me.LineNumberColumn.OptionsColumn.FixedWidth = True
        Me.LineNumberColumn.OptionsColumn.ShowCaption = False
        Me.LineNumberColumn.ToolTip = "Line Number"
        Me.LineNumberColumn.Visible = True
        Me.LineNumberColumn.Width = 26
        'LineTypeColumn
        Me.LineTypeColumn.Caption = "Type"
        Me.LineTypeColumn.ColumnEdit = Me.LineTypeLookup
        Me.LineTypeColumn.FieldName = "LineType"
        Me.LineTypeColumn.Name = "LineTypeColumn"
        Me.LineTypeColumn.OptionsColumn.FixedWidth = True
        Me.LineTypeColumn.ToolTip = "Line Type"
        Me.LineTypeColumn.Visible = True
        Me.LineTypeColumn.Width = 37
        'LineTypeLookup
        Me.LineTypeLookup.AutoHeight = False
        Me.LineTypeLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LineTypeLookup.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("ID", "ID"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Description", "Description", 120, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Default, DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.Default)})
        Me.LineTypeLookup.DisplayMember = "ID"
        Me.LineTypeLookup.Name = "LineTypeLookup"
        Me.LineTypeLookup.NullText = ""
        Me.LineTypeLookup.PopupFormMinSize = New System.Drawing.Size(160, 40)
        Me.LineTypeLookup.PopupWidth = 160
        Me.LineTypeLookup.ShowFooter = False
        Me.LineTypeLookup.ShowHeader = False
        Me.LineTypeLookup.ValueMember = "ID"
        'ProductIDColumn
        Me.ProductIDColumn.Caption = "Product ID"
        Me.ProductIDColumn.ColumnEdit = Me.ProductButtonEdit
        Me.ProductIDColumn.FieldName = "ProductID"
        Me.ProductIDColumn.Name = "ProductIDColumn"
        Me.ProductIDColumn.Visible = True
        Me.ProductIDColumn.Width = 45
        'ProductButtonEdit
        Me.ProductButtonEdit.AutoHeight = False
        Me.ProductButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ProductButtonEdit.Name = "ProductButtonEdit"
        'WarehouseColumn
        Me.WarehouseColumn.Caption = "W/H"
        Me.WarehouseColumn.ColumnEdit = Me.WarehouseLookup
        Me.WarehouseColumn.FieldName = "WarehouseID"
        Me.WarehouseColumn.Name = "WarehouseColumn"
        Me.WarehouseColumn.OptionsColumn.FixedWidth = True
        Me.WarehouseColumn.ToolTip = "Warehouse"
        Me.WarehouseColumn.Visible = True
        Me.WarehouseColumn.Width = 49
        'WarehouseLookup
        Me.WarehouseLookup.AutoHeight = False
        Me.WarehouseLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.WarehouseLookup.DisplayMember = "Warehouse"
        Me.WarehouseLookup.Name = "WarehouseLookup"
        Me.WarehouseLookup.NullText = ""
        Me.WarehouseLookup.PopupFormSize = New System.Drawing.Size(600, 20)
        Me.WarehouseLookup.PopupView = Me.WarehouseLookupView
        Me.WarehouseLookup.ShowFooter = False
        Me.WarehouseLookup.ValueMember = "Warehouse"
        'WarehouseLookupView
        Me.WarehouseLookupView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.WarehouseLookupWarehouseColumn, Me.WarehouseLookupOnHandColumn, Me.WarehouseLookupAvailableColumn, Me.WarehouseLookupScheduledColumn, Me.WarehouseLookupBackorderedQtyColumn, Me.WarehouseLookupRequiredColumn, Me.WarehouseLookupReservedColumn, Me.WarehouseLookupOnOrderColumn})
        Me.WarehouseLookupView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.WarehouseLookupView.Name = "WarehouseLookupView"
        Me.WarehouseLookupView.OptionsBehavior.AutoPopulateColumns = False
        Me.WarehouseLookupView.OptionsCustomization.AllowColumnMoving = False
        Me.WarehouseLookupView.OptionsCustomization.AllowFilter = False
        Me.WarehouseLookupView.OptionsCustomization.AllowGroup = False
        Me.WarehouseLookupView.OptionsCustomization.AllowQuickHideColumns = False
        Me.WarehouseLookupView.OptionsCustomization.AllowSort = False
        Me.WarehouseLookupView.OptionsFind.AllowFindPanel = False
        Me.WarehouseLookupView.OptionsMenu.EnableColumnMenu = False
        Me.WarehouseLookupView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.WarehouseLookupView.OptionsView.ShowGroupPanel = False
        Me.WarehouseLookupView.OptionsView.ShowIndicator = False
        'WarehouseLookupWarehouseColumn
        Me.WarehouseLookupWarehouseColumn.Caption = "Warehouse"
        Me.WarehouseLookupWarehouseColumn.FieldName = "Warehouse"
        Me.WarehouseLookupWarehouseColumn.Name = "WarehouseLookupWarehouseColumn"
        Me.WarehouseLookupWarehouseColumn.Visible = True
        Me.WarehouseLookupWarehouseColumn.VisibleIndex = 0
        'WarehouseLookupOnHandColumn
        Me.WarehouseLookupOnHandColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupOnHandColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupOnHandColumn.Caption = "On Hand"
        Me.WarehouseLookupOnHandColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupOnHandColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupOnHandColumn.FieldName = "QtyOnHand"
        Me.WarehouseLookupOnHandColumn.Name = "WarehouseLookupOnHandColumn"
        Me.WarehouseLookupOnHandColumn.Visible = True
        Me.WarehouseLookupOnHandColumn.VisibleIndex = 1
        'WarehouseLookupAvailableColumn
        Me.WarehouseLookupAvailableColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupAvailableColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupAvailableColumn.Caption = "Available"
        Me.WarehouseLookupAvailableColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupAvailableColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupAvailableColumn.FieldName = "Available"
        Me.WarehouseLookupAvailableColumn.Name = "WarehouseLookupAvailableColumn"
        Me.WarehouseLookupAvailableColumn.Visible = True
        Me.WarehouseLookupAvailableColumn.VisibleIndex = 2
        'WarehouseLookupScheduledColumn
        Me.WarehouseLookupScheduledColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupScheduledColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupScheduledColumn.Caption = "Scheduled"
        Me.WarehouseLookupScheduledColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupScheduledColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupScheduledColumn.FieldName = "QtyScheduled"
        Me.WarehouseLookupScheduledColumn.Name = "WarehouseLookupScheduledColumn"
        Me.WarehouseLookupScheduledColumn.Visible = True
        Me.WarehouseLookupScheduledColumn.VisibleIndex = 3
        'WarehouseLookupBackorderedQtyColumn
        Me.WarehouseLookupBackorderedQtyColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupBackorderedQtyColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupBackorderedQtyColumn.Caption = "B/O"
        Me.WarehouseLookupBackorderedQtyColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupBackorderedQtyColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupBackorderedQtyColumn.FieldName = "QtyBackordered"
        Me.WarehouseLookupBackorderedQtyColumn.Name = "WarehouseLookupBackorderedQtyColumn"
        Me.WarehouseLookupBackorderedQtyColumn.Visible = True
        Me.WarehouseLookupBackorderedQtyColumn.VisibleIndex = 4
        'WarehouseLookupRequiredColumn
        Me.WarehouseLookupRequiredColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupRequiredColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupRequiredColumn.Caption = "Required"
        Me.WarehouseLookupRequiredColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupRequiredColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupRequiredColumn.FieldName = "QtyRequired"
        Me.WarehouseLookupRequiredColumn.Name = "WarehouseLookupRequiredColumn"
        Me.WarehouseLookupRequiredColumn.Visible = True
        Me.WarehouseLookupRequiredColumn.VisibleIndex = 5
        'WarehouseLookupReservedColumn
        Me.WarehouseLookupReservedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupReservedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupReservedColumn.Caption = "Reserved"
        Me.WarehouseLookupReservedColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupReservedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupReservedColumn.FieldName = "QtyReserved"
        Me.WarehouseLookupReservedColumn.Name = "WarehouseLookupReservedColumn"
        Me.WarehouseLookupReservedColumn.Visible = True
        Me.WarehouseLookupReservedColumn.VisibleIndex = 6
        'WarehouseLookupOnOrderColumn
        Me.WarehouseLookupOnOrderColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WarehouseLookupOnOrderColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WarehouseLookupOnOrderColumn.Caption = "On Order"
        Me.WarehouseLookupOnOrderColumn.DisplayFormat.FormatString = "0.########################"
        Me.WarehouseLookupOnOrderColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WarehouseLookupOnOrderColumn.FieldName = "QuantityOnOrder"
        Me.WarehouseLookupOnOrderColumn.Name = "WarehouseLookupOnOrderColumn"
        Me.WarehouseLookupOnOrderColumn.Visible = True
        Me.WarehouseLookupOnOrderColumn.VisibleIndex = 7
        'QtyOrderedColumn
        Me.QtyOrderedColumn.AppearanceCell.Options.UseTextOptions = True
        Me.QtyOrderedColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyOrderedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.QtyOrderedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyOrderedColumn.Caption = "Ordered"
        Me.QtyOrderedColumn.ColumnEdit = Me.NumberEdit
        Me.QtyOrderedColumn.DisplayFormat.FormatString = "0.########################"
        Me.QtyOrderedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.QtyOrderedColumn.FieldName = "DisplayQtyOrdered"
        Me.QtyOrderedColumn.Name = "QtyOrderedColumn"
        Me.QtyOrderedColumn.OptionsColumn.FixedWidth = True
        Me.QtyOrderedColumn.ToolTip = "Ordered Quantity"
        Me.QtyOrderedColumn.Visible = True
        Me.QtyOrderedColumn.Width = 52
        'NumberEdit
        Me.NumberEdit.AutoHeight = False
        Me.NumberEdit.DisplayFormat.FormatString = "0.########################"
        Me.NumberEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.NumberEdit.EditFormat.FormatString = "0.########################"
        Me.NumberEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.NumberEdit.Name = "NumberEdit"
        'UnitColumn
        Me.UnitColumn.Caption = "U/M"
        Me.UnitColumn.ColumnEdit = Me.DisplayUnitLookup
        Me.UnitColumn.FieldName = "DisplayUnit"
        Me.UnitColumn.Name = "UnitColumn"
        Me.UnitColumn.OptionsColumn.FixedWidth = True
        Me.UnitColumn.ToolTip = "Unit"
        Me.UnitColumn.Visible = True
        Me.UnitColumn.Width = 41
        'DisplayUnitLookup
        Me.DisplayUnitLookup.AutoHeight = False
        Me.DisplayUnitLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DisplayUnitLookup.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Unit", "Unit")})
        Me.DisplayUnitLookup.DisplayMember = "Unit"
        Me.DisplayUnitLookup.Name = "DisplayUnitLookup"
        Me.DisplayUnitLookup.NullText = ""
        Me.DisplayUnitLookup.PopupFormMinSize = New System.Drawing.Size(40, 100)
        Me.DisplayUnitLookup.PopupWidth = 40
        Me.DisplayUnitLookup.ShowFooter = False
        Me.DisplayUnitLookup.ShowHeader = False
        Me.DisplayUnitLookup.ValueMember = "Unit"
        'QtyScheduledColumn
        Me.QtyScheduledColumn.AppearanceCell.Options.UseTextOptions = True
        Me.QtyScheduledColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyScheduledColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.QtyScheduledColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyScheduledColumn.Caption = "Sched"
        Me.QtyScheduledColumn.ColumnEdit = Me.NumberEdit
        Me.QtyScheduledColumn.DisplayFormat.FormatString = "0.########################"
        Me.QtyScheduledColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.QtyScheduledColumn.FieldName = "DisplayQtyScheduled"
        Me.QtyScheduledColumn.Name = "QtyScheduledColumn"
        Me.QtyScheduledColumn.OptionsColumn.FixedWidth = True
        Me.QtyScheduledColumn.ToolTip = "Scheduled Quantity"
        Me.QtyScheduledColumn.Visible = True
        Me.QtyScheduledColumn.Width = 49
        'QtyBackorderedColumn
        Me.QtyBackorderedColumn.AppearanceCell.Options.UseTextOptions = True
        Me.QtyBackorderedColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyBackorderedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.QtyBackorderedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyBackorderedColumn.Caption = "B/O"
        Me.QtyBackorderedColumn.ColumnEdit = Me.NumberEdit
        Me.QtyBackorderedColumn.DisplayFormat.FormatString = "0.########################"
        Me.QtyBackorderedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.QtyBackorderedColumn.FieldName = "DisplayQtyBackordered"
        Me.QtyBackorderedColumn.Name = "QtyBackorderedColumn"
        Me.QtyBackorderedColumn.OptionsColumn.FixedWidth = True
        Me.QtyBackorderedColumn.ToolTip = "Backordered Quantity"
        Me.QtyBackorderedColumn.Visible = True
        Me.QtyBackorderedColumn.Width = 49
        'PriceCodeColumn
        Me.PriceCodeColumn.Caption = "Pr Cd"
        Me.PriceCodeColumn.ColumnEdit = Me.PriceCodeButtonEdit
        Me.PriceCodeColumn.FieldName = "PriceCode"
        Me.PriceCodeColumn.Name = "PriceCodeColumn"
        Me.PriceCodeColumn.OptionsColumn.FixedWidth = True
        Me.PriceCodeColumn.ToolTip = "Price Code"
        Me.PriceCodeColumn.Visible = True
        Me.PriceCodeColumn.Width = 41
        'PriceCodeButtonEdit
        Me.PriceCodeButtonEdit.AutoHeight = False
        Me.PriceCodeButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.PriceCodeButtonEdit.Name = "PriceCodeButtonEdit"
        'PriceColumn
        Me.PriceColumn.AppearanceCell.Options.UseTextOptions = True
        Me.PriceColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.PriceColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.PriceColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.PriceColumn.Caption = "Price"
        Me.PriceColumn.ColumnEdit = Me.PriceEdit
        Me.PriceColumn.DisplayFormat.FormatString = "0.00######################"
        Me.PriceColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PriceColumn.FieldName = "DisplayPrice"
        Me.PriceColumn.Name = "PriceColumn"
        Me.PriceColumn.OptionsColumn.FixedWidth = True
        Me.PriceColumn.Visible = True
        Me.PriceColumn.Width = 49
        'PriceEdit
        Me.PriceEdit.AutoHeight = False
        Me.PriceEdit.DisplayFormat.FormatString = "0.00######################"
        Me.PriceEdit.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PriceEdit.EditFormat.FormatString = "0.00######################"
        Me.PriceEdit.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.PriceEdit.Name = "PriceEdit"
        'PriceUnitColumn
        Me.PriceUnitColumn.Caption = "U/M"
        Me.PriceUnitColumn.ColumnEdit = Me.PriceUnitLookup
        Me.PriceUnitColumn.FieldName = "PriceUnit"
        Me.PriceUnitColumn.Name = "PriceUnitColumn"
        Me.PriceUnitColumn.OptionsColumn.FixedWidth = True
        Me.PriceUnitColumn.ToolTip = "Price Unit"
        Me.PriceUnitColumn.Visible = True
        Me.PriceUnitColumn.Width = 41
        'PriceUnitLookup
        Me.PriceUnitLookup.AutoHeight = False
        Me.PriceUnitLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PriceUnitLookup.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Unit", "Unit")})
        Me.PriceUnitLookup.DisplayMember = "Unit"
        Me.PriceUnitLookup.Name = "PriceUnitLookup"
        Me.PriceUnitLookup.NullText = ""
        Me.PriceUnitLookup.PopupFormMinSize = New System.Drawing.Size(40, 100)
        Me.PriceUnitLookup.PopupWidth = 40
        Me.PriceUnitLookup.ShowFooter = False
        Me.PriceUnitLookup.ShowHeader = False
        Me.PriceUnitLookup.ValueMember = "Unit"
        'DiscountPercentColumn
        Me.DiscountPercentColumn.AppearanceCell.Options.UseTextOptions = True
        Me.DiscountPercentColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DiscountPercentColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.DiscountPercentColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.DiscountPercentColumn.Caption = "% Off"
        Me.DiscountPercentColumn.ColumnEdit = Me.NumberEdit
        Me.DiscountPercentColumn.DisplayFormat.FormatString = "0.########################"
        Me.DiscountPercentColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DiscountPercentColumn.FieldName = "LineDiscountPct"
        Me.DiscountPercentColumn.Name = "DiscountPercentColumn"
        Me.DiscountPercentColumn.OptionsColumn.FixedWidth = True
        Me.DiscountPercentColumn.ToolTip = "Discount %"
        Me.DiscountPercentColumn.Visible = True
        Me.DiscountPercentColumn.Width = 48
        'QtyInvoicedColumn
        Me.QtyInvoicedColumn.AppearanceCell.Options.UseTextOptions = True
        Me.QtyInvoicedColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyInvoicedColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.QtyInvoicedColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.QtyInvoicedColumn.Caption = "Pr Qty"
        Me.QtyInvoicedColumn.ColumnEdit = Me.NumberEdit
        Me.QtyInvoicedColumn.DisplayFormat.FormatString = "0.########################"
        Me.QtyInvoicedColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.QtyInvoicedColumn.FieldName = "QtyInvoiced"
        Me.QtyInvoicedColumn.Name = "QtyInvoicedColumn"
        Me.QtyInvoicedColumn.OptionsColumn.FixedWidth = True
        Me.QtyInvoicedColumn.ToolTip = "Scheduled Quantity in Price Units"
        Me.QtyInvoicedColumn.Visible = True
        Me.QtyInvoicedColumn.Width = 48
        'TaxCodeColumn
        Me.TaxCodeColumn.Caption = "Tax"
        Me.TaxCodeColumn.ColumnEdit = Me.TaxCodeLookup
        Me.TaxCodeColumn.FieldName = "TaxCode"
        Me.TaxCodeColumn.Name = "TaxCodeColumn"
        Me.TaxCodeColumn.OptionsColumn.FixedWidth = True
        Me.TaxCodeColumn.Visible = True
        Me.TaxCodeColumn.Width = 50
        'TaxCodeLookup
        Me.TaxCodeLookup.AutoHeight = False
        Me.TaxCodeLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TaxCodeLookup.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Name", "Tax Code")})
        Me.TaxCodeLookup.DisplayMember = "Name"
        Me.TaxCodeLookup.Name = "TaxCodeLookup"
        Me.TaxCodeLookup.NullText = ""
        Me.TaxCodeLookup.PopupFormMinSize = New System.Drawing.Size(40, 20)
        Me.TaxCodeLookup.PopupWidth = 40
        Me.TaxCodeLookup.ShowFooter = False
        Me.TaxCodeLookup.ShowHeader = False
        Me.TaxCodeLookup.ValueMember = "Name"
        'AmountColumn
        Me.AmountColumn.AppearanceCell.Options.UseTextOptions = True
        Me.AmountColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.AmountColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.AmountColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.AmountColumn.Caption = "Amount"
        Me.AmountColumn.ColumnEdit = Me.PriceEdit
        Me.AmountColumn.DisplayFormat.FormatString = "0.########################"
        Me.AmountColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.AmountColumn.FieldName = "AmountColumn"
        Me.AmountColumn.Name = "AmountColumn"
        Me.AmountColumn.OptionsColumn.FixedWidth = True
        Me.AmountColumn.UnboundExpression = "DisplayAmount"
        Me.AmountColumn.UnboundType = DevExpress.Data.UnboundColumnType.Decimal
        Me.AmountColumn.Visible = True
        Me.AmountColumn.Width = 60
        'DescriptionColumn
        Me.DescriptionColumn.Caption = "Description"
        Me.DescriptionColumn.ColumnEdit = Me.DescriptionText
        Me.DescriptionColumn.FieldName = "Description"
        Me.DescriptionColumn.Name = "DescriptionColumn"
        Me.DescriptionColumn.RowIndex = 1
        Me.DescriptionColumn.Visible = True
        Me.DescriptionColumn.Width = 209
        'DescriptionText
        Me.DescriptionText.AutoHeight = False
        Me.DescriptionText.MaxLength = 4095
        Me.DescriptionText.Name = "DescriptionText"
        'InstructionsColumn
        Me.InstructionsColumn.Caption = "Instructions"
        Me.InstructionsColumn.ColumnEdit = Me.InstructionsButtonEdit
        Me.InstructionsColumn.FieldName = "SpecialInstructions"
        Me.InstructionsColumn.Name = "InstructionsColumn"
        Me.InstructionsColumn.OptionsColumn.FixedWidth = True
        Me.InstructionsColumn.RowIndex = 1
        Me.InstructionsColumn.Visible = True
        Me.InstructionsColumn.Width = 90
        'InstructionsButtonEdit
        Me.InstructionsButtonEdit.AutoHeight = False
        Me.InstructionsButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.InstructionsButtonEdit.MaxLength = 4095
        Me.InstructionsButtonEdit.Name = "InstructionsButtonEdit"
        'ReferenceColumn
        Me.ReferenceColumn.Caption = "Reference"
        Me.ReferenceColumn.ColumnEdit = Me.ReferenceText
        Me.ReferenceColumn.FieldName = "Reference"
        Me.ReferenceColumn.Name = "ReferenceColumn"
        Me.ReferenceColumn.OptionsColumn.FixedWidth = True
        Me.ReferenceColumn.RowIndex = 1
        Me.ReferenceColumn.Visible = True
        Me.ReferenceColumn.Width = 90
        'ReferenceText
        Me.ReferenceText.AutoHeight = False
        Me.ReferenceText.MaxLength = 30
        Me.ReferenceText.Name = "ReferenceText"
        'LocationColumn
        Me.LocationColumn.Caption = "Location"
        Me.LocationColumn.ColumnEdit = Me.LocationLookup
        Me.LocationColumn.FieldName = "LocationOrDBNull"
        Me.LocationColumn.Name = "LocationColumn"
        Me.LocationColumn.OptionsColumn.FixedWidth = True
        Me.LocationColumn.RowIndex = 1
        Me.LocationColumn.Visible = True
        Me.LocationColumn.Width = 90
        'LocationLookup
        Me.LocationLookup.AcceptEditorTextAsNewValue = DevExpress.Utils.DefaultBoolean.True
        Me.LocationLookup.AutoHeight = False
        Me.LocationLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LocationLookup.DisplayMember = "Description"
        Me.LocationLookup.Name = "LocationLookup"
        Me.LocationLookup.NullText = ""
        Me.LocationLookup.PopupFormSize = New System.Drawing.Size(280, 50)
        Me.LocationLookup.PopupView = Me.LocationLookupView
        Me.LocationLookup.ShowFooter = False
        Me.LocationLookup.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.LocationLookup.ValueMember = "Description"
        'LocationLookupView
        Me.LocationLookupView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.LocationLookupLocationColumn, Me.LocationLookupAvailableColumn, Me.LocationLookupOnHandColumn})
        Me.LocationLookupView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.LocationLookupView.Name = "LocationLookupView"
        Me.LocationLookupView.OptionsBehavior.AutoPopulateColumns = False
        Me.LocationLookupView.OptionsCustomization.AllowColumnMoving = False
        Me.LocationLookupView.OptionsCustomization.AllowFilter = False
        Me.LocationLookupView.OptionsCustomization.AllowGroup = False
        Me.LocationLookupView.OptionsCustomization.AllowQuickHideColumns = False
        Me.LocationLookupView.OptionsCustomization.AllowSort = False
        Me.LocationLookupView.OptionsFind.AllowFindPanel = False
        Me.LocationLookupView.OptionsMenu.EnableColumnMenu = False
        Me.LocationLookupView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.LocationLookupView.OptionsView.ShowGroupPanel = False
        Me.LocationLookupView.OptionsView.ShowIndicator = False
        'LocationLookupLocationColumn
        Me.LocationLookupLocationColumn.Caption = "Location"
        Me.LocationLookupLocationColumn.FieldName = "Location"
        Me.LocationLookupLocationColumn.Name = "LocationLookupLocationColumn"
        Me.LocationLookupLocationColumn.Visible = True
        Me.LocationLookupLocationColumn.VisibleIndex = 0
        Me.LocationLookupLocationColumn.Width = 120
        'LocationLookupAvailableColumn
        Me.LocationLookupAvailableColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LocationLookupAvailableColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LocationLookupAvailableColumn.Caption = "Available"
        Me.LocationLookupAvailableColumn.DisplayFormat.FormatString = "0.########################"
        Me.LocationLookupAvailableColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LocationLookupAvailableColumn.FieldName = "Available"
        Me.LocationLookupAvailableColumn.Name = "LocationLookupAvailableColumn"
        Me.LocationLookupAvailableColumn.Visible = True
        Me.LocationLookupAvailableColumn.VisibleIndex = 1
        Me.LocationLookupAvailableColumn.Width = 80
        'LocationLookupOnHandColumn
        Me.LocationLookupOnHandColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LocationLookupOnHandColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LocationLookupOnHandColumn.Caption = "On Hand"
        Me.LocationLookupOnHandColumn.DisplayFormat.FormatString = "0.########################"
        Me.LocationLookupOnHandColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LocationLookupOnHandColumn.FieldName = "OnHand"
        Me.LocationLookupOnHandColumn.Name = "LocationLookupOnHandColumn"
        Me.LocationLookupOnHandColumn.Visible = True
        Me.LocationLookupOnHandColumn.VisibleIndex = 2
        Me.LocationLookupOnHandColumn.Width = 80
        'LengthColumn
        Me.LengthColumn.AppearanceCell.Options.UseTextOptions = True
        Me.LengthColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LengthColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.LengthColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LengthColumn.Caption = "Length"
        Me.LengthColumn.ColumnEdit = Me.NumberEdit
        Me.LengthColumn.DisplayFormat.FormatString = "0.########################"
        Me.LengthColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.LengthColumn.FieldName = "Length"
        Me.LengthColumn.Name = "LengthColumn"
        Me.LengthColumn.OptionsColumn.FixedWidth = True
        Me.LengthColumn.RowIndex = 1
        Me.LengthColumn.Visible = True
        Me.LengthColumn.Width = 48
        'WeightColumn
        Me.WeightColumn.AppearanceCell.Options.UseTextOptions = True
        Me.WeightColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WeightColumn.AppearanceHeader.Options.UseTextOptions = True
        Me.WeightColumn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.WeightColumn.Caption = "Weight"
        Me.WeightColumn.ColumnEdit = Me.NumberEdit
        Me.WeightColumn.DisplayFormat.FormatString = "0.########################"
        Me.WeightColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.WeightColumn.FieldName = "Weight"
        Me.WeightColumn.Name = "WeightColumn"
        Me.WeightColumn.OptionsColumn.FixedWidth = True
        Me.WeightColumn.RowIndex = 1
        Me.WeightColumn.Visible = True
        Me.WeightColumn.Width = 48
        'ClassColumn
        Me.ClassColumn.Caption = "Class"
        Me.ClassColumn.ColumnEdit = Me.ProductClassLookup
        Me.ClassColumn.FieldName = "GUIDProductClassGuid"
        Me.ClassColumn.Name = "ClassColumn"
        Me.ClassColumn.OptionsColumn.FixedWidth = True
        Me.ClassColumn.RowIndex = 1
        Me.ClassColumn.ToolTip = "Product Class"
        Me.ClassColumn.Visible = True
        Me.ClassColumn.Width = 110
        'ProductClassLookup
        Me.ProductClassLookup.AutoHeight = False
        Me.ProductClassLookup.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProductClassLookup.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("ProductClassID", "ID"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Description", "Description", 65, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Default, DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.Default)})
        Me.ProductClassLookup.DisplayMember = "ProductClassID"
        Me.ProductClassLookup.Name = "ProductClassLookup"
        Me.ProductClassLookup.NullText = ""
        Me.ProductClassLookup.ShowFooter = False
        Me.ProductClassLookup.ShowHeader = False
        Me.ProductClassLookup.ValueMember = "GUIDProductClass"
        'VelvatraTaxCheckEdit
        Me.VelvatraTaxCheckEdit.AutoHeight = False
        Me.VelvatraTaxCheckEdit.Caption = "OurCheckEdit"
        Me.VelvatraTaxCheckEdit.Name = "VelvatraTaxCheckEdit"
        'ContextPopupMenu
        Me.ContextPopupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRowMenuItem, Me.ToolStripSeparator1, Me.MoveRowUpMenuItem, Me.MoveRowDownMenuItem, Me.ToolStripSeparator2, Me.DeleteRowMenuItem, Me.ToolStripSeparator3, Me.SendToExcelMenuItem, Me.ToolStripSeparator4, Me.RestoreSettingsMenuItem})
        Me.ContextPopupMenu.Name = "ContextMenu"
        Me.ContextPopupMenu.Size = New System.Drawing.Size(230, 160)
        'InsertRowMenuItem
        Me.InsertRowMenuItem.Name = "InsertRowMenuItem"
        Me.InsertRowMenuItem.ShortcutKeyDisplayString = "Ctrl+Insert"
        Me.InsertRowMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.InsertRowMenuItem.Text = "Insert Row"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(226, 6)
        'MoveRowUpMenuItem
        Me.MoveRowUpMenuItem.Name = "MoveRowUpMenuItem"
        Me.MoveRowUpMenuItem.ShortcutKeyDisplayString = "Ctrl+Up"
        Me.MoveRowUpMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.MoveRowUpMenuItem.Text = "Move Row Up"
        'MoveRowDownMenuItem
        Me.MoveRowDownMenuItem.Name = "MoveRowDownMenuItem"
        Me.MoveRowDownMenuItem.ShortcutKeyDisplayString = "Ctrl+Down"
        Me.MoveRowDownMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.MoveRowDownMenuItem.Text = "Move Row Down"
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(226, 6)
        'DeleteRowMenuItem
        Me.DeleteRowMenuItem.Name = "DeleteRowMenuItem"
        Me.DeleteRowMenuItem.ShortcutKeyDisplayString = "Ctrl+Delete"
        Me.DeleteRowMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.DeleteRowMenuItem.Text = "Delete Row"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(226, 6)
        'SendToExcelMenuItem
        Me.SendToExcelMenuItem.Name = "SendToExcelMenuItem"
        Me.SendToExcelMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.SendToExcelMenuItem.Text = "Send to Excel..."
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(226, 6)
        'RestoreSettingsMenuItem
        Me.RestoreSettingsMenuItem.Name = "RestoreSettingsMenuItem"
        Me.RestoreSettingsMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.RestoreSettingsMenuItem.Text = "Restore Settings"
        'OrderDetailGridControl
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Grid)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "OrderDetailGridControl"
        Me.Size = New System.Drawing.Size(756, 265)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.View, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LineTypeLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WarehouseLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WarehouseLookupView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumberEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayUnitLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PriceCodeButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PriceEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PriceUnitLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TaxCodeLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescriptionText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InstructionsButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReferenceText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LocationLookupView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductClassLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VelvatraTaxCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextPopupMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
