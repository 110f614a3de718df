Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' COM clients bind to these three GUIDs, so changing them breaks existing registrations.
''' </summary>
<ComClass(SignalControl.ClassId, SignalControl.InterfaceId, SignalControl.EventsId),
 ComVisible(True)>
Public Class SignalControl
    Implements ACCTivateAppInterfaces.ISignalControl

    Public Const ClassId As String = "0AD27ABE-DC1A-4982-AE1A-338904942097"
    Public Const InterfaceId As String = "D1DB629B-600E-4914-A523-2AE1C68D7F2C"
    Public Const EventsId As String = "452ADB66-3DAA-4919-A2FF-5FFEBCD58258"

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    <System.Runtime.InteropServices.ComRegisterFunction()>
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    <System.Runtime.InteropServices.ComUnregisterFunction()>
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub


    ''' <summary>
    ''' Redeclared without arguments so the COM event interface exposes parameterless Click and
    ''' DblClick events.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Private Sub InteropUserControl_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    'Lets setup for tabbing directly with this control
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        ' Plain Tab is kept as input so the control receives it. Ctrl+Tab still goes through
        ' normal handling.
        If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
            Return True
        Else
            Return MyBase.IsInputKey(keyData)
        End If
    End Function

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            ' Logged and rethrown, so construction still fails for the caller.
            ErrorLog.MsgLog("SignalControl.New", ex, "")
            Throw
        End Try
    End Sub

    'fix wndproc focus bug
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H7 Then  'WM_SETFOCUS
            Me.OnEnter(New EventArgs())
        ElseIf m.Msg = &H210 AndAlso (m.WParam.ToInt32() = &H201 _
                                      OrElse m.WParam.ToInt32() = &H204) Then 'WM_PARENTNOTIFY, WM_LBUTTONDOWN, WM_RBUTTONDOWN
            If Not Me.ContainsFocus Then
                'inject OnEnter when focus set internally by control
                Me.OnEnter(New EventArgs())
            End If
        ElseIf m.Msg = &H2 Then
            ' The guard keeps this message from disposing the control twice or re-entering during
            ' disposal.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Me.Dispose()
                GC.Collect()
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Wire the validating handler so we can check for focus moving out of the control even when
        '  the focus moves to a child control and the user control doesn't receive the lost focus event.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Focus moved to a child of this control, so it has not really left.
        If ContainsFocus Then Exit Sub
        OnLeave(e)
        ' Ensure that focus can't *really* leave a control that has CausesValidation = True unless
        '  validation succeeds, just like .Net normally does.
        If CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs
            OnValidating(ce)
            ' A cancelled validation pulls focus back to the active child. With no active child,
            ' OnValidated is raised.
            If ce.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub


    Public Event Signalled()
    Protected m_Signalled As Boolean
    ''' <summary>
    ''' m_Signalled collapses bursts of Signal calls into one Signalled event until RaiseSignalled
    ''' runs. Invoke runs it on the thread that owns the handle and waits for it.
    ''' </summary>
    Public Overloads Sub Signal() Implements ACCTivateAppInterfaces.ISignalControl.Signal
        If Not m_Signalled Then
            m_Signalled = True
            ' Any exception from Invoke or from a Signalled handler is swallowed here.
            Try
                Invoke(New Action(AddressOf RaiseSignalled))
            Catch ex As Exception
                m_Signalled = False
            End Try
        End If
    End Sub

    Protected Sub RaiseSignalled()
        ' Cleared before raising, so a Signal arriving during or after the handler produces a new
        ' event.
        m_Signalled = False
        RaiseEvent Signalled()
    End Sub

End Class
End Namespace
