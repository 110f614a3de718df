Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AttachmentListControl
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
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Me.AttachList = New ListViewAcct()
        Me.FileTitleColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SizeColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.AttachImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.AttachLabel = New System.Windows.Forms.Label()
        Me.DPIBox = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'AttachList
        '
        Me.AttachList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.AttachList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileTitleColumn, Me.SizeColumn})
        Me.AttachList.FullRowSelect = True
        Me.AttachList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.AttachList.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.AttachList.LabelWrap = False
        Me.AttachList.Location = New System.Drawing.Point(60, 1)
        Me.AttachList.MultiSelect = False
        Me.AttachList.Name = "AttachList"
        Me.AttachList.Size = New System.Drawing.Size(440, 21)
        Me.AttachList.SmallImageList = Me.AttachImageList
        Me.AttachList.TabIndex = 1
        Me.AttachList.UseCompatibleStateImageBehavior = False
        Me.AttachList.View = System.Windows.Forms.View.Details
        '
        'FileTitleColumn
        '
        Me.FileTitleColumn.Text = "FileTitle"
        '
        'SizeColumn
        '
        Me.SizeColumn.Text = "Size"
        Me.SizeColumn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AttachImageList
        '
        Me.AttachImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.AttachImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.AttachImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'AttachLabel
        '
        Me.AttachLabel.AutoSize = True
        Me.AttachLabel.Location = New System.Drawing.Point(0, 5)
        Me.AttachLabel.Name = "AttachLabel"
        Me.AttachLabel.Size = New System.Drawing.Size(45, 15)
        Me.AttachLabel.TabIndex = 0
        Me.AttachLabel.Text = "Attach:"
        '
        'DPIBox
        '
        Me.DPIBox.Location = New System.Drawing.Point(0, 0)
        Me.DPIBox.Name = "DPIBox"
        Me.DPIBox.Size = New System.Drawing.Size(96, 96)
        Me.DPIBox.TabIndex = 24
        Me.DPIBox.Visible = False
        '
        'AttachmentListControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.AttachList)
        Me.Controls.Add(Me.AttachLabel)
        Me.Controls.Add(Me.DPIBox)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "AttachmentListControl"
        Me.Size = New System.Drawing.Size(500, 24)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AttachList As ListViewAcct
    Friend WithEvents FileTitleColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SizeColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents AttachLabel As System.Windows.Forms.Label
    Friend WithEvents DPIBox As System.Windows.Forms.Panel
    Friend WithEvents AttachImageList As ImageList
End Class
End Namespace
