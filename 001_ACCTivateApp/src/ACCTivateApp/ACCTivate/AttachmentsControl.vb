' A COM-visible WinForms user control meant to be hosted as an ActiveX control, which re-exposes
' its clicks, visibility, enablement and a model change notification to COM clients. Registration
' hooks hand the type to ComRegistration, and WndProc plus ValidationHandler turn raw window
' messages and child focus changes into the Enter, Leave and validation events a normal form host
' would raise. The Changed event from the assigned AttachmentsModel is marshalled onto the
' control's UI thread and raised again as a parameterless Changed event, so it only reaches hosts
' once a model is assigned and the window handle exists.
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' ComClass ties the three GUID constants below to the class, its default interface and its event
''' interface.
''' </summary>
<ComClass(AttachmentsControl.ClassId, AttachmentsControl.InterfaceId, AttachmentsControl.EventsId), System.Runtime.InteropServices.ComVisible(True)> _
Public Class AttachmentsControl

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "B42417FC-2BB5-4152-9C73-0EC2910D9275"
    Public Const InterfaceId As String = "59F01B58-6AB0-420A-9169-8673CB00FE3B"
    Public Const EventsId As String = "7E676746-BBF8-478E-A9C7-8B07D74A7333"
#End Region

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM; the control's type is passed to
        ' ComRegistration.RegisterControl.
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ' Counterpart run at unregistration, passing the same type to
        ' ComRegistration.UnregisterControl.
        ComRegistration.UnregisterControl(t)
    End Sub

    ''' <summary>
    ''' Shadows hides the base Click so COM clients see a parameterless event declared on this
    ''' class; the base Click handler below raises it.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()
    Private Sub InteropUserControl_Click(sender As Object, e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub InteropUserControl_DoubleClick(sender As Object, e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub
    ''' <summary>
    ''' Redeclared on this class so the property is part of the interface ComClass generates; both
    ''' accessors pass straight through to the base.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    Private Sub UserControl_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ' The control is handed to ActiveXControlHelpers.HandleFocus whenever it loses focus.
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        Try
            Me.InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.OnCreateControl()

        Catch ex As Exception
            ' The failure is logged under this method's name, then rethrown with its original
            ' stack so the caller's creation still fails.
            Call ErrorLog.MsgLog("AttachmentsControl.New", ex, "")

            Throw
        End Try

    End Sub


    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS As Integer = 7
        Const WM_PARENTNOTIFY As Integer = 528
        Const WM_LBUTTONDOWN As Integer = 513
        Const WM_RBUTTONDOWN As Integer = 516
        Const WM_DESTROY As Integer = 2

        ' WM_SETFOCUS (7) on the control's own window raises Enter directly.
        If m.Msg = WM_SETFOCUS Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WM_RBUTTONDOWN) Then
            If Not Me.ContainsFocus Then
                Me.OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY Then
            ' The guard keeps a WM_DESTROY that arrives during or after disposal from disposing
            ' again.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                MyBase.Dispose()
                GC.Collect()
            End If
        End If
        ' Every message, including those handled above, still reaches the base so default
        ' processing runs.
        MyBase.WndProc(m)
    End Sub
    Private Sub InteropUserControl_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' This handles user controls added after the containing user control is already loaded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub
    ''' <summary>
    ''' When focus has left the whole control, raises Leave and, if CausesValidation is set,
    ''' Validating; a cancel with an active child returns focus to that child, otherwise Validated
    ''' follows.
    ''' </summary>
    Friend Sub ValidationHandler(sender As Object, e As System.EventArgs)
        If Not Me.ContainsFocus Then
            Me.OnLeave(e)
            If Me.CausesValidation Then
                Dim cea As New System.ComponentModel.CancelEventArgs
                Me.OnValidating(cea)
                If cea.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                    Me.ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub


#Region "Model"
    Public Event Changed()

    ''' <summary>
    ''' WithEvents makes assigning Model attach Model_Changed to the new model and detach it from
    ''' the previous one.
    ''' </summary>
    Private WithEvents m_Model As AttachmentsModel
    Public Property Model() As AttachmentsModel
        Get
            Return Me.m_Model
        End Get
        Set(ByVal value As AttachmentsModel)
            Me.m_Model = value
        End Set
    End Property
    Private Sub Model_Changed(ServiceListRefreshed As Boolean, WarningListRefreshed As Boolean, AttachmentListRefreshed As Boolean) Handles m_Model.Changed
        If Me.IsHandleCreated Then
            Try
                ' Invoke runs the event on the UI thread; it needs a handle, hence the check, and
                ' an ObjectDisposedException from disposal between check and call is ignored.
                Me.Invoke(New ModelChangedDelegate(AddressOf ModelChangedMethod), ServiceListRefreshed, WarningListRefreshed, AttachmentListRefreshed)
            Catch ex As ObjectDisposedException
            End Try
        End If
    End Sub
    Private Delegate Sub ModelChangedDelegate(ServiceListRefreshed As Boolean, WarningListRefreshed As Boolean, AttachmentListRefreshed As Boolean)
    ''' <summary>
    ''' The three refresh flags reach this method but are not passed on; hosts get a parameterless
    ''' Changed.
    ''' </summary>
    Private Sub ModelChangedMethod(ServiceListRefreshed As Boolean, WarningListRefreshed As Boolean, AttachmentListRefreshed As Boolean)
        RaiseEvent Changed()
    End Sub

#End Region


End Class
End Namespace
