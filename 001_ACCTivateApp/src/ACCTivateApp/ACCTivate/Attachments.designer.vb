Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Attachments
    Inherits UserControlAcct

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        DisposedValue = True
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Attachments))
        Me.AttachmentReport = New AxXtremeReportControl.AxReportControl()
        Me.CommandBars = New AxXtremeCommandBars.AxCommandBars()
        Me.AttentionLabel = New AxXtremeMarkup.AxMarkupLabel()
        Me.LoadingLabel = New System.Windows.Forms.Label()
        CType(Me.AttachmentReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AttentionLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AttachmentReport
        '
        Me.AttachmentReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.AttachmentReport.Location = New System.Drawing.Point(0, 27)
        Me.AttachmentReport.Margin = New System.Windows.Forms.Padding(0)
        Me.AttachmentReport.Name = "AttachmentReport"
        Me.AttachmentReport.OcxState = CType(resources.GetObject("AttachmentReport.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AttachmentReport.Size = New System.Drawing.Size(483, 179)
        Me.AttachmentReport.TabIndex = 3
        '
        'CommandBars
        '
        Me.CommandBars.Enabled = True
        Me.CommandBars.Location = New System.Drawing.Point(3, 3)
        Me.CommandBars.Name = "CommandBars"
        Me.CommandBars.OcxState = CType(resources.GetObject("CommandBars.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CommandBars.Size = New System.Drawing.Size(24, 24)
        Me.CommandBars.TabIndex = 2
        '
        'AttentionLabel
        '
        Me.AttentionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttentionLabel.Enabled = True
        Me.AttentionLabel.Location = New System.Drawing.Point(0, 208)
        Me.AttentionLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.AttentionLabel.Name = "AttentionLabel"
        Me.AttentionLabel.OcxState = CType(resources.GetObject("AttentionLabel.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AttentionLabel.Size = New System.Drawing.Size(483, 78)
        Me.AttentionLabel.TabIndex = 4
        Me.AttentionLabel.Visible = False
        '
        'LoadingLabel
        '
        Me.LoadingLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LoadingLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoadingLabel.Location = New System.Drawing.Point(194, 132)
        Me.LoadingLabel.Name = "LoadingLabel"
        Me.LoadingLabel.Size = New System.Drawing.Size(171, 75)
        Me.LoadingLabel.TabIndex = 5
        Me.LoadingLabel.Text = "Loading..."
        Me.LoadingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Attachments
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LoadingLabel)
        Me.Controls.Add(Me.AttentionLabel)
        Me.Controls.Add(Me.AttachmentReport)
        Me.Controls.Add(Me.CommandBars)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Attachments"
        Me.Size = New System.Drawing.Size(483, 283)
        CType(Me.AttachmentReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AttentionLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AttachmentReport As AxXtremeReportControl.AxReportControl
    Friend WithEvents CommandBars As AxXtremeCommandBars.AxCommandBars
    Friend WithEvents AttentionLabel As AxXtremeMarkup.AxMarkupLabel
    Friend WithEvents LoadingLabel As System.Windows.Forms.Label

End Class
End Namespace
