' Shows the attachments of an attachments model in a report grid, with a toolbar to attach, open,
' download, delete and refresh, and is exposed as an ActiveX control for COM hosts. Assigning
' Model, or a Changed event from that model, rebuilds three things: the per-service Attach
' dropdown, the grid rows and the warning panel. UpdateUI then recomputes which buttons are
' enabled from the lock flag, the focused row and the loading overlay. A refresh shows the loading
' overlay and calls the model's foreground or background refresh; only the model's next Changed
' event, marshalled to the UI thread with Invoke, hides the overlay again. Grid edits, new files
' and dropped files go back out through the attachment and service interfaces and are followed by
' a background grid refresh.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivate.Attachments
Imports System.Threading
Imports System.ComponentModel
Imports Interop.SVault.Client.SDK
Imports XtremeCommandBars
Imports XtremeReportControl


Namespace ACCTivateApp.ACCTivate
<ComClass(Attachments.ClassId, Attachments.InterfaceId, Attachments.EventsId), ComVisible(True)> _
Partial Public Class Attachments
    Inherits UserControlAcct

    Private DisposedValue As Boolean

    ''' <summary>
    ''' These fixed COM identities are passed to ComClass; changing any of them makes the registered
    ''' control a different COM class to hosts that already use it.
    ''' </summary>
    Public Const ClassId As String = "2b38675c-b85a-48ed-8b0b-11f96587345a"
    Public Const InterfaceId As String = "57c1cfc8-b8af-4a97-af82-d9c147957a14"
    Public Const EventsId As String = "8bf1b671-880b-4ef8-9e52-8cd0334412a6"

