' A grid settings panel, exposed to COM as an ActiveX control, that edits a per-country table of
' address validation methods. The constructor binds the grid to an empty validation table and
' attaches a combo editor to the Method column. GetConfigInfo fills the combo's choices, loads the
' stored table through a session and rebinds the grid to it. SaveConfigInfo commits any pending
' edit and writes that same table back, so User must be set first and GetConfigInfo must run
' before saving. The remaining members pass click, focus, color and validation behaviour through
' to the COM host.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Controls
Imports ACCTivateApp.ACCTivateAppInterfaces
Namespace ACCTivateApp.ACCTivate
<ComClass(ConfigAddressPanel.ClassId, ConfigAddressPanel.InterfaceId, ConfigAddressPanel.EventsId)>
Partial Public Class ConfigAddressPanel

    ''' <summary>
    ''' These three GUIDs identify the class, its interface and its event interface to COM through
    ''' the ComClass attribute, so changing them breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "9B3632AA-DE96-44E1-A0B2-406921A11F09"
    Public Const InterfaceId As String = "F8A219FB-A235-4889-9C30-CC1726057472"
    Public Const EventsId As String = "81695BB1-A3F5-4F84-8708-7FE650384E6A"

    Public Event Click()
    Public Event DblClick()
    ''' <summary>
    ''' One combo editor is shared by every cell of the Method column, and its items are rebuilt on
    ''' each GetConfigInfo call.
    ''' </summary>
    Private Methods As DevExpress.XtraEditors.Repository.RepositoryItemComboBox

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.Runtime.InteropServices.ComRegisterFunction()>
    Private Shared Sub Register(t As Type)
        ' Runs when the assembly is registered for COM and hands the type to ComRegistration for
        ' control registration.
        ComRegistration.RegisterControl(t)
    End Sub
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.Runtime.InteropServices.ComUnregisterFunction()>
    Private Shared Sub Unregister(t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
    Private Sub InteropUserControl_Click(sender As System.Object, e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub InteropUserControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub


    Public Overloads Property Visible() As Boolean
        Get
            Visible = MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
    Public Overloads Property Enabled() As Boolean
        Get
            Enabled = MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM callers work with integer OLE colors, so both accessors convert to and from the .NET
    ''' Color of the base control.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer
        Get
            ForegroundColor = ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor((value))
        End Set
    End Property
    Public Overloads Property BackgroundColor() As Integer
        Get
            BackgroundColor = ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor((value))
        End Set
    End Property
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            BackgroundImage = Nothing
        End Get
        Set(value As System.Drawing.Image)
            ' Any non-null image is refused with a message, and the base image is always cleared,
            ' so the getter's Nothing stays accurate.
            If Not value Is Nothing Then MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information, Common.ProductName)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Sub Resize()
        Refresh()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Raising Enter here lets the host see focus arrive, because a control embedded through
        ' COM may not get it raised otherwise.
        If m.Msg = 7 Then ' WM_SETFOCUS
            Me.OnEnter(New System.EventArgs())
        ElseIf (m.Msg = &H210) AndAlso ((m.WParam.ToInt32 = &H201) OrElse (m.WParam.ToInt32 = &H204)) Then ' WM_PARENTNOTIFY with WM_LBUTTONDOWN or WM_RBUTTONDOWN
            ' A mouse click on a child while the panel lacks focus is also treated as entering the
            ' panel.
            If Not Me.ContainsFocus Then Me.OnEnter(New System.EventArgs())
        ElseIf (m.Msg = &H2) AndAlso (IsDisposed = False) AndAlso (Disposing = False) Then
            MyBase.Dispose()
            GC.Collect()
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(sender As System.Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        'Hookup the controls validation code to the parent usercontrols validation code, so when fired upon it handles validation of this encompassing user control
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' Each child control is wired to this handler, so Leave, Validating and Validated are raised
    ''' only once focus has left the whole panel.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Moving focus between children inside the panel keeps ContainsFocus true, so no leave or
        ' validation fires.
        If Me.ContainsFocus Then
            Exit Sub
        End If
        Me.OnLeave(e)
        If Me.CausesValidation Then
            Dim cancelEvnt As New System.ComponentModel.CancelEventArgs()
            Me.OnValidating(cancelEvnt)
            ' A cancelled validation sends focus back to the active child and skips Validated.
            If cancelEvnt.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        Try
            InitializeComponent()
            Methods = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
            Methods.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            ' Binding an empty table first lets PopulateColumns create the Country and Method
            ' columns that the next lines look up by name.
            CountryGrid.DataSource = AddressBase.NewAddressValidationTable()
            CountryView.PopulateColumns()
            CountryView.Columns("Country").ToolTip = "Enter * to match any value."
            CountryGrid.RepositoryItems.Add(Methods)
            CountryView.Columns("Method").ColumnEdit = Methods
            ' Errors are logged and then rethrown, so a failed construction still fails for the
            ' caller.
            OnCreateControl()
        Catch ex As Exception
            ErrorLog.MsgLog("ConfigAddressPanel.New", ex, "")
            Throw
        End Try
    End Sub
    Private m_User As User
    Public Property User() As User
        Get
            Return m_User
        End Get
        Set(value As User)
            m_User = value
        End Set
    End Property

    Private Table As DataTable
    ''' <summary>
    ''' CountryView_KeyDown also checks AllowDeleteRows, so locking disables the Delete key as well
    ''' as editing and adding.
    ''' </summary>
    Public Sub LockEntry()
        CountryView.OptionsBehavior.Editable = False
        CountryView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
        CountryView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False
        CountryView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None
    End Sub

    Public Sub UnlockEntry()
        CountryView.OptionsBehavior.Editable = True
        CountryView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.True
        CountryView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.True
        CountryView.OptionsView.NewItemRowPosition = NewItemRowPosition.Bottom
    End Sub

    Public Sub GetConfigInfo()
        Using srs = Me.User.OpenSession(15)
            Me.BackColor = AcctivateColors.Control()
            Methods.Items.Clear()
            ' The blank item means no method, and Avalara is offered only when that license option
            ' is authorized.
            Methods.Items.Add("")
            If Me.User.Application.IsAuthorized(LicenseOption.Avalara) Then Methods.Items.Add("Avalara")
            Table = AddressBase.LoadAddressValidationTable(srs)
            For Each r As DataRow In Table.Rows
                ' A stored method not on the list is blanked; for example, a row holding Avalara
                ' on an unauthorized install becomes an empty string, and a later save writes that
                ' blank back.
                If Methods.Items.Contains(r("Method")) = False Then
                    r("Method") = ""
                End If
            Next
            Me.CountryGrid.DataSource = Table
        End Using
    End Sub

    Public Sub SaveConfigInfo()
        Using srs = Me.User.OpenSession(15)
            ' CloseEditor pushes the open cell's value into the row before committing it. If the
            ' commit fails, the row edit is cancelled so the save continues with the last valid
            ' data.
            CountryView.CloseEditor()
            If Not CountryView.UpdateCurrentRow Then CountryView.CancelUpdateCurrentRow()
            ' Table is assigned only in GetConfigInfo, so that method must have run before this
            ' call.
            AddressBase.SaveAddressValidationTable(srs, Table)
        End Using
    End Sub

    Private Sub CountryView_KeyDown(sender As Object, e As KeyEventArgs) Handles CountryView.KeyDown
        ' Delete removes the focused row only when deletion is allowed and the user answers Yes.
        If e.KeyCode = Keys.Delete AndAlso CountryView.OptionsBehavior.AllowDeleteRows <> DevExpress.Utils.DefaultBoolean.False Then
            If MessageBox.Show("Delete row?", "Confirmation", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            Dim v As GridView = CType(sender, GridView)
            v.DeleteRow(v.FocusedRowHandle)
        End If
    End Sub
End Class
End Namespace
