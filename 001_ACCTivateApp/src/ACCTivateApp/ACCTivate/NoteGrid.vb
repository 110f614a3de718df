Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
<ComClass(NoteGrid.ClassId, NoteGrid.InterfaceId, NoteGrid.EventsId), _
 ComVisible(True)> _
Partial Public Class NoteGrid
    Inherits UserControlAcct

#Region "COM GUIDs"
    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "141E322C-94D8-4114-966A-24C74787DB4B"
    Public Const InterfaceId As String = "DD8781A2-227D-41D5-A1DD-897BD803EA03"
    Public Const EventsId As String = "A246C914-6EFC-4092-8DC0-E6C165848FBB"
#End Region

    ' These methods handle instance creation and registration
    ' for this component
    < _
    EditorBrowsable(EditorBrowsableState.Never), _
    ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never), ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.

#Region "Old VB6 Events"
#Region "Classic VB Support Events"
    ' These events wire on to their respective framework events 
    ' and expose exactly the same interface to COM clients as the
    ' previous VB6 activeX ocx.

    ' The underlying Microsoft .NET Framework handles
    ' these events automatically.
    ' Left click
    Public Shadows Event Click()
    ' Double Left click
    Public Shadows Event DblClick()
#End Region

    Private Sub InteropUserControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region