#Region "ComRegistration"

    ''' <summary>
    ''' Runs when the assembly is registered for COM and hands the type to the shared
    ''' control-registration helper; Unregister below does the reverse.
    ''' </summary>
    <ComRegisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region "ComControls"

    ''' <summary>
    ''' Parameterless events for COM hosts, raised from the base control's Click and DoubleClick
    ''' handlers below.
    ''' </summary>
    Public Event Click()

    Public Event DblClick()

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Shadows re-declares these members on this class so the ComClass interface exposes them; each
    ''' one only forwards to the base control.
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

    ''' <summary>
    ''' Colours cross the COM boundary as OLE colour integers and are converted both ways by the
    ''' helpers.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return ACCTivateApp.ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ACCTivateApp.ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            Return ACCTivateApp.ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ACCTivateApp.ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Always reads as Nothing and always clears the base image; a non-null value only produces an
    ''' information message.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then
                MsgBox( _
                "Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", _
                MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Used both as column indexes in Columns.Add and as the values compared with e.column.Index in
    ''' ValueChanging. The order must match the order in which UpdateGridUI adds record items: time,
    ''' filename, description, service.
    ''' </summary>
    Private Enum ReportColumns
        ColTime
        ColFilename
        ColDescription
        ColService
    End Enum

    ''' <summary>
    ''' Template for work that runs either on a new thread or inline. Started runs on the caller,
    ''' Task does the work, and Done runs on the control's UI thread through Control.Invoke. A
    ''' non-Nothing Thread means the task is running; it is cleared under the lock, and waiters are
    ''' pulsed in a Finally so that Wait always wakes up.
    ''' </summary>
    Private MustInherit Class BackgroundUITask
        Protected Thread As Thread
        Protected Control As System.Windows.Forms.Control

        Public Sub New(ByVal Control As System.Windows.Forms.Control)
            Me.Control = Control
        End Sub

        ''' <summary>
        ''' The lock is held across Abort and the restart, so a previous run is stopped before a new
        ''' one begins. On the inline path the nested SyncLock succeeds because Monitor locks are
        ''' re-entrant on the same thread.
        ''' </summary>
        Public Overridable Sub Start(ByVal InBackground As Boolean)
            SyncLock Me
                Abort()
                Started()
                If InBackground Then
                    Thread = New Thread(AddressOf StartTask)
                    Thread.Start()
                Else
                    Try
                        Task()
                        StartDone()
                    Finally
                        SyncLock Me
                            Thread = Nothing
                            Monitor.PulseAll(Me)
                        End SyncLock
                    End Try
                End If
            End SyncLock
        End Sub

        Public Overridable Sub Abort()
            SyncLock Me
                If Thread IsNot Nothing Then
                    Thread.Abort()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Polls every 100 ms while Running. Monitor.Wait releases the lock, which lets the
        ''' worker's Finally take it, clear Thread and pulse. With ProcessEvents, messages are
        ''' pumped between polls, so a Done that the worker marshals with Control.Invoke can run
        ''' while the UI thread waits.
        ''' </summary>
        Public Overridable Sub Wait(ByVal ProcessEvents As Boolean)
            SyncLock Me
                While Running
                    If ProcessEvents Then
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    Monitor.Wait(Me, 100)
                End While
            End SyncLock
        End Sub

        Public ReadOnly Property Running() As Boolean
            Get
                Return Thread IsNot Nothing
            End Get
        End Property

        Private Delegate Sub DoneDelegate()

        ''' <summary>
        ''' Any exception from Task or Done is swallowed. Done is invoked only when the control has
        ''' a handle, because Control.Invoke needs one. The Finally clears Thread in every case, so
        ''' Running becomes False.
        ''' </summary>
        Private Sub StartTask()
            Try
                Try
                    Task()
                    If Control.IsHandleCreated Then
                        Control.Invoke(New DoneDelegate(AddressOf StartDone))
                    End If
                Catch ex As Exception

                End Try
            Finally
                SyncLock Me
                    Thread = Nothing
                    Monitor.PulseAll(Me)
                End SyncLock
            End Try
        End Sub

        Private Sub StartDone()
            Done()
        End Sub

        ''' <summary>
        ''' Empty hooks; subclasses override only the stages they need.
        ''' </summary>
        Protected Overridable Sub Started()
        End Sub

        Protected Overridable Sub Task()
        End Sub

        Protected Overridable Sub Done()
        End Sub
    End Class

    ''' <summary>
    ''' Binds a background task to this control; AttachmentsControl casts the stored base Control
    ''' back to Attachments.
    ''' </summary>
    Private Class RefreshTask
        Inherits BackgroundUITask

        Public Sub New(ByVal Control As Attachments)
            MyBase.New(Control)
        End Sub

        Protected ReadOnly Property AttachmentsControl() As Attachments
            Get
                Return CType(Control, Attachments)
            End Get
        End Property

        Protected Overrides Sub Started()
        End Sub

        Protected Overrides Sub Task()
        End Sub

        Protected Overrides Sub Done()
        End Sub
    End Class

    Dim m_RefreshTask As New RefreshTask(Me)

    Private m_Toolbar As ICustomToolbar

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            ' The theme is applied to the command bars before any buttons are added to them.
            CommandBarUtilities.SetToolbarTheme(Me.CommandBars)

            ' All buttons go on the bar at index 1. Their IDs 61000, 10004, 10042, 10010 and 10005
            ' are the keys used by FindControl in UpdateUI and by the Select Case in
            ' CommandBars_Execute, so all three places must stay in step.
            Dim OtherCommandBar As XtremeCommandBars.CommandBar = Me.CommandBars(1)
            ' Attach is a split-button popup; UpdateServicesUI fills its dropdown with one entry
            ' per service.
            CommandBarUtilities.AddControlToCommandBar(OtherCommandBar.Controls, _
            XtremeCommandBars.XTPControlType.xtpControlSplitButtonPopup, 61000, "Attach", False, "", _
            XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, _
            Keys.A, _
            8, "", Nothing)
            CommandBarUtilities.AddControlToCommandBar(OtherCommandBar.Controls, _
            XtremeCommandBars.XTPControlType.xtpControlButton, 10004, "Open", False, "", _
            XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, _
            Keys.O, _
            8, "", Nothing)
            CommandBarUtilities.AddControlToCommandBar(OtherCommandBar.Controls, _
            XtremeCommandBars.XTPControlType.xtpControlButton, 10042, "Download", False, "", _
            XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "Download a copy", Me.CommandBars.KeyBindings, _
            Keys.S, _
            8, "", Nothing)
            CommandBarUtilities.AddControlToCommandBar(OtherCommandBar.Controls, _
            XtremeCommandBars.XTPControlType.xtpControlButton, 10010, "Delete", True, "", _
            XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, _
            Keys.D, _
            8, "", Nothing)
            CommandBarUtilities.AddControlToCommandBar(OtherCommandBar.Controls, _
            XtremeCommandBars.XTPControlType.xtpControlButton, 10005, "Refresh", True, "", _
            XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, _
            Keys.F5, _
            Keys.None, _
            "(F5)", Nothing)

            With Me.AttachmentReport.Columns.Add(ReportColumns.ColTime, "Time", 125, False)
                .Editable = False
                .Visible = True
            End With
            With Me.AttachmentReport.Columns.Add(ReportColumns.ColFilename, "Filename", 100, False)
                .MinimumWidth = 100
                .MaximumWidth = 800
                .Resizable = True
                .Visible = True
            End With
            With Me.AttachmentReport.Columns.Add(ReportColumns.ColDescription, "Description", 200, False)
                .MinimumWidth = 200
                .Editable = True
                .Resizable = True
                .AutoSize = True
                .Visible = True
            End With
            ' The service column is hidden, but UpdateGridUI still adds the service name as the
            ' fourth item of every record.
            With Me.AttachmentReport.Columns.Add(ReportColumns.ColService, "Service", 100, False)
                .MinimumWidth = 100
                .Editable = False
                .Visible = False
            End With
            ' The default ordering is newest first: the old sort order is cleared, the time column
            ' is added, and that column is set to descending.
            Me.AttachmentReport.SortOrder.DeleteAll()
            Me.AttachmentReport.SortOrder.Add(Me.AttachmentReport.Columns.Column(ReportColumns.ColTime))
            Me.AttachmentReport.SortOrder.Column(ReportColumns.ColTime).SortAscending = False

            Me.AttentionLabel.Icons = CommandBarUtilities.MarkupIcons()

            ' Markup Click attributes such as 'RetryHandler' and 'OpenURLHandler' resolve against
            ' this object. That is why those handlers are public and COM-visible.
            Me.AttentionLabel.MarkupContext.SetHandler(Me)

            ' At this point m_Model is still Nothing, so every enabled test in UpdateUI
            ' short-circuits to False and all buttons start disabled.
            UpdateUI()

            MyBase.OnCreateControl()
        Catch ex As Exception
            ' The failure is logged and then rethrown, so the host still sees the constructor
            ' fail.
            ErrorLog.MsgLog("Attachments.New", ex, "")
            Throw
        End Try
    End Sub

#Region "Focus"

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Specific window messages raise Enter so that the hosted control gets focus
        ' notifications. For the parent-notify case with either of the two WParam values, Enter is
        ' raised only if focus is not already inside. For message 2 the control disposes itself
        ' once and forces a collection. Every message still reaches the base WndProc afterwards.
        If (m.Msg = 7) Then
            MyBase.OnEnter(New EventArgs)
        ElseIf (m.Msg = &H210) AndAlso ((m.WParam.ToInt32() = &H201) OrElse (m.WParam.ToInt32() = &H204)) Then
            If (Not Me.ContainsFocus) Then
                MyBase.OnEnter(New EventArgs)
            End If
        ElseIf (m.Msg = 2) Then
            If (Not Me.IsDisposed AndAlso Not Me.Disposing) Then
                MyBase.Dispose()
                GC.Collect()
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.ControlEventArgs) _
    Handles Me.ControlAdded
        ' Every child added to the control is wired to ValidationHandler, so focus leaving a child
        ' can run this control's Leave and validation sequence.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf Me.ValidationHandler)
    End Sub

    ''' <summary>
    ''' Does nothing while focus is still inside the control. Otherwise it raises Leave and, if
    ''' CausesValidation is set, Validating. A cancelled validation puts focus back on the active
    ''' child. If validation is not cancelled, or there is no active child, Validated is raised.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)
        If Me.ContainsFocus Then Return
        Me.OnLeave(e)
        If Me.CausesValidation Then
            Dim args As New CancelEventArgs()
            Me.OnValidating(args)
            If args.Cancel AndAlso (Me.ActiveControl IsNot Nothing) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' WithEvents makes the Model_Changed handler move to the new model whenever this field is
    ''' reassigned.
    ''' </summary>
    Private WithEvents m_Model As AttachmentsModel
    Private m_Locked As Boolean

    Public Event Changed()

    Public Event AttachmentListUpdated(ByVal Count As Integer)

    ''' <summary>
    ''' Counts grid records, not the model's list. A delete removes its record from the grid
    ''' straight away, before any refresh.
    ''' </summary>
    Public ReadOnly Property AttachmentCount() As Integer
        Get
            Return Me.AttachmentReport.Records.Count
        End Get
    End Property

    Public Property Model() As AttachmentsModel
        Get
            Return m_Model
        End Get
        Set(ByVal Value As AttachmentsModel)
            ' Value must not be Nothing, because Busy is read right away. The overlay mirrors
            ' Busy, so a model that is already refreshing keeps the buttons disabled until its
            ' Changed event arrives.
            m_Model = Value
            Me.LoadingLabel.Visible = m_Model.Busy
            UpdateSmartVaultToolbar()
            UpdateServicesUI()
            UpdateGridUI()
            UpdateWarningUI()
            UpdateUI()
        End Set
    End Property

    <ComVisibleAttribute(True), CLSCompliant(False)> _
    Public Sub RetryHandler( _
    ByVal Sender As XtremeMarkup.MarkupObject, _
    ByVal Args As XtremeMarkup.MarkupRoutedEventArgs)
        ' Retry starts a full background refresh (GridOnly False), not only a grid reload.
        RefreshNow(True, False)
    End Sub

    <ComVisibleAttribute(True), CLSCompliant(False)> _
    Public Sub OpenURLHandler( _
    ByVal Sender As XtremeMarkup.MarkupObject, _
    ByVal Args As XtremeMarkup.MarkupRoutedEventArgs)
        ' Sender.Tag holds the line that FormatMessageString turned into a hyperlink.
        ' Process.Start opens it with the shell's default handler.
        Process.Start(Sender.Tag)
    End Sub

    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            ' Changing the lock only re-evaluates editing and button state; no data is reloaded.
            m_Locked = value
            UpdateUI()
        End Set
    End Property

    ''' <summary>
    ''' Returns the first service in the model's list that is of this type, or Nothing when there is
    ''' no model or no such service.
    ''' </summary>
    Private ReadOnly Property SmartVaultService() As SmartVaultService
        Get
            If m_Model Is Nothing Then Return Nothing
            For Each AttachmentService As IAttachmentService In m_Model.Services
                If TypeOf AttachmentService Is SmartVaultService Then
                    Return CType(AttachmentService, SmartVaultService)
                End If
            Next
            Return Nothing
        End Get
    End Property

    Private Sub UpdateSmartVaultToolbar()
    End Sub

    Private Sub UpdateWarningUI()
        ' Needs a non-null model. Each warning becomes its own wrapped TextBlock, and the blocks
        ' are joined with no separator beneath the bold title and above a Retry link.
        If m_Model.Warnings.Count > 0 Then
            Dim Title As String = "Attention"
            Dim Msg As String = _
            Join(m_Model.Warnings.ToArray.Map(AddressOf FormatMessageString), "")
            AttentionLabel.Caption = _
            "<Page><ScrollViewer VerticalScrollBarVisibility=""Auto""><DockPanel>" & _
            "<Image Source=""" & 10020 & """ Margin=""4"" DockPanel.Dock=""Left"" />" & _
            "<StackPanel Margin=""4"" DockPanel.Dock=""Right"" VerticalAlignment=""Center"">" & _
            "<TextBlock FontWeight=""Bold"">" & Title & "</TextBlock>" & Msg & _
            "<TextBlock><Hyperlink Click='RetryHandler'>Retry</Hyperlink></TextBlock>" & _
            "</StackPanel></DockPanel></ScrollViewer></Page>"
            AttentionLabel.Visible = True
        Else
            AttentionLabel.Visible = False
        End If
        ' The label's visibility decides the grid height, so UpdateUI has to run after it changes.
        UpdateUI()
    End Sub

    Private Function FormatMessageString(ByVal Msg As String) As String
        Dim I As Integer
        Dim Lines As String() = Split(Msg, vbCrLf)
        For I = 0 To UBound(Lines)
            If Lines(I).StartsWith("http://") Or Lines(I).StartsWith("https://") Then
                Lines(I) = "<Hyperlink Click='OpenURLHandler' Tag='" & System.Web.HttpUtility.HtmlAttributeEncode(Lines(I)) & "'>" & Common.EscapeHTML(Lines(I), False) & "</Hyperlink>"
            Else
                Lines(I) = Common.EscapeHTML(Lines(I), False)
            End If
        Next
        Return "<TextBlock TextWrapping=""Wrap"">" & Join(Lines, "<LineBreak/>") & "</TextBlock>"
    End Function

    Private Sub UpdateUI()
        ' The grid's focused row, not its selection, decides the current attachment everywhere in
        ' this control.
        Dim SelectedAttachment As IAttachment = If(Me.AttachmentReport.FocusedRow Is Nothing, Nothing, DirectCast(Me.AttachmentReport.FocusedRow.Record.Tag, IAttachment))
        Me.AttachmentReport.AllowEdit = (Not m_Locked) AndAlso _
        (SelectedAttachment IsNot Nothing) AndAlso _
        SelectedAttachment.CanEdit
        ' True when the control is locked, there is no model, there is no location, or the
        ' location's document type is empty.
        Dim NoDocType As Boolean = Not ((Not m_Locked) AndAlso (m_Model IsNot Nothing) AndAlso _
        (m_Model.Location IsNot Nothing)) OrElse _
        m_Model.Location.DocumentType = ""
        With CommandBars(1)
            ' Attach needs a nonzero service count, a document type, a document ID from the first
            ' service, and no refresh in progress.
            .FindControl(, 61000).Enabled = ((m_Model IsNot Nothing) AndAlso (m_Model.Services.Count)) AndAlso Not (NoDocType) AndAlso _
            ((m_Model IsNot Nothing) AndAlso (m_Model.Services.Count > 0)) AndAlso m_Model.GetDocumentID(m_Model.Services.Item(0)) <> "" AndAlso Not (Me.LoadingLabel.Visible)
            .FindControl(, 10004).Enabled = (Me.AttachmentReport.FocusedRow IsNot Nothing) AndAlso Not (Me.LoadingLabel.Visible)
            .FindControl(, 10042).Enabled = (Me.AttachmentReport.FocusedRow IsNot Nothing) AndAlso Not (Me.LoadingLabel.Visible)
            ' Delete also needs a document type and CanDelete on the focused attachment.
            .FindControl(, 10010).Enabled = ((Me.AttachmentReport.FocusedRow IsNot Nothing) And Not (NoDocType)) AndAlso (SelectedAttachment?.CanDelete) AndAlso Not (Me.LoadingLabel.Visible)
            ' Refresh ignores Locked; it needs only a location with a document type and no refresh
            ' in progress.
            .FindControl(, 10005).Enabled = (m_Model IsNot Nothing) AndAlso (m_Model.Location IsNot Nothing) AndAlso m_Model.Location.DocumentType <> "" AndAlso Not (Me.LoadingLabel.Visible)
        End With
        ' The grid fills down to the warning label when that label is shown, and otherwise to the
        ' bottom of the control. The loading label then covers exactly the grid's area.
        If Me.AttentionLabel.Visible Then
            Me.AttachmentReport.Height = Me.AttentionLabel.Top - Me.AttachmentReport.Top
        Else
            Me.AttachmentReport.Height = Me.Height - Me.AttachmentReport.Top
        End If
        Me.LoadingLabel.Location = Me.AttachmentReport.Location
        Me.LoadingLabel.Size = Me.AttachmentReport.Size
    End Sub

    Private Sub UpdateServicesUI()
        ' Rebuilds the Attach dropdown from scratch. With no model it is only cleared.
        Dim AttachmentControl As CommandBarControl = Me.CommandBars(1).FindControl(, 61000)
        AttachmentControl.CommandBar.Controls.DeleteAll()
        If (m_Model IsNot Nothing) Then
            For Each AttachmentService As IAttachmentService In m_Model.Services
                ' Only services with a document ID get an entry, and all entries share ID 61001.
                ' Their 1-based position here is the Index that CommandBars_Execute maps back to a
                ' service.
                If m_Model.GetDocumentID(AttachmentService) <> "" Then
                    CommandBarUtilities.AddControlToCommandBar( _
                    AttachmentControl.CommandBar.Controls, _
                    XtremeCommandBars.XTPControlType.xtpControlButton, 61001, AttachmentService.Name, _
                    False, "", _
                    XtremeCommandBars.XTPButtonStyle.xtpButtonAutomatic, "", _
                    Nothing, 0, 0, "", Nothing)
                End If
            Next
        End If
        If AttachmentControl.CommandBar.Controls.Count > 0 Then
            ' The first listed service becomes the default, which is the entry the split button's
            ' main part triggers.
            AttachmentControl.CommandBar.Controls.Item(1).DefaultItem = True
        End If
    End Sub

    ''' <summary>
    ''' Needs a non-null model. Each record's Tag holds its IAttachment, which every other handler
    ''' reads back with DirectCast. Items are added in ReportColumns order.
    ''' </summary>
    Private Sub UpdateGridUI()
        Me.AttachmentReport.Records.DeleteAll()
        For Each Attachment As IAttachment In m_Model.Attachments
            Dim Record1 As ReportRecord = Me.AttachmentReport.Records.Add()
            Record1.Tag = Attachment
            Dim Item1 As ReportRecordItem
            Item1 = Record1.AddItem(Attachment.CreationDate)
            Item1 = Record1.AddItem(Attachment.Filename)
            Item1 = Record1.AddItem(Attachment.Description)
            Item1 = Record1.AddItem(Attachment.AttachmentService.Name)
        Next
        Me.AttachmentReport.Populate()
        UpdateUI()
        ' Listeners get the model's count, which equals the record count just built.
        RaiseEvent AttachmentListUpdated(m_Model.Attachments.Count)
    End Sub

    Private Sub RefreshNow( _
    ByVal InBackground As Boolean, ByVal GridOnly As Boolean)
        ' Does nothing without a model.
        If m_Model Is Nothing Then Exit Sub
        ' AppStarting signals that a background refresh is running; WaitCursor is used for a
        ' blocking one.
        Me.Cursor = If(InBackground, Cursors.AppStarting, Cursors.WaitCursor)
        ' The overlay disables the buttons through UpdateUI. Only ModelChangedMethod hides it
        ' again, so the buttons stay disabled until the model raises Changed.
        Me.LoadingLabel.Visible = True
        UpdateUI()
        If InBackground Then
            If GridOnly Then
                m_Model.RefreshAttachmentsBG()
            Else
                m_Model.RefreshServicesBG()
            End If
        Else
            If GridOnly Then
                m_Model.RefreshAttachments()
            Else
                m_Model.RefreshServices()
            End If
        End If
    End Sub

    Private Sub CommandBars_Execute(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBars.Execute
        ' Ignores disabled controls, so a shortcut key cannot trigger a command that UpdateUI has
        ' turned off.
        If e.control Is Nothing OrElse Not e.control.Enabled Then Exit Sub
        Dim SelectedAttachment As IAttachment = Me.SelectedAttachment
        Select Case e.control.Id
            Case 61000, 61001
                Dim Service As IAttachmentService = Nothing
                ' Index is the clicked control's 1-based position among the services that have a
                ' document ID, as listed by UpdateServicesUI. Outside that range Service stays
                ' Nothing, and OpenAttachmentWindow then uses the first service.
                Dim Position As Integer = 0
                For Each Candidate As IAttachmentService In m_Model.Services
                    If m_Model.GetDocumentID(Candidate) <> "" Then
                        Position += 1
                        If Position = e.control.Index Then
                            Service = Candidate
                            Exit For
                        End If
                    End If
                Next
                OpenAttachmentWindow(Service)
            Case 10004 ' Open
                If SelectedAttachment IsNot Nothing Then
                    SelectedAttachment.Open()
                End If
            ' Downloads a copy; the save dialog starts with the attachment's own file name.
            Case 10042 ' Save As..
                If SelectedAttachment IsNot Nothing Then
                    Dim Dialog As New SaveFileDialog()
                    Dialog.Title = "Save As..."
                    Dialog.Filter = "All files (*.*)|*.*"
                    Dialog.FileName = SelectedAttachment.Filename
                    If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                        SelectedAttachment.SaveAs(Dialog.FileName)
                    End If
                End If
            Case 10010 ' Delete
                If SelectedAttachment IsNot Nothing Then
                    ' The No button is the default answer.
                    If MsgBox("Delete attachment '" & SelectedAttachment.Filename & "'?", vbQuestion Or vbYesNo Or vbDefaultButton2, "Acctivate") = vbYes Then
                        SelectedAttachment.Delete()
                        ' The focused record is removed from the grid directly instead of being
                        ' reloaded from the model.
                        Me.AttachmentReport.Records.RemoveAt(Me.AttachmentReport.FocusedRow.Record.Index)
                        Me.AttachmentReport.Populate()
                    End If
                End If
            Case 10005 ' Refresh
                ' A grid-only refresh runs in the background.
                RefreshNow(True, True)
        End Select
    End Sub

    Private ReadOnly Property SelectedAttachment() As IAttachment
        Get
            If Me.AttachmentReport.FocusedRow IsNot Nothing Then
                Return DirectCast(Me.AttachmentReport.FocusedRow.Record.Tag, IAttachment)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Public overload for COM hosts; passing Nothing makes the private overload use the first
    ''' service.
    ''' </summary>
    Public Sub OpenAttachmentWindow()
        OpenAttachmentWindow(Nothing)
    End Sub

    Private Sub OpenAttachmentWindow(ByVal Service As IAttachmentService)
        ' Falls back to the first service. Nothing happens if there are no services or the chosen
        ' service has no document ID.
        If Service Is Nothing AndAlso m_Model.Services.Count > 0 Then
            Service = m_Model.Services(0)
        End If

        Dim NewAttachment As IAttachment = SelectedAttachment

        If Service IsNot Nothing Then
            Dim iNum As String = m_Model.GetDocumentID(Service)
            If iNum <> "" Then
                ' Services that have their own upload window show it. All others get a plain file
                ' dialog here.
                If TypeOf Service Is IAttachmentServiceUploadWindow Then
                    DirectCast(Service, IAttachmentServiceUploadWindow).DisplayUploadWindow(m_Model.Location.DocumentType, iNum, m_Model.Location.DocumentName, m_Model.Location.DocumentNumber)
                Else
                    Dim Dialog As New OpenFileDialog()
                    Dialog.Title = "Attach..."
                    Dialog.Filter = "All files (*.*)|*.*"
                    If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The new attachment gets the chosen path, its base name as both Filename
                        ' and Description, and is then uploaded.
                        NewAttachment = Service.NewAttachment(m_Model.Location.DocumentType, iNum)
                        NewAttachment.Filepath = Dialog.FileName
                        NewAttachment.Filename = Common.Basename(NewAttachment.Filepath)
                        NewAttachment.Description = NewAttachment.Filename
                        Service.UploadAttachment(NewAttachment)
                    End If
                End If
                ' Runs even when the dialog was cancelled or the service window handled the upload
                ' itself.
                RefreshNow(True, True)
            End If
        End If
    End Sub

    Private Sub AttachmentReport_RowDblClick(ByVal sender As Object, ByVal e As AxXtremeReportControl._DReportControlEvents_RowDblClickEvent) Handles AttachmentReport.RowDblClick
        If Me.AttachmentReport.FocusedRow IsNot Nothing Then
            DirectCast(Me.AttachmentReport.FocusedRow.Record.Tag, IAttachment).Open()
        End If
    End Sub

    ''' <summary>
    ''' Starts the program minimised. Returns -1 if Process.Start returns Nothing, or if the process
    ''' is still running; otherwise it returns the exit code. For example, with WaitForExit False a
    ''' program that is still running gives -1.
    ''' </summary>
    Friend Shared Function RunProgram(ByVal Exe As String, ByVal Arguments As String, ByVal WaitForExit As Boolean) As Integer
        Dim StartInfo As New ProcessStartInfo()
        StartInfo.FileName = Exe
        StartInfo.Arguments = Arguments
        StartInfo.WindowStyle = ProcessWindowStyle.Minimized
        Dim ProcessHandle As Process = Process.Start(StartInfo)
        If ProcessHandle Is Nothing Then
            Return -1
        End If
        Dim ProcessID As Integer = ProcessHandle.Id()
        If WaitForExit Then
            ProcessHandle.WaitForExit()
        End If
        If ProcessHandle.HasExited Then
            Return ProcessHandle.ExitCode
        Else
            Return -1
        End If
    End Function

    Private Sub AttachmentReport_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachmentReport.SelectionChanged
        ' Moving the focused row changes editing and the row-based buttons, so the whole state is
        ' recomputed.
        UpdateUI()
    End Sub

    ''' <summary>
    ''' The new value is written to the attachment and uploaded immediately. Any exception is shown,
    ''' and the edit is cancelled so the cell keeps its old text.
    ''' </summary>
    Private Sub AttachmentReport_ValueChanging(ByVal sender As Object, ByVal e As AxXtremeReportControl._DReportControlEvents_ValueChangingEvent) Handles AttachmentReport.ValueChanging
        Try
            If Me.AttachmentReport.FocusedRow Is Nothing Then Exit Sub
            Dim Attachment As IAttachment = DirectCast(Me.AttachmentReport.FocusedRow.Record.Tag, IAttachment)
            Select Case e.column.Index
                Case ReportColumns.ColDescription
                    Attachment.Description = CStr(e.newValue)
                Case ReportColumns.ColFilename
                    Attachment.Filename = CStr(e.newValue)
            End Select
            Attachment.Upload()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Acctivate")
            e.cancel = True
        End Try
    End Sub

