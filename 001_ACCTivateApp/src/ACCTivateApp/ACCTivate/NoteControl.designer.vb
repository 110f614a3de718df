Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteControl
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DPIBox = New System.Windows.Forms.Panel()
        Me.NoticePanel = New System.Windows.Forms.Panel()
        Me.NoticeLabel = New System.Windows.Forms.Label()
        Me.NoticeIcon = New System.Windows.Forms.PictureBox()
        Me.NotePanel = New ACCTivateApp.ACCTivate.PanelAcct()
        Me.BodyTopLine = New System.Windows.Forms.Panel()
        Me.CompletedPanel = New System.Windows.Forms.Panel()
        Me.CompletedCheck = New System.Windows.Forms.CheckBox()
        Me.CompletedLabel = New System.Windows.Forms.Label()
        Me.AttachList = New ACCTivateApp.ACCTivate.AttachmentListControl()
        Me.BodyText = New DevExpress.XtraEditors.MemoEdit()
        Me.LinkPanel = New System.Windows.Forms.Panel()
        Me.LinkButton = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.FollowupPanel = New System.Windows.Forms.Panel()
        Me.FollowupByText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.FollowupDateText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.FollowupByLabel = New System.Windows.Forms.Label()
        Me.AddedByPanel = New System.Windows.Forms.Panel()
        Me.AddedDateText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.AddedByText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.AddedByLabel = New System.Windows.Forms.Label()
        Me.NoticePanel.SuspendLayout()
        CType(Me.NoticeIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NotePanel.SuspendLayout()
        Me.CompletedPanel.SuspendLayout()
        CType(Me.BodyText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LinkPanel.SuspendLayout()
        Me.FollowupPanel.SuspendLayout()
        Me.AddedByPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DPIBox
        '
        Me.DPIBox.Location = New System.Drawing.Point(0, 0)
        Me.DPIBox.Name = "DPIBox"
        Me.DPIBox.Size = New System.Drawing.Size(96, 96)
        Me.DPIBox.TabIndex = 12
        Me.DPIBox.Visible = False
        '
        'NoticePanel
        '
        Me.NoticePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoticePanel.Controls.Add(Me.NoticeLabel)
        Me.NoticePanel.Controls.Add(Me.NoticeIcon)
        Me.NoticePanel.Location = New System.Drawing.Point(0, 0)
        Me.NoticePanel.Margin = New System.Windows.Forms.Padding(0)
        Me.NoticePanel.Name = "NoticePanel"
        Me.NoticePanel.Size = New System.Drawing.Size(500, 46)
        Me.NoticePanel.TabIndex = 14
        '
        'NoticeLabel
        '
        Me.NoticeLabel.AutoSize = True
        Me.NoticeLabel.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoticeLabel.Location = New System.Drawing.Point(73, 15)
        Me.NoticeLabel.Margin = New System.Windows.Forms.Padding(23, 0, 3, 0)
        Me.NoticeLabel.Name = "NoticeLabel"
        Me.NoticeLabel.Size = New System.Drawing.Size(75, 17)
        Me.NoticeLabel.TabIndex = 1
        Me.NoticeLabel.Text = "Completed"
        Me.NoticeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoticeIcon
        '
        Me.NoticeIcon.Location = New System.Drawing.Point(15, 7)
        Me.NoticeIcon.Margin = New System.Windows.Forms.Padding(15, 7, 3, 7)
        Me.NoticeIcon.Name = "NoticeIcon"
        Me.NoticeIcon.Size = New System.Drawing.Size(32, 32)
        Me.NoticeIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.NoticeIcon.TabIndex = 0
        Me.NoticeIcon.TabStop = False
        '
        'NotePanel
        '
        Me.NotePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NotePanel.Controls.Add(Me.BodyTopLine)
        Me.NotePanel.Controls.Add(Me.CompletedPanel)
        Me.NotePanel.Controls.Add(Me.AttachList)
        Me.NotePanel.Controls.Add(Me.BodyText)
        Me.NotePanel.Controls.Add(Me.LinkPanel)
        Me.NotePanel.Controls.Add(Me.FollowupPanel)
        Me.NotePanel.Controls.Add(Me.AddedByPanel)
        Me.NotePanel.Location = New System.Drawing.Point(0, 46)
        Me.NotePanel.Margin = New System.Windows.Forms.Padding(0)
        Me.NotePanel.Name = "NotePanel"
        Me.NotePanel.Size = New System.Drawing.Size(500, 274)
        Me.NotePanel.TabIndex = 4
        '
        'BodyTopLine
        '
        Me.BodyTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BodyTopLine.BackColor = System.Drawing.SystemColors.ControlDark
        Me.BodyTopLine.Location = New System.Drawing.Point(5, 114)
        Me.BodyTopLine.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.BodyTopLine.Name = "BodyTopLine"
        Me.BodyTopLine.Size = New System.Drawing.Size(490, 1)
        Me.BodyTopLine.TabIndex = 22
        '
        'CompletedPanel
        '
        Me.CompletedPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompletedPanel.Controls.Add(Me.CompletedCheck)
        Me.CompletedPanel.Controls.Add(Me.CompletedLabel)
        Me.CompletedPanel.Location = New System.Drawing.Point(5, 57)
        Me.CompletedPanel.Margin = New System.Windows.Forms.Padding(5, 2, 0, 5)
        Me.CompletedPanel.Name = "CompletedPanel"
        Me.CompletedPanel.Size = New System.Drawing.Size(490, 24)
        Me.CompletedPanel.TabIndex = 8
        '
        'CompletedCheck
        '
        Me.CompletedCheck.AutoSize = True
        Me.CompletedCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CompletedCheck.Location = New System.Drawing.Point(74, 7)
        Me.CompletedCheck.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.CompletedCheck.Name = "CompletedCheck"
        Me.CompletedCheck.Size = New System.Drawing.Size(12, 11)
        Me.CompletedCheck.TabIndex = 10
        Me.CompletedCheck.UseVisualStyleBackColor = True
        '
        'CompletedLabel
        '
        Me.CompletedLabel.Location = New System.Drawing.Point(0, 6)
        Me.CompletedLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.CompletedLabel.Name = "CompletedLabel"
        Me.CompletedLabel.Size = New System.Drawing.Size(72, 15)
        Me.CompletedLabel.TabIndex = 9
        Me.CompletedLabel.Text = "Completed"
        '
        'AttachList
        '
        Me.AttachList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachList.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachList.ListBoxLeft = 74
        Me.AttachList.Location = New System.Drawing.Point(5, 84)
        Me.AttachList.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.AttachList.Name = "AttachList"
        Me.AttachList.Size = New System.Drawing.Size(490, 24)
        Me.AttachList.TabIndex = 13
        '
        'BodyText
        '
        Me.BodyText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BodyText.Location = New System.Drawing.Point(5, 117)
        Me.BodyText.Margin = New System.Windows.Forms.Padding(5, 3, 5, 5)
        Me.BodyText.Name = "BodyText"
        Me.BodyText.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.BodyText.Properties.Appearance.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BodyText.Properties.Appearance.Options.UseBackColor = True
        Me.BodyText.Properties.Appearance.Options.UseFont = True
        Me.BodyText.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.BodyText.Size = New System.Drawing.Size(490, 125)
        Me.BodyText.TabIndex = 11
        '
        'LinkPanel
        '
        Me.LinkPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkPanel.Controls.Add(Me.LinkButton)
        Me.LinkPanel.Location = New System.Drawing.Point(5, 247)
        Me.LinkPanel.Margin = New System.Windows.Forms.Padding(5)
        Me.LinkPanel.Name = "LinkPanel"
        Me.LinkPanel.Size = New System.Drawing.Size(490, 22)
        Me.LinkPanel.TabIndex = 15
        Me.LinkPanel.Visible = False
        '
        'LinkButton
        '
        Me.LinkButton.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.LinkButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.LinkButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LinkButton.Image = Nothing
        Me.LinkButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkButton.Location = New System.Drawing.Point(0, 0)
        Me.LinkButton.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkButton.Name = "LinkButton"
        Me.LinkButton.Size = New System.Drawing.Size(490, 22)
        Me.LinkButton.TabIndex = 5
        Me.LinkButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.LinkButton.UseVisualStyleBackColor = True
        '
        'FollowupPanel
        '
        Me.FollowupPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FollowupPanel.Controls.Add(Me.FollowupByText)
        Me.FollowupPanel.Controls.Add(Me.FollowupDateText)
        Me.FollowupPanel.Controls.Add(Me.FollowupByLabel)
        Me.FollowupPanel.Location = New System.Drawing.Point(5, 31)
        Me.FollowupPanel.Margin = New System.Windows.Forms.Padding(5, 2, 5, 0)
        Me.FollowupPanel.Name = "FollowupPanel"
        Me.FollowupPanel.Size = New System.Drawing.Size(490, 24)
        Me.FollowupPanel.TabIndex = 4
        '
        'FollowupByText
        '
        Me.FollowupByText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FollowupByText.Location = New System.Drawing.Point(74, 1)
        Me.FollowupByText.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.FollowupByText.Name = "FollowupByText"
        Me.FollowupByText.Size = New System.Drawing.Size(40, 23)
        Me.FollowupByText.TabIndex = 6
        Me.FollowupByText.WordWrap = False
        '
        'FollowupDateText
        '
        Me.FollowupDateText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FollowupDateText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FollowupDateText.Location = New System.Drawing.Point(116, 1)
        Me.FollowupDateText.Margin = New System.Windows.Forms.Padding(2, 1, 0, 0)
        Me.FollowupDateText.Name = "FollowupDateText"
        Me.FollowupDateText.Size = New System.Drawing.Size(374, 23)
        Me.FollowupDateText.TabIndex = 7
        Me.FollowupDateText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FollowupDateText.WordWrap = False
        '
        'FollowupByLabel
        '
        Me.FollowupByLabel.Location = New System.Drawing.Point(0, 6)
        Me.FollowupByLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.FollowupByLabel.Name = "FollowupByLabel"
        Me.FollowupByLabel.Size = New System.Drawing.Size(72, 15)
        Me.FollowupByLabel.TabIndex = 5
        Me.FollowupByLabel.Text = "Followup by"
        '
        'AddedByPanel
        '
        Me.AddedByPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddedByPanel.Controls.Add(Me.AddedDateText)
        Me.AddedByPanel.Controls.Add(Me.AddedByText)
        Me.AddedByPanel.Controls.Add(Me.AddedByLabel)
        Me.AddedByPanel.Location = New System.Drawing.Point(5, 5)
        Me.AddedByPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.AddedByPanel.Name = "AddedByPanel"
        Me.AddedByPanel.Size = New System.Drawing.Size(490, 24)
        Me.AddedByPanel.TabIndex = 0
        '
        'AddedDateText
        '
        Me.AddedDateText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddedDateText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AddedDateText.Location = New System.Drawing.Point(116, 1)
        Me.AddedDateText.Margin = New System.Windows.Forms.Padding(2, 1, 0, 0)
        Me.AddedDateText.Name = "AddedDateText"
        Me.AddedDateText.Size = New System.Drawing.Size(374, 23)
        Me.AddedDateText.TabIndex = 3
        Me.AddedDateText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.AddedDateText.WordWrap = False
        '
        'AddedByText
        '
        Me.AddedByText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AddedByText.Location = New System.Drawing.Point(74, 1)
        Me.AddedByText.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.AddedByText.Name = "AddedByText"
        Me.AddedByText.Size = New System.Drawing.Size(40, 23)
        Me.AddedByText.TabIndex = 2
        Me.AddedByText.WordWrap = False
        '
        'AddedByLabel
        '
        Me.AddedByLabel.Location = New System.Drawing.Point(0, 6)
        Me.AddedByLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.AddedByLabel.Name = "AddedByLabel"
        Me.AddedByLabel.Size = New System.Drawing.Size(72, 15)
        Me.AddedByLabel.TabIndex = 1
        Me.AddedByLabel.Text = "Added by"
        '
        'NoteControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.NoticePanel)
        Me.Controls.Add(Me.NotePanel)
        Me.Controls.Add(Me.DPIBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "NoteControl"
        Me.Size = New System.Drawing.Size(500, 320)
        Me.NoticePanel.ResumeLayout(False)
        Me.NoticePanel.PerformLayout()
        CType(Me.NoticeIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NotePanel.ResumeLayout(False)
        Me.CompletedPanel.ResumeLayout(False)
        Me.CompletedPanel.PerformLayout()
        CType(Me.BodyText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LinkPanel.ResumeLayout(False)
        Me.FollowupPanel.ResumeLayout(False)
        Me.FollowupPanel.PerformLayout()
        Me.AddedByPanel.ResumeLayout(False)
        Me.AddedByPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AddedByPanel As System.Windows.Forms.Panel
    Friend WithEvents AddedByLabel As System.Windows.Forms.Label
    Friend WithEvents FollowupPanel As System.Windows.Forms.Panel
    Friend WithEvents FollowupByLabel As System.Windows.Forms.Label
    Friend WithEvents CompletedPanel As System.Windows.Forms.Panel
    Friend WithEvents CompletedLabel As System.Windows.Forms.Label
    Friend WithEvents AddedDateText As TextBoxAcct
    Friend WithEvents AddedByText As TextBoxAcct
    Friend WithEvents FollowupByText As TextBoxAcct
    Friend WithEvents FollowupDateText As TextBoxAcct
    Friend WithEvents CompletedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BodyText As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents DPIBox As System.Windows.Forms.Panel
    Friend WithEvents AttachList As AttachmentListControl
    Friend WithEvents NoticePanel As System.Windows.Forms.Panel
    Friend WithEvents NoticeLabel As System.Windows.Forms.Label
    Friend WithEvents NoticeIcon As System.Windows.Forms.PictureBox
    Friend WithEvents LinkPanel As System.Windows.Forms.Panel
    Friend WithEvents LinkButton As ButtonAcct
    Friend WithEvents NotePanel As PanelAcct
    Friend WithEvents BodyTopLine As System.Windows.Forms.Panel

End Class
End Namespace
