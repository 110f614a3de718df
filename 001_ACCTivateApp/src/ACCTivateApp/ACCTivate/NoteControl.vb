' A WinForms user control that shows one note: who added it and when, who it is assigned to with
' the follow-up date, whether it is completed, the body text, an optional link to a related item
' and its attachments. It has two layouts, a read-only preview and an editable one. LoadFromRow
' copies a DataRow into the child controls and the two date fields, then calls LayoutUI. Setting
' Locked and every Resize also call LayoutUI, which refits the dates to the width and recomputes
' positions, heights, borders and colors. Clicks on attachments and on the link button are passed
' on as the OpenDocument and OpenLink events.
Namespace ACCTivateApp.ACCTivate
Public Class NoteControl
    Implements IPreviewNote

    ''' <summary>
    ''' Chooses between the preview and edit styling in LayoutUI; set it through Locked so the
    ''' layout is refreshed.
    ''' </summary>
    Private m_Locked As Boolean
    ''' <summary>
    ''' Kept apart from the text boxes so ResizeLayoutUI can reformat them for each width; Nothing
    ''' when no row is loaded.
    ''' </summary>
    Private m_AddedDate, m_FollowupDate As Date?
    ''' <summary>
    ''' Set only by LoadFromRow, and true only when the row's table has all three link columns.
    ''' </summary>
    Private m_LinkPanelVisible As Boolean

    Sub New()
        Try
            ' This call is required by the designer.
            InitializeComponent()

            ' The Locked setter runs LayoutUI, so the control starts in preview styling.
            Locked = True

            ' Loading Nothing clears every field and the attachment list and lays out an empty
            ' note.
            LoadFromRow(Nothing, Nothing, Nothing)

            NoticeIcon.Image = CommandBarUtilities.GetImage(10043, 24, XtremeCommandBars.XTPImageState.xtpImageNormal)
        Catch ex As Exception
            ErrorLog.MsgLog("NoteControl.New", ex, "")
            ' The error is logged and then rethrown, so construction still fails for the caller.
            Throw
        End Try
    End Sub

    Event OpenDocument(ByVal GUIDDocument As System.Guid) Implements IPreviewNote.OpenDocument

    Event OpenLink()

    Property Locked As Boolean Implements IPreviewNote.Locked
    Get
        Return m_Locked
    End Get
    Set(value As Boolean)
        m_Locked = value
        LayoutUI()
    End Set
    End Property

    ReadOnly Property LinkPanelVisible() As Boolean
    Get
        Return m_LinkPanelVisible
    End Get
    End Property

    ''' <summary>
    ''' LayoutUI calls this first, so the elapsed-time text that LoadFromRow writes is replaced at
    ''' once by whichever FormatDate result fits the box.
    ''' </summary>
    Private Sub ResizeLayoutUI()
        AddedDateText.Text = FormatDate(AddedDateText, m_AddedDate)

        FollowupDateText.Text = FormatDate(FollowupDateText, m_FollowupDate)
    End Sub

    Private Function DateTimeFormatLong(ByVal Value As Date) As String
        ' Abbreviated day name followed by the culture's general short date and time pattern.
        Return Value.ToString("ddd") & " " & Value.ToString("g")
    End Function

    Private Function DateFormatLong(ByVal Value As Date) As String
        Return Value.ToString("ddd") & " " & Value.ToString("d")
    End Function

    Private Function DateFormatShort(ByVal Value As Date) As String
        Return Value.ToString("d")
    End Function

    ''' <summary>
    ''' Tries the longest format first and works down to the shortest, returning the first whose
    ''' measured width plus 8 pixels fits the control. For example, in a box 100 wide a text
    ''' measuring 95 needs 103, so it is rejected and the next format is tried. Returns "" when
    ''' there is no value or nothing fits.
    ''' </summary>
    Private Function FormatDate(ByVal Control As Control, ByVal Value As Date?) As String
        If Not Value.HasValue Then Return ""

        ' The Graphics from CreateGraphics must be disposed, hence Using.
        Using Gfx As Graphics = Control.CreateGraphics()
            Dim DateText As String

            ' True only when there is a time part; a midnight value skips straight to the
            ' date-only formats.
            If Value.Value.Date <> Value.Value Then
                DateText = DateTimeFormatLong(Value.Value)

                If Gfx.MeasureString(DateText, Control.Font).Width + 8 <= Control.Width Then Return DateText
            End If

            DateText = DateFormatLong(Value.Value)
            If Gfx.MeasureString(DateText, Control.Font).Width + 8 <= Control.Width Then Return DateText

            DateText = DateFormatShort(Value.Value)
            If Gfx.MeasureString(DateText, Control.Font).Width + 8 <= Control.Width Then Return DateText

            Return ""
        End Using
    End Function

    ''' <summary>
    ''' Styles the controls for the current mode. It then stacks the header rows downward from the
    ''' top of NotePanel and stacks the link panel and attachment list upward from its bottom.
    ''' BodyText fills the gap between them.
    ''' </summary>
    Private Sub LayoutUI()
        ResizeLayoutUI()

        Me.BackColor = AcctivateColors.Control()

        Dim BorderStyle As BorderStyle,
            HeaderRowSpacing As Integer,
            RowHeight As Integer,
            Top As Integer,
            Height As Integer,
            BodyBackColor, BackColor, ForeColor As System.Drawing.Color

        If m_Locked Then
            BorderStyle = Windows.Forms.BorderStyle.None

            ' Sizes are 96-DPI pixels scaled by DPIBox.Height with integer division; for example,
            ' 120 gives 16 * 120 \ 96 = 20.
            HeaderRowSpacing = 1 * DPIBox.Height \ 96
            RowHeight = 16 * DPIBox.Height \ 96

            BodyBackColor = System.Drawing.SystemColors.Window
            BackColor = System.Drawing.SystemColors.Window
            ForeColor = System.Drawing.SystemColors.ControlDark
        Else
            BorderStyle = Windows.Forms.BorderStyle.Fixed3D

            HeaderRowSpacing = 4 * DPIBox.Height \ 96
            RowHeight = 22 * DPIBox.Height \ 96

            BodyBackColor = System.Drawing.SystemColors.Window
            BodyBackColor = System.Drawing.SystemColors.Window
            BackColor = AcctivateColors.ButtonFace()
            ForeColor = System.Drawing.SystemColors.ControlText
        End If

        ' The completed banner shows only in preview for completed notes. In preview the follow-up
        ' row shows only when someone is assigned. The row with the checkbox shows only in edit
        ' mode.
        Dim ShowDateCompleted As Boolean = CompletedCheck.Checked And m_Locked
        Dim ShowDateFollowup As Boolean = Not Locked Or FollowupByText.Text <> ""
        Dim ShowDateCreated As Boolean = Not m_Locked

        AddedByText.BorderStyle = Windows.Forms.BorderStyle.None
        AddedByText.ReadOnly = True
        AddedByText.BackColor = BodyBackColor

        ' ResizeLayoutUI ran earlier in this method, so it measured the date boxes at the widths
        ' set by the previous layout pass.
        AddedDateText.Left = AddedByText.Left + AddedByText.Width
        AddedDateText.Width = AddedByPanel.Width - AddedDateText.Left
        AddedDateText.BorderStyle = Windows.Forms.BorderStyle.None
        AddedDateText.ReadOnly = True
        AddedDateText.BackColor = BodyBackColor

        FollowupByText.BorderStyle = BorderStyle
        FollowupByText.ReadOnly = m_Locked
        FollowupByText.BackColor = BodyBackColor

        FollowupDateText.Left = FollowupByText.Left + FollowupByText.Width
        FollowupDateText.Width = FollowupPanel.Width - FollowupDateText.Left
        FollowupDateText.BorderStyle = Windows.Forms.BorderStyle.None
        FollowupDateText.ReadOnly = m_Locked
        FollowupDateText.BackColor = BodyBackColor

        AddedByPanel.BackColor = BackColor
        AddedByLabel.BackColor = BackColor

        FollowupPanel.BackColor = BackColor
        FollowupByLabel.BackColor = BackColor

        CompletedPanel.BackColor = BackColor
        CompletedCheck.BackColor = BackColor
        CompletedLabel.BackColor = BackColor

        AttachList.BackColor = BackColor

        NotePanel.BackColor = BackColor

        AddedByLabel.ForeColor = ForeColor

        FollowupByLabel.ForeColor = ForeColor

        CompletedLabel.ForeColor = ForeColor

        BodyText.BorderStyle = BorderStyle
        BodyText.ReadOnly = m_Locked
        BodyText.BackColor = BodyBackColor

        AddedByLabel.Top = 1 * DPIBox.Height \ 96
        FollowupByLabel.Top = HeaderRowSpacing
        CompletedLabel.Top = HeaderRowSpacing

        CompletedCheck.Top = (If(m_Locked, 3, 7)) * DPIBox.Height \ 96
        CompletedCheck.Enabled = Not m_Locked

        AddedByPanel.Height = 16 * DPIBox.Height \ 96
        FollowupPanel.Height = RowHeight
        CompletedPanel.Height = RowHeight

        NoticePanel.Visible = ShowDateCompleted
        NoticePanel.Top = 0
        ' NotePanel starts below the notice banner when the banner is shown.
        Top = If(ShowDateCompleted, NoticePanel.Height, 0)

        NotePanel.Top = Top
        NotePanel.Height = ClientRectangle.Height - Top

        ' From here positions are relative to NotePanel, so the cursor restarts at 0.
        Top = 0

        AddedByPanel.Top = Top + AddedByPanel.Margin.Top
        Top += AddedByPanel.Margin.Top + AddedByPanel.Height

        FollowupPanel.Top = Top
        FollowupPanel.Visible = ShowDateFollowup
        Top += If(ShowDateFollowup, FollowupPanel.Height, 0)

        CompletedPanel.Top = Top
        CompletedPanel.Visible = ShowDateCreated
        Top += If(ShowDateCreated, CompletedPanel.Height, 0)

        BodyTopLine.Visible = m_Locked
        BodyTopLine.Top = Top + BodyTopLine.Margin.Top
        Top += If(m_Locked, BodyTopLine.Margin.Top + BodyTopLine.Height, 0)

        ' Height now acts as a bottom cursor that moves upward as the link panel and attachment
        ' list take space.
        Height = NotePanel.ClientRectangle.Height

        LinkPanel.Visible = LinkPanelVisible
        Height -= If(LinkPanelVisible, LinkPanel.Height + LinkPanel.Margin.Bottom, 0)
        LinkPanel.Top = Height

        AttachList.Height = AttachList.GetHeight()
        ' A height of 0 from GetHeight hides the list and takes no space.
        AttachList.Visible = AttachList.Height > 0
        Height -= AttachList.Height
        AttachList.Top = Height

        ' For example, with Top 60, Height 300 and margins of 3, the body sits at 63 with height
        ' 237.
        BodyText.Top = Top + BodyText.Margin.Top
        BodyText.Height = (Height - Top) - BodyText.Margin.Bottom
    End Sub

    ''' <summary>
    ''' Passing Nothing for Note clears the control. Otherwise the row must have the ReminderDate,
    ''' DateAdded, AddedBy, AssignedTo, Note and Completed columns. GUIDNotes is handed to
    ''' AttachList with AttachmentsByGUIDLink, and NoteType is read when the link panel is shown.
    ''' </summary>
    Sub LoadFromRow(ByVal Session As Session, ByVal Note As DataRow, ByVal AttachmentsByGUIDLink As DataView) Implements IPreviewNote.LoadFromRow
        m_FollowupDate = If(Note Is Nothing, Nothing, NothingIfNull(Note("ReminderDate")))
        m_AddedDate = If(Note Is Nothing, Nothing, NothingIfNull(Note("DateAdded")))

        AddedByText.Text = If(Note Is Nothing, Nothing, CStr2(Note("AddedBy")))

        AddedDateText.Text = Common.ElapsedTimeFormat(m_AddedDate)
        FollowupByText.Text = If(Note Is Nothing, Nothing, CStr2(Note("AssignedTo")))
        FollowupDateText.Text = Common.ElapsedTimeFormat(m_FollowupDate)
        BodyText.Text = If(Note Is Nothing, Nothing, CStr2(Note("Note")))

        ' AndAlso keeps the row from being indexed when Note is Nothing.
        CompletedCheck.Checked = Not Note Is Nothing AndAlso CBool(Note("Completed"))

        m_LinkPanelVisible = (Not Note Is Nothing AndAlso Note.Table.Columns.Contains("LinkedItemID") AndAlso Note.Table.Columns.Contains("LinkedItemDescription") AndAlso Note.Table.Columns.Contains("NoteTypeDescription"))

        If m_LinkPanelVisible Then
            Dim Link As String
            Link = Note("NoteTypeDescription") & ""
            ' Builds "Type ID - Description", adding each separator only when both sides are
            ' non-empty. For example, type "Order", ID "1001" and an empty description give "Order
            ' 1001". Appending "" turns null columns into empty strings.
            Link &= (If(Link <> "" And Note("LinkedItemID") & "" <> "", " ", "")) & Note("LinkedItemID")
            Link &= (If(Link <> "" And Note("LinkedItemDescription") & "" <> "", " - ", "")) & Note("LinkedItemDescription")
            LinkButton.Text = Link
            LinkButton.Image = CommandBarUtilities.GetImage(EmailGrid.IconFromNoteType(Common.CStr2(Note("NoteType"))), 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
        End If

        If Not Note Is Nothing Then
            AttachList.LoadData(AttachmentsByGUIDLink, Note("GUIDNotes"))
        Else
            AttachList.Clear()
        End If

        ' Which rows are visible depends on the newly loaded values, so the layout is redone.
        LayoutUI()
    End Sub

    Private Sub NoteControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        LayoutUI()
    End Sub

    Private Sub AttachList_OpenDocument(GUIDDocument As System.Guid) Handles AttachList.OpenDocument
        RaiseEvent OpenDocument(GUIDDocument)
    End Sub

    Private Sub LinkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton.Click
        RaiseEvent OpenLink()
    End Sub

    ''' <summary>
    ''' Maps onto NotePanel's border, and the setter assigns only when the style actually changes.
    ''' </summary>
    Property DrawBorder As Boolean
    Get
        Return (NotePanel.BorderStyle <> Windows.Forms.BorderStyle.None)
    End Get
    Set(value As Boolean)
        Dim BorderStyle As BorderStyle = If(value, Windows.Forms.BorderStyle.FixedSingle, Windows.Forms.BorderStyle.None)
        If NotePanel.BorderStyle <> BorderStyle Then NotePanel.BorderStyle = BorderStyle
    End Set
    End Property

    Private Sub BodyText_TextChanged(sender As Object, e As EventArgs) Handles BodyText.TextChanged
        ' Runs on every text change so the vertical scrollbar follows the current body text.
        DevExpressUtilities.SelectivelyShowVerticalScrollbar(DirectCast(sender, DevExpress.XtraEditors.MemoEdit))
    End Sub
End Class
End Namespace
