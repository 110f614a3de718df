Namespace ACCTivateApp.ACCTivate
Partial Class OrderDetailGridControl
    Inherits UserControlAcct

    Friend WithEvents Grid As OurGrid
    Friend WithEvents View As OurAdvBandedGridView
    Friend WithEvents LineNumberColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LineTypeColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ProductIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DescriptionColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents WarehouseColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents QtyOrderedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents UnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents QtyScheduledColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents QtyBackorderedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PriceCodeColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PriceColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PriceUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DiscountPercentColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents QtyInvoicedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents TaxCodeColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AmountColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents InstructionsColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ReferenceColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LocationColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LengthColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents WeightColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ClassColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ProductButtonEdit As RepositoryItemOurButtonEdit
    Friend WithEvents LineTypeLookup As RepositoryItemOurLookUpEdit
    Friend WithEvents DisplayUnitLookup As RepositoryItemOurLookUpEdit
    Friend WithEvents PriceUnitLookup As RepositoryItemOurLookUpEdit
    Friend WithEvents TaxCodeLookup As RepositoryItemOurLookUpEdit
    Friend WithEvents ProductClassLookup As RepositoryItemOurLookUpEdit
    Friend WithEvents PriceCodeButtonEdit As RepositoryItemOurButtonEdit
    Friend WithEvents NumberEdit As RepositoryItemOurTextEdit
    Friend WithEvents WarehouseLookup As RepositoryItemOurGridLookUpEdit
    Friend WithEvents WarehouseLookupView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LocationLookup As RepositoryItemOurGridLookUpEdit
    Friend WithEvents LocationLookupView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LocationLookupLocationColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LocationLookupAvailableColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
