Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InvVoid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSession = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.TransactionGrid = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnFindSession = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnVoid = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRefresh = New System.Windows.Forms.ToolStripButton()
        CType(Me.TransactionGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Session"
        '
        'txtSession
        '
        Me.txtSession.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSession.Location = New System.Drawing.Point(70, 29)
        Me.txtSession.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtSession.MaxLength = 9
        Me.txtSession.Name = "txtSession"
        Me.txtSession.Size = New System.Drawing.Size(60, 23)
        Me.txtSession.TabIndex = 1
        '
        'TransactionGrid
        '
        Me.TransactionGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TransactionGrid.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.TransactionGrid.Location = New System.Drawing.Point(12, 55)
        Me.TransactionGrid.MainView = Me.GridView1
        Me.TransactionGrid.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.TransactionGrid.Name = "TransactionGrid"
        Me.TransactionGrid.Size = New System.Drawing.Size(471, 242)
        Me.TransactionGrid.TabIndex = 2
        Me.TransactionGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.EvenRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GridView1.Appearance.EvenRow.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GridView1.Appearance.EvenRow.Options.UseBackColor = True
        Me.GridView1.Appearance.OddRow.Options.UseBackColor = True
        Me.GridView1.DetailHeight = 404
        Me.GridView1.GridControl = Me.TransactionGrid
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsCustomization.AllowQuickHideColumns = False
        Me.GridView1.OptionsMenu.EnableColumnMenu = False
        Me.GridView1.OptionsMenu.EnableFooterMenu = False
        Me.GridView1.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.EnableAppearanceEvenRow = True
        Me.GridView1.OptionsView.EnableAppearanceOddRow = True
        '
        'btnFindSession
        '
        Me.btnFindSession.CausesValidation = False
        Me.btnFindSession.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFindSession.Image = Nothing
        Me.btnFindSession.Location = New System.Drawing.Point(133, 29)
        Me.btnFindSession.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnFindSession.Name = "btnFindSession"
        Me.btnFindSession.Size = New System.Drawing.Size(26, 24)
        Me.btnFindSession.TabIndex = 3
        Me.btnFindSession.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnVoid, Me.ToolStripSeparator1, Me.btnRefresh})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(495, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnVoid
        '
        Me.btnVoid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnVoid.Name = "btnVoid"
        Me.btnVoid.Size = New System.Drawing.Size(34, 22)
        Me.btnVoid.Text = "Void"
        Me.btnVoid.ToolTipText = "Void inventory session"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnRefresh
        '
        Me.btnRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(23, 22)
        Me.btnRefresh.Text = "Refresh"
        '
        'InvVoid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnFindSession)
        Me.Controls.Add(Me.TransactionGrid)
        Me.Controls.Add(Me.txtSession)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Name = "InvVoid"
        Me.Size = New System.Drawing.Size(495, 309)
        CType(Me.TransactionGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSession As TextBoxAcct
    Friend WithEvents TransactionGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents btnFindSession As ButtonAcct
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnVoid As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView

End Class
End Namespace
