Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigAvalara
    Inherits ConfigControl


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
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AccountNumberText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.LicenseKeyText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.URLText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.CompanyCodeText = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.TestConnectionButton = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.TopLabel2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TaxItemCombo = New ACCTivateApp.ACCTivate.ComboBoxAcct()
        Me.QuickBooksGroup = New System.Windows.Forms.GroupBox()
        Me.SyncTaxAsLineCheck = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.AccountGroup = New System.Windows.Forms.GroupBox()
        Me.SyncTaxAsLineToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.QuickBooksGroup.SuspendLayout()
        Me.AccountGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Account Number"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 47)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "License Key"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(77, 74)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "URL"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 100)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Company Code"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AccountNumberText
        '
        Me.AccountNumberText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AccountNumberText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AccountNumberText.Location = New System.Drawing.Point(112, 17)
        Me.AccountNumberText.Margin = New System.Windows.Forms.Padding(1)
        Me.AccountNumberText.Name = "AccountNumberText"
        Me.AccountNumberText.Size = New System.Drawing.Size(201, 23)
        Me.AccountNumberText.TabIndex = 1
        '
        'LicenseKeyText
        '
        Me.LicenseKeyText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LicenseKeyText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LicenseKeyText.Location = New System.Drawing.Point(112, 44)
        Me.LicenseKeyText.Margin = New System.Windows.Forms.Padding(1)
        Me.LicenseKeyText.Name = "LicenseKeyText"
        Me.LicenseKeyText.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.LicenseKeyText.Size = New System.Drawing.Size(201, 23)
        Me.LicenseKeyText.TabIndex = 2
        '
        'URLText
        '
        Me.URLText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.URLText.Location = New System.Drawing.Point(112, 70)
        Me.URLText.Margin = New System.Windows.Forms.Padding(1)
        Me.URLText.Name = "URLText"
        Me.URLText.Size = New System.Drawing.Size(201, 23)
        Me.URLText.TabIndex = 3
        '
        'CompanyCodeText
        '
        Me.CompanyCodeText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CompanyCodeText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CompanyCodeText.Location = New System.Drawing.Point(112, 97)
        Me.CompanyCodeText.Margin = New System.Windows.Forms.Padding(1)
        Me.CompanyCodeText.Name = "CompanyCodeText"
        Me.CompanyCodeText.Size = New System.Drawing.Size(201, 23)
        Me.CompanyCodeText.TabIndex = 4
        '
        'TestConnectionButton
        '
        Me.TestConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TestConnectionButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TestConnectionButton.Image = Nothing
        Me.TestConnectionButton.Location = New System.Drawing.Point(192, 126)
        Me.TestConnectionButton.Name = "TestConnectionButton"
        Me.TestConnectionButton.Size = New System.Drawing.Size(121, 25)
        Me.TestConnectionButton.TabIndex = 5
        Me.TestConnectionButton.Text = "Test Connection"
        Me.TestConnectionButton.UseVisualStyleBackColor = True
        '
        'TopLabel2
        '
        Me.TopLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopLabel2.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopLabel2.ForeColor = System.Drawing.Color.Blue
        Me.TopLabel2.Location = New System.Drawing.Point(3, 0)
        Me.TopLabel2.Name = "TopLabel2"
        Me.TopLabel2.Size = New System.Drawing.Size(323, 25)
        Me.TopLabel2.TabIndex = 0
        Me.TopLabel2.Text = "Avalara"
        Me.TopLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 15)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Tax Line Item"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TaxItemCombo
        '
        Me.TaxItemCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TaxItemCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TaxItemCombo.FormattingEnabled = True
        Me.TaxItemCombo.Location = New System.Drawing.Point(112, 18)
        Me.TaxItemCombo.Margin = New System.Windows.Forms.Padding(1)
        Me.TaxItemCombo.Name = "TaxItemCombo"
        Me.TaxItemCombo.Size = New System.Drawing.Size(201, 23)
        Me.TaxItemCombo.TabIndex = 7
        '
        'QuickBooksGroup
        '
        Me.QuickBooksGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuickBooksGroup.Controls.Add(Me.SyncTaxAsLineCheck)
        Me.QuickBooksGroup.Controls.Add(Me.Label5)
        Me.QuickBooksGroup.Controls.Add(Me.TaxItemCombo)
        Me.QuickBooksGroup.Location = New System.Drawing.Point(1, 186)
        Me.QuickBooksGroup.Margin = New System.Windows.Forms.Padding(1)
        Me.QuickBooksGroup.Name = "QuickBooksGroup"
        Me.QuickBooksGroup.Padding = New System.Windows.Forms.Padding(1)
        Me.QuickBooksGroup.Size = New System.Drawing.Size(328, 48)
        Me.QuickBooksGroup.TabIndex = 6
        Me.QuickBooksGroup.TabStop = False
        Me.QuickBooksGroup.Text = "QuickBooks"
        Me.QuickBooksGroup.Visible = False
        '
        'SyncTaxAsLineCheck
        '
        Me.SyncTaxAsLineCheck.AutoSize = True
        Me.SyncTaxAsLineCheck.Location = New System.Drawing.Point(112, 47)
        Me.SyncTaxAsLineCheck.Name = "SyncTaxAsLineCheck"
        Me.SyncTaxAsLineCheck.Size = New System.Drawing.Size(105, 19)
        Me.SyncTaxAsLineCheck.TabIndex = 8
        Me.SyncTaxAsLineCheck.Text = "Sync tax as line"
        Me.SyncTaxAsLineCheck.UseVisualStyleBackColor = True
        Me.SyncTaxAsLineCheck.Visible = False
        '
        'AccountGroup
        '
        Me.AccountGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AccountGroup.Controls.Add(Me.Label1)
        Me.AccountGroup.Controls.Add(Me.Label2)
        Me.AccountGroup.Controls.Add(Me.Label3)
        Me.AccountGroup.Controls.Add(Me.TestConnectionButton)
        Me.AccountGroup.Controls.Add(Me.Label4)
        Me.AccountGroup.Controls.Add(Me.CompanyCodeText)
        Me.AccountGroup.Controls.Add(Me.AccountNumberText)
        Me.AccountGroup.Controls.Add(Me.URLText)
        Me.AccountGroup.Controls.Add(Me.LicenseKeyText)
        Me.AccountGroup.Location = New System.Drawing.Point(1, 27)
        Me.AccountGroup.Margin = New System.Windows.Forms.Padding(1)
        Me.AccountGroup.Name = "AccountGroup"
        Me.AccountGroup.Padding = New System.Windows.Forms.Padding(1)
        Me.AccountGroup.Size = New System.Drawing.Size(328, 157)
        Me.AccountGroup.TabIndex = 0
        Me.AccountGroup.TabStop = False
        Me.AccountGroup.Text = "Account"
        '
        'ConfigAvalara
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.QuickBooksGroup)
        Me.Controls.Add(Me.AccountGroup)
        Me.Controls.Add(Me.TopLabel2)
        Me.Name = "ConfigAvalara"
        Me.Size = New System.Drawing.Size(330, 235)
        Me.Controls.SetChildIndex(Me.TopLabel2, 0)
        Me.Controls.SetChildIndex(Me.AccountGroup, 0)
        Me.Controls.SetChildIndex(Me.QuickBooksGroup, 0)
        Me.QuickBooksGroup.ResumeLayout(False)
        Me.QuickBooksGroup.PerformLayout()
        Me.AccountGroup.ResumeLayout(False)
        Me.AccountGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AccountNumberText As ACCTivate.TextBoxAcct
    Friend WithEvents LicenseKeyText As ACCTivate.TextBoxAcct
    Friend WithEvents URLText As ACCTivate.TextBoxAcct
    Friend WithEvents CompanyCodeText As ACCTivate.TextBoxAcct
    Friend WithEvents TestConnectionButton As ACCTivate.ButtonAcct
    Friend WithEvents TopLabel2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TaxItemCombo As ACCTivate.ComboBoxAcct
    Friend WithEvents QuickBooksGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AccountGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SyncTaxAsLineCheck As ACCTivate.CheckBoxAcct
    Friend WithEvents SyncTaxAsLineToolTip As System.Windows.Forms.ToolTip

End Class
End Namespace
