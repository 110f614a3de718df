Option Strict Off
Option Explicit On
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Namespace ACCTivateApp.ACCTivate
<ComClass(PermissionGridControl.ClassId, PermissionGridControl.InterfaceId, PermissionGridControl.EventsId)> _
Public Class PermissionGridControl
	Inherits UserControl

#Region "Our Properties"
    Private WithEvents View As OurGridView

    ' Our local copy of the user details
    Private Users As DataTable

    ' Our local copy of the query's permissions
    Private Permissions As DataTable

    ' Our special editor for the CanModify column. Special because it changes CanView when it's clicked on.
    Private WithEvents CanViewEditor As DevExpress.XtraEditors.Repository.RepositoryItem
    Private WithEvents CanModifyEditor As DevExpress.XtraEditors.Repository.RepositoryItem

    ' The query we are working on
    Dim m_Query As ACCTivateApp.ACCTivate.Documents.AdhocQuery

    ' The work permissions of the user assigned to the work window
    Dim m_User As User

#End Region

#Region "COM Registration"
    ''' <summary>
    ''' COM clients find the control by these GUIDs. Changing any of them breaks existing
    ''' registrations in legacy hosts.
    ''' </summary>
    Public Const ClassId As String = "7036db41-66a5-4e9a-b275-67aea488b5d3"
    Public Const InterfaceId As String = "0bbc4fdf-1fb8-4416-ac5a-e0dcbd76060f"
    Public Const EventsId As String = "bebbbb48-a191-4811-89b1-e769660af829"
#End Region

#Region "Register and Unregister methods"
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As System.Type)
        ' This runs during COM registration of the assembly and adds the registry entries ActiveX
        ' hosts need.
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As System.Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles  MyBase.Click
        ' The .NET click is passed on as the COM-facing Click event.
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles  MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

