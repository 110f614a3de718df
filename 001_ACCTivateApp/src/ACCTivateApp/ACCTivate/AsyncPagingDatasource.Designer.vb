Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AsyncPagingDatasource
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
        Me.CountCommand = New ACCTivateApp.ACCTivate.AsyncDatabaseCommand()
        Me.DataCommand = New ACCTivateApp.ACCTivate.AsyncDatabaseCommand()
        Me.SuspendLayout()
        '
        'CountCommand
        '
        Me.CountCommand.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.CountCommand.BackgroundColor = 16448250
        Me.CountCommand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CountCommand.ForegroundColor = -2147483630
        Me.CountCommand.Location = New System.Drawing.Point(3, 3)
        Me.CountCommand.Name = "CountCommand"
        Me.CountCommand.Size = New System.Drawing.Size(28, 28)
        Me.CountCommand.TabIndex = 0
        Me.CountCommand.Visible = False
        '
        'DataCommand
        '
        Me.DataCommand.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.DataCommand.BackgroundColor = 16448250
        Me.DataCommand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataCommand.ForegroundColor = -2147483630
        Me.DataCommand.Location = New System.Drawing.Point(38, 3)
        Me.DataCommand.Name = "DataCommand"
        Me.DataCommand.Size = New System.Drawing.Size(28, 28)
        Me.DataCommand.TabIndex = 1
        Me.DataCommand.Visible = False
        '
        'AsyncPagingDatasource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataCommand)
        Me.Controls.Add(Me.CountCommand)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "AsyncPagingDatasource"
        Me.Size = New System.Drawing.Size(71, 36)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CountCommand As AsyncDatabaseCommand
    Friend WithEvents DataCommand As AsyncDatabaseCommand
End Class
End Namespace
