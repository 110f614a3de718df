Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PicklistDetailControl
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProductPicture = New System.Windows.Forms.PictureBox()
        Me.ProductDescriptionLabel = New System.Windows.Forms.Label()
        Me.ProductPanel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.UPCLabel = New System.Windows.Forms.Label()
        Me.DescriptionLine = New System.Windows.Forms.Panel()
        Me.ProductIDLabel = New ACCTivate.LinkLabel()
        Me.OrderPanel = New System.Windows.Forms.Panel()
        Me.ShipmentValueLabel = New ACCTivate.LinkLabel()
        Me.ShipmentLabel = New System.Windows.Forms.Label()
        Me.WarehouseLabel = New System.Windows.Forms.Label()
        Me.ContactEmailLabel = New System.Windows.Forms.Label()
        Me.CustomerIDLabel = New ACCTivate.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.QtyPickedLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.OrderNumberLabel = New ACCTivate.LinkLabel()
        Me.LineNumberLabel = New System.Windows.Forms.Label()
        Me.QtyToPickLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.ProductPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProductPanel.SuspendLayout()
        Me.OrderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Product ID"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(2, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Description"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ProductPicture
        '
        Me.ProductPicture.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProductPicture.Location = New System.Drawing.Point(0, 0)
        Me.ProductPicture.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ProductPicture.Name = "ProductPicture"
        Me.ProductPicture.Size = New System.Drawing.Size(117, 121)
        Me.ProductPicture.TabIndex = 5
        Me.ProductPicture.TabStop = False
        '
        'ProductDescriptionLabel
        '
        Me.ProductDescriptionLabel.AutoEllipsis = True
        Me.ProductDescriptionLabel.AutoSize = True
        Me.ProductDescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProductDescriptionLabel.Location = New System.Drawing.Point(2, 69)
        Me.ProductDescriptionLabel.MaximumSize = New System.Drawing.Size(239, 81)
        Me.ProductDescriptionLabel.Name = "ProductDescriptionLabel"
        Me.ProductDescriptionLabel.Size = New System.Drawing.Size(205, 30)
        Me.ProductDescriptionLabel.TabIndex = 10
        Me.ProductDescriptionLabel.Text = "This is a product description. This is a product description."
        '
        'ProductPanel
        '
        Me.ProductPanel.Controls.Add(Me.Label7)
        Me.ProductPanel.Controls.Add(Me.UPCLabel)
        Me.ProductPanel.Controls.Add(Me.DescriptionLine)
        Me.ProductPanel.Controls.Add(Me.Label2)
        Me.ProductPanel.Controls.Add(Me.Label1)
        Me.ProductPanel.Controls.Add(Me.ProductIDLabel)
        Me.ProductPanel.Controls.Add(Me.ProductDescriptionLabel)
        Me.ProductPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProductPanel.Location = New System.Drawing.Point(117, 0)
        Me.ProductPanel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ProductPanel.Name = "ProductPanel"
        Me.ProductPanel.Size = New System.Drawing.Size(487, 121)
        Me.ProductPanel.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(2, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 15)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "UPC"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UPCLabel
        '
        Me.UPCLabel.AutoSize = True
        Me.UPCLabel.BackColor = System.Drawing.Color.Transparent
        Me.UPCLabel.Location = New System.Drawing.Point(75, 15)
        Me.UPCLabel.Name = "UPCLabel"
        Me.UPCLabel.Size = New System.Drawing.Size(67, 15)
        Me.UPCLabel.TabIndex = 3
        Me.UPCLabel.Text = "1234567890"
        '
        'DescriptionLine
        '
        Me.DescriptionLine.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.DescriptionLine.Location = New System.Drawing.Point(3, 65)
        Me.DescriptionLine.Name = "DescriptionLine"
        Me.DescriptionLine.Size = New System.Drawing.Size(231, 1)
        Me.DescriptionLine.TabIndex = 5
        '
        'ProductIDLabel
        '
        Me.ProductIDLabel.AutoSize = True
        Me.ProductIDLabel.BackColor = System.Drawing.Color.Transparent
        Me.ProductIDLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProductIDLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProductIDLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ProductIDLabel.Location = New System.Drawing.Point(75, 0)
        Me.ProductIDLabel.Name = "ProductIDLabel"
        Me.ProductIDLabel.ShowAsLink = False
        Me.ProductIDLabel.Size = New System.Drawing.Size(26, 13)
        Me.ProductIDLabel.TabIndex = 1
        Me.ProductIDLabel.Text = "E10"
        '
        'OrderPanel
        '
        Me.OrderPanel.Controls.Add(Me.ShipmentValueLabel)
        Me.OrderPanel.Controls.Add(Me.ShipmentLabel)
        Me.OrderPanel.Controls.Add(Me.WarehouseLabel)
        Me.OrderPanel.Controls.Add(Me.ContactEmailLabel)
        Me.OrderPanel.Controls.Add(Me.CustomerIDLabel)
        Me.OrderPanel.Controls.Add(Me.Label6)
        Me.OrderPanel.Controls.Add(Me.QtyPickedLabel)
        Me.OrderPanel.Controls.Add(Me.Label13)
        Me.OrderPanel.Controls.Add(Me.Label12)
        Me.OrderPanel.Controls.Add(Me.Label11)
        Me.OrderPanel.Controls.Add(Me.OrderNumberLabel)
        Me.OrderPanel.Controls.Add(Me.LineNumberLabel)
        Me.OrderPanel.Controls.Add(Me.QtyToPickLabel)
        Me.OrderPanel.Controls.Add(Me.Label5)
        Me.OrderPanel.Controls.Add(Me.Label4)
        Me.OrderPanel.Controls.Add(Me.Label3)
        Me.OrderPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.OrderPanel.Location = New System.Drawing.Point(370, 0)
        Me.OrderPanel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.OrderPanel.Name = "OrderPanel"
        Me.OrderPanel.Size = New System.Drawing.Size(234, 121)
        Me.OrderPanel.TabIndex = 12
        '
        'ShipmentValueLabel
        '
        Me.ShipmentValueLabel.AutoEllipsis = True
        Me.ShipmentValueLabel.AutoSize = True
        Me.ShipmentValueLabel.BackColor = System.Drawing.Color.Transparent
        Me.ShipmentValueLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShipmentValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShipmentValueLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ShipmentValueLabel.Location = New System.Drawing.Point(79, 105)
        Me.ShipmentValueLabel.Name = "ShipmentValueLabel"
        Me.ShipmentValueLabel.ShowAsLink = False
        Me.ShipmentValueLabel.Size = New System.Drawing.Size(55, 13)
        Me.ShipmentValueLabel.TabIndex = 15
        Me.ShipmentValueLabel.Text = "00000123"
        '
        'ShipmentLabel
        '
        Me.ShipmentLabel.BackColor = System.Drawing.Color.Transparent
        Me.ShipmentLabel.Location = New System.Drawing.Point(3, 105)
        Me.ShipmentLabel.Name = "ShipmentLabel"
        Me.ShipmentLabel.Size = New System.Drawing.Size(68, 15)
        Me.ShipmentLabel.TabIndex = 14
        Me.ShipmentLabel.Text = "Shipment"
        Me.ShipmentLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WarehouseLabel
        '
        Me.WarehouseLabel.AutoEllipsis = True
        Me.WarehouseLabel.AutoSize = True
        Me.WarehouseLabel.BackColor = System.Drawing.Color.Transparent
        Me.WarehouseLabel.Location = New System.Drawing.Point(79, 30)
        Me.WarehouseLabel.Name = "WarehouseLabel"
        Me.WarehouseLabel.Size = New System.Drawing.Size(13, 15)
        Me.WarehouseLabel.TabIndex = 5
        Me.WarehouseLabel.Text = "F"
        '
        'ContactEmailLabel
        '
        Me.ContactEmailLabel.AutoEllipsis = True
        Me.ContactEmailLabel.AutoSize = True
        Me.ContactEmailLabel.BackColor = System.Drawing.Color.Transparent
        Me.ContactEmailLabel.Location = New System.Drawing.Point(79, 90)
        Me.ContactEmailLabel.Name = "ContactEmailLabel"
        Me.ContactEmailLabel.Size = New System.Drawing.Size(106, 15)
        Me.ContactEmailLabel.TabIndex = 13
        Me.ContactEmailLabel.Text = "bill@example.com"
        '
        'CustomerIDLabel
        '
        Me.CustomerIDLabel.AutoEllipsis = True
        Me.CustomerIDLabel.AutoSize = True
        Me.CustomerIDLabel.BackColor = System.Drawing.Color.Transparent
        Me.CustomerIDLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CustomerIDLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.CustomerIDLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CustomerIDLabel.Location = New System.Drawing.Point(79, 75)
        Me.CustomerIDLabel.Name = "CustomerIDLabel"
        Me.CustomerIDLabel.ShowAsLink = False
        Me.CustomerIDLabel.Size = New System.Drawing.Size(28, 13)
        Me.CustomerIDLabel.TabIndex = 11
        Me.CustomerIDLabel.Text = "ABC"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(3, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 15)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Warehouse"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'QtyPickedLabel
        '
        Me.QtyPickedLabel.AutoSize = True
        Me.QtyPickedLabel.BackColor = System.Drawing.Color.Transparent
        Me.QtyPickedLabel.Location = New System.Drawing.Point(79, 60)
        Me.QtyPickedLabel.Name = "QtyPickedLabel"
        Me.QtyPickedLabel.Size = New System.Drawing.Size(28, 15)
        Me.QtyPickedLabel.TabIndex = 9
        Me.QtyPickedLabel.Text = "0 Ea"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(3, 60)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 15)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Qty Picked"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(3, 90)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(68, 15)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Email"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(3, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 15)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Customer"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OrderNumberLabel
        '
        Me.OrderNumberLabel.AutoSize = True
        Me.OrderNumberLabel.BackColor = System.Drawing.Color.Transparent
        Me.OrderNumberLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OrderNumberLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OrderNumberLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OrderNumberLabel.Location = New System.Drawing.Point(79, 0)
        Me.OrderNumberLabel.Name = "OrderNumberLabel"
        Me.OrderNumberLabel.ShowAsLink = False
        Me.OrderNumberLabel.Size = New System.Drawing.Size(45, 13)
        Me.OrderNumberLabel.TabIndex = 1
        Me.OrderNumberLabel.Text = "A1000T"
        '
        'LineNumberLabel
        '
        Me.LineNumberLabel.AutoSize = True
        Me.LineNumberLabel.BackColor = System.Drawing.Color.Transparent
        Me.LineNumberLabel.Location = New System.Drawing.Point(79, 15)
        Me.LineNumberLabel.Name = "LineNumberLabel"
        Me.LineNumberLabel.Size = New System.Drawing.Size(13, 15)
        Me.LineNumberLabel.TabIndex = 3
        Me.LineNumberLabel.Text = "1"
        '
        'QtyToPickLabel
        '
        Me.QtyToPickLabel.AutoSize = True
        Me.QtyToPickLabel.BackColor = System.Drawing.Color.Transparent
        Me.QtyToPickLabel.Location = New System.Drawing.Point(79, 45)
        Me.QtyToPickLabel.Name = "QtyToPickLabel"
        Me.QtyToPickLabel.Size = New System.Drawing.Size(28, 15)
        Me.QtyToPickLabel.TabIndex = 7
        Me.QtyToPickLabel.Text = "1 Ea"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(3, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Qty To Pick"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(3, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Line #"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Order #"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicklistDetailControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OrderPanel)
        Me.Controls.Add(Me.ProductPanel)
        Me.Controls.Add(Me.ProductPicture)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Name = "PicklistDetailControl"
        Me.Size = New System.Drawing.Size(604, 121)
        CType(Me.ProductPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProductPanel.ResumeLayout(False)
        Me.ProductPanel.PerformLayout()
        Me.OrderPanel.ResumeLayout(False)
        Me.OrderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents ProductPicture As Windows.Forms.PictureBox
    Friend WithEvents ProductIDLabel As ACCTivate.LinkLabel
    Friend WithEvents ProductDescriptionLabel As Windows.Forms.Label
    Friend WithEvents ProductPanel As Windows.Forms.Panel
    Friend WithEvents DescriptionLine As Windows.Forms.Panel
    Friend WithEvents OrderPanel As Windows.Forms.Panel
    Friend WithEvents ContactEmailLabel As Windows.Forms.Label
    Friend WithEvents CustomerIDLabel As ACCTivate.LinkLabel
    Friend WithEvents QtyPickedLabel As Windows.Forms.Label
    Friend WithEvents Label13 As Windows.Forms.Label
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents OrderNumberLabel As ACCTivate.LinkLabel
    Friend WithEvents LineNumberLabel As Windows.Forms.Label
    Friend WithEvents QtyToPickLabel As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents WarehouseLabel As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents UPCLabel As Windows.Forms.Label
    Friend WithEvents ShipmentValueLabel As ACCTivate.LinkLabel
    Friend WithEvents ShipmentLabel As Windows.Forms.Label
End Class
End Namespace
