' Declares the designer half of a partial user control built on UserControlAcct: its grid columns,
' repository editors, context menu items and tooltip controller, the private state it works from,
' and the events it offers to its container. Disposal releases the designer's component container
' first and then hands off to the base control. The control fields from the lookup columns through
' the price editor are declared WithEvents, so handler methods in other parts of the class can
' bind to them with Handles clauses.
Imports ACCTivateApp.XtraChart
Imports ACCTivateApp.ACCTivate
Imports System.Collections.Generic
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils

Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OrderDetailGridControl
    Inherits UserControlAcct

    ''' <summary>
    ''' Holds components added through the designer, and stays Nothing when none were added. Dispose
    ''' checks for that case.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, where disposing is
            ' True. The finalizer path skips them, because other managed objects may already be
            ' gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' These are columns of the location and warehouse lookup views. One column per quantity figure
    ''' lets each one be shown or hidden on its own.
    ''' </summary>
    Friend WithEvents LocationLookupOnHandColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupWarehouseColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupOnHandColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupAvailableColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupScheduledColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupBackorderedQtyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupRequiredColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupReservedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WarehouseLookupOnOrderColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents VelvatraTaxCheckEdit As RepositoryItemOurCheckEdit
    Friend WithEvents Band0 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents DescriptionText As RepositoryItemOurTextEdit
    Friend WithEvents ReferenceText As RepositoryItemOurTextEdit
    ''' <summary>
    ''' The context menu's separators split the items into groups: row insertion, row movement,
    ''' deletion, export, and settings restore.
    ''' </summary>
    Friend WithEvents ContextPopupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertRowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveRowUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveRowDownMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteRowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SendToExcelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RestoreSettingsMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents InstructionsButtonEdit As RepositoryItemOurButtonEdit
    Friend WithEvents DetailToolTipController As DevExpress.Utils.ToolTipController
    Friend WithEvents PriceEdit As RepositoryItemOurTextEdit

    Private m_InitialGridConfiguration As XDocument
    Private m_User As User

    Private m_IgnoreEvents As Boolean

    Private m_HideCompletedDetails As Boolean

#Region "Properties"
    Private m_DropdownData As DropdownData
    Private m_Unit As DataTable
    Private m_NonStandardUnit As DataTable

    Private m_bCanOverrideScheduledQty As Boolean
    Private m_CanOverrideInvoiceDiscount As Boolean
    Private m_bPriceOverrideAllowed As Boolean
    Private m_bCanOverridePriceCode As Boolean

    Private m_AllowProdDescChange As Boolean
    Private m_InForeignCurrency As Boolean

    Private m_ShowScheduledAmounts As Boolean


#End Region

    ''' <summary>
    ''' Dim at class level makes this field Private by default.
    ''' </summary>
    Dim m_RowErr As String

#Region "Messages"
    ''' <summary>
    ''' This dictionary is created with the instance, so it is never Nothing. Adding a key that is
    ''' already present with Add throws, while assigning through the indexer replaces the value.
    ''' </summary>
    Private m_LockReasons As New Dictionary(Of String, String)

    ''' <summary>
    ''' These events can be raised only from code inside this class. Hosts subscribe to them to
    ''' handle product lookups, browsing, focus changes, recomputation, warehouse prompts,
    ''' expression errors and layout changes.
    ''' </summary>
    Public Event LookupProductID As LookupProductIDEventHandler
    Public Event BrowseForProduct As BrowseForProductEventHandler

    Public Event BrowseForPriceCode As BrowseForPriceCodeEventHandler

    Public Event ShowSpecialInstructions As ShowSpecialInstructionsEventHandler

    Public Event FocusedRowChanged As FocusedRowChangedEventHandler
    Public Event FocusedColumnChanged As FocusedColumnChangedEventHandler

    Public Event CurrentDetailPropertyChanged As CurrentDetailPropertyChangedEventHandler

    Public Event Recomputed As RecomputedEventHandler

    Public Event PromptToAddWarehouse As PromptToAddWarehouseEventHandler

    Public Event ExpressionError As ExpressionErrorEventHandler

    Public Event LayoutChangedByUser As LayoutChangedByUserEventHandler

#End Region

    ''' <summary>
    ''' Declared Protected rather than Friend, so controls derived from this one can reach it.
    ''' </summary>
    Protected HandleRowIndicatorClick As OurAdvBandedGridView.HighlightRowWhenRowIndicatorIsClicked

End Class
End Namespace
