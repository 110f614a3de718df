Imports ACCTivateSL
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Documents
Imports System.Drawing.Drawing2D
Imports System.Configuration
Imports ACCTivateApp.PKDO
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports System.Xml.Linq
Imports ACCTivateApp.ACCTivate.PKDO.PicklistPresenter
Imports ACCTivateApp.ACCTivate.PKDO
Imports DevExpress.XtraGrid.Columns

Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PicklistsControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OrderInfoSplitter As SplitContainerEx
    Friend WithEvents OrderGrid As OurGrid
    Friend WithEvents OrderView As OurAdvBandedGridView
    Friend WithEvents OrderIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents OrderNumberColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailQtyToPickColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' This shows an image beside each status value. A value that has no matching item in the combo
    ''' shows no image.
    ''' </summary>
    Friend WithEvents PicklistStatusCombo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    ''' <summary>
    ''' Tooltips for the picklist grid and the detail grid use separate controllers. A setting
    ''' changed on one does not carry over to the other.
    ''' </summary>
    Friend WithEvents PicklistToolTipController As DevExpress.Utils.ToolTipController
    Friend WithEvents DetailPriceUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotWeightUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotExpDateColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotReferenceColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotSpecificationColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' The lot lookup and the location lookup each have their own popup grid view, with their own
    ''' column sets, so changes to one drop-down do not change the other.
    ''' </summary>
    Friend WithEvents LotGridLookupEdit As RepositoryItemOurGridLookUpEdit
    Friend WithEvents LotGridLookupEditView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LotNumberDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotExpDateDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotOnHandDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotAvailableDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotLocationDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotReferenceDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LotSpecificationDropDownColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DetailToolTipController As DevExpress.Utils.ToolTipController
    Friend WithEvents GridBand4 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents OrderCheckColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents OrderCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DetailLengthPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents LotLengthPickedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand3 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents LotLengthUnitColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailWeightToPickColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents DetailLengthToPickColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents DetailMenuToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DetailRestoreLayoutMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private m_Session As Session

#Region "Member Variables"

    ''' <summary>
    ''' This is used to decide what to pre-select once all the data is refreshed with one of the
    ''' specific save module methods (NOT the entire Picklists Object though). It is cleared 
    ''' when it is not appropriate to keep holding the value, after the refresh is complete.  It is decided
    ''' in the UltimatePicklistID_BAScreen method based on which method
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_GUIDOrder As Guid?

    ''' <summary>
    ''' Holds the data to revert back to the original if the job cancels a pick (instead of opening window)
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_BeingPickedRevertData As DataSet

    Dim m_LocationTable As DataTable

    ''' <summary>
    ''' Since the odds of someone opening two different copies of ACCTivate and modifying the same order
    ''' at the same time would be REMOTE, I am going with a Locking mechanism
    ''' This includes locking the Order in a separate table, they HAS TO exist for anyone to modify a Picklist (further layering)
    ''' If a user looks at a Picklist for an Order that is being edited (saved), then they see everything as readonly
    ''' as soon as the Order is officially saved, the Picklist are saved if they were not cancelled, THEN the LOCK is released
    ''' so if they were recieving the Order through an EDI integration the check and the picklists would all be saved at the exact same time
    ''' same thing is true when UNDO is pressed by the user, the unlock is not released until all data is reverted
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_Locked As Boolean

#End Region

    Private m_UIInitialized As Boolean
    Private m_ShowPicklistPanel As Boolean
    Private m_DropdownData As PicklistDropdownData 'holds all lots and locations that the user is allowed to see
    Private m_IgnoreEvents As Boolean
    ''' <summary>
    ''' XDocument stores this as XML, not as a live view object, so it does not track changes made
    ''' to the grid afterwards.
    ''' </summary>
    Private m_InitialDetailView As XDocument

    ''' <summary>
    ''' The row-indicator highlight delegates are kept in fields, one for the detail view and one
    ''' for the lot view. VB can only detach a handler when given the same delegate instance that
    ''' was attached.
    ''' </summary>
    Private HandleDetailRowIndicatorClick As OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked
    Private HandleLotRowIndicatorClick As OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked

#Region "Screen Events"


    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so a host screen that does not
    ''' subscribe gets no notice of edits and is never told to save.
    ''' </summary>
    Public Event ModifiedByUser As ModifiedByUserEventHandler
    ''' <summary>
    ''' There are separate focus events for picklist, detail and lot, so the host can follow each
    ''' level of the hierarchy apart instead of sorting out one shared event.
    ''' </summary>
    Public Event PicklistFocusedRowChanged As PicklistFocusedRowChangedEventHandler
    Public Event DetailFocusedRowChanged As DetailFocusedRowChangedEventHandler
    Public Event LotFocusedRowChanged As LotFocusedRowChangedEventHandler

    Public Event PicklistDoubleClicked As PicklistDoubleClickedEventHandler
    Public Event OrderDoubleClicked As OrderDoubleClickedEventHandler

    ''' <summary>
    ''' The delete is only requested here through an event. Whatever the host does with it decides
    ''' whether the detail actually goes away.
    ''' </summary>
    Public Event DeleteDetailRequested As DeleteDetailRequestedEventHandler
    Public Event DisplayLink As DisplayLinkEventHandler

    Public Event LayoutChangedByUser As LayoutChangedByUserEventHandler


#End Region

#Region "Screen Functions"


#End Region

End Class


End Namespace
