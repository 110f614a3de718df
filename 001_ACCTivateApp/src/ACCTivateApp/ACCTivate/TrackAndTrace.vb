' Declares the state of a COM-visible Track and Trace user control built on UserControlAcct: its
' toolbar buttons, grid, notes grid, bar dock controls and panels, the GUIDs that fix its COM
' identity, the events it raises, and private flags and document state. The components are held in
' WithEvents fields, so handlers declared with Handles on them rebind whenever a field is
' reassigned.
Imports System.Data.SqlClient

Imports ACCTivateApp.ACCTivate.Documents

Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid

Namespace ACCTivateApp.ACCTivate
<Microsoft.VisualBasic.ComClass(TrackAndTrace.ClassId, TrackAndTrace.InterfaceId, TrackAndTrace.EventsId)> _
<System.Runtime.InteropServices.ComVisible(True)> _
Partial Public Class TrackAndTrace
    Inherits UserControlAcct

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents vbStripSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnActivity As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents vbStripSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SendToExcelGridItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TraceGridView As DataGridViewAcct
    Friend WithEvents ViewOpenLotNumberButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ViewOpenProductButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents btnAttachments As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnAttach As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Notes As EmailGrid
    Friend WithEvents btnNote As ToolStripButton
    Friend WithEvents MainPanel As Panel

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "477A91F9-EA22-42AA-8F4E-006AEB9691DE"
    ''' <summary>
    ''' Paired with ClassId in the ComClass attribute, and each of the three GUIDs must stay
    ''' distinct from the others.
    ''' </summary>
    Public Const InterfaceId As String = "6F3337F6-DA3D-4CD8-B437-49444008DD58"
    Public Const EventsId As String = "0B95D673-D072-4EC3-8F57-298AC2A8B6DF"
#End Region

#Region "Class Events used by VB6"
    ''' <summary>
    ''' Because EventsId is passed to ComClass, these public events are exposed to COM clients
    ''' through the events interface.
    ''' </summary>
    Public Event Click As ClickEventHandler
    Public Event DblClick As DblClickEventHandler
#End Region

#Region "UserControl"
    Private m_ShowHeader As Boolean
#End Region

    Private m_Scaler As DPIScaler

#Region "Variables"
    Private m_ProductColumn As DataGridViewColumn
    ''' <summary>
    ''' Like the other Boolean fields here, these start as False when the control is created.
    ''' </summary>
    Private m_IgnoreProductIDEvents As Boolean
    Private m_ProductIDChangedByUser As Boolean
#End Region

#Region "Events"
    Public Event OpenTraceLookup As OpenTraceLookupEventHandler

    ''' <summary>
    ''' Shadows hides the same-named base event, so raising this one does not raise
    ''' UserControlAcct's, and handlers attached through a base-typed reference do not receive it.
    ''' </summary>
    Public Shadows Event WindowCaptionChanged As WindowCaptionChangedEventHandler 'ACNFV6-764
    Shadows Event OpenDocument As OpenDocumentEventHandler 'ACNFV6-763

    'ACNFV6-584
#End Region

#Region "Events To Handle"
    Shadows Event LookupProduct As LookupProductEventHandler
#End Region

#Region "Handle Events"
    Private m_User As User

    Private m_Locked As Boolean
    ''' <summary>
    ''' The field initializer makes this a new instance when the control is constructed, so it does
    ''' not start as Nothing.
    ''' </summary>
    Private m_Doc As New InventoryLotSerialTrace
    Private m_IgnoreHeaderEvents As Boolean
#End Region

#Region "Members"
    Private m_Initialized As Boolean
    Private m_NodeRow As DataRow
#End Region

#Region "Constants"
    ''' <summary>
    ''' Each mask is a distinct single bit, so modifiers combine with Or and are tested with And:
    ''' Ctrl+Shift is 2 Or 1 = 3, and 3 And CtrlMask = 2, which is nonzero.
    ''' </summary>
    Const AltMask As Integer = &H4
    Const CtrlMask As Integer = 2
    Const ShiftMask As Integer = 1

    ''' <summary>
    ''' Public Const values are copied into callers at compile time, so changing this text requires
    ''' rebuilding any code that refers to it.
    ''' </summary>
    Public Const AttachmentType As String = "TrackAndTrace"
#End Region

End Class
End Namespace
