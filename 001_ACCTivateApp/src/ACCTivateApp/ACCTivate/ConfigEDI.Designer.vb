Namespace ACCTivateApp.ACCTivate
Partial Class ConfigEDI
    Inherits ACCTivateApp.ACCTivate.ConfigControl

    'NOTE: The following procedure is required by the component designer
    'It can be modified using the component designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TopLabel2 = New System.Windows.Forms.Label()
        Me.txtSelectedPartner = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.btnRemovePartner = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.tabPartnerOptions = New ACCTivateApp.ACCTivate.TabControlAcct()
        Me.pagePartnerOptions = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.cboErrorLoggingLevel = New ACCTivateApp.ACCTivate.ComboBoxAcct()
        Me.lblErrorLoggingLevel = New System.Windows.Forms.Label()
        Me.pnlAdvanced = New System.Windows.Forms.Panel()
        Me.tabPartnerPaths = New ACCTivateApp.ACCTivate.TabControlAcct()
        Me.pageIncoming = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.txtSampleIn = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleInLabel = New System.Windows.Forms.Label()
        Me.lblPartnerMailBoxInExt = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxInExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerMailBoxInMask = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxInMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerMailBoxInPath = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxInPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.pageOutgoing = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.txtSampleOut = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleOutLabel = New System.Windows.Forms.Label()
        Me.lblPartnerMailBoxOutExt = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxOutExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerMailBoxOutMask = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxOutMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerMailBoxOutPath = New System.Windows.Forms.Label()
        Me.txtPartnerMailBoxOutPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.pageFTP = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblFTPServerOut = New System.Windows.Forms.Label()
        Me.chkFTPEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.lblFTPServiceProvider = New System.Windows.Forms.Label()
        Me.txtFTPServiceProvider = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.btnFTPUpload = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.btnFTPDownload = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.lblFTPPassword = New System.Windows.Forms.Label()
        Me.txtFTPPassword = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblFTPUser = New System.Windows.Forms.Label()
        Me.txtFTPUser = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblFTPServerIn = New System.Windows.Forms.Label()
        Me.txtFTPServerOut = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.txtFTPServerIn = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.dgvPartner = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.lblAdvancedHide = New System.Windows.Forms.Label()
        Me.cboUsage = New ACCTivateApp.ACCTivate.ComboBoxAcct()
        Me.chkConsolidateShipments = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.lblICN = New System.Windows.Forms.Label()
        Me.txtICN = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblUsage = New System.Windows.Forms.Label()
        Me.btnRemoveTran = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.btnAddTran = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.lblAdvancedShow = New System.Windows.Forms.Label()
        Me.lblAssignments = New System.Windows.Forms.Label()
        Me.btnRemoveAssignment = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.btnAddAssignment = New ACCTivateApp.ACCTivate.ButtonAcct()
        Me.lblTradingPartnerType = New System.Windows.Forms.Label()
        Me.cboTradingPartnerType = New ACCTivateApp.ACCTivate.ComboBoxAcct()
        Me.lblPartnerVendorID = New System.Windows.Forms.Label()
        Me.txtPartnerVendorID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerName = New System.Windows.Forms.Label()
        Me.txtPartnerName = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerID = New System.Windows.Forms.Label()
        Me.txtPartnerID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblPartnerIDQualifier = New System.Windows.Forms.Label()
        Me.txtPartnerIDQualifier = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblOurID = New System.Windows.Forms.Label()
        Me.txtOurID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblOurIDQualifier = New System.Windows.Forms.Label()
        Me.txtOurIDQualifier = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lvwAssignments = New ACCTivateApp.ACCTivate.ListViewAcct()
        Me.page850PO = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblCustOrdersDirection = New System.Windows.Forms.Label()
        Me.grpCustOrdersMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleCustOrder = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleCustOrder = New System.Windows.Forms.Label()
        Me.lblCustOrdersMailBoxExt = New System.Windows.Forms.Label()
        Me.txtCustOrdersMailBoxExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustOrdersMailBoxMask = New System.Windows.Forms.Label()
        Me.txtCustOrdersMailBoxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustOrdersMailBoxPath = New System.Windows.Forms.Label()
        Me.txtCustOrdersMailBoxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkCustOrdersEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv850 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page997FA = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblCustFADirection = New System.Windows.Forms.Label()
        Me.grpCustFAMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleCustFA = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleCustFA = New System.Windows.Forms.Label()
        Me.lblCustFAMailBoxExt = New System.Windows.Forms.Label()
        Me.txtCustFAMailBoxExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustFAMailBoxMask = New System.Windows.Forms.Label()
        Me.txtCustFAMailBoxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustFAMailBoxPath = New System.Windows.Forms.Label()
        Me.txtCustFAMailBoxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkCustFAEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv997 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page855CustOrderAck = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblCustOrderAckDirection = New System.Windows.Forms.Label()
        Me.grpCustOrderAckMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleCustOrderAck = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleCustOrderAck = New System.Windows.Forms.Label()
        Me.lblCustOrderAckExt = New System.Windows.Forms.Label()
        Me.txtCustOrderAckExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustOrderAckMask = New System.Windows.Forms.Label()
        Me.txtCustOrderAckMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustOrderAckPath = New System.Windows.Forms.Label()
        Me.txtCustOrderAckPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkCustOrderAckEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv855 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page856Shipment = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblASNDirection = New System.Windows.Forms.Label()
        Me.grpASNMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleASN = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleASN = New System.Windows.Forms.Label()
        Me.lblASNMailBoxExt = New System.Windows.Forms.Label()
        Me.txtASNMailBoxEXT = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblASNMailBoxMask = New System.Windows.Forms.Label()
        Me.txtASNMailBoxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblASNMailBoxPath = New System.Windows.Forms.Label()
        Me.txtASNMailBoxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkASNEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv856 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page940Order = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblWarehouseOrderDirection = New System.Windows.Forms.Label()
        Me.grpWarehouseOrderMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleWarehouseOrder = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleWarehouseOrder = New System.Windows.Forms.Label()
        Me.lblWarehouseOrderMailboxExt = New System.Windows.Forms.Label()
        Me.txtWarehouseOrderMailboxExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblWarehouseOrderMailboxMask = New System.Windows.Forms.Label()
        Me.txtWarehouseOrderMailboxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblWarehouseOrderMailboxPath = New System.Windows.Forms.Label()
        Me.txtWarehouseOrderMailboxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkWarehouseOrderEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv940 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page945Shipment = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblWarehouseShipDirection = New System.Windows.Forms.Label()
        Me.grpWarehouseShipmentMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleWarehouseShipment = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleWarehouseShipment = New System.Windows.Forms.Label()
        Me.lblWHShipmentMailBoxExt = New System.Windows.Forms.Label()
        Me.txtWHShipmentMailBoxExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblWHShipmentMailBoxMask = New System.Windows.Forms.Label()
        Me.txtWHShipmentMailBoxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblWHShipmentMailBoxPath = New System.Windows.Forms.Label()
        Me.txtWHShipmentMailBoxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkWarehouseShipEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv945 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page810Invoice = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblCustInvoiceDirection = New System.Windows.Forms.Label()
        Me.grpCustInvoiceMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleCustInvoice = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleCustInvoice = New System.Windows.Forms.Label()
        Me.lblCustInvoiceMailBoxExt = New System.Windows.Forms.Label()
        Me.txtCustInvoiceMailBoxExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustInvoiceMailBoxMask = New System.Windows.Forms.Label()
        Me.txtCustInvoiceMailBoxMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustInvoiceMailBoxPath = New System.Windows.Forms.Label()
        Me.txtCustInvoiceMailBoxPath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkCustInvoiceEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv810 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.page861CustReceivingAdvice = New ACCTivateApp.ACCTivate.TabPageAcct()
        Me.lblReceivingAdviceDirection = New System.Windows.Forms.Label()
        Me.grpCustReceivingAdviceMailBox = New System.Windows.Forms.GroupBox()
        Me.txtSampleCustReceivingAdvice = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblSampleCustReceivingAdvice = New System.Windows.Forms.Label()
        Me.lblCustReceivingAdviceExt = New System.Windows.Forms.Label()
        Me.txtCustReceivingAdviceExt = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustReceivingAdviceMask = New System.Windows.Forms.Label()
        Me.txtCustReceivingAdviceMask = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.lblCustReceivingAdvicePath = New System.Windows.Forms.Label()
        Me.txtCustReceivingAdvicePath = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.chkCustReceivingAdviceEnabled = New ACCTivateApp.ACCTivate.CheckBoxAcct()
        Me.dgv861 = New ACCTivateApp.ACCTivate.DataGridViewAcct()
        Me.lstPartners = New ACCTivateApp.ACCTivate.ListBoxAcct()
        Me.Tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabPartnerOptions.SuspendLayout()
        Me.pagePartnerOptions.SuspendLayout()
        Me.pnlAdvanced.SuspendLayout()
        Me.tabPartnerPaths.SuspendLayout()
        Me.pageIncoming.SuspendLayout()
        Me.pageOutgoing.SuspendLayout()
        Me.pageFTP.SuspendLayout()
        CType(Me.dgvPartner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page850PO.SuspendLayout()
        Me.grpCustOrdersMailBox.SuspendLayout()
        CType(Me.dgv850, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page997FA.SuspendLayout()
        Me.grpCustFAMailBox.SuspendLayout()
        CType(Me.dgv997, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page855CustOrderAck.SuspendLayout()
        Me.grpCustOrderAckMailBox.SuspendLayout()
        CType(Me.dgv855, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page856Shipment.SuspendLayout()
        Me.grpASNMailBox.SuspendLayout()
        CType(Me.dgv856, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page940Order.SuspendLayout()
        Me.grpWarehouseOrderMailBox.SuspendLayout()
        CType(Me.dgv940, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page945Shipment.SuspendLayout()
        Me.grpWarehouseShipmentMailBox.SuspendLayout()
        CType(Me.dgv945, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page810Invoice.SuspendLayout()
        Me.grpCustInvoiceMailBox.SuspendLayout()
        CType(Me.dgv810, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.page861CustReceivingAdvice.SuspendLayout()
        Me.grpCustReceivingAdviceMailBox.SuspendLayout()
        CType(Me.dgv861, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopLabel2
        '
        Me.TopLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopLabel2.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopLabel2.ForeColor = System.Drawing.Color.Blue
        Me.TopLabel2.Location = New System.Drawing.Point(3, 0)
        Me.TopLabel2.Name = "TopLabel2"
        Me.TopLabel2.Size = New System.Drawing.Size(673, 25)
        Me.TopLabel2.TabIndex = 0
        Me.TopLabel2.Text = "Trading Partners"
        Me.TopLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSelectedPartner
        '
        Me.txtSelectedPartner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSelectedPartner.BackColor = System.Drawing.SystemColors.Control
        Me.txtSelectedPartner.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSelectedPartner.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelectedPartner.ForeColor = System.Drawing.Color.Blue
        Me.txtSelectedPartner.Location = New System.Drawing.Point(142, 29)
        Me.txtSelectedPartner.Name = "txtSelectedPartner"
        Me.txtSelectedPartner.Size = New System.Drawing.Size(535, 22)
        Me.txtSelectedPartner.TabIndex = 3
        Me.txtSelectedPartner.Text = "Selected Partner"
        '
        'btnRemovePartner
        '
        Me.btnRemovePartner.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemovePartner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemovePartner.Image = Nothing
        Me.btnRemovePartner.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemovePartner.Location = New System.Drawing.Point(3, 445)
        Me.btnRemovePartner.Name = "btnRemovePartner"
        Me.btnRemovePartner.Size = New System.Drawing.Size(136, 29)
        Me.btnRemovePartner.TabIndex = 2
        Me.btnRemovePartner.Text = "Remove Partner"
        Me.btnRemovePartner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemovePartner.UseVisualStyleBackColor = True
        '
        'tabPartnerOptions
        '
        Me.tabPartnerOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabPartnerOptions.Controls.Add(Me.pagePartnerOptions)
        Me.tabPartnerOptions.Controls.Add(Me.page850PO)
        Me.tabPartnerOptions.Controls.Add(Me.page997FA)
        Me.tabPartnerOptions.Controls.Add(Me.page855CustOrderAck)
        Me.tabPartnerOptions.Controls.Add(Me.page856Shipment)
        Me.tabPartnerOptions.Controls.Add(Me.page940Order)
        Me.tabPartnerOptions.Controls.Add(Me.page945Shipment)
        Me.tabPartnerOptions.Controls.Add(Me.page810Invoice)
        Me.tabPartnerOptions.Controls.Add(Me.page861CustReceivingAdvice)
        Me.tabPartnerOptions.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabPartnerOptions.Location = New System.Drawing.Point(142, 52)
        Me.tabPartnerOptions.Name = "tabPartnerOptions"
        Me.tabPartnerOptions.SelectedIndex = 0
        Me.tabPartnerOptions.Size = New System.Drawing.Size(534, 425)
        Me.tabPartnerOptions.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tabPartnerOptions.TabIndex = 4
        '
        'pagePartnerOptions
        '
        Me.pagePartnerOptions.BackColor = System.Drawing.SystemColors.Window
        Me.pagePartnerOptions.Controls.Add(Me.cboErrorLoggingLevel)
        Me.pagePartnerOptions.Controls.Add(Me.lblErrorLoggingLevel)
        Me.pagePartnerOptions.Controls.Add(Me.pnlAdvanced)
        Me.pagePartnerOptions.Controls.Add(Me.btnRemoveTran)
        Me.pagePartnerOptions.Controls.Add(Me.btnAddTran)
        Me.pagePartnerOptions.Controls.Add(Me.lblAdvancedShow)
        Me.pagePartnerOptions.Controls.Add(Me.lblAssignments)
        Me.pagePartnerOptions.Controls.Add(Me.btnRemoveAssignment)
        Me.pagePartnerOptions.Controls.Add(Me.btnAddAssignment)
        Me.pagePartnerOptions.Controls.Add(Me.lblTradingPartnerType)
        Me.pagePartnerOptions.Controls.Add(Me.cboTradingPartnerType)
        Me.pagePartnerOptions.Controls.Add(Me.lblPartnerVendorID)
        Me.pagePartnerOptions.Controls.Add(Me.txtPartnerVendorID)
        Me.pagePartnerOptions.Controls.Add(Me.lblPartnerName)
        Me.pagePartnerOptions.Controls.Add(Me.txtPartnerName)
        Me.pagePartnerOptions.Controls.Add(Me.lblPartnerID)
        Me.pagePartnerOptions.Controls.Add(Me.txtPartnerID)
        Me.pagePartnerOptions.Controls.Add(Me.lblPartnerIDQualifier)
        Me.pagePartnerOptions.Controls.Add(Me.txtPartnerIDQualifier)
        Me.pagePartnerOptions.Controls.Add(Me.lblOurID)
        Me.pagePartnerOptions.Controls.Add(Me.txtOurID)
        Me.pagePartnerOptions.Controls.Add(Me.lblOurIDQualifier)
        Me.pagePartnerOptions.Controls.Add(Me.txtOurIDQualifier)
        Me.pagePartnerOptions.Controls.Add(Me.lvwAssignments)
        Me.pagePartnerOptions.Location = New System.Drawing.Point(4, 25)
        Me.pagePartnerOptions.Name = "pagePartnerOptions"
        Me.pagePartnerOptions.Size = New System.Drawing.Size(526, 396)
        Me.pagePartnerOptions.TabIndex = 5
        Me.pagePartnerOptions.Text = "Partner Options"
        '
        'cboErrorLoggingLevel
        '
        Me.cboErrorLoggingLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboErrorLoggingLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboErrorLoggingLevel.Enabled = False
        Me.cboErrorLoggingLevel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboErrorLoggingLevel.FormattingEnabled = True
        Me.cboErrorLoggingLevel.Location = New System.Drawing.Point(436, 36)
        Me.cboErrorLoggingLevel.Name = "cboErrorLoggingLevel"
        Me.cboErrorLoggingLevel.Size = New System.Drawing.Size(83, 23)
        Me.cboErrorLoggingLevel.TabIndex = 47
        '
        'lblErrorLoggingLevel
        '
        Me.lblErrorLoggingLevel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorLoggingLevel.Location = New System.Drawing.Point(346, 39)
        Me.lblErrorLoggingLevel.Name = "lblErrorLoggingLevel"
        Me.lblErrorLoggingLevel.Size = New System.Drawing.Size(84, 15)
        Me.lblErrorLoggingLevel.TabIndex = 46
        Me.lblErrorLoggingLevel.Text = "Logging Level"
        Me.lblErrorLoggingLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlAdvanced
        '
        Me.pnlAdvanced.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAdvanced.Controls.Add(Me.tabPartnerPaths)
        Me.pnlAdvanced.Controls.Add(Me.dgvPartner)
        Me.pnlAdvanced.Controls.Add(Me.lblAdvancedHide)
        Me.pnlAdvanced.Controls.Add(Me.cboUsage)
        Me.pnlAdvanced.Controls.Add(Me.chkConsolidateShipments)
        Me.pnlAdvanced.Controls.Add(Me.lblICN)
        Me.pnlAdvanced.Controls.Add(Me.txtICN)
        Me.pnlAdvanced.Controls.Add(Me.lblUsage)
        Me.pnlAdvanced.Location = New System.Drawing.Point(0, 123)
        Me.pnlAdvanced.Name = "pnlAdvanced"
        Me.pnlAdvanced.Size = New System.Drawing.Size(519, 271)
        Me.pnlAdvanced.TabIndex = 43
        Me.pnlAdvanced.Visible = False
        '
        'tabPartnerPaths
        '
        Me.tabPartnerPaths.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabPartnerPaths.Controls.Add(Me.pageIncoming)
        Me.tabPartnerPaths.Controls.Add(Me.pageOutgoing)
        Me.tabPartnerPaths.Controls.Add(Me.pageFTP)
        Me.tabPartnerPaths.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabPartnerPaths.Location = New System.Drawing.Point(3, 52)
        Me.tabPartnerPaths.Name = "tabPartnerPaths"
        Me.tabPartnerPaths.SelectedIndex = 0
        Me.tabPartnerPaths.Size = New System.Drawing.Size(513, 164)
        Me.tabPartnerPaths.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tabPartnerPaths.TabIndex = 6
        '
        'pageIncoming
        '
        Me.pageIncoming.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pageIncoming.Controls.Add(Me.txtSampleIn)
        Me.pageIncoming.Controls.Add(Me.lblSampleInLabel)
        Me.pageIncoming.Controls.Add(Me.lblPartnerMailBoxInExt)
        Me.pageIncoming.Controls.Add(Me.txtPartnerMailBoxInExt)
        Me.pageIncoming.Controls.Add(Me.lblPartnerMailBoxInMask)
        Me.pageIncoming.Controls.Add(Me.txtPartnerMailBoxInMask)
        Me.pageIncoming.Controls.Add(Me.lblPartnerMailBoxInPath)
        Me.pageIncoming.Controls.Add(Me.txtPartnerMailBoxInPath)
        Me.pageIncoming.Location = New System.Drawing.Point(4, 25)
        Me.pageIncoming.Name = "pageIncoming"
        Me.pageIncoming.Padding = New System.Windows.Forms.Padding(3)
        Me.pageIncoming.Size = New System.Drawing.Size(505, 135)
        Me.pageIncoming.TabIndex = 0
        Me.pageIncoming.Text = "Incoming Files"
        Me.pageIncoming.UseVisualStyleBackColor = True
        '
        'txtSampleIn
        '
        Me.txtSampleIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleIn.BackColor = System.Drawing.SystemColors.Info
        Me.txtSampleIn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleIn.Location = New System.Drawing.Point(122, 69)
        Me.txtSampleIn.Name = "txtSampleIn"
        Me.txtSampleIn.Size = New System.Drawing.Size(377, 16)
        Me.txtSampleIn.TabIndex = 7
        Me.txtSampleIn.TabStop = False
        '
        'lblSampleInLabel
        '
        Me.lblSampleInLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblSampleInLabel.Location = New System.Drawing.Point(51, 69)
        Me.lblSampleInLabel.Name = "lblSampleInLabel"
        Me.lblSampleInLabel.Size = New System.Drawing.Size(65, 15)
        Me.lblSampleInLabel.TabIndex = 6
        Me.lblSampleInLabel.Text = "Example"
        Me.lblSampleInLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPartnerMailBoxInExt
        '
        Me.lblPartnerMailBoxInExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartnerMailBoxInExt.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxInExt.Location = New System.Drawing.Point(341, 40)
        Me.lblPartnerMailBoxInExt.Name = "lblPartnerMailBoxInExt"
        Me.lblPartnerMailBoxInExt.Size = New System.Drawing.Size(80, 15)
        Me.lblPartnerMailBoxInExt.TabIndex = 4
        Me.lblPartnerMailBoxInExt.Text = "File Extension"
        Me.lblPartnerMailBoxInExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxInExt
        '
        Me.txtPartnerMailBoxInExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxInExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxInExt.Location = New System.Drawing.Point(427, 38)
        Me.txtPartnerMailBoxInExt.Name = "txtPartnerMailBoxInExt"
        Me.txtPartnerMailBoxInExt.Size = New System.Drawing.Size(72, 23)
        Me.txtPartnerMailBoxInExt.TabIndex = 5
        '
        'lblPartnerMailBoxInMask
        '
        Me.lblPartnerMailBoxInMask.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxInMask.Location = New System.Drawing.Point(6, 40)
        Me.lblPartnerMailBoxInMask.Name = "lblPartnerMailBoxInMask"
        Me.lblPartnerMailBoxInMask.Size = New System.Drawing.Size(110, 15)
        Me.lblPartnerMailBoxInMask.TabIndex = 2
        Me.lblPartnerMailBoxInMask.Text = "Mailbox File Mask"
        Me.lblPartnerMailBoxInMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxInMask
        '
        Me.txtPartnerMailBoxInMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxInMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxInMask.Location = New System.Drawing.Point(122, 38)
        Me.txtPartnerMailBoxInMask.Name = "txtPartnerMailBoxInMask"
        Me.txtPartnerMailBoxInMask.Size = New System.Drawing.Size(213, 23)
        Me.txtPartnerMailBoxInMask.TabIndex = 3
        '
        'lblPartnerMailBoxInPath
        '
        Me.lblPartnerMailBoxInPath.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxInPath.Location = New System.Drawing.Point(28, 9)
        Me.lblPartnerMailBoxInPath.Name = "lblPartnerMailBoxInPath"
        Me.lblPartnerMailBoxInPath.Size = New System.Drawing.Size(88, 15)
        Me.lblPartnerMailBoxInPath.TabIndex = 0
        Me.lblPartnerMailBoxInPath.Text = "Mailbox Path"
        Me.lblPartnerMailBoxInPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxInPath
        '
        Me.txtPartnerMailBoxInPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxInPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxInPath.Location = New System.Drawing.Point(122, 7)
        Me.txtPartnerMailBoxInPath.Name = "txtPartnerMailBoxInPath"
        Me.txtPartnerMailBoxInPath.Size = New System.Drawing.Size(377, 23)
        Me.txtPartnerMailBoxInPath.TabIndex = 1
        '
        'pageOutgoing
        '
        Me.pageOutgoing.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pageOutgoing.Controls.Add(Me.txtSampleOut)
        Me.pageOutgoing.Controls.Add(Me.lblSampleOutLabel)
        Me.pageOutgoing.Controls.Add(Me.lblPartnerMailBoxOutExt)
        Me.pageOutgoing.Controls.Add(Me.txtPartnerMailBoxOutExt)
        Me.pageOutgoing.Controls.Add(Me.lblPartnerMailBoxOutMask)
        Me.pageOutgoing.Controls.Add(Me.txtPartnerMailBoxOutMask)
        Me.pageOutgoing.Controls.Add(Me.lblPartnerMailBoxOutPath)
        Me.pageOutgoing.Controls.Add(Me.txtPartnerMailBoxOutPath)
        Me.pageOutgoing.Location = New System.Drawing.Point(4, 25)
        Me.pageOutgoing.Name = "pageOutgoing"
        Me.pageOutgoing.Padding = New System.Windows.Forms.Padding(3)
        Me.pageOutgoing.Size = New System.Drawing.Size(505, 135)
        Me.pageOutgoing.TabIndex = 1
        Me.pageOutgoing.Text = "Outgoing Files"
        Me.pageOutgoing.UseVisualStyleBackColor = True
        '
        'txtSampleOut
        '
        Me.txtSampleOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleOut.BackColor = System.Drawing.SystemColors.Info
        Me.txtSampleOut.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleOut.Location = New System.Drawing.Point(122, 69)
        Me.txtSampleOut.Name = "txtSampleOut"
        Me.txtSampleOut.Size = New System.Drawing.Size(377, 16)
        Me.txtSampleOut.TabIndex = 15
        Me.txtSampleOut.TabStop = False
        '
        'lblSampleOutLabel
        '
        Me.lblSampleOutLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblSampleOutLabel.Location = New System.Drawing.Point(51, 69)
        Me.lblSampleOutLabel.Name = "lblSampleOutLabel"
        Me.lblSampleOutLabel.Size = New System.Drawing.Size(65, 15)
        Me.lblSampleOutLabel.TabIndex = 6
        Me.lblSampleOutLabel.Text = "Example"
        Me.lblSampleOutLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPartnerMailBoxOutExt
        '
        Me.lblPartnerMailBoxOutExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartnerMailBoxOutExt.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxOutExt.Location = New System.Drawing.Point(341, 40)
        Me.lblPartnerMailBoxOutExt.Name = "lblPartnerMailBoxOutExt"
        Me.lblPartnerMailBoxOutExt.Size = New System.Drawing.Size(80, 15)
        Me.lblPartnerMailBoxOutExt.TabIndex = 4
        Me.lblPartnerMailBoxOutExt.Text = "File Extension"
        Me.lblPartnerMailBoxOutExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxOutExt
        '
        Me.txtPartnerMailBoxOutExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxOutExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxOutExt.Location = New System.Drawing.Point(427, 38)
        Me.txtPartnerMailBoxOutExt.Name = "txtPartnerMailBoxOutExt"
        Me.txtPartnerMailBoxOutExt.Size = New System.Drawing.Size(72, 23)
        Me.txtPartnerMailBoxOutExt.TabIndex = 5
        '
        'lblPartnerMailBoxOutMask
        '
        Me.lblPartnerMailBoxOutMask.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxOutMask.Location = New System.Drawing.Point(12, 40)
        Me.lblPartnerMailBoxOutMask.Name = "lblPartnerMailBoxOutMask"
        Me.lblPartnerMailBoxOutMask.Size = New System.Drawing.Size(104, 15)
        Me.lblPartnerMailBoxOutMask.TabIndex = 2
        Me.lblPartnerMailBoxOutMask.Text = "Mailbox File Mask"
        Me.lblPartnerMailBoxOutMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxOutMask
        '
        Me.txtPartnerMailBoxOutMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxOutMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxOutMask.Location = New System.Drawing.Point(122, 38)
        Me.txtPartnerMailBoxOutMask.Name = "txtPartnerMailBoxOutMask"
        Me.txtPartnerMailBoxOutMask.Size = New System.Drawing.Size(213, 23)
        Me.txtPartnerMailBoxOutMask.TabIndex = 3
        '
        'lblPartnerMailBoxOutPath
        '
        Me.lblPartnerMailBoxOutPath.BackColor = System.Drawing.Color.Transparent
        Me.lblPartnerMailBoxOutPath.Location = New System.Drawing.Point(30, 9)
        Me.lblPartnerMailBoxOutPath.Name = "lblPartnerMailBoxOutPath"
        Me.lblPartnerMailBoxOutPath.Size = New System.Drawing.Size(86, 15)
        Me.lblPartnerMailBoxOutPath.TabIndex = 0
        Me.lblPartnerMailBoxOutPath.Text = "Mailbox Path"
        Me.lblPartnerMailBoxOutPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerMailBoxOutPath
        '
        Me.txtPartnerMailBoxOutPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerMailBoxOutPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerMailBoxOutPath.Location = New System.Drawing.Point(122, 7)
        Me.txtPartnerMailBoxOutPath.Name = "txtPartnerMailBoxOutPath"
        Me.txtPartnerMailBoxOutPath.Size = New System.Drawing.Size(377, 23)
        Me.txtPartnerMailBoxOutPath.TabIndex = 1
        '
        'pageFTP
        '
        Me.pageFTP.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pageFTP.Controls.Add(Me.lblFTPServerOut)
        Me.pageFTP.Controls.Add(Me.chkFTPEnabled)
        Me.pageFTP.Controls.Add(Me.lblFTPServiceProvider)
        Me.pageFTP.Controls.Add(Me.txtFTPServiceProvider)
        Me.pageFTP.Controls.Add(Me.btnFTPUpload)
        Me.pageFTP.Controls.Add(Me.btnFTPDownload)
        Me.pageFTP.Controls.Add(Me.lblFTPPassword)
        Me.pageFTP.Controls.Add(Me.txtFTPPassword)
        Me.pageFTP.Controls.Add(Me.lblFTPUser)
        Me.pageFTP.Controls.Add(Me.txtFTPUser)
        Me.pageFTP.Controls.Add(Me.lblFTPServerIn)
        Me.pageFTP.Controls.Add(Me.txtFTPServerOut)
        Me.pageFTP.Controls.Add(Me.txtFTPServerIn)
        Me.pageFTP.Location = New System.Drawing.Point(4, 25)
        Me.pageFTP.Name = "pageFTP"
        Me.pageFTP.Size = New System.Drawing.Size(505, 135)
        Me.pageFTP.TabIndex = 2
        Me.pageFTP.Text = "FTP Options"
        Me.pageFTP.UseVisualStyleBackColor = True
        '
        'lblFTPServerOut
        '
        Me.lblFTPServerOut.BackColor = System.Drawing.Color.Transparent
        Me.lblFTPServerOut.Location = New System.Drawing.Point(26, 102)
        Me.lblFTPServerOut.Name = "lblFTPServerOut"
        Me.lblFTPServerOut.Size = New System.Drawing.Size(90, 18)
        Me.lblFTPServerOut.TabIndex = 8
        Me.lblFTPServerOut.Text = "FTP Server Out"
        Me.lblFTPServerOut.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkFTPEnabled
        '
        Me.chkFTPEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFTPEnabled.BackColor = System.Drawing.Color.Transparent
        Me.chkFTPEnabled.Location = New System.Drawing.Point(392, 8)
        Me.chkFTPEnabled.Name = "chkFTPEnabled"
        Me.chkFTPEnabled.Size = New System.Drawing.Size(104, 19)
        Me.chkFTPEnabled.TabIndex = 10
        Me.chkFTPEnabled.Text = "FTP Enabled"
        Me.chkFTPEnabled.UseVisualStyleBackColor = False
        '
        'lblFTPServiceProvider
        '
        Me.lblFTPServiceProvider.BackColor = System.Drawing.Color.Transparent
        Me.lblFTPServiceProvider.Location = New System.Drawing.Point(-4, 9)
        Me.lblFTPServiceProvider.Name = "lblFTPServiceProvider"
        Me.lblFTPServiceProvider.Size = New System.Drawing.Size(120, 18)
        Me.lblFTPServiceProvider.TabIndex = 0
        Me.lblFTPServiceProvider.Text = "FTP Service Provider"
        Me.lblFTPServiceProvider.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFTPServiceProvider
        '
        Me.txtFTPServiceProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFTPServiceProvider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPServiceProvider.Location = New System.Drawing.Point(122, 7)
        Me.txtFTPServiceProvider.Name = "txtFTPServiceProvider"
        Me.txtFTPServiceProvider.Size = New System.Drawing.Size(264, 23)
        Me.txtFTPServiceProvider.TabIndex = 1
        Me.Tip.SetToolTip(Me.txtFTPServiceProvider, "Company where you will connect for FTP files.")
        '
        'btnFTPUpload
        '
        Me.btnFTPUpload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFTPUpload.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.btnFTPUpload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.btnFTPUpload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFTPUpload.Image = Nothing
        Me.btnFTPUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFTPUpload.Location = New System.Drawing.Point(392, 66)
        Me.btnFTPUpload.Name = "btnFTPUpload"
        Me.btnFTPUpload.Size = New System.Drawing.Size(104, 27)
        Me.btnFTPUpload.TabIndex = 11
        Me.btnFTPUpload.Text = "Test Upload"
        Me.btnFTPUpload.UseVisualStyleBackColor = True
        '
        'btnFTPDownload
        '
        Me.btnFTPDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFTPDownload.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.btnFTPDownload.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.btnFTPDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFTPDownload.Image = Nothing
        Me.btnFTPDownload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFTPDownload.Location = New System.Drawing.Point(392, 96)
        Me.btnFTPDownload.Name = "btnFTPDownload"
        Me.btnFTPDownload.Size = New System.Drawing.Size(104, 27)
        Me.btnFTPDownload.TabIndex = 12
        Me.btnFTPDownload.Text = "Test Download"
        Me.btnFTPDownload.UseVisualStyleBackColor = True
        '
        'lblFTPPassword
        '
        Me.lblFTPPassword.BackColor = System.Drawing.Color.Transparent
        Me.lblFTPPassword.Location = New System.Drawing.Point(272, 40)
        Me.lblFTPPassword.Name = "lblFTPPassword"
        Me.lblFTPPassword.Size = New System.Drawing.Size(82, 18)
        Me.lblFTPPassword.TabIndex = 4
        Me.lblFTPPassword.Text = "FTP Password"
        Me.lblFTPPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFTPPassword
        '
        Me.txtFTPPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPPassword.Location = New System.Drawing.Point(360, 37)
        Me.txtFTPPassword.Name = "txtFTPPassword"
        Me.txtFTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPPassword.Size = New System.Drawing.Size(137, 23)
        Me.txtFTPPassword.TabIndex = 5
        Me.Tip.SetToolTip(Me.txtFTPPassword, "Login credentials")
        '
        'lblFTPUser
        '
        Me.lblFTPUser.BackColor = System.Drawing.Color.Transparent
        Me.lblFTPUser.Location = New System.Drawing.Point(52, 40)
        Me.lblFTPUser.Name = "lblFTPUser"
        Me.lblFTPUser.Size = New System.Drawing.Size(64, 18)
        Me.lblFTPUser.TabIndex = 2
        Me.lblFTPUser.Text = "FTP UserID"
        Me.lblFTPUser.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFTPUser
        '
        Me.txtFTPUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPUser.Location = New System.Drawing.Point(122, 38)
        Me.txtFTPUser.Name = "txtFTPUser"
        Me.txtFTPUser.Size = New System.Drawing.Size(144, 23)
        Me.txtFTPUser.TabIndex = 3
        Me.Tip.SetToolTip(Me.txtFTPUser, "Login credentials")
        '
        'lblFTPServerIn
        '
        Me.lblFTPServerIn.BackColor = System.Drawing.Color.Transparent
        Me.lblFTPServerIn.Location = New System.Drawing.Point(32, 71)
        Me.lblFTPServerIn.Name = "lblFTPServerIn"
        Me.lblFTPServerIn.Size = New System.Drawing.Size(84, 18)
        Me.lblFTPServerIn.TabIndex = 6
        Me.lblFTPServerIn.Text = "FTP Server In"
        Me.lblFTPServerIn.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFTPServerOut
        '
        Me.txtFTPServerOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFTPServerOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPServerOut.Location = New System.Drawing.Point(122, 100)
        Me.txtFTPServerOut.Name = "txtFTPServerOut"
        Me.txtFTPServerOut.Size = New System.Drawing.Size(264, 23)
        Me.txtFTPServerOut.TabIndex = 9
        Me.Tip.SetToolTip(Me.txtFTPServerOut, "The FTP Server In and Out fields should be in a format similar to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ftp://ftp.<servername><.co" & _
        "m|.net>/<directoryname>")
        '
        'txtFTPServerIn
        '
        Me.txtFTPServerIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFTPServerIn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPServerIn.Location = New System.Drawing.Point(122, 69)
        Me.txtFTPServerIn.Name = "txtFTPServerIn"
        Me.txtFTPServerIn.Size = New System.Drawing.Size(263, 23)
        Me.txtFTPServerIn.TabIndex = 7
        Me.Tip.SetToolTip(Me.txtFTPServerIn, "The FTP Server In and Out fields should be in a format similar to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ftp://ftp.<servername><.co" & _
        "m|.net>/<directoryname>")
        '
        'dgvPartner
        '
        Me.dgvPartner.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPartner.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvPartner.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPartner.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPartner.ColumnHeadersHeight = 20
        Me.dgvPartner.EnableHeadersVisualStyles = False
        Me.dgvPartner.Location = New System.Drawing.Point(3, 223)
        Me.dgvPartner.Name = "dgvPartner"
        Me.dgvPartner.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPartner.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvPartner.RowHeadersWidth = 20
        Me.dgvPartner.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvPartner.Size = New System.Drawing.Size(513, 44)
        Me.dgvPartner.TabIndex = 8
        '
        'lblAdvancedHide
        '
        Me.lblAdvancedHide.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvancedHide.ForeColor = System.Drawing.Color.Blue
        Me.lblAdvancedHide.Location = New System.Drawing.Point(7, 3)
        Me.lblAdvancedHide.Name = "lblAdvancedHide"
        Me.lblAdvancedHide.Size = New System.Drawing.Size(116, 15)
        Me.lblAdvancedHide.TabIndex = 0
        Me.lblAdvancedHide.Text = " Hide Advanced ▲"
        Me.lblAdvancedHide.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboUsage
        '
        Me.cboUsage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUsage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUsage.Enabled = False
        Me.cboUsage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboUsage.FormattingEnabled = True
        Me.cboUsage.Location = New System.Drawing.Point(129, 21)
        Me.cboUsage.Name = "cboUsage"
        Me.cboUsage.Size = New System.Drawing.Size(78, 23)
        Me.cboUsage.TabIndex = 2
        '
        'chkConsolidateShipments
        '
        Me.chkConsolidateShipments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkConsolidateShipments.AutoSize = True
        Me.chkConsolidateShipments.Location = New System.Drawing.Point(215, 23)
        Me.chkConsolidateShipments.Name = "chkConsolidateShipments"
        Me.chkConsolidateShipments.Size = New System.Drawing.Size(148, 19)
        Me.chkConsolidateShipments.TabIndex = 3
        Me.chkConsolidateShipments.Text = "Consolidate Shipments"
        Me.chkConsolidateShipments.UseVisualStyleBackColor = True
        '
        'lblICN
        '
        Me.lblICN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblICN.Location = New System.Drawing.Point(389, 25)
        Me.lblICN.Name = "lblICN"
        Me.lblICN.Size = New System.Drawing.Size(38, 15)
        Me.lblICN.TabIndex = 4
        Me.lblICN.Text = "ICN"
        Me.lblICN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtICN
        '
        Me.txtICN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtICN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtICN.Enabled = False
        Me.txtICN.Location = New System.Drawing.Point(433, 23)
        Me.txtICN.Name = "txtICN"
        Me.txtICN.Size = New System.Drawing.Size(83, 23)
        Me.txtICN.TabIndex = 5
        '
        'lblUsage
        '
        Me.lblUsage.Location = New System.Drawing.Point(72, 25)
        Me.lblUsage.Name = "lblUsage"
        Me.lblUsage.Size = New System.Drawing.Size(51, 15)
        Me.lblUsage.TabIndex = 1
        Me.lblUsage.Text = "Usage"
        Me.lblUsage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnRemoveTran
        '
        Me.btnRemoveTran.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveTran.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveTran.Image = Nothing
        Me.btnRemoveTran.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveTran.Location = New System.Drawing.Point(3, 346)
        Me.btnRemoveTran.Name = "btnRemoveTran"
        Me.btnRemoveTran.Size = New System.Drawing.Size(120, 29)
        Me.btnRemoveTran.TabIndex = 45
        Me.btnRemoveTran.Text = "Remove Tran"
        Me.btnRemoveTran.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveTran.UseVisualStyleBackColor = True
        '
        'btnAddTran
        '
        Me.btnAddTran.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddTran.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddTran.Image = Nothing
        Me.btnAddTran.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddTran.Location = New System.Drawing.Point(3, 311)
        Me.btnAddTran.Name = "btnAddTran"
        Me.btnAddTran.Size = New System.Drawing.Size(120, 29)
        Me.btnAddTran.TabIndex = 44
        Me.btnAddTran.Text = "Add Transaction"
        Me.btnAddTran.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddTran.UseVisualStyleBackColor = True
        '
        'lblAdvancedShow
        '
        Me.lblAdvancedShow.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvancedShow.ForeColor = System.Drawing.Color.Blue
        Me.lblAdvancedShow.Location = New System.Drawing.Point(7, 126)
        Me.lblAdvancedShow.Name = "lblAdvancedShow"
        Me.lblAdvancedShow.Size = New System.Drawing.Size(116, 15)
        Me.lblAdvancedShow.TabIndex = 40
        Me.lblAdvancedShow.Text = " Show Advanced ▼"
        Me.lblAdvancedShow.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAssignments
        '
        Me.lblAssignments.Location = New System.Drawing.Point(33, 175)
        Me.lblAssignments.Name = "lblAssignments"
        Me.lblAssignments.Size = New System.Drawing.Size(91, 15)
        Me.lblAssignments.TabIndex = 16
        Me.lblAssignments.Text = "Assigned To"
        Me.lblAssignments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnRemoveAssignment
        '
        Me.btnRemoveAssignment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveAssignment.Image = Nothing
        Me.btnRemoveAssignment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveAssignment.Location = New System.Drawing.Point(3, 235)
        Me.btnRemoveAssignment.Name = "btnRemoveAssignment"
        Me.btnRemoveAssignment.Size = New System.Drawing.Size(120, 29)
        Me.btnRemoveAssignment.TabIndex = 18
        Me.btnRemoveAssignment.Text = "Remove Item"
        Me.btnRemoveAssignment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveAssignment.UseVisualStyleBackColor = True
        '
        'btnAddAssignment
        '
        Me.btnAddAssignment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAssignment.Image = Nothing
        Me.btnAddAssignment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddAssignment.Location = New System.Drawing.Point(3, 200)
        Me.btnAddAssignment.Name = "btnAddAssignment"
        Me.btnAddAssignment.Size = New System.Drawing.Size(120, 29)
        Me.btnAddAssignment.TabIndex = 0
        Me.btnAddAssignment.Text = "Add Item"
        Me.btnAddAssignment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddAssignment.UseVisualStyleBackColor = True
        '
        'lblTradingPartnerType
        '
        Me.lblTradingPartnerType.Location = New System.Drawing.Point(4, 11)
        Me.lblTradingPartnerType.Name = "lblTradingPartnerType"
        Me.lblTradingPartnerType.Size = New System.Drawing.Size(119, 15)
        Me.lblTradingPartnerType.TabIndex = 0
        Me.lblTradingPartnerType.Text = "Trading Partner Type"
        Me.lblTradingPartnerType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboTradingPartnerType
        '
        Me.cboTradingPartnerType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTradingPartnerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTradingPartnerType.Enabled = False
        Me.cboTradingPartnerType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboTradingPartnerType.FormattingEnabled = True
        Me.cboTradingPartnerType.Location = New System.Drawing.Point(129, 8)
        Me.cboTradingPartnerType.Name = "cboTradingPartnerType"
        Me.cboTradingPartnerType.Size = New System.Drawing.Size(390, 23)
        Me.cboTradingPartnerType.TabIndex = 1
        '
        'lblPartnerVendorID
        '
        Me.lblPartnerVendorID.Location = New System.Drawing.Point(19, 97)
        Me.lblPartnerVendorID.Name = "lblPartnerVendorID"
        Me.lblPartnerVendorID.Size = New System.Drawing.Size(104, 15)
        Me.lblPartnerVendorID.TabIndex = 10
        Me.lblPartnerVendorID.Text = "Partner Vendor ID"
        Me.lblPartnerVendorID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerVendorID
        '
        Me.txtPartnerVendorID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerVendorID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerVendorID.Enabled = False
        Me.txtPartnerVendorID.Location = New System.Drawing.Point(129, 95)
        Me.txtPartnerVendorID.Name = "txtPartnerVendorID"
        Me.txtPartnerVendorID.Size = New System.Drawing.Size(78, 23)
        Me.txtPartnerVendorID.TabIndex = 11
        '
        'lblPartnerName
        '
        Me.lblPartnerName.Location = New System.Drawing.Point(33, 68)
        Me.lblPartnerName.Name = "lblPartnerName"
        Me.lblPartnerName.Size = New System.Drawing.Size(90, 15)
        Me.lblPartnerName.TabIndex = 8
        Me.lblPartnerName.Text = "Partner Name"
        Me.lblPartnerName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerName
        '
        Me.txtPartnerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerName.Location = New System.Drawing.Point(129, 66)
        Me.txtPartnerName.Name = "txtPartnerName"
        Me.txtPartnerName.Size = New System.Drawing.Size(390, 23)
        Me.txtPartnerName.TabIndex = 9
        '
        'lblPartnerID
        '
        Me.lblPartnerID.Location = New System.Drawing.Point(58, 39)
        Me.lblPartnerID.Name = "lblPartnerID"
        Me.lblPartnerID.Size = New System.Drawing.Size(65, 15)
        Me.lblPartnerID.TabIndex = 2
        Me.lblPartnerID.Text = "Partner ID"
        Me.lblPartnerID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerID
        '
        Me.txtPartnerID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerID.Location = New System.Drawing.Point(129, 37)
        Me.txtPartnerID.Name = "txtPartnerID"
        Me.txtPartnerID.Size = New System.Drawing.Size(78, 23)
        Me.txtPartnerID.TabIndex = 3
        '
        'lblPartnerIDQualifier
        '
        Me.lblPartnerIDQualifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPartnerIDQualifier.Location = New System.Drawing.Point(207, 39)
        Me.lblPartnerIDQualifier.Name = "lblPartnerIDQualifier"
        Me.lblPartnerIDQualifier.Size = New System.Drawing.Size(94, 15)
        Me.lblPartnerIDQualifier.TabIndex = 4
        Me.lblPartnerIDQualifier.Text = "Partner Qualifier"
        Me.lblPartnerIDQualifier.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPartnerIDQualifier
        '
        Me.txtPartnerIDQualifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartnerIDQualifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPartnerIDQualifier.Location = New System.Drawing.Point(307, 37)
        Me.txtPartnerIDQualifier.Name = "txtPartnerIDQualifier"
        Me.txtPartnerIDQualifier.Size = New System.Drawing.Size(33, 23)
        Me.txtPartnerIDQualifier.TabIndex = 5
        '
        'lblOurID
        '
        Me.lblOurID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOurID.Location = New System.Drawing.Point(376, 97)
        Me.lblOurID.Name = "lblOurID"
        Me.lblOurID.Size = New System.Drawing.Size(54, 15)
        Me.lblOurID.TabIndex = 14
        Me.lblOurID.Text = "Our ID"
        Me.lblOurID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOurID
        '
        Me.txtOurID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOurID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOurID.Enabled = False
        Me.txtOurID.Location = New System.Drawing.Point(436, 95)
        Me.txtOurID.Name = "txtOurID"
        Me.txtOurID.Size = New System.Drawing.Size(83, 23)
        Me.txtOurID.TabIndex = 15
        '
        'lblOurIDQualifier
        '
        Me.lblOurIDQualifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOurIDQualifier.Location = New System.Drawing.Point(212, 97)
        Me.lblOurIDQualifier.Name = "lblOurIDQualifier"
        Me.lblOurIDQualifier.Size = New System.Drawing.Size(91, 15)
        Me.lblOurIDQualifier.TabIndex = 12
        Me.lblOurIDQualifier.Text = "Our Qualifier"
        Me.lblOurIDQualifier.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtOurIDQualifier
        '
        Me.txtOurIDQualifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOurIDQualifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOurIDQualifier.Enabled = False
        Me.txtOurIDQualifier.Location = New System.Drawing.Point(309, 95)
        Me.txtOurIDQualifier.Name = "txtOurIDQualifier"
        Me.txtOurIDQualifier.Size = New System.Drawing.Size(33, 23)
        Me.txtOurIDQualifier.TabIndex = 13
        '
        'lvwAssignments
        '
        Me.lvwAssignments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwAssignments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwAssignments.Location = New System.Drawing.Point(129, 144)
        Me.lvwAssignments.Name = "lvwAssignments"
        Me.lvwAssignments.Size = New System.Drawing.Size(390, 246)
        Me.lvwAssignments.TabIndex = 32
        Me.lvwAssignments.UseCompatibleStateImageBehavior = False
        '
        'page850PO
        '
        Me.page850PO.BackColor = System.Drawing.SystemColors.Window
        Me.page850PO.Controls.Add(Me.lblCustOrdersDirection)
        Me.page850PO.Controls.Add(Me.grpCustOrdersMailBox)
        Me.page850PO.Controls.Add(Me.chkCustOrdersEnabled)
        Me.page850PO.Controls.Add(Me.dgv850)
        Me.page850PO.Location = New System.Drawing.Point(4, 25)
        Me.page850PO.Name = "page850PO"
        Me.page850PO.Padding = New System.Windows.Forms.Padding(3)
        Me.page850PO.Size = New System.Drawing.Size(526, 396)
        Me.page850PO.TabIndex = 1
        Me.page850PO.Text = "850 PO"
        Me.page850PO.UseVisualStyleBackColor = True
        '
        'lblCustOrdersDirection
        '
        Me.lblCustOrdersDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustOrdersDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblCustOrdersDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblCustOrdersDirection.Name = "lblCustOrdersDirection"
        Me.lblCustOrdersDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblCustOrdersDirection.TabIndex = 3
        Me.lblCustOrdersDirection.Text = "Inbound Transaction (EDI 850)"
        Me.lblCustOrdersDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpCustOrdersMailBox
        '
        Me.grpCustOrdersMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCustOrdersMailBox.Controls.Add(Me.txtSampleCustOrder)
        Me.grpCustOrdersMailBox.Controls.Add(Me.lblSampleCustOrder)
        Me.grpCustOrdersMailBox.Controls.Add(Me.lblCustOrdersMailBoxExt)
        Me.grpCustOrdersMailBox.Controls.Add(Me.txtCustOrdersMailBoxExt)
        Me.grpCustOrdersMailBox.Controls.Add(Me.lblCustOrdersMailBoxMask)
        Me.grpCustOrdersMailBox.Controls.Add(Me.txtCustOrdersMailBoxMask)
        Me.grpCustOrdersMailBox.Controls.Add(Me.lblCustOrdersMailBoxPath)
        Me.grpCustOrdersMailBox.Controls.Add(Me.txtCustOrdersMailBoxPath)
        Me.grpCustOrdersMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpCustOrdersMailBox.Name = "grpCustOrdersMailBox"
        Me.grpCustOrdersMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpCustOrdersMailBox.TabIndex = 1
        Me.grpCustOrdersMailBox.TabStop = False
        Me.grpCustOrdersMailBox.Text = "Purchase Order Mailbox Info"
        '
        'txtSampleCustOrder
        '
        Me.txtSampleCustOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCustOrder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleCustOrder.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleCustOrder.Name = "txtSampleCustOrder"
        Me.txtSampleCustOrder.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleCustOrder.TabIndex = 7
        '
        'lblSampleCustOrder
        '
        Me.lblSampleCustOrder.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleCustOrder.Name = "lblSampleCustOrder"
        Me.lblSampleCustOrder.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleCustOrder.TabIndex = 6
        Me.lblSampleCustOrder.Text = "Example"
        Me.lblSampleCustOrder.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustOrdersMailBoxExt
        '
        Me.lblCustOrdersMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustOrdersMailBoxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblCustOrdersMailBoxExt.Name = "lblCustOrdersMailBoxExt"
        Me.lblCustOrdersMailBoxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblCustOrdersMailBoxExt.TabIndex = 4
        Me.lblCustOrdersMailBoxExt.Text = "File Extension"
        Me.lblCustOrdersMailBoxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrdersMailBoxExt
        '
        Me.txtCustOrdersMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrdersMailBoxExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrdersMailBoxExt.Location = New System.Drawing.Point(440, 54)
        Me.txtCustOrdersMailBoxExt.Name = "txtCustOrdersMailBoxExt"
        Me.txtCustOrdersMailBoxExt.Size = New System.Drawing.Size(72, 23)
        Me.txtCustOrdersMailBoxExt.TabIndex = 5
        '
        'lblCustOrdersMailBoxMask
        '
        Me.lblCustOrdersMailBoxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblCustOrdersMailBoxMask.Name = "lblCustOrdersMailBoxMask"
        Me.lblCustOrdersMailBoxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblCustOrdersMailBoxMask.TabIndex = 2
        Me.lblCustOrdersMailBoxMask.Text = "Mailbox File Mask"
        Me.lblCustOrdersMailBoxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrdersMailBoxMask
        '
        Me.txtCustOrdersMailBoxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrdersMailBoxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrdersMailBoxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtCustOrdersMailBoxMask.Name = "txtCustOrdersMailBoxMask"
        Me.txtCustOrdersMailBoxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtCustOrdersMailBoxMask.TabIndex = 3
        '
        'lblCustOrdersMailBoxPath
        '
        Me.lblCustOrdersMailBoxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblCustOrdersMailBoxPath.Name = "lblCustOrdersMailBoxPath"
        Me.lblCustOrdersMailBoxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblCustOrdersMailBoxPath.TabIndex = 0
        Me.lblCustOrdersMailBoxPath.Text = "Mailbox Path"
        Me.lblCustOrdersMailBoxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrdersMailBoxPath
        '
        Me.txtCustOrdersMailBoxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrdersMailBoxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrdersMailBoxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtCustOrdersMailBoxPath.Name = "txtCustOrdersMailBoxPath"
        Me.txtCustOrdersMailBoxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtCustOrdersMailBoxPath.TabIndex = 1
        '
        'chkCustOrdersEnabled
        '
        Me.chkCustOrdersEnabled.AutoSize = True
        Me.chkCustOrdersEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkCustOrdersEnabled.Name = "chkCustOrdersEnabled"
        Me.chkCustOrdersEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkCustOrdersEnabled.TabIndex = 0
        Me.chkCustOrdersEnabled.Text = "Enabled"
        Me.chkCustOrdersEnabled.UseVisualStyleBackColor = True
        '
        'dgv850
        '
        Me.dgv850.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv850.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv850.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv850.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv850.ColumnHeadersHeight = 20
        Me.dgv850.EnableHeadersVisualStyles = False
        Me.dgv850.Location = New System.Drawing.Point(7, 148)
        Me.dgv850.Name = "dgv850"
        Me.dgv850.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv850.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv850.RowHeadersWidth = 20
        Me.dgv850.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv850.Size = New System.Drawing.Size(513, 242)
        Me.dgv850.TabIndex = 2
        '
        'page997FA
        '
        Me.page997FA.BackColor = System.Drawing.SystemColors.Window
        Me.page997FA.Controls.Add(Me.lblCustFADirection)
        Me.page997FA.Controls.Add(Me.grpCustFAMailBox)
        Me.page997FA.Controls.Add(Me.chkCustFAEnabled)
        Me.page997FA.Controls.Add(Me.dgv997)
        Me.page997FA.Location = New System.Drawing.Point(4, 25)
        Me.page997FA.Name = "page997FA"
        Me.page997FA.Size = New System.Drawing.Size(526, 396)
        Me.page997FA.TabIndex = 6
        Me.page997FA.Text = "997 OrderAck"
        Me.page997FA.UseVisualStyleBackColor = True
        '
        'lblCustFADirection
        '
        Me.lblCustFADirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustFADirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblCustFADirection.Location = New System.Drawing.Point(309, 10)
        Me.lblCustFADirection.Name = "lblCustFADirection"
        Me.lblCustFADirection.Size = New System.Drawing.Size(210, 15)
        Me.lblCustFADirection.TabIndex = 6
        Me.lblCustFADirection.Text = "Outbound Transaction (EDI 997)"
        Me.lblCustFADirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpCustFAMailBox
        '
        Me.grpCustFAMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCustFAMailBox.Controls.Add(Me.txtSampleCustFA)
        Me.grpCustFAMailBox.Controls.Add(Me.lblSampleCustFA)
        Me.grpCustFAMailBox.Controls.Add(Me.lblCustFAMailBoxExt)
        Me.grpCustFAMailBox.Controls.Add(Me.txtCustFAMailBoxExt)
        Me.grpCustFAMailBox.Controls.Add(Me.lblCustFAMailBoxMask)
        Me.grpCustFAMailBox.Controls.Add(Me.txtCustFAMailBoxMask)
        Me.grpCustFAMailBox.Controls.Add(Me.lblCustFAMailBoxPath)
        Me.grpCustFAMailBox.Controls.Add(Me.txtCustFAMailBoxPath)
        Me.grpCustFAMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpCustFAMailBox.Name = "grpCustFAMailBox"
        Me.grpCustFAMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpCustFAMailBox.TabIndex = 4
        Me.grpCustFAMailBox.TabStop = False
        Me.grpCustFAMailBox.Text = "Customer Invoice Mailbox Info"
        '
        'txtSampleCustFA
        '
        Me.txtSampleCustFA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCustFA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleCustFA.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleCustFA.Name = "txtSampleCustFA"
        Me.txtSampleCustFA.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleCustFA.TabIndex = 7
        '
        'lblSampleCustFA
        '
        Me.lblSampleCustFA.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleCustFA.Name = "lblSampleCustFA"
        Me.lblSampleCustFA.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleCustFA.TabIndex = 6
        Me.lblSampleCustFA.Text = "Example"
        Me.lblSampleCustFA.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustFAMailBoxExt
        '
        Me.lblCustFAMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustFAMailBoxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblCustFAMailBoxExt.Name = "lblCustFAMailBoxExt"
        Me.lblCustFAMailBoxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblCustFAMailBoxExt.TabIndex = 4
        Me.lblCustFAMailBoxExt.Text = "File Extension"
        Me.lblCustFAMailBoxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustFAMailBoxExt
        '
        Me.txtCustFAMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustFAMailBoxExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustFAMailBoxExt.Location = New System.Drawing.Point(440, 54)
        Me.txtCustFAMailBoxExt.Name = "txtCustFAMailBoxExt"
        Me.txtCustFAMailBoxExt.Size = New System.Drawing.Size(72, 23)
        Me.txtCustFAMailBoxExt.TabIndex = 5
        '
        'lblCustFAMailBoxMask
        '
        Me.lblCustFAMailBoxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblCustFAMailBoxMask.Name = "lblCustFAMailBoxMask"
        Me.lblCustFAMailBoxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblCustFAMailBoxMask.TabIndex = 2
        Me.lblCustFAMailBoxMask.Text = "Mailbox File Mask"
        Me.lblCustFAMailBoxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustFAMailBoxMask
        '
        Me.txtCustFAMailBoxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustFAMailBoxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustFAMailBoxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtCustFAMailBoxMask.Name = "txtCustFAMailBoxMask"
        Me.txtCustFAMailBoxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtCustFAMailBoxMask.TabIndex = 3
        '
        'lblCustFAMailBoxPath
        '
        Me.lblCustFAMailBoxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblCustFAMailBoxPath.Name = "lblCustFAMailBoxPath"
        Me.lblCustFAMailBoxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblCustFAMailBoxPath.TabIndex = 0
        Me.lblCustFAMailBoxPath.Text = "Mailbox Path"
        Me.lblCustFAMailBoxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustFAMailBoxPath
        '
        Me.txtCustFAMailBoxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustFAMailBoxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustFAMailBoxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtCustFAMailBoxPath.Name = "txtCustFAMailBoxPath"
        Me.txtCustFAMailBoxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtCustFAMailBoxPath.TabIndex = 1
        '
        'chkCustFAEnabled
        '
        Me.chkCustFAEnabled.AutoSize = True
        Me.chkCustFAEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkCustFAEnabled.Name = "chkCustFAEnabled"
        Me.chkCustFAEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkCustFAEnabled.TabIndex = 3
        Me.chkCustFAEnabled.Text = "Enabled"
        Me.chkCustFAEnabled.UseVisualStyleBackColor = True
        '
        'dgv997
        '
        Me.dgv997.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv997.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv997.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv997.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgv997.ColumnHeadersHeight = 20
        Me.dgv997.EnableHeadersVisualStyles = False
        Me.dgv997.Location = New System.Drawing.Point(7, 148)
        Me.dgv997.Name = "dgv997"
        Me.dgv997.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv997.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgv997.RowHeadersWidth = 20
        Me.dgv997.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv997.Size = New System.Drawing.Size(513, 242)
        Me.dgv997.TabIndex = 5
        '
        'page855CustOrderAck
        '
        Me.page855CustOrderAck.BackColor = System.Drawing.SystemColors.Window
        Me.page855CustOrderAck.Controls.Add(Me.lblCustOrderAckDirection)
        Me.page855CustOrderAck.Controls.Add(Me.grpCustOrderAckMailBox)
        Me.page855CustOrderAck.Controls.Add(Me.chkCustOrderAckEnabled)
        Me.page855CustOrderAck.Controls.Add(Me.dgv855)
        Me.page855CustOrderAck.Location = New System.Drawing.Point(4, 25)
        Me.page855CustOrderAck.Name = "page855CustOrderAck"
        Me.page855CustOrderAck.Size = New System.Drawing.Size(526, 396)
        Me.page855CustOrderAck.TabIndex = 7
        Me.page855CustOrderAck.Text = "855 PO Ack"
        Me.page855CustOrderAck.UseVisualStyleBackColor = True
        '
        'lblCustOrderAckDirection
        '
        Me.lblCustOrderAckDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustOrderAckDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblCustOrderAckDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblCustOrderAckDirection.Name = "lblCustOrderAckDirection"
        Me.lblCustOrderAckDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblCustOrderAckDirection.TabIndex = 9
        Me.lblCustOrderAckDirection.Text = "Outbound Transaction (EDI 855)"
        Me.lblCustOrderAckDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpCustOrderAckMailBox
        '
        Me.grpCustOrderAckMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.txtSampleCustOrderAck)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.lblSampleCustOrderAck)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.lblCustOrderAckExt)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.txtCustOrderAckExt)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.lblCustOrderAckMask)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.txtCustOrderAckMask)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.lblCustOrderAckPath)
        Me.grpCustOrderAckMailBox.Controls.Add(Me.txtCustOrderAckPath)
        Me.grpCustOrderAckMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpCustOrderAckMailBox.Name = "grpCustOrderAckMailBox"
        Me.grpCustOrderAckMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpCustOrderAckMailBox.TabIndex = 7
        Me.grpCustOrderAckMailBox.TabStop = False
        Me.grpCustOrderAckMailBox.Text = "Customer Order Acknowledgement Mailbox Info"
        '
        'txtSampleCustOrderAck
        '
        Me.txtSampleCustOrderAck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCustOrderAck.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleCustOrderAck.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleCustOrderAck.Name = "txtSampleCustOrderAck"
        Me.txtSampleCustOrderAck.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleCustOrderAck.TabIndex = 7
        '
        'lblSampleCustOrderAck
        '
        Me.lblSampleCustOrderAck.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleCustOrderAck.Name = "lblSampleCustOrderAck"
        Me.lblSampleCustOrderAck.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleCustOrderAck.TabIndex = 6
        Me.lblSampleCustOrderAck.Text = "Example"
        Me.lblSampleCustOrderAck.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustOrderAckExt
        '
        Me.lblCustOrderAckExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustOrderAckExt.Location = New System.Drawing.Point(343, 58)
        Me.lblCustOrderAckExt.Name = "lblCustOrderAckExt"
        Me.lblCustOrderAckExt.Size = New System.Drawing.Size(90, 15)
        Me.lblCustOrderAckExt.TabIndex = 4
        Me.lblCustOrderAckExt.Text = "File Extension"
        Me.lblCustOrderAckExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrderAckExt
        '
        Me.txtCustOrderAckExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrderAckExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrderAckExt.Location = New System.Drawing.Point(440, 54)
        Me.txtCustOrderAckExt.Name = "txtCustOrderAckExt"
        Me.txtCustOrderAckExt.Size = New System.Drawing.Size(72, 23)
        Me.txtCustOrderAckExt.TabIndex = 5
        '
        'lblCustOrderAckMask
        '
        Me.lblCustOrderAckMask.Location = New System.Drawing.Point(7, 58)
        Me.lblCustOrderAckMask.Name = "lblCustOrderAckMask"
        Me.lblCustOrderAckMask.Size = New System.Drawing.Size(126, 15)
        Me.lblCustOrderAckMask.TabIndex = 2
        Me.lblCustOrderAckMask.Text = "Mailbox File Mask"
        Me.lblCustOrderAckMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrderAckMask
        '
        Me.txtCustOrderAckMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrderAckMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrderAckMask.Location = New System.Drawing.Point(140, 54)
        Me.txtCustOrderAckMask.Name = "txtCustOrderAckMask"
        Me.txtCustOrderAckMask.Size = New System.Drawing.Size(195, 23)
        Me.txtCustOrderAckMask.TabIndex = 3
        '
        'lblCustOrderAckPath
        '
        Me.lblCustOrderAckPath.Location = New System.Drawing.Point(7, 27)
        Me.lblCustOrderAckPath.Name = "lblCustOrderAckPath"
        Me.lblCustOrderAckPath.Size = New System.Drawing.Size(126, 15)
        Me.lblCustOrderAckPath.TabIndex = 0
        Me.lblCustOrderAckPath.Text = "Mailbox Path"
        Me.lblCustOrderAckPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustOrderAckPath
        '
        Me.txtCustOrderAckPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustOrderAckPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustOrderAckPath.Location = New System.Drawing.Point(140, 23)
        Me.txtCustOrderAckPath.Name = "txtCustOrderAckPath"
        Me.txtCustOrderAckPath.Size = New System.Drawing.Size(372, 23)
        Me.txtCustOrderAckPath.TabIndex = 1
        '
        'chkCustOrderAckEnabled
        '
        Me.chkCustOrderAckEnabled.AutoSize = True
        Me.chkCustOrderAckEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkCustOrderAckEnabled.Name = "chkCustOrderAckEnabled"
        Me.chkCustOrderAckEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkCustOrderAckEnabled.TabIndex = 6
        Me.chkCustOrderAckEnabled.Text = "Enabled"
        Me.chkCustOrderAckEnabled.UseVisualStyleBackColor = True
        '
        'dgv855
        '
        Me.dgv855.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv855.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv855.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv855.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgv855.ColumnHeadersHeight = 20
        Me.dgv855.EnableHeadersVisualStyles = False
        Me.dgv855.Location = New System.Drawing.Point(7, 148)
        Me.dgv855.Name = "dgv855"
        Me.dgv855.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv855.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgv855.RowHeadersWidth = 20
        Me.dgv855.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv855.Size = New System.Drawing.Size(513, 242)
        Me.dgv855.TabIndex = 8
        '
        'page856Shipment
        '
        Me.page856Shipment.BackColor = System.Drawing.SystemColors.Window
        Me.page856Shipment.Controls.Add(Me.lblASNDirection)
        Me.page856Shipment.Controls.Add(Me.grpASNMailBox)
        Me.page856Shipment.Controls.Add(Me.chkASNEnabled)
        Me.page856Shipment.Controls.Add(Me.dgv856)
        Me.page856Shipment.Location = New System.Drawing.Point(4, 25)
        Me.page856Shipment.Name = "page856Shipment"
        Me.page856Shipment.Size = New System.Drawing.Size(526, 396)
        Me.page856Shipment.TabIndex = 2
        Me.page856Shipment.Text = "856 Ship"
        Me.page856Shipment.UseVisualStyleBackColor = True
        '
        'lblASNDirection
        '
        Me.lblASNDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblASNDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblASNDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblASNDirection.Name = "lblASNDirection"
        Me.lblASNDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblASNDirection.TabIndex = 4
        Me.lblASNDirection.Text = "Outbound Transaction (EDI 856)"
        Me.lblASNDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpASNMailBox
        '
        Me.grpASNMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpASNMailBox.Controls.Add(Me.txtSampleASN)
        Me.grpASNMailBox.Controls.Add(Me.lblSampleASN)
        Me.grpASNMailBox.Controls.Add(Me.lblASNMailBoxExt)
        Me.grpASNMailBox.Controls.Add(Me.txtASNMailBoxEXT)
        Me.grpASNMailBox.Controls.Add(Me.lblASNMailBoxMask)
        Me.grpASNMailBox.Controls.Add(Me.txtASNMailBoxMask)
        Me.grpASNMailBox.Controls.Add(Me.lblASNMailBoxPath)
        Me.grpASNMailBox.Controls.Add(Me.txtASNMailBoxPath)
        Me.grpASNMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpASNMailBox.Name = "grpASNMailBox"
        Me.grpASNMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpASNMailBox.TabIndex = 1
        Me.grpASNMailBox.TabStop = False
        Me.grpASNMailBox.Text = "Advance Ship Notice Mailbox Info"
        '
        'txtSampleASN
        '
        Me.txtSampleASN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleASN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleASN.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleASN.Name = "txtSampleASN"
        Me.txtSampleASN.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleASN.TabIndex = 7
        '
        'lblSampleASN
        '
        Me.lblSampleASN.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleASN.Name = "lblSampleASN"
        Me.lblSampleASN.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleASN.TabIndex = 6
        Me.lblSampleASN.Text = "Example"
        Me.lblSampleASN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblASNMailBoxExt
        '
        Me.lblASNMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblASNMailBoxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblASNMailBoxExt.Name = "lblASNMailBoxExt"
        Me.lblASNMailBoxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblASNMailBoxExt.TabIndex = 4
        Me.lblASNMailBoxExt.Text = "File Extension"
        Me.lblASNMailBoxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtASNMailBoxEXT
        '
        Me.txtASNMailBoxEXT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtASNMailBoxEXT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtASNMailBoxEXT.Location = New System.Drawing.Point(440, 54)
        Me.txtASNMailBoxEXT.Name = "txtASNMailBoxEXT"
        Me.txtASNMailBoxEXT.Size = New System.Drawing.Size(72, 23)
        Me.txtASNMailBoxEXT.TabIndex = 5
        '
        'lblASNMailBoxMask
        '
        Me.lblASNMailBoxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblASNMailBoxMask.Name = "lblASNMailBoxMask"
        Me.lblASNMailBoxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblASNMailBoxMask.TabIndex = 2
        Me.lblASNMailBoxMask.Text = "Mailbox File Mask"
        Me.lblASNMailBoxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtASNMailBoxMask
        '
        Me.txtASNMailBoxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtASNMailBoxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtASNMailBoxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtASNMailBoxMask.Name = "txtASNMailBoxMask"
        Me.txtASNMailBoxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtASNMailBoxMask.TabIndex = 3
        '
        'lblASNMailBoxPath
        '
        Me.lblASNMailBoxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblASNMailBoxPath.Name = "lblASNMailBoxPath"
        Me.lblASNMailBoxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblASNMailBoxPath.TabIndex = 0
        Me.lblASNMailBoxPath.Text = "Mailbox Path"
        Me.lblASNMailBoxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtASNMailBoxPath
        '
        Me.txtASNMailBoxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtASNMailBoxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtASNMailBoxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtASNMailBoxPath.Name = "txtASNMailBoxPath"
        Me.txtASNMailBoxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtASNMailBoxPath.TabIndex = 1
        '
        'chkASNEnabled
        '
        Me.chkASNEnabled.AutoSize = True
        Me.chkASNEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkASNEnabled.Name = "chkASNEnabled"
        Me.chkASNEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkASNEnabled.TabIndex = 0
        Me.chkASNEnabled.Text = "Enabled"
        Me.chkASNEnabled.UseVisualStyleBackColor = True
        '
        'dgv856
        '
        Me.dgv856.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv856.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv856.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv856.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgv856.ColumnHeadersHeight = 20
        Me.dgv856.EnableHeadersVisualStyles = False
        Me.dgv856.Location = New System.Drawing.Point(7, 148)
        Me.dgv856.Name = "dgv856"
        Me.dgv856.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv856.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgv856.RowHeadersWidth = 20
        Me.dgv856.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv856.Size = New System.Drawing.Size(513, 242)
        Me.dgv856.TabIndex = 2
        '
        'page940Order
        '
        Me.page940Order.BackColor = System.Drawing.SystemColors.Window
        Me.page940Order.Controls.Add(Me.lblWarehouseOrderDirection)
        Me.page940Order.Controls.Add(Me.grpWarehouseOrderMailBox)
        Me.page940Order.Controls.Add(Me.chkWarehouseOrderEnabled)
        Me.page940Order.Controls.Add(Me.dgv940)
        Me.page940Order.Location = New System.Drawing.Point(4, 25)
        Me.page940Order.Name = "page940Order"
        Me.page940Order.Size = New System.Drawing.Size(526, 396)
        Me.page940Order.TabIndex = 3
        Me.page940Order.Text = "940 WHOrder"
        Me.page940Order.UseVisualStyleBackColor = True
        '
        'lblWarehouseOrderDirection
        '
        Me.lblWarehouseOrderDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarehouseOrderDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblWarehouseOrderDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblWarehouseOrderDirection.Name = "lblWarehouseOrderDirection"
        Me.lblWarehouseOrderDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblWarehouseOrderDirection.TabIndex = 4
        Me.lblWarehouseOrderDirection.Text = "Outbound Transaction (EDI 940)"
        Me.lblWarehouseOrderDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpWarehouseOrderMailBox
        '
        Me.grpWarehouseOrderMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.txtSampleWarehouseOrder)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.lblSampleWarehouseOrder)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.lblWarehouseOrderMailboxExt)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.txtWarehouseOrderMailboxExt)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.lblWarehouseOrderMailboxMask)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.txtWarehouseOrderMailboxMask)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.lblWarehouseOrderMailboxPath)
        Me.grpWarehouseOrderMailBox.Controls.Add(Me.txtWarehouseOrderMailboxPath)
        Me.grpWarehouseOrderMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpWarehouseOrderMailBox.Name = "grpWarehouseOrderMailBox"
        Me.grpWarehouseOrderMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpWarehouseOrderMailBox.TabIndex = 1
        Me.grpWarehouseOrderMailBox.TabStop = False
        Me.grpWarehouseOrderMailBox.Text = "Warehouse Order Mailbox Info"
        '
        'txtSampleWarehouseOrder
        '
        Me.txtSampleWarehouseOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleWarehouseOrder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleWarehouseOrder.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleWarehouseOrder.Name = "txtSampleWarehouseOrder"
        Me.txtSampleWarehouseOrder.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleWarehouseOrder.TabIndex = 7
        '
        'lblSampleWarehouseOrder
        '
        Me.lblSampleWarehouseOrder.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleWarehouseOrder.Name = "lblSampleWarehouseOrder"
        Me.lblSampleWarehouseOrder.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleWarehouseOrder.TabIndex = 6
        Me.lblSampleWarehouseOrder.Text = "Example"
        Me.lblSampleWarehouseOrder.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblWarehouseOrderMailboxExt
        '
        Me.lblWarehouseOrderMailboxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarehouseOrderMailboxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblWarehouseOrderMailboxExt.Name = "lblWarehouseOrderMailboxExt"
        Me.lblWarehouseOrderMailboxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblWarehouseOrderMailboxExt.TabIndex = 4
        Me.lblWarehouseOrderMailboxExt.Text = "File Extension"
        Me.lblWarehouseOrderMailboxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWarehouseOrderMailboxExt
        '
        Me.txtWarehouseOrderMailboxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWarehouseOrderMailboxExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWarehouseOrderMailboxExt.Location = New System.Drawing.Point(440, 54)
        Me.txtWarehouseOrderMailboxExt.Name = "txtWarehouseOrderMailboxExt"
        Me.txtWarehouseOrderMailboxExt.Size = New System.Drawing.Size(72, 23)
        Me.txtWarehouseOrderMailboxExt.TabIndex = 5
        '
        'lblWarehouseOrderMailboxMask
        '
        Me.lblWarehouseOrderMailboxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblWarehouseOrderMailboxMask.Name = "lblWarehouseOrderMailboxMask"
        Me.lblWarehouseOrderMailboxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblWarehouseOrderMailboxMask.TabIndex = 2
        Me.lblWarehouseOrderMailboxMask.Text = "Mailbox File Mask"
        Me.lblWarehouseOrderMailboxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWarehouseOrderMailboxMask
        '
        Me.txtWarehouseOrderMailboxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWarehouseOrderMailboxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWarehouseOrderMailboxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtWarehouseOrderMailboxMask.Name = "txtWarehouseOrderMailboxMask"
        Me.txtWarehouseOrderMailboxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtWarehouseOrderMailboxMask.TabIndex = 3
        '
        'lblWarehouseOrderMailboxPath
        '
        Me.lblWarehouseOrderMailboxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblWarehouseOrderMailboxPath.Name = "lblWarehouseOrderMailboxPath"
        Me.lblWarehouseOrderMailboxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblWarehouseOrderMailboxPath.TabIndex = 0
        Me.lblWarehouseOrderMailboxPath.Text = "Mailbox Path"
        Me.lblWarehouseOrderMailboxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWarehouseOrderMailboxPath
        '
        Me.txtWarehouseOrderMailboxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWarehouseOrderMailboxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWarehouseOrderMailboxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtWarehouseOrderMailboxPath.Name = "txtWarehouseOrderMailboxPath"
        Me.txtWarehouseOrderMailboxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtWarehouseOrderMailboxPath.TabIndex = 1
        '
        'chkWarehouseOrderEnabled
        '
        Me.chkWarehouseOrderEnabled.AutoSize = True
        Me.chkWarehouseOrderEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkWarehouseOrderEnabled.Name = "chkWarehouseOrderEnabled"
        Me.chkWarehouseOrderEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkWarehouseOrderEnabled.TabIndex = 0
        Me.chkWarehouseOrderEnabled.Text = "Enabled"
        Me.chkWarehouseOrderEnabled.UseVisualStyleBackColor = True
        '
        'dgv940
        '
        Me.dgv940.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv940.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv940.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv940.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgv940.ColumnHeadersHeight = 20
        Me.dgv940.EnableHeadersVisualStyles = False
        Me.dgv940.Location = New System.Drawing.Point(7, 148)
        Me.dgv940.Name = "dgv940"
        Me.dgv940.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv940.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgv940.RowHeadersWidth = 20
        Me.dgv940.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv940.Size = New System.Drawing.Size(513, 242)
        Me.dgv940.TabIndex = 2
        '
        'page945Shipment
        '
        Me.page945Shipment.BackColor = System.Drawing.SystemColors.Window
        Me.page945Shipment.Controls.Add(Me.lblWarehouseShipDirection)
        Me.page945Shipment.Controls.Add(Me.grpWarehouseShipmentMailBox)
        Me.page945Shipment.Controls.Add(Me.chkWarehouseShipEnabled)
        Me.page945Shipment.Controls.Add(Me.dgv945)
        Me.page945Shipment.Location = New System.Drawing.Point(4, 25)
        Me.page945Shipment.Name = "page945Shipment"
        Me.page945Shipment.Size = New System.Drawing.Size(526, 396)
        Me.page945Shipment.TabIndex = 4
        Me.page945Shipment.Text = "945 WH Ship"
        Me.page945Shipment.UseVisualStyleBackColor = True
        '
        'lblWarehouseShipDirection
        '
        Me.lblWarehouseShipDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWarehouseShipDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblWarehouseShipDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblWarehouseShipDirection.Name = "lblWarehouseShipDirection"
        Me.lblWarehouseShipDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblWarehouseShipDirection.TabIndex = 4
        Me.lblWarehouseShipDirection.Text = "Inbound Transaction (EDI 945)"
        Me.lblWarehouseShipDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpWarehouseShipmentMailBox
        '
        Me.grpWarehouseShipmentMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.txtSampleWarehouseShipment)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.lblSampleWarehouseShipment)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.lblWHShipmentMailBoxExt)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.txtWHShipmentMailBoxExt)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.lblWHShipmentMailBoxMask)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.txtWHShipmentMailBoxMask)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.lblWHShipmentMailBoxPath)
        Me.grpWarehouseShipmentMailBox.Controls.Add(Me.txtWHShipmentMailBoxPath)
        Me.grpWarehouseShipmentMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpWarehouseShipmentMailBox.Name = "grpWarehouseShipmentMailBox"
        Me.grpWarehouseShipmentMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpWarehouseShipmentMailBox.TabIndex = 1
        Me.grpWarehouseShipmentMailBox.TabStop = False
        Me.grpWarehouseShipmentMailBox.Text = "Warehouse Shipment Mailbox Info"
        '
        'txtSampleWarehouseShipment
        '
        Me.txtSampleWarehouseShipment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleWarehouseShipment.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleWarehouseShipment.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleWarehouseShipment.Name = "txtSampleWarehouseShipment"
        Me.txtSampleWarehouseShipment.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleWarehouseShipment.TabIndex = 7
        '
        'lblSampleWarehouseShipment
        '
        Me.lblSampleWarehouseShipment.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleWarehouseShipment.Name = "lblSampleWarehouseShipment"
        Me.lblSampleWarehouseShipment.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleWarehouseShipment.TabIndex = 6
        Me.lblSampleWarehouseShipment.Text = "Example"
        Me.lblSampleWarehouseShipment.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblWHShipmentMailBoxExt
        '
        Me.lblWHShipmentMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWHShipmentMailBoxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblWHShipmentMailBoxExt.Name = "lblWHShipmentMailBoxExt"
        Me.lblWHShipmentMailBoxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblWHShipmentMailBoxExt.TabIndex = 4
        Me.lblWHShipmentMailBoxExt.Text = "File Extension"
        Me.lblWHShipmentMailBoxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWHShipmentMailBoxExt
        '
        Me.txtWHShipmentMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWHShipmentMailBoxExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWHShipmentMailBoxExt.Location = New System.Drawing.Point(440, 54)
        Me.txtWHShipmentMailBoxExt.Name = "txtWHShipmentMailBoxExt"
        Me.txtWHShipmentMailBoxExt.Size = New System.Drawing.Size(72, 23)
        Me.txtWHShipmentMailBoxExt.TabIndex = 5
        '
        'lblWHShipmentMailBoxMask
        '
        Me.lblWHShipmentMailBoxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblWHShipmentMailBoxMask.Name = "lblWHShipmentMailBoxMask"
        Me.lblWHShipmentMailBoxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblWHShipmentMailBoxMask.TabIndex = 2
        Me.lblWHShipmentMailBoxMask.Text = "Mailbox File Mask"
        Me.lblWHShipmentMailBoxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWHShipmentMailBoxMask
        '
        Me.txtWHShipmentMailBoxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWHShipmentMailBoxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWHShipmentMailBoxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtWHShipmentMailBoxMask.Name = "txtWHShipmentMailBoxMask"
        Me.txtWHShipmentMailBoxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtWHShipmentMailBoxMask.TabIndex = 3
        '
        'lblWHShipmentMailBoxPath
        '
        Me.lblWHShipmentMailBoxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblWHShipmentMailBoxPath.Name = "lblWHShipmentMailBoxPath"
        Me.lblWHShipmentMailBoxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblWHShipmentMailBoxPath.TabIndex = 0
        Me.lblWHShipmentMailBoxPath.Text = "Mailbox Path"
        Me.lblWHShipmentMailBoxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtWHShipmentMailBoxPath
        '
        Me.txtWHShipmentMailBoxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWHShipmentMailBoxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWHShipmentMailBoxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtWHShipmentMailBoxPath.Name = "txtWHShipmentMailBoxPath"
        Me.txtWHShipmentMailBoxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtWHShipmentMailBoxPath.TabIndex = 1
        '
        'chkWarehouseShipEnabled
        '
        Me.chkWarehouseShipEnabled.AutoSize = True
        Me.chkWarehouseShipEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkWarehouseShipEnabled.Name = "chkWarehouseShipEnabled"
        Me.chkWarehouseShipEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkWarehouseShipEnabled.TabIndex = 0
        Me.chkWarehouseShipEnabled.Text = "Enabled"
        Me.chkWarehouseShipEnabled.UseVisualStyleBackColor = True
        '
        'dgv945
        '
        Me.dgv945.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv945.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv945.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv945.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgv945.ColumnHeadersHeight = 20
        Me.dgv945.EnableHeadersVisualStyles = False
        Me.dgv945.Location = New System.Drawing.Point(7, 148)
        Me.dgv945.Name = "dgv945"
        Me.dgv945.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv945.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgv945.RowHeadersWidth = 20
        Me.dgv945.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv945.Size = New System.Drawing.Size(513, 242)
        Me.dgv945.TabIndex = 2
        '
        'page810Invoice
        '
        Me.page810Invoice.BackColor = System.Drawing.SystemColors.Window
        Me.page810Invoice.Controls.Add(Me.lblCustInvoiceDirection)
        Me.page810Invoice.Controls.Add(Me.grpCustInvoiceMailBox)
        Me.page810Invoice.Controls.Add(Me.chkCustInvoiceEnabled)
        Me.page810Invoice.Controls.Add(Me.dgv810)
        Me.page810Invoice.Location = New System.Drawing.Point(4, 25)
        Me.page810Invoice.Name = "page810Invoice"
        Me.page810Invoice.Padding = New System.Windows.Forms.Padding(3)
        Me.page810Invoice.Size = New System.Drawing.Size(526, 396)
        Me.page810Invoice.TabIndex = 0
        Me.page810Invoice.Text = "810 Invoice"
        Me.page810Invoice.UseVisualStyleBackColor = True
        '
        'lblCustInvoiceDirection
        '
        Me.lblCustInvoiceDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustInvoiceDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblCustInvoiceDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblCustInvoiceDirection.Name = "lblCustInvoiceDirection"
        Me.lblCustInvoiceDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblCustInvoiceDirection.TabIndex = 4
        Me.lblCustInvoiceDirection.Text = "Outbound Transaction (EDI 810)"
        Me.lblCustInvoiceDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpCustInvoiceMailBox
        '
        Me.grpCustInvoiceMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.txtSampleCustInvoice)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.lblSampleCustInvoice)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.lblCustInvoiceMailBoxExt)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.txtCustInvoiceMailBoxExt)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.lblCustInvoiceMailBoxMask)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.txtCustInvoiceMailBoxMask)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.lblCustInvoiceMailBoxPath)
        Me.grpCustInvoiceMailBox.Controls.Add(Me.txtCustInvoiceMailBoxPath)
        Me.grpCustInvoiceMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpCustInvoiceMailBox.Name = "grpCustInvoiceMailBox"
        Me.grpCustInvoiceMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpCustInvoiceMailBox.TabIndex = 1
        Me.grpCustInvoiceMailBox.TabStop = False
        Me.grpCustInvoiceMailBox.Text = "Customer Invoice Mailbox Info"
        '
        'txtSampleCustInvoice
        '
        Me.txtSampleCustInvoice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCustInvoice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleCustInvoice.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleCustInvoice.Name = "txtSampleCustInvoice"
        Me.txtSampleCustInvoice.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleCustInvoice.TabIndex = 7
        '
        'lblSampleCustInvoice
        '
        Me.lblSampleCustInvoice.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleCustInvoice.Name = "lblSampleCustInvoice"
        Me.lblSampleCustInvoice.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleCustInvoice.TabIndex = 6
        Me.lblSampleCustInvoice.Text = "Example"
        Me.lblSampleCustInvoice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustInvoiceMailBoxExt
        '
        Me.lblCustInvoiceMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustInvoiceMailBoxExt.Location = New System.Drawing.Point(343, 58)
        Me.lblCustInvoiceMailBoxExt.Name = "lblCustInvoiceMailBoxExt"
        Me.lblCustInvoiceMailBoxExt.Size = New System.Drawing.Size(90, 15)
        Me.lblCustInvoiceMailBoxExt.TabIndex = 4
        Me.lblCustInvoiceMailBoxExt.Text = "File Extension"
        Me.lblCustInvoiceMailBoxExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustInvoiceMailBoxExt
        '
        Me.txtCustInvoiceMailBoxExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustInvoiceMailBoxExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustInvoiceMailBoxExt.Location = New System.Drawing.Point(440, 54)
        Me.txtCustInvoiceMailBoxExt.Name = "txtCustInvoiceMailBoxExt"
        Me.txtCustInvoiceMailBoxExt.Size = New System.Drawing.Size(72, 23)
        Me.txtCustInvoiceMailBoxExt.TabIndex = 5
        '
        'lblCustInvoiceMailBoxMask
        '
        Me.lblCustInvoiceMailBoxMask.Location = New System.Drawing.Point(7, 58)
        Me.lblCustInvoiceMailBoxMask.Name = "lblCustInvoiceMailBoxMask"
        Me.lblCustInvoiceMailBoxMask.Size = New System.Drawing.Size(126, 15)
        Me.lblCustInvoiceMailBoxMask.TabIndex = 2
        Me.lblCustInvoiceMailBoxMask.Text = "Mailbox File Mask"
        Me.lblCustInvoiceMailBoxMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustInvoiceMailBoxMask
        '
        Me.txtCustInvoiceMailBoxMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustInvoiceMailBoxMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustInvoiceMailBoxMask.Location = New System.Drawing.Point(140, 54)
        Me.txtCustInvoiceMailBoxMask.Name = "txtCustInvoiceMailBoxMask"
        Me.txtCustInvoiceMailBoxMask.Size = New System.Drawing.Size(195, 23)
        Me.txtCustInvoiceMailBoxMask.TabIndex = 3
        '
        'lblCustInvoiceMailBoxPath
        '
        Me.lblCustInvoiceMailBoxPath.Location = New System.Drawing.Point(7, 27)
        Me.lblCustInvoiceMailBoxPath.Name = "lblCustInvoiceMailBoxPath"
        Me.lblCustInvoiceMailBoxPath.Size = New System.Drawing.Size(126, 15)
        Me.lblCustInvoiceMailBoxPath.TabIndex = 0
        Me.lblCustInvoiceMailBoxPath.Text = "Mailbox Path"
        Me.lblCustInvoiceMailBoxPath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustInvoiceMailBoxPath
        '
        Me.txtCustInvoiceMailBoxPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustInvoiceMailBoxPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustInvoiceMailBoxPath.Location = New System.Drawing.Point(140, 23)
        Me.txtCustInvoiceMailBoxPath.Name = "txtCustInvoiceMailBoxPath"
        Me.txtCustInvoiceMailBoxPath.Size = New System.Drawing.Size(372, 23)
        Me.txtCustInvoiceMailBoxPath.TabIndex = 1
        '
        'chkCustInvoiceEnabled
        '
        Me.chkCustInvoiceEnabled.AutoSize = True
        Me.chkCustInvoiceEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkCustInvoiceEnabled.Name = "chkCustInvoiceEnabled"
        Me.chkCustInvoiceEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkCustInvoiceEnabled.TabIndex = 0
        Me.chkCustInvoiceEnabled.Text = "Enabled"
        Me.chkCustInvoiceEnabled.UseVisualStyleBackColor = True
        '
        'dgv810
        '
        Me.dgv810.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv810.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv810.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv810.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.dgv810.ColumnHeadersHeight = 20
        Me.dgv810.EnableHeadersVisualStyles = False
        Me.dgv810.Location = New System.Drawing.Point(7, 148)
        Me.dgv810.Name = "dgv810"
        Me.dgv810.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv810.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgv810.RowHeadersWidth = 20
        Me.dgv810.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv810.Size = New System.Drawing.Size(513, 242)
        Me.dgv810.TabIndex = 2
        '
        'page861CustReceivingAdvice
        '
        Me.page861CustReceivingAdvice.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.page861CustReceivingAdvice.Controls.Add(Me.lblReceivingAdviceDirection)
        Me.page861CustReceivingAdvice.Controls.Add(Me.grpCustReceivingAdviceMailBox)
        Me.page861CustReceivingAdvice.Controls.Add(Me.chkCustReceivingAdviceEnabled)
        Me.page861CustReceivingAdvice.Controls.Add(Me.dgv861)
        Me.page861CustReceivingAdvice.Location = New System.Drawing.Point(4, 25)
        Me.page861CustReceivingAdvice.Name = "page861CustReceivingAdvice"
        Me.page861CustReceivingAdvice.Padding = New System.Windows.Forms.Padding(3)
        Me.page861CustReceivingAdvice.Size = New System.Drawing.Size(526, 396)
        Me.page861CustReceivingAdvice.TabIndex = 8
        Me.page861CustReceivingAdvice.Text = "861 Rec Advice"
        Me.page861CustReceivingAdvice.UseVisualStyleBackColor = True
        '
        'lblReceivingAdviceDirection
        '
        Me.lblReceivingAdviceDirection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReceivingAdviceDirection.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblReceivingAdviceDirection.Location = New System.Drawing.Point(309, 10)
        Me.lblReceivingAdviceDirection.Name = "lblReceivingAdviceDirection"
        Me.lblReceivingAdviceDirection.Size = New System.Drawing.Size(210, 15)
        Me.lblReceivingAdviceDirection.TabIndex = 13
        Me.lblReceivingAdviceDirection.Text = "Outbound Transaction (EDI 861)"
        Me.lblReceivingAdviceDirection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpCustReceivingAdviceMailBox
        '
        Me.grpCustReceivingAdviceMailBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.txtSampleCustReceivingAdvice)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.lblSampleCustReceivingAdvice)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.lblCustReceivingAdviceExt)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.txtCustReceivingAdviceExt)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.lblCustReceivingAdviceMask)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.txtCustReceivingAdviceMask)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.lblCustReceivingAdvicePath)
        Me.grpCustReceivingAdviceMailBox.Controls.Add(Me.txtCustReceivingAdvicePath)
        Me.grpCustReceivingAdviceMailBox.Location = New System.Drawing.Point(7, 36)
        Me.grpCustReceivingAdviceMailBox.Name = "grpCustReceivingAdviceMailBox"
        Me.grpCustReceivingAdviceMailBox.Size = New System.Drawing.Size(519, 105)
        Me.grpCustReceivingAdviceMailBox.TabIndex = 11
        Me.grpCustReceivingAdviceMailBox.TabStop = False
        Me.grpCustReceivingAdviceMailBox.Text = "Customer Receiving Advice Mailbox Info"
        '
        'txtSampleCustReceivingAdvice
        '
        Me.txtSampleCustReceivingAdvice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCustReceivingAdvice.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSampleCustReceivingAdvice.Location = New System.Drawing.Point(140, 82)
        Me.txtSampleCustReceivingAdvice.Name = "txtSampleCustReceivingAdvice"
        Me.txtSampleCustReceivingAdvice.Size = New System.Drawing.Size(372, 16)
        Me.txtSampleCustReceivingAdvice.TabIndex = 7
        '
        'lblSampleCustReceivingAdvice
        '
        Me.lblSampleCustReceivingAdvice.Location = New System.Drawing.Point(7, 82)
        Me.lblSampleCustReceivingAdvice.Name = "lblSampleCustReceivingAdvice"
        Me.lblSampleCustReceivingAdvice.Size = New System.Drawing.Size(126, 15)
        Me.lblSampleCustReceivingAdvice.TabIndex = 6
        Me.lblSampleCustReceivingAdvice.Text = "Example"
        Me.lblSampleCustReceivingAdvice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustReceivingAdviceExt
        '
        Me.lblCustReceivingAdviceExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustReceivingAdviceExt.Location = New System.Drawing.Point(343, 58)
        Me.lblCustReceivingAdviceExt.Name = "lblCustReceivingAdviceExt"
        Me.lblCustReceivingAdviceExt.Size = New System.Drawing.Size(90, 15)
        Me.lblCustReceivingAdviceExt.TabIndex = 4
        Me.lblCustReceivingAdviceExt.Text = "File Extension"
        Me.lblCustReceivingAdviceExt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustReceivingAdviceExt
        '
        Me.txtCustReceivingAdviceExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustReceivingAdviceExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustReceivingAdviceExt.Location = New System.Drawing.Point(440, 54)
        Me.txtCustReceivingAdviceExt.Name = "txtCustReceivingAdviceExt"
        Me.txtCustReceivingAdviceExt.Size = New System.Drawing.Size(72, 23)
        Me.txtCustReceivingAdviceExt.TabIndex = 5
        '
        'lblCustReceivingAdviceMask
        '
        Me.lblCustReceivingAdviceMask.Location = New System.Drawing.Point(7, 58)
        Me.lblCustReceivingAdviceMask.Name = "lblCustReceivingAdviceMask"
        Me.lblCustReceivingAdviceMask.Size = New System.Drawing.Size(126, 15)
        Me.lblCustReceivingAdviceMask.TabIndex = 2
        Me.lblCustReceivingAdviceMask.Text = "Mailbox File Mask"
        Me.lblCustReceivingAdviceMask.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustReceivingAdviceMask
        '
        Me.txtCustReceivingAdviceMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustReceivingAdviceMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustReceivingAdviceMask.Location = New System.Drawing.Point(140, 54)
        Me.txtCustReceivingAdviceMask.Name = "txtCustReceivingAdviceMask"
        Me.txtCustReceivingAdviceMask.Size = New System.Drawing.Size(195, 23)
        Me.txtCustReceivingAdviceMask.TabIndex = 3
        '
        'lblCustReceivingAdvicePath
        '
        Me.lblCustReceivingAdvicePath.Location = New System.Drawing.Point(7, 27)
        Me.lblCustReceivingAdvicePath.Name = "lblCustReceivingAdvicePath"
        Me.lblCustReceivingAdvicePath.Size = New System.Drawing.Size(126, 15)
        Me.lblCustReceivingAdvicePath.TabIndex = 0
        Me.lblCustReceivingAdvicePath.Text = "Mailbox Path"
        Me.lblCustReceivingAdvicePath.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCustReceivingAdvicePath
        '
        Me.txtCustReceivingAdvicePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustReceivingAdvicePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustReceivingAdvicePath.Location = New System.Drawing.Point(140, 23)
        Me.txtCustReceivingAdvicePath.Name = "txtCustReceivingAdvicePath"
        Me.txtCustReceivingAdvicePath.Size = New System.Drawing.Size(372, 23)
        Me.txtCustReceivingAdvicePath.TabIndex = 1
        '
        'chkCustReceivingAdviceEnabled
        '
        Me.chkCustReceivingAdviceEnabled.AutoSize = True
        Me.chkCustReceivingAdviceEnabled.Location = New System.Drawing.Point(17, 9)
        Me.chkCustReceivingAdviceEnabled.Name = "chkCustReceivingAdviceEnabled"
        Me.chkCustReceivingAdviceEnabled.Size = New System.Drawing.Size(68, 19)
        Me.chkCustReceivingAdviceEnabled.TabIndex = 10
        Me.chkCustReceivingAdviceEnabled.Text = "Enabled"
        Me.chkCustReceivingAdviceEnabled.UseVisualStyleBackColor = True
        '
        'dgv861
        '
        Me.dgv861.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv861.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv861.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv861.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.dgv861.ColumnHeadersHeight = 20
        Me.dgv861.EnableHeadersVisualStyles = False
        Me.dgv861.Location = New System.Drawing.Point(7, 148)
        Me.dgv861.Name = "dgv861"
        Me.dgv861.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv861.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.dgv861.RowHeadersWidth = 20
        Me.dgv861.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv861.Size = New System.Drawing.Size(513, 242)
        Me.dgv861.TabIndex = 12
        '
        'lstPartners
        '
        Me.lstPartners.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstPartners.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstPartners.ColumnWidth = 36
        Me.lstPartners.FormattingEnabled = True
        Me.lstPartners.ItemHeight = 15
        Me.lstPartners.Location = New System.Drawing.Point(3, 29)
        Me.lstPartners.Name = "lstPartners"
        Me.lstPartners.Size = New System.Drawing.Size(136, 407)
        Me.lstPartners.TabIndex = 1
        '
        'Tip
        '
        Me.Tip.IsBalloon = True
        Me.Tip.ShowAlways = True
        '
        'ConfigEDI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.txtSelectedPartner)
        Me.Controls.Add(Me.btnRemovePartner)
        Me.Controls.Add(Me.tabPartnerOptions)
        Me.Controls.Add(Me.lstPartners)
        Me.Controls.Add(Me.TopLabel2)
        Me.MinimumSize = New System.Drawing.Size(680, 480)
        Me.Name = "ConfigEDI"
        Me.Size = New System.Drawing.Size(680, 480)
        Me.Controls.SetChildIndex(Me.TopLabel2, 0)
        Me.Controls.SetChildIndex(Me.lstPartners, 0)
        Me.Controls.SetChildIndex(Me.tabPartnerOptions, 0)
        Me.Controls.SetChildIndex(Me.btnRemovePartner, 0)
        Me.Controls.SetChildIndex(Me.txtSelectedPartner, 0)
        Me.tabPartnerOptions.ResumeLayout(False)
        Me.pagePartnerOptions.ResumeLayout(False)
        Me.pagePartnerOptions.PerformLayout()
        Me.pnlAdvanced.ResumeLayout(False)
        Me.pnlAdvanced.PerformLayout()
        Me.tabPartnerPaths.ResumeLayout(False)
        Me.pageIncoming.ResumeLayout(False)
        Me.pageIncoming.PerformLayout()
        Me.pageOutgoing.ResumeLayout(False)
        Me.pageOutgoing.PerformLayout()
        Me.pageFTP.ResumeLayout(False)
        Me.pageFTP.PerformLayout()
        CType(Me.dgvPartner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page850PO.ResumeLayout(False)
        Me.page850PO.PerformLayout()
        Me.grpCustOrdersMailBox.ResumeLayout(False)
        Me.grpCustOrdersMailBox.PerformLayout()
        CType(Me.dgv850, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page997FA.ResumeLayout(False)
        Me.page997FA.PerformLayout()
        Me.grpCustFAMailBox.ResumeLayout(False)
        Me.grpCustFAMailBox.PerformLayout()
        CType(Me.dgv997, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page855CustOrderAck.ResumeLayout(False)
        Me.page855CustOrderAck.PerformLayout()
        Me.grpCustOrderAckMailBox.ResumeLayout(False)
        Me.grpCustOrderAckMailBox.PerformLayout()
        CType(Me.dgv855, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page856Shipment.ResumeLayout(False)
        Me.page856Shipment.PerformLayout()
        Me.grpASNMailBox.ResumeLayout(False)
        Me.grpASNMailBox.PerformLayout()
        CType(Me.dgv856, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page940Order.ResumeLayout(False)
        Me.page940Order.PerformLayout()
        Me.grpWarehouseOrderMailBox.ResumeLayout(False)
        Me.grpWarehouseOrderMailBox.PerformLayout()
        CType(Me.dgv940, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page945Shipment.ResumeLayout(False)
        Me.page945Shipment.PerformLayout()
        Me.grpWarehouseShipmentMailBox.ResumeLayout(False)
        Me.grpWarehouseShipmentMailBox.PerformLayout()
        CType(Me.dgv945, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page810Invoice.ResumeLayout(False)
        Me.page810Invoice.PerformLayout()
        Me.grpCustInvoiceMailBox.ResumeLayout(False)
        Me.grpCustInvoiceMailBox.PerformLayout()
        CType(Me.dgv810, System.ComponentModel.ISupportInitialize).EndInit()
        Me.page861CustReceivingAdvice.ResumeLayout(False)
        Me.page861CustReceivingAdvice.PerformLayout()
        Me.grpCustReceivingAdviceMailBox.ResumeLayout(False)
        Me.grpCustReceivingAdviceMailBox.PerformLayout()
        CType(Me.dgv861, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
