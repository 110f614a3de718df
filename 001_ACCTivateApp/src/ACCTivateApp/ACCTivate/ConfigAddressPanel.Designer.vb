Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConfigAddressPanel
    Inherits UserControlAcct

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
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
        Me.CountryGrid = New DevExpress.XtraGrid.GridControl()
        Me.CountryView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TipLabel = New System.Windows.Forms.Label()
        CType(Me.CountryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CountryView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CountryGrid
        '
        Me.CountryGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CountryGrid.Location = New System.Drawing.Point(3, 3)
        Me.CountryGrid.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.CountryGrid.MainView = Me.CountryView
        Me.CountryGrid.Name = "CountryGrid"
        Me.CountryGrid.Size = New System.Drawing.Size(637, 344)
        Me.CountryGrid.TabIndex = 0
        Me.CountryGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.CountryView})
        '
        'CountryView
        '
        Me.CountryView.DetailHeight = 404
        Me.CountryView.GridControl = Me.CountryGrid
        Me.CountryView.Name = "CountryView"
        Me.CountryView.OptionsBehavior.Editable = False
        Me.CountryView.OptionsCustomization.AllowColumnMoving = False
        Me.CountryView.OptionsCustomization.AllowFilter = False
        Me.CountryView.OptionsCustomization.AllowGroup = False
        Me.CountryView.OptionsCustomization.AllowQuickHideColumns = False
        Me.CountryView.OptionsPrint.AutoWidth = False
        Me.CountryView.OptionsView.ColumnAutoWidth = False
        Me.CountryView.OptionsView.ShowGroupPanel = False
        '
        'TipLabel
        '
        Me.TipLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TipLabel.AutoSize = True
        Me.TipLabel.Location = New System.Drawing.Point(3, 351)
        Me.TipLabel.Name = "TipLabel"
        Me.TipLabel.Size = New System.Drawing.Size(245, 15)
        Me.TipLabel.TabIndex = 1
        Me.TipLabel.Text = "Enter * into Country field to match any value."
        '
        'ConfigAddressPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TipLabel)
        Me.Controls.Add(Me.CountryGrid)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ConfigAddressPanel"
        Me.Size = New System.Drawing.Size(644, 369)
        CType(Me.CountryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CountryView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CountryGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents CountryView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents TipLabel As System.Windows.Forms.Label

End Class
End Namespace
