' TrackAndTrace is a user control that turns raw window messages and child-control activity into
' the standard Enter, Leave and validation events. It also declares the events a host subscribes
' to for lookups, documents, notes, e-mail, attachments and printing. WndProc raises Enter when
' the control or one of its children is clicked or focused, and disposes the control when its
' window is destroyed. Each child added to the control is wired to ValidationHandler. That handler
' raises Leave, Validating and Validated once focus has left the control as a whole.
Imports System.ComponentModel
Imports System.Security.Permissions

Namespace ACCTivateApp.ACCTivate
Partial Public Class TrackAndTrace
    Inherits UserControlAcct


#Region "Members"

    ''' <summary>
    ''' These are the standard Win32 message ids (0x0007, 0x0210, 0x0201 and 0x0204), which WndProc
    ''' compares against.
    ''' </summary>
    Private Const WM_SETFOCUS As Integer = 7
    Private Const WM_PARENTNOTIFY As Integer = 528
    Private Const WM_LBUTTONDOWN As Integer = 513
    Private Const WM_RBUTTONDOWN As Integer = 516

#End Region

#Region "Functions"

    ''' <summary>
    ''' Each toolbar button gets a 16-pixel image in the normal state, looked up by numeric id.
    ''' Changing an id changes only that button's icon.
    ''' </summary>
    Private Sub InitToolbar()
        btnNew.Image = CommandBarUtilities.GetImage(10012, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnCopy.Image = CommandBarUtilities.GetImage(10009, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnDelete.Image = CommandBarUtilities.GetImage(10010, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnEdit.Image = CommandBarUtilities.GetImage(10011, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnSave.Image = CommandBarUtilities.GetImage(10015, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnUndo.Image = CommandBarUtilities.GetImage(10018, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnPrint.Image = CommandBarUtilities.GetImage(10014, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnActivity.Image = CommandBarUtilities.GetImage(13003, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnNote.Image = CommandBarUtilities.GetImage(10013, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnEmail.Image = CommandBarUtilities.GetImage(23001, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnAttachments.Image = CommandBarUtilities.GetImage(61000, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnAttach.Image = CommandBarUtilities.GetImage(61001, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnView.Image = CommandBarUtilities.GetImage(61002, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        btnRefresh.Image = CommandBarUtilities.GetImage(10005, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
    End Sub

    ''' <summary>
    ''' A LinkDemand for UnmanagedCode requires the immediate caller to hold that permission,
    ''' because WndProc handles raw window messages.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_SETFOCUS Then
            OnEnter(New EventArgs)
        ElseIf ((m.Msg = WM_PARENTNOTIFY) AndAlso _
            ((m.WParam.ToInt32 = WM_LBUTTONDOWN) OrElse (m.WParam.ToInt32 = WM_RBUTTONDOWN))) Then
            ' The focus check keeps a click on a child from raising Enter a second time when focus
            ' is already somewhere inside this control.
            If Not ContainsFocus Then
                OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = &H2 AndAlso Not IsDisposed AndAlso Not Disposing Then
            'WM_DESTROY
            Dispose()
            GC.Collect()
        End If
        ' The base WndProc runs after every branch, so default message handling still takes place.
        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Every child added to the control is hooked to ValidationHandler, so focus leaving
        ' through any child can start validation.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If focus merely moved between children, the control as a whole has not been left, so no
        ' events are raised.
        If ContainsFocus Then
            Return
        End If
        OnLeave(e)
        If (CausesValidation) Then
            Dim message As CancelEventArgs = New CancelEventArgs()
            OnValidating(message)
            ' For example, a Validating handler sets Cancel while a grid cell is active: focus
            ' returns to that cell and Validated is skipped. If Cancel is set but there is no
            ' active child, Validated is still raised.
            If (message.Cancel AndAlso (Not (ActiveControl) Is Nothing)) Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Declaring the field WithEvents lets methods subscribe to this column's events with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents m_NoteButton As DataGridViewTextBoxWithButtonColumn
#End Region


#Region "Events"

    ''' <summary>
    ''' Each event is typed by its own delegate, so a subscriber's handler must match that
    ''' delegate's signature.
    ''' </summary>
    Public Event OpenProductLookup As OpenProductLookupEventHandler
    Public Event OpenLotLookup As OpenLotLookupEventHandler
    Public Event OpenOrder As OpenOrderEventHandler
    Public Event OpenReceipt As OpenReceiptEventHandler
    Public Event OpenAssembly As OpenAssemblyEventHandler
    Public Event OpenAddNoteWindow As OpenAddNoteWindowEventHandler
    Public Event OpenEmailWindow As OpenEmailWindowEventHandler

    '****************************************
    '* Open attachment form event
    '****************************************
    <CLSCompliant(False)> _
    Public Event OpenAttachmentList As OpenAttachmentListEventHandler
    Public Event UpdateAttachmentList As UpdateAttachmentListEventHandler
    '****************************************

    Public Event OpenNoteWindow As OpenNoteWindowEventHandler

    ''' <summary>
    ''' These double-click events are separate from OpenNoteWindow and OpenEmailWindow, so a
    ''' subscriber can handle each one independently.
    ''' </summary>
    Public Event NoteDoubleClick As NoteDoubleClickEventHandler
    Public Event EmailDoubleClick As EmailDoubleClickEventHandler


    Public Event NewActivity As NewActivityEventHandler

    Public Event OpenLotNumberWindow As OpenLotNumberWindowEventHandler
    Public Event OpenProductWindow As OpenProductWindowEventHandler
    Public Event PrintReport As PrintReportEventHandler


#End Region

End Class

End Namespace
