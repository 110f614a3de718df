Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommonForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CommonForm))
        Me.ImageManager_V10 = New AxXtremeCommandBars.AxImageManager()
        CType(Me.ImageManager_V10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageManager_V10
        '
        Me.ImageManager_V10.Enabled = True
        Me.ImageManager_V10.Location = New System.Drawing.Point(12, 42)
        Me.ImageManager_V10.Name = "ImageManager_V10"
        Me.ImageManager_V10.OcxState = CType(resources.GetObject("ImageManager_V10.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ImageManager_V10.Size = New System.Drawing.Size(24, 24)
        Me.ImageManager_V10.TabIndex = 13
        '
        'CommonForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.ImageManager_V10)
        Me.Name = "CommonForm"
        Me.Text = "CommonForm"
        CType(Me.ImageManager_V10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    <CLSCompliant(False)> _
    Public WithEvents ImageManager_V10 As AxXtremeCommandBars.AxImageManager
End Class
End Namespace