#Region "VB6 Properties"

    Public Shadows Property Visible() As Boolean
        Get
            Visible = MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Enabled = MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM clients read and write colors as OLE color integers; they are converted to and from the
    ''' .NET Color on each access.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            ForegroundColor = ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            BackgroundColor = ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ' Set the background image to nothing on assignment, but don't throw any
    ' unwanted messages. Backgroundimage on Microsoft Toolstrip components
    ' cannot be set, as they are not assigned to a form.
    ' To bypass this limitation entirely, simply return nothing.
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            BackgroundImage = Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
#End Region

    'Overriding the Refresh subroutine to force a complete repaint by default.
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#Region "Handle Focus"
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Call ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region

    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            With NoteGridView
                .AlternatingRowsDefaultCellStyle.BackColor = AcctivateColors.ThemeGridForeColorOdd
                .BackgroundColor = SystemColors.Window
                ' Cells only enter edit mode through the BeginEdit call in CellEnter.
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .EnableHeadersVisualStyles = False
            End With

            Using g = CreateGraphics()
                NoteGridView.AutoGenerateColumns = False

                NoteGridView.Columns.Add( _
                    New DataGridViewCheckBoxColumn With { _
                        .HeaderText = "", _
                        .Name = "Completed", _
                        .DataPropertyName = "Completed", _
                        .Width = 24 * 1 * g.DpiX \ 96, _
                        .Resizable = DataGridViewTriState.[False], _
                        .SortMode = DataGridViewColumnSortMode.NotSortable _
                    } _
                )

                NoteGridView.Columns.Add( _
                    New DataGridViewCalendarColumn With { _
                        .HeaderText = "Followup", _
                        .Name = "ReminderDate", _
                        .DataPropertyName = "ReminderDate", _
                        .Width = 80 * 1 * g.DpiX \ 96, _
                        .Resizable = DataGridViewTriState.[False], _
                        .SortMode = DataGridViewColumnSortMode.NotSortable _
                    } _
                )

                Dim AssignedToComboBox As New DataGridViewComboBoxColumn With { _
                    .HeaderText = "By", _
                    .Name = "AssignedTo", _
                    .DataPropertyName = "AssignedTo", _
                    .Width = 60 * 1 * g.DpiX \ 96, _
                    .Resizable = DataGridViewTriState.[False], _
                    .SortMode = DataGridViewColumnSortMode.NotSortable _
                }
                With AssignedToComboBox
                    .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End With
                NoteGridView.Columns.Add(AssignedToComboBox)

                m_NoteButton = _
                    New DataGridViewTextBoxWithButtonColumn With { _
                        .HeaderText = "Note", _
                        .Name = "Note", _
                        .DataPropertyName = "Note", _
                        .Width = 200 * 1 * g.DpiX \ 96, _
                        .MinimumWidth = 200 * 1 * g.DpiX \ 96, _
                        .Resizable = DataGridViewTriState.[False], _
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, _
                        .SortMode = DataGridViewColumnSortMode.NotSortable _
                    }
                NoteGridView.Columns.Add(m_NoteButton)

                Dim NewColumn As DataGridViewColumn = _
                    New DataGridViewTextBoxColumn With { _
                        .HeaderText = "Added", _
                        .Name = "DateAdded", _
                        .DataPropertyName = "DateAdded", _
                        .Width = 80 * 1 * g.DpiX \ 96, _
                        .Resizable = DataGridViewTriState.[False], _
                        .SortMode = DataGridViewColumnSortMode.NotSortable, _
                        .ReadOnly = True _
                    }
                ' Short date format, so the time that SaveGrid stores from Now is not shown.
                NewColumn.DefaultCellStyle.Format = "d"
                NoteGridView.Columns.Add(NewColumn)

                NoteGridView.Columns.Add( _
                    New DataGridViewTextBoxColumn With { _
                        .HeaderText = "By", _
                        .Name = "AddedBy", _
                        .DataPropertyName = "AddedBy", _
                        .Width = 40 * 1 * g.DpiX \ 96, _
                        .Resizable = DataGridViewTriState.[False], _
                        .SortMode = DataGridViewColumnSortMode.NotSortable, _
                        .ReadOnly = True _
                    } _
                )

            End Using

            ' This must stay after the columns are added, because the setter runs UpdateUI, which
            ' looks up the DateAdded and AddedBy columns by name. The grid starts locked until a
            ' caller unlocks it.
            Locked = True

            Call OnCreateControl()
        Catch ex As Exception
            ' The error is logged and then rethrown, so whoever creates the control still sees the
            ' failure.
            ErrorLog.MsgLog("NoteGrid.New", ex, "")
            Throw
        End Try
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' A click inside an already focused child must not raise Enter again, so OnEnter is called
        ' for this message only with the two listed wParam values and only when focus is outside
        ' the control.
        If m.Msg = &H7 Then                 'WM_SETFOCUS
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then
            If m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204 Then
                'This prevents GotFocus event from occuring if you clicked myself.
                If Not ContainsFocus Then
                    Me.OnEnter(New EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 Then    'WM_DESTROY
            ' Dispose destroys the window handle, which sends this message again; the IsDisposed
            ' and Disposing checks stop that second pass from disposing twice.
            If Not IsDisposed AndAlso Not Disposing Then
                Me.Dispose()
                GC.Collect()
            End If
        End If

        MyBase.WndProc(m)
    End Sub

#Region "Handle Validation"
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added gets the handler, so leaving any inner control runs the Leave and
        ' validation logic below.
        Call ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)

        ' If we are losing focus because the user switched focus to
        ' another control within our control, then we are really not
        ' leaving as far as an outside observer would think. So don't
        ' invoke our leave and validation methods.

        If Me.ContainsFocus Then Exit Sub

        ' Raise the Leave event.
        Me.OnLeave(e)

        ' If we cause validation then do it.
        ' VSNetRefactoringSilence
        If CausesValidation Then
            ' Create an event to store state about the event.
            Dim ce As New CancelEventArgs

            ' VSNetRefactoringSilence
            Me.OnValidating(ce)

            ' If the event has been canceled
            ' then set focus back to the last control we were validating.
            ' VSNetRefactoringSilence
            If ce.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

    Public Event OpenNoteWindow(ByRef Note As String)

    Private m_User As User
    Private m_Table As DataTable

    Private m_Locked As Boolean
    Private m_NoteType As String
    Private m_GUIDLink As Guid

    Private WithEvents m_NoteButton As DataGridViewTextBoxWithButtonColumn

    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            m_Locked = value
            UpdateUI()
        End Set
    End Property

    Public ReadOnly Property User() As User
        Get
            User = m_User
        End Get
    End Property

    Public Sub LoadGrid(ByVal User As User, ByVal NoteType As String, ByVal GUIDLink As Guid)
        Dim SQLStatement As String

        ' Apostrophes in NoteType are doubled to keep the literal intact. Incomplete notes sort
        ' first, then the newest follow-up and the newest added.
        SQLStatement = "SELECT * FROM tbNotes WHERE DocType <> 'E' AND NoteType = '" & Replace(NoteType, "'", "''") & "' AND GUIDLink = '" & ToAdodbGuid(GUIDLink) & "'" & _
            " ORDER BY Completed, ReminderDate DESC, DateAdded DESC"

        m_User = User
        m_NoteType = NoteType
        m_GUIDLink = GUIDLink

        ' The table is filled before the session is disposed, so m_Table no longer depends on it.
        Using Session As Session = User.OpenSession(15)
            m_Table = Session.Connections.ReturnDataTable(SQLStatement, "tbNotes", False)
        End Using

        ' AutoGenerateColumns is off, so only the six columns built in New show, each bound by
        ' DataPropertyName.
        NoteGridView.DataSource = m_Table

        With CType(NoteGridView.Columns("AssignedTo"), DataGridViewComboBoxColumn)
            .DataSource = ComboBoxUtilities.AccessTable(m_User, True)
            .ValueMember = "ID"
            ' The cell shows the same ID it stores. DisplayStyle Nothing hides the drop-down arrow
            ' until the cell is edited.
            .DisplayMember = "ID"
        End With

        UpdateUI()
    End Sub

    Public Shared Function GridEndEdit(ByVal Grid As DataGridView) As Boolean
        Dim DataRowView As DataRowView
        ' Grid.EndEdit commits the cell, and DataRowView.EndEdit then commits the row, so its new
        ' RowState is seen by the DataView in SaveGrid. False means the grid refused the pending
        ' edit.
        If Grid.EndEdit Then
            If Grid.CurrentRow IsNot Nothing Then
                DataRowView = CType(Grid.CurrentRow.DataBoundItem, DataRowView)
                If DataRowView IsNot Nothing Then
                    DataRowView.EndEdit()
                End If
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveGrid(ByVal Session As Session) As Boolean
        Dim DataView As DataView
        Dim tbNotesRow As Tables.tbNotesDataRow
        Dim SqlArray As New List(Of SqlClient.SqlCommand)

        ' If the current edit cannot be committed, nothing is sent and the caller gets False.
        If Not GridEndEdit(NoteGridView) Then Return False

        ' Unchanged rows are included too, so every row, unchanged ones as well, yields a
        ' statement.
        DataView = New DataView(m_Table, "", "", DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Unchanged)

        For Each drv As DataRowView In DataView
            tbNotesRow = New Tables.tbNotesDataRow(drv.Row)

            ' Fields that users cannot edit are filled only for rows that tbNotesDataRow reports
            ' as not yet in the database. Existing rows keep their key, link and audit values.
            If Not tbNotesRow.InDatabase Then
                tbNotesRow.GUIDNotes = GetGUID()
                tbNotesRow.DocType = "N"
                tbNotesRow.NoteType = m_NoteType
                tbNotesRow.GUIDLink = ToStringGuid(m_GUIDLink)
                tbNotesRow.DateAdded = Now
                tbNotesRow.AddedBy = m_User.LogonID
            End If
            SqlArray.Add(tbNotesRow.GenerateUpdateStatement(False))
        Next

        Session.Connections.ExecuteADODotNetCommands(SqlArray, True)
        Return True
    End Function

    Private Sub UpdateUI()
        NoteGridView.ReadOnly = m_Locked
        NoteGridView.AllowUserToAddRows = Not m_Locked
        NoteGridView.AllowUserToDeleteRows = Not m_Locked

        ' The audit columns stay read-only whatever Locked is set to.
        NoteGridView.Columns("DateAdded").ReadOnly = True
        NoteGridView.Columns("AddedBy").ReadOnly = True
    End Sub

#Region "Single click textBox"
    '-------------------------------------
    'This entire area of code is used to allow a user to only 
    'single click once in order to click into textbox and set the cursor
    'without this you have to click in the box and then click a second time
    'in order to begin editing
    '------------------------------------

    Private Const EM_CHARFROMPOS As Int32 = &HD7

    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" ( _
            ByVal hwnd As IntPtr, ByVal wMsg As Int32,
            ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    Private Shared Sub TextBox_Click(ByVal TextBox As TextBox, ByVal ScreenPosition As Point)

        Dim ClientPosition As Point = TextBox.PointToClient(ScreenPosition)
        Dim CharacterIndex As Int32

        ClientPosition.Y = 0 'Clicking above or below the text moves the current point to an unpredictable position

        ' The point goes in lParam with X in the low word and Y in the high word. With Y forced to
        ' 0 and X = 37, lParam is 37.
        CharacterIndex = SendMessage(TextBox.Handle, EM_CHARFROMPOS, 0, ClientPosition.X + ClientPosition.Y * 65536)

        If CharacterIndex >= 0 Then
            If TextBox.SelectionLength = 0 Then 'This prevents this function from messing up the double click word selection feature
                TextBox.SelectionStart = CharacterIndex
            End If
        End If
    End Sub

    'If the underlying editing control is textbox then
    Public Shared Sub TextBox_Click(ByVal TextEditingControl As Control)
        If TypeOf TextEditingControl Is TextBoxBase Then
            With CType(TextEditingControl, TextBoxBase)
                If .SelectionLength = 0 Then TextBox_Click(CType(TextEditingControl, TextBox), Cursor.Position)
            End With
        ElseIf TypeOf TextEditingControl Is DataGridViewTextBoxWithButtonEditingControl Then
            Dim EditingTextBox As TextBoxBase = CType(TextEditingControl, DataGridViewTextBoxWithButtonEditingControl).TextBox
            If EditingTextBox.SelectionLength = 0 Then TextBox_Click(CType(EditingTextBox, TextBox), Cursor.Position)
        End If
    End Sub

#End Region

    Private Sub NoteGridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NoteGridView.CellEnter
        ' False keeps the text unselected so the caret can go where the user clicked. When the
        ' grid is locked, no edit starts, EditingControl is Nothing and TextBox_Click does
        ' nothing.
        NoteGridView.BeginEdit(False)
        TextBox_Click(NoteGridView.EditingControl)
    End Sub

    Private Sub NoteGridView_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles NoteGridView.RowHeaderMouseClick
        NoteGridView.EndEdit()
    End Sub

    Private Sub NoteGridView_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles NoteGridView.UserDeletingRow
        ' Any answer other than Cancel lets the delete go ahead. The row is only marked deleted in
        ' m_Table until SaveGrid runs.
        If MsgBox("Delete note?", MsgBoxStyle.OkCancel Or MsgBoxStyle.[Question], Common.ProductName) = MsgBoxResult.Cancel Then
            e.Cancel = True
        End If
    End Sub

    Private Sub m_NoteButton_ButtonClick(ByVal RowIndex As Integer) Handles m_NoteButton.ButtonClick
        ' The new-row placeholder has no bound item, so clicking its button raises nothing.
        If Me.NoteGridView.Rows(RowIndex).DataBoundItem IsNot Nothing Then
            ' Note is passed from an expression, not a variable, so a handler that assigns to Note
            ' does not change the row.
            RaiseEvent OpenNoteWindow(Note:=CStr2(CType(Me.NoteGridView.Rows(RowIndex).DataBoundItem, DataRowView).Row.Item("Note")))
        End If
    End Sub

End Class
End Namespace
