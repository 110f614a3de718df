' Shows one email-style note row in a user control: the author, sender, recipients, subject, body,
' sent date and attachment list, laid out as stacked header rows with the body filling the space
' above the attachment list. LoadFromRow fills the fields, and both it and the Locked setter end
' by calling LayoutUI. LayoutUI applies the read-only or editable look, positions every row and
' calls ResizeLayoutUI. Resizing reruns only ResizeLayoutUI, which recomputes the parts that
' depend on width. Document-open requests from the attachment list are passed up through the
' OpenDocument event.
Imports ACCTivateApp.ACCTivate
Namespace ACCTivateApp.ACCTivate
Public Class EmailControl
    Inherits UserControlAcct
    Implements IPreviewNote

    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            ' Setting Locked already runs LayoutUI; loading Nothing next blanks every field and
            ' clears the attachment list, so the control starts empty in its read-only look.
            Locked = True
            LoadFromRow(Nothing, Nothing, Nothing)
        Catch ex As Exception
            ErrorLog.MsgLog("EmailControl.New", ex, "")
            ' The exception is rethrown after logging, so the caller still sees that construction
            ' failed.
            Throw
        End Try
    End Sub
#Region "Private Member Variables"
    Private m_User As User
    Private m_Locked As Boolean
    ''' <summary>
    ''' Stays empty when there is no row or DateCompleted is DBNull, and FormatSentDate then shows
    ''' nothing.
    ''' </summary>
    Private m_SentDate As Date?
    ''' <summary>
    ''' LayoutUI copies m_Locked into this; ResizeLayoutUI uses it to decide how far UserName may
    ''' stretch.
    ''' </summary>
    Private m_SentDateVisible As Boolean
    ''' <summary>
    ''' Owned by the control: it exists only while locked, and it is disposed when replaced in
    ''' LayoutUI or when the control is disposed.
    ''' </summary>
    Private m_SubjectBoldFont As Font
#End Region
#Region "General Properties"
    Public Property User() As User
        Get
            Return m_User
        End Get
        Set(ByVal value As User)
            m_User = value
        End Set
    End Property
