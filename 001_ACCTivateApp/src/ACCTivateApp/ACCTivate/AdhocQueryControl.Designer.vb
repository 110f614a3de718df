Option Explicit On
Option Strict On

Namespace ACCTivateApp.ACCTivate
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class AdhocQueryControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      SyncLock Me
        If Me.PermissionGridDropdown IsNot Nothing Then
          Me.PermissionGridDropdown.Handle = 0
          Me.PermissionGridDropdown = Nothing
        End If
        If Me.AsyncQuery IsNot Nothing Then
          Me.AsyncQuery.Cancel()
        End If
      End SyncLock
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
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdhocQueryControl))
      Me.LoadAllLabel = New AxXtremeMarkup.AxMarkupLabel()
      Me.CommandBars = New AxXtremeCommandBars.AxCommandBars()
      Me.DataSetList = New ACCTivate.ComboBoxAcct()
      Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
      Me.FormatLabel = New System.Windows.Forms.Label()
      Me.QueryIDText = New ACCTivate.TextBoxAcct()
      Me.QueryLookupButton = New ACCTivate.ButtonAcct()
      Me.FormatCombo = New ACCTivate.ComboBoxAcct()
      Me.DataSetLabel = New System.Windows.Forms.Label()
      Me.QueryLabel = New System.Windows.Forms.Label()
      Me.PivotFieldMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
      Me.TopPivotFieldMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.HeaderPanel = New System.Windows.Forms.Panel()
      Me.ViewListQuery = New ACCTivate.AsyncDatabaseCommand()
      Me.BlankLabel = New AxXtremeMarkup.AxMarkupLabel()
      Me.DescriptionText = New ACCTivate.TextBoxAcct()
      Me.DescriptionLabel = New System.Windows.Forms.Label()
      Me.AsyncQuery = New ACCTivate.AsyncDatabaseCommand()
      Me.ShowLoadingTimer = New System.Windows.Forms.Timer(Me.components)
      Me.AsyncPagingQuery = New ACCTivate.AsyncPagingDatasource()
      CType(Me.LoadAllLabel, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.PivotFieldMenu.SuspendLayout()
      Me.HeaderPanel.SuspendLayout()
      CType(Me.BlankLabel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'LoadAllLabel
      '
      Me.LoadAllLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.LoadAllLabel.Enabled = True
      Me.LoadAllLabel.Location = New System.Drawing.Point(0, 373)
      Me.LoadAllLabel.Name = "LoadAllLabel"
      Me.LoadAllLabel.OcxState = CType(resources.GetObject("LoadAllLabel.OcxState"), System.Windows.Forms.AxHost.State)
      Me.LoadAllLabel.Size = New System.Drawing.Size(879, 36)
      Me.LoadAllLabel.TabIndex = 12
      Me.LoadAllLabel.Visible = False
      '
      'CommandBars
      '
      Me.CommandBars.Enabled = True
      Me.CommandBars.Location = New System.Drawing.Point(4, 3)
      Me.CommandBars.Name = "CommandBars"
      Me.CommandBars.OcxState = CType(resources.GetObject("CommandBars.OcxState"), System.Windows.Forms.AxHost.State)
      Me.CommandBars.Size = New System.Drawing.Size(24, 24)
      Me.CommandBars.TabIndex = 1
      '
      'DataSetList
      '
      Me.DataSetList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.DataSetList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.DataSetList.FormattingEnabled = True
      Me.DataSetList.Location = New System.Drawing.Point(810, 37)
      Me.DataSetList.Margin = New System.Windows.Forms.Padding(1)
      Me.DataSetList.Name = "DataSetList"
      Me.DataSetList.Size = New System.Drawing.Size(212, 23)
      Me.DataSetList.TabIndex = 10
      '
      'FormatLabel
      '
      Me.FormatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.FormatLabel.AutoSize = True
      Me.FormatLabel.Location = New System.Drawing.Point(636, 40)
      Me.FormatLabel.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
      Me.FormatLabel.Name = "FormatLabel"
      Me.FormatLabel.Size = New System.Drawing.Size(32, 15)
      Me.FormatLabel.TabIndex = 7
      Me.FormatLabel.Text = "Type"
      '
      'QueryIDText
      '
      Me.QueryIDText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.QueryIDText.Location = New System.Drawing.Point(49, 37)
      Me.QueryIDText.Margin = New System.Windows.Forms.Padding(1)
      Me.QueryIDText.MaxLength = 15
      Me.QueryIDText.Name = "QueryIDText"
      Me.QueryIDText.Size = New System.Drawing.Size(156, 23)
      Me.QueryIDText.TabIndex = 3
      '
      'QueryLookupButton
      '
      Me.QueryLookupButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.QueryLookupButton.Image = Nothing
      Me.QueryLookupButton.Location = New System.Drawing.Point(208, 36)
      Me.QueryLookupButton.Margin = New System.Windows.Forms.Padding(1)
      Me.QueryLookupButton.Name = "QueryLookupButton"
      Me.QueryLookupButton.Size = New System.Drawing.Size(26, 25)
      Me.QueryLookupButton.TabIndex = 4
      Me.QueryLookupButton.UseVisualStyleBackColor = True
      '
      'FormatCombo
      '
      Me.FormatCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.FormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.FormatCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.FormatCombo.FormattingEnabled = True
      Me.FormatCombo.Location = New System.Drawing.Point(674, 37)
      Me.FormatCombo.Margin = New System.Windows.Forms.Padding(1)
      Me.FormatCombo.Name = "FormatCombo"
      Me.FormatCombo.Size = New System.Drawing.Size(95, 23)
      Me.FormatCombo.TabIndex = 8
      '
      'DataSetLabel
      '
      Me.DataSetLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.DataSetLabel.AutoSize = True
      Me.DataSetLabel.Location = New System.Drawing.Point(772, 40)
      Me.DataSetLabel.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
      Me.DataSetLabel.Name = "DataSetLabel"
      Me.DataSetLabel.Size = New System.Drawing.Size(31, 15)
      Me.DataSetLabel.TabIndex = 9
      Me.DataSetLabel.Text = "Data"
      '
      'QueryLabel
      '
      Me.QueryLabel.AutoSize = True
      Me.QueryLabel.Location = New System.Drawing.Point(6, 40)
      Me.QueryLabel.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
      Me.QueryLabel.Name = "QueryLabel"
      Me.QueryLabel.Size = New System.Drawing.Size(39, 15)
      Me.QueryLabel.TabIndex = 2
      Me.QueryLabel.Text = "Query"
      '
      'PivotFieldMenu
      '
      Me.PivotFieldMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopPivotFieldMenuItem})
      Me.PivotFieldMenu.Name = "ContextMenuStrip1"
      Me.PivotFieldMenu.Size = New System.Drawing.Size(104, 26)
      '
      'TopPivotFieldMenuItem
      '
      Me.TopPivotFieldMenuItem.Name = "TopPivotFieldMenuItem"
      Me.TopPivotFieldMenuItem.Size = New System.Drawing.Size(103, 22)
      Me.TopPivotFieldMenuItem.Text = "Top..."
      '
      'HeaderPanel
      '
      Me.HeaderPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.HeaderPanel.Controls.Add(Me.ViewListQuery)
      Me.HeaderPanel.Controls.Add(Me.BlankLabel)
      Me.HeaderPanel.Controls.Add(Me.QueryLabel)
      Me.HeaderPanel.Controls.Add(Me.QueryIDText)
      Me.HeaderPanel.Controls.Add(Me.QueryLookupButton)
      Me.HeaderPanel.Controls.Add(Me.DescriptionText)
      Me.HeaderPanel.Controls.Add(Me.FormatCombo)
      Me.HeaderPanel.Controls.Add(Me.DataSetList)
      Me.HeaderPanel.Controls.Add(Me.CommandBars)
      Me.HeaderPanel.Controls.Add(Me.DescriptionLabel)
      Me.HeaderPanel.Controls.Add(Me.FormatLabel)
      Me.HeaderPanel.Controls.Add(Me.DataSetLabel)
      Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
      Me.HeaderPanel.Name = "HeaderPanel"
      Me.HeaderPanel.Size = New System.Drawing.Size(1025, 65)
      Me.HeaderPanel.TabIndex = 0
      '
      'ViewListQuery
      '
      Me.ViewListQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
      Me.ViewListQuery.BackgroundColor = 16448250
      Me.ViewListQuery.ForeColor = System.Drawing.SystemColors.ControlText
      Me.ViewListQuery.ForegroundColor = -2147483630
      Me.ViewListQuery.Location = New System.Drawing.Point(388, 3)
      Me.ViewListQuery.Name = "ViewListQuery"
      Me.ViewListQuery.Size = New System.Drawing.Size(136, 28)
      Me.ViewListQuery.TabIndex = 12
      Me.ViewListQuery.Visible = False
      '
      'BlankLabel
      '
      Me.BlankLabel.Enabled = True
      Me.BlankLabel.Location = New System.Drawing.Point(397, 8)
      Me.BlankLabel.Name = "BlankLabel"
      Me.BlankLabel.OcxState = CType(resources.GetObject("BlankLabel.OcxState"), System.Windows.Forms.AxHost.State)
      Me.BlankLabel.Size = New System.Drawing.Size(24, 21)
      Me.BlankLabel.TabIndex = 11
      Me.BlankLabel.Visible = False
      '
      'DescriptionText
      '
      Me.DescriptionText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.DescriptionText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.DescriptionText.Location = New System.Drawing.Point(308, 37)
      Me.DescriptionText.Margin = New System.Windows.Forms.Padding(1)
      Me.DescriptionText.MaxLength = 50
      Me.DescriptionText.Name = "DescriptionText"
      Me.DescriptionText.Size = New System.Drawing.Size(325, 23)
      Me.DescriptionText.TabIndex = 6
      '
      'DescriptionLabel
      '
      Me.DescriptionLabel.AutoSize = True
      Me.DescriptionLabel.Location = New System.Drawing.Point(236, 40)
      Me.DescriptionLabel.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
      Me.DescriptionLabel.Name = "DescriptionLabel"
      Me.DescriptionLabel.Size = New System.Drawing.Size(67, 15)
      Me.DescriptionLabel.TabIndex = 5
      Me.DescriptionLabel.Text = "Description"
      '
      'AsyncQuery
      '
      Me.AsyncQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
      Me.AsyncQuery.BackgroundColor = 16448250
      Me.AsyncQuery.ForeColor = System.Drawing.SystemColors.ControlText
      Me.AsyncQuery.ForegroundColor = -2147483630
      Me.AsyncQuery.Location = New System.Drawing.Point(430, 201)
      Me.AsyncQuery.Name = "AsyncQuery"
      Me.AsyncQuery.Size = New System.Drawing.Size(163, 69)
      Me.AsyncQuery.TabIndex = 13
      Me.AsyncQuery.Visible = False
      '
      'ShowLoadingTimer
      '
      Me.ShowLoadingTimer.Interval = 200
      '
      'AsyncPagingQuery
      '
      Me.AsyncPagingQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
      Me.AsyncPagingQuery.BackgroundColor = 12640511
      Me.AsyncPagingQuery.CountComplete = False
      Me.AsyncPagingQuery.ForeColor = System.Drawing.SystemColors.ControlText
      Me.AsyncPagingQuery.ForegroundColor = -2147483630
      Me.AsyncPagingQuery.Location = New System.Drawing.Point(430, 125)
      Me.AsyncPagingQuery.Name = "AsyncPagingQuery"
      Me.AsyncPagingQuery.Size = New System.Drawing.Size(163, 69)
      Me.AsyncPagingQuery.TabIndex = 14
      Me.AsyncPagingQuery.Visible = False
      '
      'AdhocQueryControl
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
      Me.Controls.Add(Me.AsyncPagingQuery)
      Me.Controls.Add(Me.AsyncQuery)
      Me.Controls.Add(Me.LoadAllLabel)
      Me.Controls.Add(Me.HeaderPanel)
      Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Name = "AdhocQueryControl"
      Me.Size = New System.Drawing.Size(1025, 472)
      CType(Me.LoadAllLabel, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).EndInit()
      Me.PivotFieldMenu.ResumeLayout(False)
      Me.HeaderPanel.ResumeLayout(False)
      Me.HeaderPanel.PerformLayout()
      CType(Me.BlankLabel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataSetList As ComboBoxAcct
    Friend WithEvents CommandBars As AxXtremeCommandBars.AxCommandBars
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LoadAllLabel As AxXtremeMarkup.AxMarkupLabel
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents QueryIDText As TextBoxAcct
    Friend WithEvents QueryLookupButton As ButtonAcct
    Friend WithEvents FormatCombo As ComboBoxAcct
    Friend WithEvents DataSetLabel As System.Windows.Forms.Label
    Friend WithEvents QueryLabel As System.Windows.Forms.Label
    Friend WithEvents PivotFieldMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TopPivotFieldMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionText As ACCTivate.TextBoxAcct
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents BlankLabel As AxXtremeMarkup.AxMarkupLabel
    Friend WithEvents AsyncQuery As ACCTivate.AsyncDatabaseCommand
    Friend WithEvents ViewListQuery As ACCTivate.AsyncDatabaseCommand
    Friend WithEvents ShowLoadingTimer As System.Windows.Forms.Timer
    Friend WithEvents AsyncPagingQuery As AsyncPagingDatasource
  End Class
End Namespace