#Region "File Drag and Drop"

    Private Sub Attachments_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Each dropped file is sent to the first service. A file is skipped when there is no
        ' service, no document type or no document ID. Unlike Attach, no Filename or Description
        ' is set here.
        If TypeOf e.Data Is DataObject Then
            Dim DropList As Specialized.StringCollection = CType(e.Data, DataObject).GetFileDropList
            Dim DropEnumerator As Specialized.StringEnumerator = DropList.GetEnumerator
            Do While DropEnumerator.MoveNext
                Dim Filename As String = DropEnumerator.Current
                If m_Model.Services.Count > 0 Then
                    Dim NewAttachment As IAttachment
                    Dim DocNum As String = m_Model.GetDocumentID(m_Model.Services(0))
                    If m_Model.Location.DocumentType <> "" AndAlso DocNum <> "" Then
                        NewAttachment = m_Model.Services(0).NewAttachment(m_Model.Location.DocumentType, DocNum)
                        NewAttachment.Filepath = Filename
                        NewAttachment.Upload()
                    End If
                End If
            Loop
            ' One background grid refresh runs after all files, even if none was uploaded.
            RefreshNow(True, True)
        End If
    End Sub

    Private Sub Attachments_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Offers Link only when the control is unlocked, the first service has a document ID and
        ' the drag carries files. Otherwise the effect stays at its default, so the drop is
        ' refused. A model is assumed to exist.
        If Not m_Locked AndAlso
        m_Model.Services.Count > 0 AndAlso m_Model.GetDocumentID(m_Model.Services(0)) <> "" AndAlso
        TypeOf e.Data Is DataObject AndAlso
        CType(e.Data, DataObject).GetFileDropList.Count > 0 Then
            e.Effect = DragDropEffects.Link
        End If
    End Sub

    Private Sub Attachments_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
    End Sub

    Private Sub Attachments_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
    End Sub

