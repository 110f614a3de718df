Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailGrid
    Inherits System.Windows.Forms.UserControl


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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailGrid))
        Me.Grid = New OurGrid()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.CheckSelectedPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CheckSelectedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckSelectedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SendToExcelItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RestoreSettingsItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DPIBox = New System.Windows.Forms.Panel()
        Me.Images = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnChooserPanel = New System.Windows.Forms.Panel()
        Me.ConfigurationSplitter = New SplitContainerEx()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CheckSelectedPopup.SuspendLayout()
        CType(Me.ConfigurationSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConfigurationSplitter.Panel1.SuspendLayout()
        Me.ConfigurationSplitter.Panel2.SuspendLayout()
        Me.ConfigurationSplitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.Location = New System.Drawing.Point(0, 0)
        Me.Grid.LookAndFeel.SkinName = "Acctivate"
        Me.Grid.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.Grid.MainView = Me.GridView1
        Me.Grid.Margin = New System.Windows.Forms.Padding(0)
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(655, 331)
        Me.Grid.TabIndex = 1
        Me.Grid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.Grid
        Me.GridView1.Name = "GridView1"
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.Grid
        Me.GridView2.Name = "GridView2"
        '
        'CheckSelectedPopup
        '
        Me.CheckSelectedPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSelectedItem, Me.UncheckSelectedItem, Me.PopupSeparator, Me.SendToExcelItem, Me.ToolStripSeparator1, Me.RestoreSettingsItem})
        Me.CheckSelectedPopup.Name = "ContextMenuStrip1"
        Me.CheckSelectedPopup.Size = New System.Drawing.Size(167, 104)
        '
        'CheckSelectedItem
        '
        Me.CheckSelectedItem.Name = "CheckSelectedItem"
        Me.CheckSelectedItem.Size = New System.Drawing.Size(166, 22)
        Me.CheckSelectedItem.Text = "Check selected"
        '
        'UncheckSelectedItem
        '
        Me.UncheckSelectedItem.Name = "UncheckSelectedItem"
        Me.UncheckSelectedItem.Size = New System.Drawing.Size(166, 22)
        Me.UncheckSelectedItem.Text = "Uncheck selected"
        '
        'PopupSeparator
        '
        Me.PopupSeparator.Name = "PopupSeparator"
        Me.PopupSeparator.Size = New System.Drawing.Size(163, 6)
        '
        'SendToExcelItem
        '
        Me.SendToExcelItem.Name = "SendToExcelItem"
        Me.SendToExcelItem.Size = New System.Drawing.Size(166, 22)
        Me.SendToExcelItem.Text = "Send To Excel..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'RestoreSettingsItem
        '
        Me.RestoreSettingsItem.Name = "RestoreSettingsItem"
        Me.RestoreSettingsItem.Size = New System.Drawing.Size(166, 22)
        Me.RestoreSettingsItem.Text = "Restore Settings"
        '
        'DPIBox
        '
        Me.DPIBox.Location = New System.Drawing.Point(0, 0)
        Me.DPIBox.Name = "DPIBox"
        Me.DPIBox.Size = New System.Drawing.Size(96, 96)
        Me.DPIBox.TabIndex = 2
        Me.DPIBox.Visible = False
        '
        'Images
        '
        Me.Images.ImageStream = CType(resources.GetObject("Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Images.TransparentColor = System.Drawing.Color.Transparent
        Me.Images.Images.SetKeyName(0, "green")
        Me.Images.Images.SetKeyName(1, "yellow")
        Me.Images.Images.SetKeyName(2, "red")
        Me.Images.Images.SetKeyName(3, "checkbox")
        Me.Images.Images.SetKeyName(4, "warning")
        '
        'ColumnChooserPanel
        '
        Me.ColumnChooserPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ColumnChooserPanel.Location = New System.Drawing.Point(0, 0)
        Me.ColumnChooserPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ColumnChooserPanel.Name = "ColumnChooserPanel"
        Me.ColumnChooserPanel.Size = New System.Drawing.Size(220, 331)
        Me.ColumnChooserPanel.TabIndex = 1
        '
        'ConfigurationSplitter
        '
        Me.ConfigurationSplitter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ConfigurationSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.ConfigurationSplitter.Location = New System.Drawing.Point(0, 0)
        Me.ConfigurationSplitter.Name = "ConfigurationSplitter"
        '
        'ConfigurationSplitter.Panel1
        '
        Me.ConfigurationSplitter.Panel1.Controls.Add(Me.ColumnChooserPanel)
        Me.ConfigurationSplitter.Panel1MinSize = 220
        '
        'ConfigurationSplitter.Panel2
        '
        Me.ConfigurationSplitter.Panel2.Controls.Add(Me.Grid)
        Me.ConfigurationSplitter.Size = New System.Drawing.Size(879, 331)
        Me.ConfigurationSplitter.SplitterDistance = 220
        Me.ConfigurationSplitter.TabIndex = 1
        '
        'DetailGrid
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.ConfigurationSplitter)
        Me.Controls.Add(Me.DPIBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DetailGrid"
        Me.Size = New System.Drawing.Size(879, 331)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CheckSelectedPopup.ResumeLayout(False)
        Me.ConfigurationSplitter.Panel1.ResumeLayout(False)
        Me.ConfigurationSplitter.Panel2.ResumeLayout(False)
        CType(Me.ConfigurationSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConfigurationSplitter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As OurGrid
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents CheckSelectedPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CheckSelectedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckSelectedItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DPIBox As System.Windows.Forms.Panel
    Friend WithEvents Images As System.Windows.Forms.ImageList
    Friend WithEvents ColumnChooserPanel As System.Windows.Forms.Panel
    Friend WithEvents ConfigurationSplitter As SplitContainerEx
    Friend WithEvents PopupSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SendToExcelItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RestoreSettingsItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
