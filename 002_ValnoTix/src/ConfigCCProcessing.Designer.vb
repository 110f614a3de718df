<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigCCProcessing
    Inherits ACCTivateApp.ACCTivate.ConfigControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigCCProcessing))
        Me.pnlCCNone = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnConfigCC = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.cmbCCProcessor = New ACCTivateApp.ACCTivate.ComboBoxAcct()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlANet = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnRemoveANet = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.txtANetTransactionKey = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtANetLoginID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlIntuit = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnDisconnectIntuit = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.lblIntuit = New System.Windows.Forms.Label()
        Me.llIntuit = New System.Windows.Forms.LinkLabel()
        Me.pictConnectToQB = New System.Windows.Forms.PictureBox()
        Me.pnlCCNone.SuspendLayout()
        Me.pnlANet.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlIntuit.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pictConnectToQB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlCCNone
        '
        Me.pnlCCNone.Controls.Add(Me.Label3)
        Me.pnlCCNone.Controls.Add(Me.btnConfigCC)
        Me.pnlCCNone.Controls.Add(Me.cmbCCProcessor)
        Me.pnlCCNone.Controls.Add(Me.Label4)
        Me.pnlCCNone.Location = New System.Drawing.Point(17, 38)
        Me.pnlCCNone.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.pnlCCNone.Name = "pnlCCNone"
        Me.pnlCCNone.Size = New System.Drawing.Size(539, 171)
        Me.pnlCCNone.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 12)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(349, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "This company is not currently configured to process credit cards."
        '
        'btnConfigCC
        '
        Me.btnConfigCC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConfigCC.Image = Nothing
        Me.btnConfigCC.Location = New System.Drawing.Point(344, 37)
        Me.btnConfigCC.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnConfigCC.Name = "btnConfigCC"
        Me.btnConfigCC.Size = New System.Drawing.Size(42, 29)
        Me.btnConfigCC.TabIndex = 3
        Me.btnConfigCC.Text = "OK"
        Me.btnConfigCC.UseVisualStyleBackColor = True
        '
        'cmbCCProcessor
        '
        Me.cmbCCProcessor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCCProcessor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbCCProcessor.FormattingEnabled = True
        Me.cmbCCProcessor.Location = New System.Drawing.Point(129, 40)
        Me.cmbCCProcessor.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.cmbCCProcessor.Name = "cmbCCProcessor"
        Me.cmbCCProcessor.Size = New System.Drawing.Size(207, 23)
        Me.cmbCCProcessor.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 44)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Configure for:"
        '
        'pnlANet
        '
        Me.pnlANet.Controls.Add(Me.GroupBox1)
        Me.pnlANet.Location = New System.Drawing.Point(17, 223)
        Me.pnlANet.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.pnlANet.Name = "pnlANet"
        Me.pnlANet.Size = New System.Drawing.Size(539, 178)
        Me.pnlANet.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnRemoveANet)
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Controls.Add(Me.txtANetTransactionKey)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtANetLoginID)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.GroupBox1.Size = New System.Drawing.Size(507, 153)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Authorize.Net"
        '
        'btnRemoveANet
        '
        Me.btnRemoveANet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveANet.Image = Nothing
        Me.btnRemoveANet.Location = New System.Drawing.Point(404, 90)
        Me.btnRemoveANet.Name = "btnRemoveANet"
        Me.btnRemoveANet.Size = New System.Drawing.Size(87, 27)
        Me.btnRemoveANet.TabIndex = 9
        Me.btnRemoveANet.Text = "Unconfigure"
        Me.btnRemoveANet.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.LinkArea = New System.Windows.Forms.LinkArea(214, 35)
        Me.LinkLabel1.Location = New System.Drawing.Point(16, 20)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(475, 63)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = resources.GetString("LinkLabel1.Text")
        Me.LinkLabel1.UseCompatibleTextRendering = True
        '
        'txtANetTransactionKey
        '
        Me.txtANetTransactionKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtANetTransactionKey.Location = New System.Drawing.Point(115, 118)
        Me.txtANetTransactionKey.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtANetTransactionKey.MaxLength = 16
        Me.txtANetTransactionKey.Name = "txtANetTransactionKey"
        Me.txtANetTransactionKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtANetTransactionKey.Size = New System.Drawing.Size(154, 23)
        Me.txtANetTransactionKey.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 121)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Transaction Key"
        '
        'txtANetLoginID
        '
        Me.txtANetLoginID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtANetLoginID.Location = New System.Drawing.Point(115, 92)
        Me.txtANetLoginID.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtANetLoginID.MaxLength = 25
        Me.txtANetLoginID.Name = "txtANetLoginID"
        Me.txtANetLoginID.Size = New System.Drawing.Size(154, 23)
        Me.txtANetLoginID.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 96)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "API Login ID"
        '
        'pnlIntuit
        '
        Me.pnlIntuit.Controls.Add(Me.GroupBox2)
        Me.pnlIntuit.Location = New System.Drawing.Point(17, 415)
        Me.pnlIntuit.Name = "pnlIntuit"
        Me.pnlIntuit.Size = New System.Drawing.Size(539, 196)
        Me.pnlIntuit.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnDisconnectIntuit)
        Me.GroupBox2.Controls.Add(Me.lblIntuit)
        Me.GroupBox2.Controls.Add(Me.llIntuit)
        Me.GroupBox2.Controls.Add(Me.pictConnectToQB)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(507, 167)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Intuit Payments"
        '
        'btnDisconnectIntuit
        '
        Me.btnDisconnectIntuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDisconnectIntuit.Image = Nothing
        Me.btnDisconnectIntuit.Location = New System.Drawing.Point(210, 92)
        Me.btnDisconnectIntuit.Name = "btnDisconnectIntuit"
        Me.btnDisconnectIntuit.Size = New System.Drawing.Size(87, 27)
        Me.btnDisconnectIntuit.TabIndex = 4
        Me.btnDisconnectIntuit.Text = "Disconnect"
        Me.btnDisconnectIntuit.UseVisualStyleBackColor = True
        Me.btnDisconnectIntuit.Visible = False
        '
        'lblIntuit
        '
        Me.lblIntuit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIntuit.Location = New System.Drawing.Point(32, 43)
        Me.lblIntuit.Name = "lblIntuit"
        Me.lblIntuit.Size = New System.Drawing.Size(475, 71)
        Me.lblIntuit.TabIndex = 2
        Me.lblIntuit.Text = "Connected to QuickBooks. Please click Save."
        Me.lblIntuit.Visible = False
        '
        'llIntuit
        '
        Me.llIntuit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llIntuit.LinkArea = New System.Windows.Forms.LinkArea(262, 35)
        Me.llIntuit.Location = New System.Drawing.Point(16, 20)
        Me.llIntuit.Name = "llIntuit"
        Me.llIntuit.Size = New System.Drawing.Size(475, 71)
        Me.llIntuit.TabIndex = 1
        Me.llIntuit.TabStop = True
        Me.llIntuit.Text = resources.GetString("llIntuit.Text")
        Me.llIntuit.UseCompatibleTextRendering = True
        '
        'pictConnectToQB
        '
        Me.pictConnectToQB.Image = My.Resources.Resources.C2QB_default
        Me.pictConnectToQB.Location = New System.Drawing.Point(107, 103)
        Me.pictConnectToQB.Name = "pictConnectToQB"
        Me.pictConnectToQB.Size = New System.Drawing.Size(292, 51)
        Me.pictConnectToQB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pictConnectToQB.TabIndex = 0
        Me.pictConnectToQB.TabStop = False
        '
        'ConfigCCProcessing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.pnlIntuit)
        Me.Controls.Add(Me.pnlCCNone)
        Me.Controls.Add(Me.pnlANet)
        Me.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Name = "ConfigCCProcessing"
        Me.Size = New System.Drawing.Size(582, 623)
        Me.Controls.SetChildIndex(Me.pnlANet, 0)
        Me.Controls.SetChildIndex(Me.pnlCCNone, 0)
        Me.Controls.SetChildIndex(Me.pnlIntuit, 0)
        Me.pnlCCNone.ResumeLayout(False)
        Me.pnlCCNone.PerformLayout()
        Me.pnlANet.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlIntuit.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.pictConnectToQB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlCCNone As System.Windows.Forms.Panel
    Friend WithEvents cmbCCProcessor As ACCTivateApp.ACCTivate.ComboBoxAcct
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnConfigCC As ACCTivateApp.ACCTivate.ButtonAcct
    Friend WithEvents pnlANet As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtANetTransactionKey As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtANetLoginID As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents btnRemoveANet As ACCTivateApp.ACCTivate.ButtonAcct
    Friend WithEvents pnlIntuit As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pictConnectToQB As System.Windows.Forms.PictureBox
    Friend WithEvents llIntuit As System.Windows.Forms.LinkLabel
    Friend WithEvents lblIntuit As Label
    Friend WithEvents btnDisconnectIntuit As ACCTivateApp.ACCTivate.ButtonAcct
End Class
