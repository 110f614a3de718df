Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SummaryGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim SideBySideBarSeriesLabel1 As DevExpress.XtraCharts.SideBySideBarSeriesLabel = New DevExpress.XtraCharts.SideBySideBarSeriesLabel()
        Me.Splitter = New DevExpress.XtraEditors.SplitContainerControl()
        Me.PivotGridSplitter = New DevExpress.XtraEditors.SplitContainerControl()
        Me.PivotGrid = New DevExpress.XtraPivotGrid.PivotGridControl()
        Me.ChartPanel = New System.Windows.Forms.Panel()
        Me.ChartBottomPanel = New System.Windows.Forms.Panel()
        Me.NoDataLabel = New System.Windows.Forms.Label()
        Me.Chart = New DevExpress.XtraCharts.ChartControl()
        Me.ChartTopPanel = New System.Windows.Forms.Panel()
        Me.ShowLabelsCheck = New System.Windows.Forms.CheckBox()
        Me.FromColumnsCheck = New System.Windows.Forms.CheckBox()
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Splitter.SuspendLayout()
        CType(Me.PivotGridSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PivotGridSplitter.SuspendLayout()
        CType(Me.PivotGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChartPanel.SuspendLayout()
        Me.ChartBottomPanel.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(SideBySideBarSeriesLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChartTopPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Splitter
        '
        Me.Splitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Splitter.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel2
        Me.Splitter.Location = New System.Drawing.Point(0, 0)
        Me.Splitter.Name = "Splitter"
        '
        'Splitter.Panel1
        '
        Me.Splitter.Panel1.Controls.Add(Me.PivotGridSplitter)
        Me.Splitter.Panel1.Text = "Panel1"
        '
        'Splitter.Panel2
        '
        Me.Splitter.Panel2.Controls.Add(Me.ChartPanel)
        Me.Splitter.Panel2.Text = "Panel2"
        Me.Splitter.Size = New System.Drawing.Size(879, 331)
        Me.Splitter.SplitterPosition = 451
        Me.Splitter.TabIndex = 6
        Me.Splitter.Text = "SplitContainerControl1"
        '
        'PivotGridSplitter
        '
        Me.PivotGridSplitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PivotGridSplitter.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1
        Me.PivotGridSplitter.Location = New System.Drawing.Point(0, 0)
        Me.PivotGridSplitter.Name = "PivotGridSplitter"
        '
        'PivotGridSplitter.Panel1
        '
        Me.PivotGridSplitter.Panel1.Text = "Panel1"
        '
        'PivotGridSplitter.Panel2
        '
        Me.PivotGridSplitter.Panel2.Controls.Add(Me.PivotGrid)
        Me.PivotGridSplitter.Panel2.Text = "Panel2"
        Me.PivotGridSplitter.Size = New System.Drawing.Size(450, 331)
        Me.PivotGridSplitter.SplitterPosition = 200
        Me.PivotGridSplitter.TabIndex = 2
        Me.PivotGridSplitter.Text = "SplitContainerControl1"
        '
        'PivotGrid
        '
        Me.PivotGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PivotGrid.Location = New System.Drawing.Point(0, 0)
        Me.PivotGrid.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PivotGrid.LookAndFeel.UseWindowsXPTheme = True
        Me.PivotGrid.Name = "PivotGrid"
        Me.PivotGrid.OptionsBehavior.ApplyBestFitOnFieldDragging = True
        Me.PivotGrid.OptionsBehavior.CopyToClipboardWithFieldValues = True
        Me.PivotGrid.OptionsChartDataSource.FieldValuesProvideMode = DevExpress.XtraPivotGrid.PivotChartFieldValuesProvideMode.Value
        Me.PivotGrid.OptionsChartDataSource.ProvideDataByColumns = False
        Me.PivotGrid.OptionsCustomization.AllowCustomizationForm = False
        Me.PivotGrid.OptionsCustomization.AllowFilterInCustomizationForm = True
        Me.PivotGrid.OptionsCustomization.AllowSortInCustomizationForm = True
        Me.PivotGrid.OptionsCustomization.CustomizationFormStyle = DevExpress.XtraPivotGrid.Customization.CustomizationFormStyle.Excel2007
        Me.PivotGrid.OptionsLayout.AddNewGroups = True
        Me.PivotGrid.OptionsView.ShowColumnHeaders = False
        Me.PivotGrid.OptionsView.ShowDataHeaders = False
        Me.PivotGrid.OptionsView.ShowFilterHeaders = False
        Me.PivotGrid.OptionsView.ShowRowHeaders = False
        Me.PivotGrid.Size = New System.Drawing.Size(245, 331)
        Me.PivotGrid.TabIndex = 1
        '
        'ChartPanel
        '
        Me.ChartPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChartPanel.Controls.Add(Me.ChartBottomPanel)
        Me.ChartPanel.Controls.Add(Me.ChartTopPanel)
        Me.ChartPanel.Location = New System.Drawing.Point(0, 0)
        Me.ChartPanel.Name = "ChartPanel"
        Me.ChartPanel.Size = New System.Drawing.Size(423, 331)
        Me.ChartPanel.TabIndex = 13
        '
        'ChartBottomPanel
        '
        Me.ChartBottomPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChartBottomPanel.Controls.Add(Me.NoDataLabel)
        Me.ChartBottomPanel.Controls.Add(Me.Chart)
        Me.ChartBottomPanel.Location = New System.Drawing.Point(0, 29)
        Me.ChartBottomPanel.Name = "ChartBottomPanel"
        Me.ChartBottomPanel.Size = New System.Drawing.Size(423, 302)
        Me.ChartBottomPanel.TabIndex = 12
        '
        'NoDataLabel
        '
        Me.NoDataLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoDataLabel.Location = New System.Drawing.Point(0, 0)
        Me.NoDataLabel.Name = "NoDataLabel"
        Me.NoDataLabel.Size = New System.Drawing.Size(423, 302)
        Me.NoDataLabel.TabIndex = 10
        Me.NoDataLabel.Text = "No data available.  Please select values in pivot grid first."
        Me.NoDataLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.NoDataLabel.Visible = False
        '
        'Chart
        '
        Me.Chart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chart.Legend.MaxHorizontalPercentage = 30.0R
        Me.Chart.Legend.Name = "Default Legend"
        Me.Chart.Location = New System.Drawing.Point(0, 0)
        Me.Chart.LookAndFeel.UseDefaultLookAndFeel = False
        Me.Chart.LookAndFeel.UseWindowsXPTheme = True
        Me.Chart.Name = "Chart"
        Me.Chart.OptionsPrint.ImageFormat = DevExpress.XtraCharts.Printing.PrintImageFormat.Metafile
        Me.Chart.OptionsPrint.SizeMode = DevExpress.XtraCharts.Printing.PrintSizeMode.[Stretch]
        Me.Chart.SeriesSerializable = New DevExpress.XtraCharts.Series(-1) {}
        SideBySideBarSeriesLabel1.LineVisibility = DevExpress.Utils.DefaultBoolean.[True]
        SideBySideBarSeriesLabel1.ResolveOverlappingMode = DevExpress.XtraCharts.ResolveOverlappingMode.[Default]
        Me.Chart.SeriesTemplate.Label = SideBySideBarSeriesLabel1
        Me.Chart.SeriesTemplate.LabelsVisibility = DevExpress.Utils.DefaultBoolean.[False]
        Me.Chart.Size = New System.Drawing.Size(423, 302)
        Me.Chart.TabIndex = 9
        '
        'ChartTopPanel
        '
        Me.ChartTopPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChartTopPanel.Controls.Add(Me.ShowLabelsCheck)
        Me.ChartTopPanel.Controls.Add(Me.FromColumnsCheck)
        Me.ChartTopPanel.Location = New System.Drawing.Point(0, 0)
        Me.ChartTopPanel.Name = "ChartTopPanel"
        Me.ChartTopPanel.Size = New System.Drawing.Size(423, 23)
        Me.ChartTopPanel.TabIndex = 11
        '
        'ShowLabelsCheck
        '
        Me.ShowLabelsCheck.AutoSize = True
        Me.ShowLabelsCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ShowLabelsCheck.Location = New System.Drawing.Point(109, 4)
        Me.ShowLabelsCheck.Name = "ShowLabelsCheck"
        Me.ShowLabelsCheck.Size = New System.Drawing.Size(82, 17)
        Me.ShowLabelsCheck.TabIndex = 8
        Me.ShowLabelsCheck.Text = "Show Labels"
        Me.ShowLabelsCheck.UseVisualStyleBackColor = True
        '
        'FromColumnsCheck
        '
        Me.FromColumnsCheck.AutoSize = True
        Me.FromColumnsCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FromColumnsCheck.Location = New System.Drawing.Point(11, 4)
        Me.FromColumnsCheck.Name = "FromColumnsCheck"
        Me.FromColumnsCheck.Size = New System.Drawing.Size(90, 17)
        Me.FromColumnsCheck.TabIndex = 6
        Me.FromColumnsCheck.Text = "From Columns"
        Me.FromColumnsCheck.UseVisualStyleBackColor = True
        '
        'SummaryGrid
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Splitter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SummaryGrid"
        Me.Size = New System.Drawing.Size(879, 331)
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter.ResumeLayout(False)
        CType(Me.PivotGridSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PivotGridSplitter.ResumeLayout(False)
        CType(Me.PivotGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChartPanel.ResumeLayout(False)
        Me.ChartBottomPanel.ResumeLayout(False)
        CType(SideBySideBarSeriesLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChartTopPanel.ResumeLayout(False)
        Me.ChartTopPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Splitter As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents PivotGridSplitter As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents PivotGrid As DevExpress.XtraPivotGrid.PivotGridControl
    Friend WithEvents ChartPanel As System.Windows.Forms.Panel
    Friend WithEvents ChartBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents NoDataLabel As System.Windows.Forms.Label
    Friend WithEvents Chart As DevExpress.XtraCharts.ChartControl
    Friend WithEvents ChartTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ShowLabelsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FromColumnsCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
