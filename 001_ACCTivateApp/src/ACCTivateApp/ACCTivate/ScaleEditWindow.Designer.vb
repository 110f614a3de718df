Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScaleEditWindow
    Inherits System.Windows.Forms.Form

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
        Me.DistanceLabel = New System.Windows.Forms.Label()
        Me.DistanceText = New System.Windows.Forms.TextBox()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.UnitText = New System.Windows.Forms.TextBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButtonObj = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SnapText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'DistanceLabel
        '
        Me.DistanceLabel.AutoSize = True
        Me.DistanceLabel.Location = New System.Drawing.Point(82, 51)
        Me.DistanceLabel.Name = "DistanceLabel"
        Me.DistanceLabel.Size = New System.Drawing.Size(49, 13)
        Me.DistanceLabel.TabIndex = 0
        Me.DistanceLabel.Text = "Distance"
        Me.DistanceLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DistanceText
        '
        Me.DistanceText.Location = New System.Drawing.Point(12, 28)
        Me.DistanceText.Name = "DistanceText"
        Me.DistanceText.Size = New System.Drawing.Size(119, 20)
        Me.DistanceText.TabIndex = 0
        Me.DistanceText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'UnitLabel
        '
        Me.UnitLabel.AutoSize = True
        Me.UnitLabel.Location = New System.Drawing.Point(134, 51)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(26, 13)
        Me.UnitLabel.TabIndex = 2
        Me.UnitLabel.Text = "Unit"
        '
        'UnitText
        '
        Me.UnitText.Location = New System.Drawing.Point(137, 28)
        Me.UnitText.MaxLength = 5
        Me.UnitText.Name = "UnitText"
        Me.UnitText.Size = New System.Drawing.Size(73, 20)
        Me.UnitText.TabIndex = 1
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(10, 129)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(74, 26)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButtonObj
        '
        Me.CancelButtonObj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonObj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonObj.Location = New System.Drawing.Point(136, 130)
        Me.CancelButtonObj.Name = "CancelButtonObj"
        Me.CancelButtonObj.Size = New System.Drawing.Size(74, 24)
        Me.CancelButtonObj.TabIndex = 4
        Me.CancelButtonObj.Text = "Cancel"
        Me.CancelButtonObj.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Scale"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Snap"
        '
        'SnapText
        '
        Me.SnapText.Location = New System.Drawing.Point(12, 87)
        Me.SnapText.Name = "SnapText"
        Me.SnapText.Size = New System.Drawing.Size(119, 20)
        Me.SnapText.TabIndex = 2
        Me.SnapText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ScaleEditWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelButtonObj
        Me.ClientSize = New System.Drawing.Size(223, 166)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SnapText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CancelButtonObj)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.UnitText)
        Me.Controls.Add(Me.UnitLabel)
        Me.Controls.Add(Me.DistanceText)
        Me.Controls.Add(Me.DistanceLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScaleEditWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DistanceLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceText As System.Windows.Forms.TextBox
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents UnitText As System.Windows.Forms.TextBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButtonObj As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SnapText As System.Windows.Forms.TextBox

End Class
End Namespace