#Region "Passthrough properties and methods"

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Public Property ForegroundColor() As Integer
        Get
            ' COM hosts pass colors as OLE_COLOR integers, so these values are converted to and
            ' from System.Drawing.Color.
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property


    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overloads Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' The getter always returns Nothing, and any image assigned is refused and cleared.
            Return Nothing
        End Get
        Set(value As System.Drawing.Image)
            If Not (value Is Nothing) Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        ' Since VB6 considers an UserControl to have focus when any of its child controls have focus, but
        ' .NET does not, we need to deal with propagating focus down to children in .NET to emulate that behavior.
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.

        Try

            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call
            View = New OurGridView(PermissionGrid)
            With View
                .OptionsCustomization.AllowGroup = False
                .OptionsCustomization.AllowQuickHideColumns = False
                .OptionsCustomization.AllowColumnMoving = False
                ' The grid stays read-only until the host clears Locked.
                .OptionsBehavior.Editable = False
                .OptionsView.ShowGroupPanel = False
                .OptionsMenu.EnableColumnMenu = False
                .OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.True
                .OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
                .OptionsView.ShowIndicator = False
                .OptionsCustomization.AllowFilter = False
            End With
            PermissionGrid.MainView = View
            ' lkpUsers is used only as the editor of the hidden GUIDAccess column, so it is not
            ' added to RepositoryItems.
            Dim lkpUsers As New RepositoryItemLookUpEdit
            Dim lkpUsersDV As DataView

            ' Set up our list of users. Yes, it is largely a duplicate of the list
            ' in tbAccess, but we'll keep it here in order to control the order of
            ' the entries.
            Users = New DataTable
            Users.Columns.Add("GUIDAccess", GetType(Guid))
            Users.Columns.Add("ID", GetType(String))
            Users.Columns.Add("Name", GetType(String))

            ' Set up the lookup control so we just see the user's Name and we get everything sorted.
            lkpUsersDV = New DataView(Users, "", "Name", DataViewRowState.CurrentRows)
            lkpUsers.DataSource = lkpUsersDV
            lkpUsers.PopulateColumns()
            lkpUsers.ValueMember = "GUIDAccess"
            lkpUsers.DisplayMember = "Name"
            lkpUsers.Columns("GUIDAccess").Visible = False
            lkpUsers.Columns("ID").Visible = False
            lkpUsers.PopupWidth = 50
            lkpUsers.ShowFooter = False
            lkpUsers.ShowHeader = False
            lkpUsers.PopupFormMinSize = New System.Drawing.Size(50, 50)
            lkpUsers.NullText = ""

            ' Now that our users lookup data is bound we'll set up our permission list.
            Permissions = New DataTable
            Permissions.Columns.Add("GUIDAccess", GetType(Guid))
            Permissions.Columns.Add("Name", GetType(String))
            Permissions.Columns.Add("Option", GetType(String))
            Permissions.Columns.Add("CanView", GetType(Boolean))
            Permissions.Columns.Add("CanMaintain", GetType(Boolean))

            ' Set up the lookup control so we just see the user's Description and we get everything sorted.
            Dim lkpUserPermissions As New RepositoryItemLookUpEdit
            Dim tbPermissions As New DataTable
            Dim tbPermissionsRow As DataRow
            tbPermissions.Columns.Add("ID", GetType(String))
            tbPermissions.Columns.Add("Description", GetType(String))

            tbPermissionsRow = tbPermissions.NewRow
            ' These IDs are the same Y, M and N codes that LoadQueryUI reads and
            ' View_CellValueChanged writes.
            tbPermissionsRow("ID") = "Y"
            tbPermissionsRow("Description") = "View Only"
            tbPermissions.Rows.Add(tbPermissionsRow)

            tbPermissionsRow = tbPermissions.NewRow
            tbPermissionsRow("ID") = "M"
            tbPermissionsRow("Description") = "Maintain"
            tbPermissions.Rows.Add(tbPermissionsRow)

            tbPermissionsRow = tbPermissions.NewRow
            tbPermissionsRow("ID") = "N"
            tbPermissionsRow("Description") = "Not Allowed"
            tbPermissions.Rows.Add(tbPermissionsRow)

            lkpUserPermissions.DisplayMember = "Description"
            lkpUserPermissions.ValueMember = "ID"
            lkpUserPermissions.DataSource = tbPermissions
            lkpUserPermissions.PopulateColumns()
            lkpUserPermissions.Columns("ID").Visible = False
            lkpUserPermissions.Columns("Description").Width = 100
            lkpUserPermissions.ShowFooter = False
            lkpUserPermissions.ShowHeader = False
            lkpUserPermissions.PopupFormMinSize = New System.Drawing.Size(50, 50)
            lkpUserPermissions.PopupWidth = 50
            lkpUserPermissions.NullText = ""
            PermissionGrid.RepositoryItems.Add(lkpUserPermissions)
            ' The grid shows its rows ordered by user name, whatever order the users were loaded
            ' in.
            Dim PermissionsDV As New DataView(Permissions, "", "Name", DataViewRowState.CurrentRows)

            ' Setup our grid so it uses the proper look-up controls.
            PermissionGrid.DataSource = PermissionsDV
            View.PopulateColumns()
            View.AutoFormatColumns(Permissions)
            With View.Columns("Name")
                .Visible = True
                .OptionsColumn.AllowEdit = False
            End With
            With View.Columns("CanView")
                .Caption = "View"
                .Width = 50
            End With
            ' The check box editors are kept in fields so their EditValueChanged events can post
            ' each click straight away.
            Me.CanViewEditor = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            PermissionGrid.RepositoryItems.Add(Me.CanViewEditor)
            View.Columns("CanView").ColumnEdit = Me.CanViewEditor
            With View.Columns("CanMaintain")
                .Caption = "Maintain"
                .Width = 50
            End With
            Me.CanModifyEditor = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            PermissionGrid.RepositoryItems.Add(Me.CanModifyEditor)
            View.Columns("CanMaintain").ColumnEdit = Me.CanModifyEditor

            ' GUIDAccess stays as a hidden, read-only key. UpdateUI and SaveQueryUI read it from
            ' each row.
            With View.Columns("GUIDAccess")
                .Visible = False
                .Caption = "Name"
                .ColumnEdit = lkpUsers
                .OptionsColumn.AllowEdit = False
            End With

            ' The Option column is hidden. Users change it only through the two check boxes, which
            ' set it in View_CellValueChanged.
            With View.Columns("Option")
                .ColumnEdit = lkpUserPermissions
                .Width = 85
                .Visible = False
            End With

            OnCreateControl()

        Catch ex As Exception
            ErrorLog.MsgLog("PermissionGridControl.New", ex, "")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Call this before setting Query. LoadQueryUI builds its rows only from the users loaded here.
    ''' </summary>
    Public Sub Start(ByVal User As User)
        Dim tb As DataTable

        ' Save off this information for later.
        m_User = User

        ' Snag the full list of Users
        Using cn As ACCTivate.Session = User.OpenSession(15)
            ' Only users whose Active flag is nonzero are listed, so inactive users never appear
            ' in the grid.
            tb = cn.Connections.ReturnDataTable("SELECT * FROM tbAccess WHERE Active <> 0", "Users", False)
        End Using

        ' Now, copy that into our copy for populating the lookup table.
        Users.Rows.Clear()
        For Each dr As DataRow In tb.Rows
            ' ImportRow keeps only the columns that Users defines, so any extra tbAccess columns
            ' are dropped.
            Users.ImportRow(dr)
        Next

    End Sub

    Public Property Query As ACCTivate.Documents.AdhocQuery
        Get
            Return m_Query
        End Get
        Set(value As ACCTivate.Documents.AdhocQuery)
            ' Assigning a query rebuilds the grid at once from Users. Set it only after Start.
            m_Query = value
            LoadQueryUI()
        End Set
    End Property

    ''' <summary>
    ''' Locked is the inverse of the view's Editable flag. Because the constructor sets Editable to
    ''' False, the grid starts locked until the host sets Locked to False.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return Not View.OptionsBehavior.Editable
        End Get
        Set(value As Boolean)
            View.OptionsBehavior.Editable = Not value
        End Set
    End Property

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Fire the Enter event on WM_SETFOCUS message
        ' Required because ActiveX (.OCX) controls do not fire the
        ' GotFocus/Enter event when the .ctrl is docked and clicked with a mouse.
        ' (see http://support.microsoft.com/?kbid=824078)

        ' Further, we will also fire the event in response to WM_LBUTTONDOWN,
        ' but only if the .ctrl doesn't already contain the focus.
        ' Once again, this is emulating correct ActiveX behavior.
        If m.Msg = &H7 Then
            OnEnter(New EventArgs())
        ElseIf m.Msg = &H210 AndAlso (m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204) Then
            ' A mouse click inside a child that already holds focus raises no second Enter event.
            ' Both the left and the right button are handled.
            If Not ContainsFocus Then
                OnEnter(New EventArgs())
            End If
        ElseIf m.Msg = &H2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            ' If control is currently being disposed, skip the WM_DESTROY message
            ' Skipping this message can sometimes prevent the VB6 app from hanging if it should hang
            ' on closing.  Often times this message gets processed so late (after the form/control
            ' has been disposed) that it still triggers the chain of "Destroy" messages in .NET:
            '       FORM.WndProc -> CONTROL.OnHandleDestroyed -> CONTROL.DestroyHandle -> CONTROL.WmDestroy()
            ' This sometimes causes problems if the .NET control has assigned its own handles (where those handles 
            ' are immediately freed because .DestroyHandle is also called while disposing the control), leading
            ' to a funny crash.  This problem has been reported by others.
            Me.Dispose()
        End If

        ' The base handler always runs, including for WM_DESTROY after Dispose has been called
        ' above.
        MyBase.WndProc(m)
    End Sub

    '----------------------------------------------
    ' Gets called whenever a sub-control is added to this control.
    ' Wires up the Click/DblClick/etc. helper validation-emulation handler (see comments below for details).
    '-----------------------------------------------
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Because .NET only properly honors returning focus to ActiveX/VB6 container when .NET UserControl is its topmost
        ' .NET container, we manually wire up any added sub-controls to emulate container behavior when their GotFocus/LostFocus events fire
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    '---------------------------------
    ' Emulate .NET Validation Events on ActiveX Container This control.  (This only
    ' gets called on sub-controls if they are native .NET and we have a handler for
    ' their GotFocus/LostFocus events.)
    '
    ' Note: Complete validation-focus emulation would require a full focus manager
    ' watching both .NET and ActiveX focus events, comparing before/after states, and
    ' then firing the validation events as appropriate including the ability to
    ' cancel the focus change at various points in the focus change process based on the
    ' validation results.
    '
    ' The handler below provides most of the emulation necessary to allow the .NET
    ' sub-control's native validation to affect the container's focus.  It is not perfect
    ' and certain return focus scenarios will not work, but it should work correctly in
    ' most common cases.
    '-----------------------------------
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Sub-control got focus -- no need validate
        If (ContainsFocus) Then
            Return
        End If

        ' ElseIf: Sub-control lost focus -> trigger Leave/Validating/Validated events if container also lost focus
        ' ----------
        ' Handle control's .NET Leave event
        OnLeave(e)

        Dim args As System.ComponentModel.CancelEventArgs

        ' Handle control's .NET Validating/Validated events if relevant
        ' Note: If CausesValidation is true, then this container control
        ' will also propagate a Validate() call from the form down to all
        ' sub controls.
        If (CausesValidation) Then
            ' Fire .NET Validating event and check for cancel result
            ' Now, native .NET semantics are such that the container itself cannot initiate
            ' the Cancel -- the sub-control that initiated the focus change must cancel it.
            ' HOWEVER, the initiating control can set a flag or some state that its parent
            ' can interrogate in this Validation event to see if validation of the initiating
            ' control failed or not.  So for container .ctrls, Cancels sort of flow up from
            ' a sub-control to the parent container .ctrl if that's how a developer wishes to
            ' implement them.  This call corresponds cleanly with the ActiveX spec on Validating
            ' cancels which flows from sub-control that initiated focus-change to the containing
            ' form that gets the Validating event.
            '
            args = New System.ComponentModel.CancelEventArgs()
            ' A Validating handler can cancel. Focus then goes back to the active child, and
            ' Validated is not raised.
            OnValidating(args)
            ' If a cancel occurred during the Validating event, return control to
            ' the previous control in the container which originally had the focus before
            ' the sub-control and the parent .ctrl's focus-change attempt.
            If (args.Cancel AndAlso ActiveControl IsNot Nothing) Then
                ActiveControl.Focus()
            Else

                ' Otherwise, fire .NET Validated event.
                OnValidated(e)
            End If
        End If
    End Sub


    ' =============================================
    ' Here is where the custom-code begins
    '
    ' =============================================

    Friend Sub LoadQueryUI()

        ' First, take all of our users and set their Option to N. 
        Permissions.Rows.Clear()

        ' Every active user starts at "N", so users with no saved entry show as not allowed. Rows
        ' are rebuilt from Users each time, so any unsaved grid edits are lost.
        For Each dbrUsers As DataRow In Users.Rows
            Dim dbrTarget As DataRow = Permissions.NewRow
            dbrTarget.Item("GUIDAccess") = dbrUsers.Item("GUIDAccess")
            dbrTarget.Item("Name") = dbrUsers.Item("Name")
            dbrTarget.Item("Option") = "N"
            Permissions.Rows.Add(dbrTarget)
        Next

        ' Now, load it up with the existing permission data
        ' Create a dataview so we can find things easily.
        Dim dv As New DataView(Permissions, "", "GUIDAccess", DataViewRowState.CurrentRows)
        Dim r As Integer
        ' Users must already be filled by Start, and Query must not be Nothing, before this runs.
        For Each dbrSource As DataRow In m_Query.Permissions.Rows
            ' Find relies on the view above being sorted on GUIDAccess. Saved entries for users
            ' not in the active list return -1 and are skipped. They are never shown, and
            ' SaveQueryUI never passes them back from here.
            r = dv.Find(dbrSource.Item("GUIDAccess"))
            If r >= 0 Then
                dv.Item(r).Item("Option") = dbrSource.Item("Option")
            End If
        Next

        ' Set both View and Maintain properly
        For Each dbr As DataRow In Me.Permissions.Rows
            If dbr.Item("Option") = "Y" Then
                ' An Option of "Y" grants view only and "M" grants view plus maintain. Any other
                ' code, including the default "N", clears both boxes, so an unknown code in a
                ' saved query shows as no access.
                dbr.Item("CanView") = True
                dbr.Item("CanMaintain") = False
            ElseIf dbr.Item("Option") = "M" Then
                dbr.Item("CanView") = True
                dbr.Item("CanMaintain") = True
            Else
                dbr.Item("CanView") = False
                dbr.Item("CanMaintain") = False
            End If
        Next

    End Sub

    Friend Sub SaveQueryUI()

        ' Every displayed row is written, including "N" rows. Users left unchecked therefore get
        ' an explicit "N" rather than being left out.
        For Each dbrGridRow As DataRow In Me.Permissions.Rows
            ' Save the UI to the Query object
            m_Query.SetPermission(dbrGridRow.Item("GUIDAccess"), dbrGridRow.Item("Option"))
        Next

    End Sub

    Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles View.CellValueChanged
        ' Treat the two options differently
        If e.RowHandle >= 0 Then
            Dim dbr As DataRow
            dbr = View.GetDataRow(e.RowHandle)

            If e.Column.FieldName = "CanMaintain" Then
                ' Maintain implies view. Checking Maintain on a row without View turns View on as
                ' well.
                If e.Value And (Not dbr.Item("CanView")) Then
                    dbr.Item("CanView") = True
                End If

            ElseIf e.Column.FieldName = "CanView" Then
                ' Clearing View also clears Maintain, so a row can never hold Maintain without
                ' View.
                If (Not e.Value) And dbr.Item("CanMaintain") Then
                    dbr.Item("CanMaintain") = False
                End If

            End If

            ' Then set the Option value appropriately.
            dbr.Item("Option") = If(dbr.Item("CanView") And dbr.Item("CanMaintain"), "M", If(dbr.Item("CanView"), "Y", "N"))
        End If

        ' Deal with the no-edit status for ourselves
        UpdateUI()
    End Sub

    Private Sub View_CellValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles View.CellValueChanging
        Beep()
    End Sub

    Private Sub View_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles View.FocusedRowChanged
        UpdateUI()
    End Sub

    Private Sub UpdateUI()

        ' Change to editable = False for the row with our name on it!
        ' Use Grid.FocusedRowHandle to query the DB.
        ' Added handling for Name = Empty (Indicating (Add User) is selected)
        ' Also modified the Not m_User.ID into a check of the GUID ID

        If View.FocusedRowHandle >= 0 Then
            ' The row of the user passed to Start is never editable, so that user cannot change
            ' their own rights here. A row with a null GUIDAccess is not editable either. Start
            ' must run before any row gets focus, because m_User is read here.
            View.Columns("Option").OptionsColumn.AllowEdit = Not IsDBNull(View.GetDataRow(View.FocusedRowHandle).Item("GUIDAccess")) AndAlso Not CType(View.GetDataRow(View.FocusedRowHandle).Item("GUIDAccess"), Guid).Equals(m_User.GUIDAccess)
        Else
            ' With no focused data row, nothing is editable.
            View.Columns("Option").OptionsColumn.AllowEdit = False
        End If
        ' The check box columns follow whatever was decided for Option, so all three lock or
        ' unlock together.
        View.Columns("CanView").OptionsColumn.AllowEdit = View.Columns("Option").OptionsColumn.AllowEdit
        View.Columns("CanMaintain").OptionsColumn.AllowEdit = View.Columns("Option").OptionsColumn.AllowEdit

    End Sub

    Private Sub View_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles View.ShownEditor
        If TypeOf View.ActiveEditor Is LookUpEdit Then
            Dim lk As LookUpEdit
            lk = View.ActiveEditor
            ' The lookup opens its list as soon as its editor appears, so the user needs one click
            ' less.
            lk.ShowPopup()
        End If
    End Sub

    Private Sub CanViewEditor_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CanViewEditor.EditValueChanged
        ' Post the editor's value immediately.
        ' This fires the CellValueChanged event of the underlying View. 
        View.PostEditor()
    End Sub

    Private Sub CanModifyEditor_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CanModifyEditor.EditValueChanged
        ' Post the editor's value immediately.
        ' This fires the CellValueChanged event of the underlying View. 
        View.PostEditor()
    End Sub

#Region "InteropUserControlEvents Interface"
    Public Delegate Sub ClickEventHandler()
    ''' <summary>
    ''' This shadows Control.Click so COM hosts see a parameterless Click event, which
    ''' InteropUserControl_Click raises.
    ''' </summary>
    Public Shadows Event Click As ClickEventHandler
    Public Delegate Sub DblClickEventHandler()
    Public Event DblClick As DblClickEventHandler
#End Region

End Class
End Namespace