#End Region
#Region "General Methods"
#Region "Data"
    ''' <summary>
    ''' Picks a shorter date format as the control narrows. The thresholds are 300, 225 and 200 at
    ''' 96 DPI, scaled by DPIBox.Width with integer division. If DPIBox.Width is 144, the limits
    ''' become 450, 337 and 300, so a width of 400 gets "Sent: " plus the short date.
    ''' </summary>
    Private Function FormatSentDate(ByVal Value As Date?) As String
        If Not Value.HasValue Then Return ""
        If Me.Width >= 300 * DPIBox.Width \ 96 Then
            Return "Sent: " & DateFormatLong(Value.Value)
        ElseIf Me.Width >= 225 * DPIBox.Width \ 96 Then
            Return "Sent: " & DateFormatShort(Value.Value)
        ElseIf Me.Width >= 200 * DPIBox.Width \ 96 Then
            Return DateFormatShort(Value.Value)
        Else : Return ""
        End If
    End Function
    Private Function DateFormatLong(ByVal Value As Date) As String
        ' Abbreviated day name followed by the culture's general short date and time pattern.
        Return Value.ToString("ddd") & " " & Value.ToString("g")
    End Function
    Private Function DateFormatShort(ByVal Value As Date) As String
        Return Value.ToString("d")
    End Function
    Public Sub LoadFromRow(ByVal Session As Session, _
            ByVal Note As DataRow, ByVal AttachmentsByGUIDLink As DataView) Implements IPreviewNote.LoadFromRow
        m_SentDate = If(Note Is Nothing OrElse IsDBNull(Note("DateCompleted")), Nothing, Note("DateCompleted"))
        ' Each If only evaluates the chosen branch, so GetUserName and the column reads run only
        ' when a row is given. Appending "" turns DBNull values into empty strings.
        UserName.Text = If(Note Is Nothing, "", GetUserName(Session, Note("AddedBy") & ""))
        FromText.Text = If(Note Is Nothing, "", Note("EmailFrom") & "")
        ToText.Text = If(Note Is Nothing, "", Note("EmailTo") & "")
        CcText.Text = If(Note Is Nothing, "", Note("EmailCc") & "")
        BccText.Text = If(Note Is Nothing, "", Note("EmailBcc") & "")
        SubjectText.Text = If(Note Is Nothing, "", Note("EmailSubject") & "")
        BodyText.Text = If(Note Is Nothing, "", Note("Note") & "")
        ' Attachments are matched to this note through its GUIDNotes value in the supplied view.
        If Note Is Nothing Then
            AttachList.Clear()
        Else : AttachList.LoadData(AttachmentsByGUIDLink, Note("GUIDNotes"))
        End If
        ' Layout must run after the text is loaded, because Cc/Bcc row visibility and the
        ' attachment height depend on it.
        LayoutUI()
    End Sub
    ''' <summary>
    ''' Looks up the display name in tbAccess. The raw ID is passed to IfNull as the value to use
    ''' when the query returns nothing.
    ''' </summary>
    Private Function GetUserName(ByVal Session As Session, ByVal UserID As String) As String
        Return Common.IfNull(Session.Connections.ReturnValue( _
            "SELECT Name FROM tbAccess WHERE ID = '" & Common.PrepLIKEString(UserID) & "'", Nothing), UserID, Nothing)
    End Function
#End Region
    Public Event OpenDocument(ByVal GUIDDocument As System.Guid) Implements IPreviewNote.OpenDocument
#End Region
#Region "Layout"
    Public Property Locked() As Boolean Implements IPreviewNote.Locked
        Get
            Return m_Locked
        End Get
        Set(ByVal value As Boolean)
            ' The layout is redone on every set, even when the value does not change.
            m_Locked = value
            LayoutUI()
        End Set
    End Property
    ''' <summary>
    ''' The date text is rebuilt here because its format depends on the current width. It is then
    ''' right-aligned, and UserName extends to the date's left edge, or to the panel edge when the
    ''' date is hidden.
    ''' </summary>
    Private Sub ResizeLayoutUI()
        SentDate.Text = FormatSentDate(m_SentDate)
        SentDate.Left = SentDate.Parent.Width - SentDate.Width
        UserName.Width = (If(m_SentDateVisible, SentDate.Left, UserName.Parent.Width)) - UserName.Left()
    End Sub
    Private Sub LayoutUI()
        Dim BorderStyle As BorderStyle
        Dim MarginY As Integer
        Dim HeaderRowHeight As Integer
        Dim BackColor As Color
        Dim BackColorRead As Color
        Dim ForeColor As Color
        Dim Y As Integer
        Dim CcVisible As Boolean
        Dim BccVisible As Boolean
        Dim HasAttachments As Boolean
        ' The sent date appears only when locked. Cc and Bcc rows are always shown when editable,
        ' but when locked they appear only if they hold text.
        m_SentDateVisible = m_Locked
        SentDate.Visible = m_SentDateVisible
        CcVisible = (Not m_Locked) Or (CcText.Text() <> "")
        CcPanel.Visible = CcVisible
        BccVisible = (Not m_Locked) Or (BccText.Text() <> "")
        BccPanel.Visible = BccVisible
        HasAttachments = AttachList.GetHeight() > 0
        ' Called after m_SentDateVisible is set, because ResizeLayoutUI reads it.
        ResizeLayoutUI()
        '
        Me.BackColor() = AcctivateColors.Control()
        ' Sizes scale by DPIBox.Height/96. At 120 the locked row height is 16*120\96 = 20 and the
        ' editable height is 22*120\96 = 27.
        If m_Locked Then
            BorderStyle = BorderStyle.None
            MarginY = 1 * DPIBox.Height \ 96
            HeaderRowHeight = 16 * DPIBox.Height \ 96
            BackColor = SystemColors.Window
            BackColorRead = SystemColors.Window
            ForeColor = SystemColors.ControlDark
        Else
            BorderStyle = BorderStyle.Fixed3D
            MarginY = 4 * DPIBox.Height \ 96
            HeaderRowHeight = 22 * DPIBox.Height \ 96
            BackColor = SystemColors.Window
            BackColorRead = AcctivateColors.ButtonFace()
            ForeColor = SystemColors.ControlText
        End If
        ' Panels and labels take BackColorRead, while the text boxes below use BackColor, which is
        ' the window colour in both modes.
        Me.BackColor() = BackColorRead
        UserPanel.BackColor() = BackColorRead
        UserLabel.BackColor() = BackColorRead
        UserName.BackColor() = BackColorRead
        SentDate.BackColor() = BackColorRead
        FromPanel.BackColor() = BackColorRead
        FromLabel.BackColor() = BackColorRead
        ToPanel.BackColor() = BackColorRead
        ToLabel.BackColor() = BackColorRead
        CcPanel.BackColor() = BackColorRead
        CcLabel.BackColor() = BackColorRead
        BccPanel.BackColor() = BackColorRead
        BccLabel.BackColor() = BackColorRead
        SubjectPanel.BackColor() = BackColorRead
        SubjectLabel.BackColor() = BackColorRead
        AttachList.BackColor = BackColorRead
        '
        FromText.BorderStyle() = BorderStyle
        FromText.ReadOnly() = m_Locked
        FromText.BackColor() = BackColor
        ToText.BorderStyle() = BorderStyle
        ToText.ReadOnly() = m_Locked
        ToText.BackColor() = BackColor
        CcText.BorderStyle() = BorderStyle
        CcText.ReadOnly() = m_Locked
        CcText.BackColor() = BackColor
        BccText.BorderStyle() = BorderStyle
        BccText.ReadOnly() = m_Locked
        BccText.BackColor() = BackColor
        SubjectText.BorderStyle() = BorderStyle
        SubjectText.ReadOnly() = m_Locked
        SubjectText.BackColor() = BackColor
        BodyText.BorderStyle() = BorderStyle
        BodyText.ReadOnly() = m_Locked
        BodyText.BackColor() = BackColor
        '
        UserLabel.ForeColor() = ForeColor
        FromLabel.ForeColor() = ForeColor
        ToLabel.ForeColor() = ForeColor
        CcLabel.ForeColor() = ForeColor
        BccLabel.ForeColor() = ForeColor
        SubjectLabel.ForeColor() = ForeColor
        FromLabel.Top() = MarginY
        ToLabel.Top() = MarginY
        CcLabel.Top() = MarginY
        BccLabel.Top() = MarginY
        SubjectLabel.Top() = MarginY
        '
        UserPanel.Height() = HeaderRowHeight
        FromPanel.Height() = HeaderRowHeight
        ToPanel.Height() = HeaderRowHeight
        CcPanel.Height() = HeaderRowHeight
        BccPanel.Height() = HeaderRowHeight
        SubjectPanel.Height() = HeaderRowHeight
        ' The previous bold font is disposed only after SubjectText has switched to its new font.
        Dim OldSubjectFont As Font = m_SubjectBoldFont
        m_SubjectBoldFont = If(m_Locked, New Font(Me.Font, FontStyle.Bold), Nothing)
        SubjectText.Font() = If(m_Locked, m_SubjectBoldFont, Me.Font)
        If OldSubjectFont IsNot Nothing Then OldSubjectFont.Dispose()
        ' Rows are stacked downward from the user panel, and hidden Cc/Bcc rows do not advance Y.
        ' Locked at 96 DPI with UserPanel at 0 and no Cc/Bcc: From is at 16, To at 32, Subject at
        ' 48, and Y ends at 64.
        Y = UserPanel.Top() + UserPanel.Height()
        FromPanel.Top() = Y
        Y = FromPanel.Top() + FromPanel.Height()
        ToPanel.Top() = Y
        Y = ToPanel.Top() + ToPanel.Height()
        If CcVisible Then
            CcPanel.Top() = Y
            Y = CcPanel.Top() + CcPanel.Height()
        End If
        If BccVisible Then
            BccPanel.Top() = Y
            Y = BccPanel.Top() + BccPanel.Height()
        End If
        SubjectPanel.Top() = Y
        Y = SubjectPanel.Top() + SubjectPanel.Height()
        '
        BodyTopLine.Visible() = m_Locked
        BodyTopLine.Top = Y + BodyTopLine.Margin.Top
        Y = Y + If(m_Locked, BodyTopLine.Margin.Top + BodyTopLine.Height, 0)
        '
        Dim BodyBottom As Integer = Me.Height()
        AttachList.Height = AttachList.GetHeight()
        BodyBottom = BodyBottom - (AttachList.Height() + AttachList.Margin.Bottom)
        AttachList.Top = BodyBottom
        AttachList.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Left
        '
        BodyText.Top() = Y + BodyText.Margin.Top
        BodyText.Height() = BodyBottom - Y - BodyText.Margin.Bottom()
    End Sub

    Private Sub EmailControl_Resize(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Resize
        ' Only the width-dependent date text and the user name width are recomputed here.
        ResizeLayoutUI()
    End Sub
    Private Sub AttachList_OpenDocument(ByVal GUIDDocument As System.Guid) _
            Handles AttachList.OpenDocument
        RaiseEvent OpenDocument(GUIDDocument)
    End Sub
    Private Sub EmailControl_Disposed(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the bold subject font that LayoutUI may have created.
        If m_SubjectBoldFont IsNot Nothing Then
            m_SubjectBoldFont.Dispose()
            m_SubjectBoldFont = Nothing
        End If
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' The custom border is drawn only for FixedSingle, which DrawBorder sets when True.
        If Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle Then _
            PanelAcct.Control_DrawBorder(Me)
    End Sub
    Public Property DrawBorder() As Boolean
        Get
            ' The enum converts implicitly to Boolean, so None (0) reads as False and every other
            ' style reads as True.
            Return BorderStyle
        End Get
        Set(ByVal Value As Boolean)
            Dim NewBorderStyle As BorderStyle = If(Value, BorderStyle.FixedSingle, BorderStyle.None)
            If BorderStyle = NewBorderStyle Then Exit Property
            BorderStyle = NewBorderStyle
        End Set
    End Property
#End Region

    Private Sub BodyText_TextChanged(sender As Object, e As EventArgs) Handles BodyText.TextChanged
        ' Runs on every body text change, so the scrollbar helper sees the new text.
        DevExpressUtilities.SelectivelyShowVerticalScrollbar(sender)
    End Sub
End Class
End Namespace
