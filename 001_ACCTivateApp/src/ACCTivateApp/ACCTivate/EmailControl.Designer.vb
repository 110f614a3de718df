Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailControl
    Inherits UserControlAcct

    'Form overrides dispose to clean up the component list.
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
        Me.UserPanel = New System.Windows.Forms.Panel()
        Me.UserName = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.UserLabel = New System.Windows.Forms.Label()
        Me.SentDate = New System.Windows.Forms.Label()
        Me.FromPanel = New System.Windows.Forms.Panel()
        Me.FromText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.FromLabel = New System.Windows.Forms.Label()
        Me.ToPanel = New System.Windows.Forms.Panel()
        Me.ToText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.ToLabel = New System.Windows.Forms.Label()
        Me.CcPanel = New System.Windows.Forms.Panel()
        Me.CcText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.CcLabel = New System.Windows.Forms.Label()
        Me.BccPanel = New System.Windows.Forms.Panel()
        Me.BccText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.BccLabel = New System.Windows.Forms.Label()
        Me.SubjectPanel = New System.Windows.Forms.Panel()
        Me.SubjectText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.SubjectLabel = New System.Windows.Forms.Label()
        Me.BodyText = New DevExpress.XtraEditors.MemoEdit()
        Me.DPIBox = New System.Windows.Forms.Panel()
        Me.AttachList = New ACCTivateApp.ACCTivate.AttachmentListControl()
        Me.BodyTopLine = New System.Windows.Forms.Panel()
        Me.UserPanel.SuspendLayout()
        Me.FromPanel.SuspendLayout()
        Me.ToPanel.SuspendLayout()
        Me.CcPanel.SuspendLayout()
        Me.BccPanel.SuspendLayout()
        Me.SubjectPanel.SuspendLayout()
        CType(Me.BodyText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserPanel
        '
        Me.UserPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserPanel.Controls.Add(Me.UserName)
        Me.UserPanel.Controls.Add(Me.UserLabel)
        Me.UserPanel.Controls.Add(Me.SentDate)
        Me.UserPanel.Location = New System.Drawing.Point(5, 5)
        Me.UserPanel.Margin = New System.Windows.Forms.Padding(5, 5, 5, 3)
        Me.UserPanel.Name = "UserPanel"
        Me.UserPanel.Size = New System.Drawing.Size(490, 16)
        Me.UserPanel.TabIndex = 0
        '
        'UserName
        '
        Me.UserName.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.UserName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.UserName.Location = New System.Drawing.Point(60, 2)
        Me.UserName.Name = "UserName"
        Me.UserName.ReadOnly = True
        Me.UserName.Size = New System.Drawing.Size(250, 16)
        Me.UserName.TabIndex = 2
        '
        'UserLabel
        '
        Me.UserLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserLabel.Location = New System.Drawing.Point(0, 2)
        Me.UserLabel.Name = "UserLabel"
        Me.UserLabel.Size = New System.Drawing.Size(60, 15)
        Me.UserLabel.TabIndex = 1
        Me.UserLabel.Text = "User"
        '
        'SentDate
        '
        Me.SentDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SentDate.AutoSize = True
        Me.SentDate.Location = New System.Drawing.Point(326, 2)
        Me.SentDate.Name = "SentDate"
        Me.SentDate.Size = New System.Drawing.Size(168, 15)
        Me.SentDate.TabIndex = 3
        Me.SentDate.Text = "Sent: Day 01/01/2001 01:01 PM"
        Me.SentDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FromPanel
        '
        Me.FromPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FromPanel.Controls.Add(Me.FromText)
        Me.FromPanel.Controls.Add(Me.FromLabel)
        Me.FromPanel.Location = New System.Drawing.Point(5, 25)
        Me.FromPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.FromPanel.Name = "FromPanel"
        Me.FromPanel.Size = New System.Drawing.Size(490, 24)
        Me.FromPanel.TabIndex = 4
        '
        'FromText
        '
        Me.FromText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FromText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FromText.Location = New System.Drawing.Point(60, 1)
        Me.FromText.Name = "FromText"
        Me.FromText.Size = New System.Drawing.Size(430, 23)
        Me.FromText.TabIndex = 6
        Me.FromText.WordWrap = False
        '
        'FromLabel
        '
        Me.FromLabel.Location = New System.Drawing.Point(0, 6)
        Me.FromLabel.Name = "FromLabel"
        Me.FromLabel.Size = New System.Drawing.Size(60, 15)
        Me.FromLabel.TabIndex = 5
        Me.FromLabel.Text = "From"
        '
        'ToPanel
        '
        Me.ToPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToPanel.Controls.Add(Me.ToText)
        Me.ToPanel.Controls.Add(Me.ToLabel)
        Me.ToPanel.Location = New System.Drawing.Point(5, 51)
        Me.ToPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.ToPanel.Name = "ToPanel"
        Me.ToPanel.Size = New System.Drawing.Size(490, 24)
        Me.ToPanel.TabIndex = 7
        '
        'ToText
        '
        Me.ToText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToText.Location = New System.Drawing.Point(60, 1)
        Me.ToText.Name = "ToText"
        Me.ToText.Size = New System.Drawing.Size(430, 23)
        Me.ToText.TabIndex = 9
        Me.ToText.WordWrap = False
        '
        'ToLabel
        '
        Me.ToLabel.Location = New System.Drawing.Point(0, 6)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(60, 15)
        Me.ToLabel.TabIndex = 8
        Me.ToLabel.Text = "To"
        '
        'CcPanel
        '
        Me.CcPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CcPanel.Controls.Add(Me.CcText)
        Me.CcPanel.Controls.Add(Me.CcLabel)
        Me.CcPanel.Location = New System.Drawing.Point(5, 77)
        Me.CcPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.CcPanel.Name = "CcPanel"
        Me.CcPanel.Size = New System.Drawing.Size(490, 24)
        Me.CcPanel.TabIndex = 10
        '
        'CcText
        '
        Me.CcText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CcText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CcText.Location = New System.Drawing.Point(60, 1)
        Me.CcText.Name = "CcText"
        Me.CcText.Size = New System.Drawing.Size(430, 23)
        Me.CcText.TabIndex = 12
        Me.CcText.WordWrap = False
        '
        'CcLabel
        '
        Me.CcLabel.Location = New System.Drawing.Point(0, 6)
        Me.CcLabel.Name = "CcLabel"
        Me.CcLabel.Size = New System.Drawing.Size(60, 15)
        Me.CcLabel.TabIndex = 11
        Me.CcLabel.Text = "Cc"
        '
        'BccPanel
        '
        Me.BccPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BccPanel.Controls.Add(Me.BccText)
        Me.BccPanel.Controls.Add(Me.BccLabel)
        Me.BccPanel.Location = New System.Drawing.Point(5, 103)
        Me.BccPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.BccPanel.Name = "BccPanel"
        Me.BccPanel.Size = New System.Drawing.Size(490, 24)
        Me.BccPanel.TabIndex = 13
        '
        'BccText
        '
        Me.BccText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BccText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BccText.Location = New System.Drawing.Point(60, 1)
        Me.BccText.Name = "BccText"
        Me.BccText.Size = New System.Drawing.Size(430, 23)
        Me.BccText.TabIndex = 15
        Me.BccText.WordWrap = False
        '
        'BccLabel
        '
        Me.BccLabel.Location = New System.Drawing.Point(0, 6)
        Me.BccLabel.Name = "BccLabel"
        Me.BccLabel.Size = New System.Drawing.Size(60, 15)
        Me.BccLabel.TabIndex = 14
        Me.BccLabel.Text = "Bcc"
        '
        'SubjectPanel
        '
        Me.SubjectPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubjectPanel.Controls.Add(Me.SubjectText)
        Me.SubjectPanel.Controls.Add(Me.SubjectLabel)
        Me.SubjectPanel.Location = New System.Drawing.Point(5, 129)
        Me.SubjectPanel.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.SubjectPanel.Name = "SubjectPanel"
        Me.SubjectPanel.Size = New System.Drawing.Size(490, 24)
        Me.SubjectPanel.TabIndex = 16
        '
        'SubjectText
        '
        Me.SubjectText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubjectText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SubjectText.Location = New System.Drawing.Point(60, 1)
        Me.SubjectText.Name = "SubjectText"
        Me.SubjectText.Size = New System.Drawing.Size(430, 23)
        Me.SubjectText.TabIndex = 18
        Me.SubjectText.WordWrap = False
        '
        'SubjectLabel
        '
        Me.SubjectLabel.Location = New System.Drawing.Point(0, 6)
        Me.SubjectLabel.Name = "SubjectLabel"
        Me.SubjectLabel.Size = New System.Drawing.Size(60, 15)
        Me.SubjectLabel.TabIndex = 17
        Me.SubjectLabel.Text = "Subject"
        '
        'BodyText
        '
        Me.BodyText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BodyText.Location = New System.Drawing.Point(5, 185)
        Me.BodyText.Margin = New System.Windows.Forms.Padding(3, 3, 3, 5)
        Me.BodyText.Name = "BodyText"
        Me.BodyText.Properties.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.BodyText.Properties.Appearance.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BodyText.Properties.Appearance.Options.UseBackColor = True
        Me.BodyText.Properties.Appearance.Options.UseFont = True
        Me.BodyText.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.BodyText.Size = New System.Drawing.Size(490, 190)
        Me.BodyText.TabIndex = 20
        '
        'DPIBox
        '
        Me.DPIBox.Location = New System.Drawing.Point(0, 0)
        Me.DPIBox.Name = "DPIBox"
        Me.DPIBox.Size = New System.Drawing.Size(96, 96)
        Me.DPIBox.TabIndex = 10
        Me.DPIBox.Visible = False
        '
        'AttachList
        '
        Me.AttachList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachList.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachList.ListBoxLeft = 60
        Me.AttachList.Location = New System.Drawing.Point(5, 153)
        Me.AttachList.Margin = New System.Windows.Forms.Padding(5)
        Me.AttachList.Name = "AttachList"
        Me.AttachList.Size = New System.Drawing.Size(490, 24)
        Me.AttachList.TabIndex = 19
        '
        'BodyTopLine
        '
        Me.BodyTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BodyTopLine.BackColor = System.Drawing.SystemColors.ControlDark
        Me.BodyTopLine.Location = New System.Drawing.Point(5, 182)
        Me.BodyTopLine.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.BodyTopLine.Name = "BodyTopLine"
        Me.BodyTopLine.Size = New System.Drawing.Size(490, 1)
        Me.BodyTopLine.TabIndex = 21
        '
        'EmailControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.AttachList)
        Me.Controls.Add(Me.BodyTopLine)
        Me.Controls.Add(Me.BodyText)
        Me.Controls.Add(Me.SubjectPanel)
        Me.Controls.Add(Me.BccPanel)
        Me.Controls.Add(Me.CcPanel)
        Me.Controls.Add(Me.ToPanel)
        Me.Controls.Add(Me.FromPanel)
        Me.Controls.Add(Me.UserPanel)
        Me.Controls.Add(Me.DPIBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "EmailControl"
        Me.Size = New System.Drawing.Size(500, 380)
        Me.UserPanel.ResumeLayout(False)
        Me.UserPanel.PerformLayout()
        Me.FromPanel.ResumeLayout(False)
        Me.FromPanel.PerformLayout()
        Me.ToPanel.ResumeLayout(False)
        Me.ToPanel.PerformLayout()
        Me.CcPanel.ResumeLayout(False)
        Me.CcPanel.PerformLayout()
        Me.BccPanel.ResumeLayout(False)
        Me.BccPanel.PerformLayout()
        Me.SubjectPanel.ResumeLayout(False)
        Me.SubjectPanel.PerformLayout()
        CType(Me.BodyText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents SentDate As System.Windows.Forms.Label
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents FromPanel As System.Windows.Forms.Panel
    Friend WithEvents FromText As TextBoxAcct
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents ToPanel As System.Windows.Forms.Panel
    Friend WithEvents ToText As TextBoxAcct
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents CcPanel As System.Windows.Forms.Panel
    Friend WithEvents CcText As TextBoxAcct
    Friend WithEvents CcLabel As System.Windows.Forms.Label
    Friend WithEvents BccPanel As System.Windows.Forms.Panel
    Friend WithEvents BccText As TextBoxAcct
    Friend WithEvents BccLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectPanel As System.Windows.Forms.Panel
    Friend WithEvents SubjectText As TextBoxAcct
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents BodyText As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents UserName As TextBoxAcct
    Friend WithEvents DPIBox As System.Windows.Forms.Panel
    Friend WithEvents AttachList As AttachmentListControl
    Friend WithEvents BodyTopLine As System.Windows.Forms.Panel

End Class
End Namespace
