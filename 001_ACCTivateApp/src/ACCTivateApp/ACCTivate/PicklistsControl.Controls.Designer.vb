Namespace ACCTivateApp.ACCTivate
Partial Class PicklistsControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PicklistGrid As OurGrid
    Friend WithEvents DetailGrid As OurGrid
    Friend WithEvents LotGrid As OurGrid
    Friend WithEvents PicklistView As OurAdvBandedGridView
    Friend WithEvents DetailView As OurAdvBandedGridView
    Friend WithEvents LotView As OurAdvBandedGridView
    Friend WithEvents PicklistIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PicklistDescriptionColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PicklistWarehouseColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailSequenceColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailProductIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailOrderColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailDescriptionColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailQtyPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailWeightPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailLocationColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotLotNumberColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotQtyPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotWeightPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailLocationGridLookUpEdit As RepositoryItemOurGridLookUpEdit
    Friend WithEvents DetailLocationLookupView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LocationDescriptionColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LocationAvailableColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LocationOnHandColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DetailQtyTextEdit As RepositoryItemOurTextEdit
    Friend WithEvents DetailWeightLengthTextEdit As RepositoryItemOurTextEdit
    Friend WithEvents LotQtyPickedTextEdit As RepositoryItemOurTextEdit
    Friend WithEvents LotWeightTextEdit As RepositoryItemOurTextEdit
    Friend WithEvents DetailPopupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SplitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteDetailMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents PicklistStatusColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents CompletedCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LotTextEdit As RepositoryItemOurTextEdit
    Friend WithEvents PickDetailSplitter As SplitContainerEx
    Friend WithEvents DetailInfoSplitter As SplitContainerEx
  Friend WithEvents InfoTabs As TabControlAcct
  Friend WithEvents LotsTabPage As TabPageAcct
  Friend WithEvents InfoTabPage As TabPageAcct
    Friend WithEvents RemainingLabel As System.Windows.Forms.Label
    Friend WithEvents DetailInfo As PicklistDetailControl
End Class
End Namespace
