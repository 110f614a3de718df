Option Strict Off
Option Explicit On
Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ButtonBarControl
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	' NOTE: The following procedure is required by the Windows Form Designer
	' It can be modified using the Windows Form Designer.
	' Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InnerPanel = New System.Windows.Forms.Panel()
        Me.DPIBox = New System.Windows.Forms.Panel()
        Me.Drag_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.PrevButton = New System.Windows.Forms.Label()
        Me.NextButton = New System.Windows.Forms.Label()
        Me.OuterPanel = New System.Windows.Forms.Panel()
        Me.OuterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InnerPanel
        '
        Me.InnerPanel.Location = New System.Drawing.Point(0, 0)
        Me.InnerPanel.Name = "InnerPanel"
        Me.InnerPanel.Size = New System.Drawing.Size(320, 200)
        Me.InnerPanel.TabIndex = 0
        '
        'DPIBox
        '
        Me.DPIBox.Location = New System.Drawing.Point(0, 0)
        Me.DPIBox.Name = "DPIBox"
        Me.DPIBox.Size = New System.Drawing.Size(96, 96)
        Me.DPIBox.TabIndex = 13
        Me.DPIBox.Visible = False
        '
        'Drag_Timer
        '
        Me.Drag_Timer.Interval = 10
        '
        'PrevButton
        '
        Me.PrevButton.AutoSize = True
        Me.PrevButton.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrevButton.ForeColor = System.Drawing.Color.DarkGray
        Me.PrevButton.Location = New System.Drawing.Point(45, 80)
        Me.PrevButton.Name = "PrevButton"
        Me.PrevButton.Size = New System.Drawing.Size(17, 17)
        Me.PrevButton.TabIndex = 0
        Me.PrevButton.Text = "<"
        Me.PrevButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PrevButton.Visible = False
        '
        'NextButton
        '
        Me.NextButton.AutoSize = True
        Me.NextButton.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NextButton.ForeColor = System.Drawing.Color.DarkGray
        Me.NextButton.Location = New System.Drawing.Point(102, 80)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(17, 17)
        Me.NextButton.TabIndex = 1
        Me.NextButton.Text = ">"
        Me.NextButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.NextButton.Visible = False
        '
        'OuterPanel
        '
        Me.OuterPanel.Controls.Add(Me.InnerPanel)
        Me.OuterPanel.Location = New System.Drawing.Point(0, 0)
        Me.OuterPanel.Name = "OuterPanel"
        Me.OuterPanel.Size = New System.Drawing.Size(320, 200)
        Me.OuterPanel.TabIndex = 0
        '
        'ButtonBarControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.NextButton)
        Me.Controls.Add(Me.PrevButton)
        Me.Controls.Add(Me.OuterPanel)
        Me.Controls.Add(Me.DPIBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ButtonBarControl"
        Me.Size = New System.Drawing.Size(320, 200)
        Me.OuterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InnerPanel As System.Windows.Forms.Panel
	Friend WithEvents Drag_Timer As System.Windows.Forms.Timer
    Friend WithEvents DPIBox As System.Windows.Forms.Panel
    Friend WithEvents PrevButton As System.Windows.Forms.Label
    Friend WithEvents NextButton As System.Windows.Forms.Label
    Friend WithEvents OuterPanel As System.Windows.Forms.Panel
#End Region 
End Class
End Namespace
