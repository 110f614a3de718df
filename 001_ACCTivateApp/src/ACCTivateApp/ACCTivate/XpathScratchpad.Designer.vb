Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XpathScratchpad
    Inherits UserControlAcct

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Tabs = New ACCTivateApp.ACCTivate.TabControlAcct()
        Me.TabPage1 = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.ValuesResultGridView = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ValuesLoadButton = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.ValuesXmlText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ValuesSelectText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ValuesMatchText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.TablesResultGridView = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TablesLoadButton = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.TablesXmlText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TablesSelectText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage3 = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.ReferenceText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Tabs.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.ValuesResultGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.TablesResultGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabs
        '
        Me.Tabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabs.Controls.Add(Me.TabPage1)
        Me.Tabs.Controls.Add(Me.TabPage2)
        Me.Tabs.Controls.Add(Me.TabPage3)
        Me.Tabs.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(450, 313)
        Me.Tabs.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.Tabs.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage1.Controls.Add(Me.ValuesResultGridView)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ValuesLoadButton)
        Me.TabPage1.Controls.Add(Me.ValuesXmlText)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.ValuesSelectText)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.ValuesMatchText)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(442, 284)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Values"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ValuesResultGridView
        '
        Me.ValuesResultGridView.AllowUserToAddRows = False
        Me.ValuesResultGridView.AllowUserToDeleteRows = False
        Me.ValuesResultGridView.AllowUserToResizeColumns = False
        Me.ValuesResultGridView.AllowUserToResizeRows = False
        Me.ValuesResultGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuesResultGridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ValuesResultGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ValuesResultGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ValuesResultGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ValuesResultGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ValuesResultGridView.EnableHeadersVisualStyles = False
        Me.ValuesResultGridView.Location = New System.Drawing.Point(49, 166)
        Me.ValuesResultGridView.Name = "ValuesResultGridView"
        Me.ValuesResultGridView.ReadOnly = True
        Me.ValuesResultGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ValuesResultGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ValuesResultGridView.RowHeadersWidth = 20
        Me.ValuesResultGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ValuesResultGridView.Size = New System.Drawing.Size(393, 117)
        Me.ValuesResultGridView.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 166)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Result"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ValuesLoadButton
        '
        Me.ValuesLoadButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ValuesLoadButton.Image = Nothing
        Me.ValuesLoadButton.Location = New System.Drawing.Point(0, 67)
        Me.ValuesLoadButton.Name = "ValuesLoadButton"
        Me.ValuesLoadButton.Size = New System.Drawing.Size(43, 22)
        Me.ValuesLoadButton.TabIndex = 7
        Me.ValuesLoadButton.Text = "Load"
        Me.ValuesLoadButton.UseVisualStyleBackColor = True
        '
        'ValuesXmlText
        '
        Me.ValuesXmlText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuesXmlText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ValuesXmlText.Location = New System.Drawing.Point(49, 47)
        Me.ValuesXmlText.Multiline = True
        Me.ValuesXmlText.Name = "ValuesXmlText"
        Me.ValuesXmlText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ValuesXmlText.Size = New System.Drawing.Size(393, 117)
        Me.ValuesXmlText.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 15)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "XML"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ValuesSelectText
        '
        Me.ValuesSelectText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuesSelectText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ValuesSelectText.Location = New System.Drawing.Point(49, 25)
        Me.ValuesSelectText.Name = "ValuesSelectText"
        Me.ValuesSelectText.Size = New System.Drawing.Size(393, 23)
        Me.ValuesSelectText.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ValuesMatchText
        '
        Me.ValuesMatchText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuesMatchText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ValuesMatchText.Location = New System.Drawing.Point(49, 3)
        Me.ValuesMatchText.Name = "ValuesMatchText"
        Me.ValuesMatchText.Size = New System.Drawing.Size(393, 23)
        Me.ValuesMatchText.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Match"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage2.Controls.Add(Me.TablesResultGridView)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.TablesLoadButton)
        Me.TabPage2.Controls.Add(Me.TablesXmlText)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.TablesSelectText)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(442, 284)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tables"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TablesResultGridView
        '
        Me.TablesResultGridView.AllowUserToAddRows = False
        Me.TablesResultGridView.AllowUserToDeleteRows = False
        Me.TablesResultGridView.AllowUserToResizeColumns = False
        Me.TablesResultGridView.AllowUserToResizeRows = False
        Me.TablesResultGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TablesResultGridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.TablesResultGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TablesResultGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TablesResultGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.TablesResultGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TablesResultGridView.EnableHeadersVisualStyles = False
        Me.TablesResultGridView.Location = New System.Drawing.Point(48, 148)
        Me.TablesResultGridView.Name = "TablesResultGridView"
        Me.TablesResultGridView.ReadOnly = True
        Me.TablesResultGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TablesResultGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.TablesResultGridView.RowHeadersWidth = 20
        Me.TablesResultGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.TablesResultGridView.Size = New System.Drawing.Size(394, 135)
        Me.TablesResultGridView.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 151)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 15)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Result"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TablesLoadButton
        '
        Me.TablesLoadButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TablesLoadButton.Image = Nothing
        Me.TablesLoadButton.Location = New System.Drawing.Point(0, 42)
        Me.TablesLoadButton.Name = "TablesLoadButton"
        Me.TablesLoadButton.Size = New System.Drawing.Size(43, 22)
        Me.TablesLoadButton.TabIndex = 15
        Me.TablesLoadButton.Text = "Load"
        Me.TablesLoadButton.UseVisualStyleBackColor = True
        '
        'TablesXmlText
        '
        Me.TablesXmlText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TablesXmlText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TablesXmlText.Location = New System.Drawing.Point(48, 25)
        Me.TablesXmlText.Multiline = True
        Me.TablesXmlText.Name = "TablesXmlText"
        Me.TablesXmlText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TablesXmlText.Size = New System.Drawing.Size(394, 121)
        Me.TablesXmlText.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 15)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "XML"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TablesSelectText
        '
        Me.TablesSelectText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TablesSelectText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TablesSelectText.Location = New System.Drawing.Point(48, 3)
        Me.TablesSelectText.Name = "TablesSelectText"
        Me.TablesSelectText.Size = New System.Drawing.Size(394, 23)
        Me.TablesSelectText.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Select"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Window
        Me.TabPage3.Controls.Add(Me.ReferenceText)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(442, 284)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Custom Functions"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ReferenceText
        '
        Me.ReferenceText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReferenceText.Location = New System.Drawing.Point(0, 0)
        Me.ReferenceText.Multiline = True
        Me.ReferenceText.Name = "ReferenceText"
        Me.ReferenceText.ReadOnly = True
        Me.ReferenceText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ReferenceText.Size = New System.Drawing.Size(442, 284)
        Me.ReferenceText.TabIndex = 0
        '
        'XpathScratchpad
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Tabs)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "XpathScratchpad"
        Me.Size = New System.Drawing.Size(449, 313)
        Me.Tabs.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.ValuesResultGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.TablesResultGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPage2 As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents TabPage1 As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ValuesLoadButton As ACCTivateApp.ACCTivate.ButtonAcct
    Friend WithEvents ValuesXmlText As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ValuesSelectText As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ValuesMatchText As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Tabs As ACCTivateApp.ACCTivate.TabControlAcct
    Friend WithEvents TablesLoadButton As ACCTivateApp.ACCTivate.ButtonAcct
    Friend WithEvents TablesXmlText As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TablesSelectText As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TablesResultGridView As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents ValuesResultGridView As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents TabPage3 As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents ReferenceText As ACCTivateApp.ACCTivate.TextBoxAcct

End Class
End Namespace
