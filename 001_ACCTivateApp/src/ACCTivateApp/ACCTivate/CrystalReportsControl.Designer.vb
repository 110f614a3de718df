Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CrystalReportsControl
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
    Me.DPIPanel = New System.Windows.Forms.Panel()
    Me.LoadedTimer = New System.Windows.Forms.Timer(Me.components)
    Me.Viewer = New ACCTivateApp.ACCTivate.CrystalReportViewerEx()
    Me.SuspendLayout()
    '
    'DPIPanel
    '
    Me.DPIPanel.Location = New System.Drawing.Point(0, 0)
    Me.DPIPanel.Name = "DPIPanel"
    Me.DPIPanel.Size = New System.Drawing.Size(96, 96)
    Me.DPIPanel.TabIndex = 1
    Me.DPIPanel.Visible = False
    '
    'LoadedTimer
    '
    '
    'Viewer
    '
    Me.Viewer.ActiveViewIndex = -1
    Me.Viewer.Cursor = System.Windows.Forms.Cursors.Default
    Me.Viewer.Location = New System.Drawing.Point(0, 0)
    Me.Viewer.Name = "Viewer"
    Me.Viewer.PrintMode = CType(2, CrystalDecisions.Windows.Forms.PrintMode)
    Me.Viewer.ReuseParameterValuesOnRefresh = True
    Me.Viewer.ShowCopyButton = False
    Me.Viewer.ShowParameterPanelButton = False
    Me.Viewer.ShowPrintButton = False
    Me.Viewer.Size = New System.Drawing.Size(508, 408)
    Me.Viewer.TabIndex = 0
    '
    'CrystalReportsControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.Controls.Add(Me.DPIPanel)
    Me.Controls.Add(Me.Viewer)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Name = "CrystalReportsControl"
    Me.Size = New System.Drawing.Size(508, 408)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents Viewer As CrystalReportViewerEx
  Friend WithEvents DPIPanel As System.Windows.Forms.Panel
  Friend WithEvents LoadedTimer As System.Windows.Forms.Timer
End Class
End Namespace