#End Region

    ''' <summary>
    ''' Has the same signature as the model's Changed event, so the arguments can be marshalled
    ''' unchanged through Invoke.
    ''' </summary>
    Private Delegate Sub ModelChangedDelegate( _
    ByVal ServiceListRefreshed As Boolean, _
    ByVal WarningListRefreshed As Boolean, _
    ByVal AttachmentListRefreshed As Boolean)

    Private Sub ModelChangedMethod( _
    ByVal ServiceListRefreshed As Boolean, _
    ByVal WarningListRefreshed As Boolean, _
    ByVal AttachmentListRefreshed As Boolean)
        ' Rebuilds the toolbar, dropdown, grid and warnings whatever the three flags say.
        Try
            UpdateSmartVaultToolbar()
            UpdateServicesUI()
            UpdateGridUI()
            UpdateWarningUI()
        Finally
            Me.Cursor = Cursors.Default
            Me.LoadingLabel.Visible = False
            UpdateUI()
            RaiseEvent Changed()
        End Try
    End Sub

    Private Sub Model_Changed( _
    ByVal ServiceListRefreshed As Boolean, _
    ByVal WarningListRefreshed As Boolean, _
    ByVal AttachmentListRefreshed As Boolean) _
    Handles m_Model.Changed
        ' Invoke runs the update on the thread that owns the handle, whichever thread raised the
        ' event, and waits for it to finish. Without a handle the event is dropped. Exceptions
        ' from the marshalled update are swallowed here.
        If Me.IsHandleCreated Then
            Try
                Me.Invoke(New ModelChangedDelegate( _
                          AddressOf ModelChangedMethod), _
                          ServiceListRefreshed, WarningListRefreshed, AttachmentListRefreshed)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
End Namespace
