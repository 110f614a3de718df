Namespace ACCTivateApp.ACCTivate
Partial Public Class TrackAndTrace
    Inherits UserControlAcct

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTrace = New System.Windows.Forms.Label()
        Me.TrackTraceNumber = New TextBoxAcct()
        Me.TraceLookup = New ButtonAcct()
        Me.Document = New TextBoxAcct()
        Me.Reference = New TextBoxAcct()
        Me.Tabs = New TabControlAcct()
        Me.ReportPage = New TabPageAcct()
        Me.ParameterSplitContainer = New SplitContainerEx()
        Me.ParameterPanel = New PanelEx()
        Me.ParameterInnerPanel = New PanelEx()
        Me.NoteBox = New System.Windows.Forms.GroupBox()
        Me.Note = New TextBoxAcct()
        Me.ReferencesGroup = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ParameterBox = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.EndDate = New DateTimePickerAcct()
        Me.StartDate = New DateTimePickerAcct()
        Me.TrackTraceCombo = New ComboBoxAcct()
        Me.WarehouseCombo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LotLookup = New ButtonAcct()
        Me.LotNumber = New TextBoxAcct()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProductLookup = New ButtonAcct()
        Me.ProductID = New TextBoxAcct()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GraphSplitContainer = New SplitContainerEx()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.TraceGridView = New DataGridViewAcct()
        Me.Graph = New TrackTraceGraph()
        Me.NotesPage = New TabPageAcct()
        Me.Notes = New EmailGrid()
        Me.EmailsPage = New TabPageAcct()
        Me.Emails = New EmailGrid()
        Me.AttachmentInfo = New AttachmentsControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.OpenLotNumberItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OpenProductItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FindInGridItem = New DevExpress.XtraBars.BarButtonItem()
        Me.TraceItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintTraceGridItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportTraceGridItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SendToExcelGridItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ViewOpenLotNumberButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ViewOpenProductButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NodeMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.TraceGridMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.ToolStrip = New ToolStripAcct()
        Me.btnNew = New System.Windows.Forms.ToolStripButton()
        Me.btnCopy = New System.Windows.Forms.ToolStripButton()
        Me.btnDelete = New System.Windows.Forms.ToolStripButton()
        Me.vbStripSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEdit = New System.Windows.Forms.ToolStripButton()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.btnUndo = New System.Windows.Forms.ToolStripButton()
        Me.vbStripSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrint = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnActivity = New System.Windows.Forms.ToolStripButton()
        Me.btnNote = New System.Windows.Forms.ToolStripButton()
        Me.btnEmail = New System.Windows.Forms.ToolStripButton()
        Me.btnAttachments = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnAttach = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnView = New System.Windows.Forms.ToolStripMenuItem()
        Me.vbStripSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRefresh = New System.Windows.Forms.ToolStripButton()
        Me.DPIPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.Tabs.SuspendLayout()
        Me.ReportPage.SuspendLayout()
        CType(Me.ParameterSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ParameterSplitContainer.Panel1.SuspendLayout()
        Me.ParameterSplitContainer.Panel2.SuspendLayout()
        Me.ParameterSplitContainer.SuspendLayout()
        Me.ParameterPanel.SuspendLayout()
        Me.ParameterInnerPanel.SuspendLayout()
        Me.NoteBox.SuspendLayout()
        Me.ReferencesGroup.SuspendLayout()
        Me.ParameterBox.SuspendLayout()
        CType(Me.WarehouseCombo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GraphSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GraphSplitContainer.Panel1.SuspendLayout()
        Me.GraphSplitContainer.Panel2.SuspendLayout()
        Me.GraphSplitContainer.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        CType(Me.TraceGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NotesPage.SuspendLayout()
        Me.EmailsPage.SuspendLayout()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NodeMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TraceGridMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTrace
        '
        Me.lblTrace.AutoSize = True
        Me.lblTrace.Location = New System.Drawing.Point(32, 28)
        Me.lblTrace.Name = "lblTrace"
        Me.lblTrace.Size = New System.Drawing.Size(35, 15)
        Me.lblTrace.TabIndex = 4
        Me.lblTrace.Text = "Trace"
        Me.lblTrace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TrackTraceNumber
        '
        Me.TrackTraceNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TrackTraceNumber.Location = New System.Drawing.Point(68, 25)
        Me.TrackTraceNumber.Name = "TrackTraceNumber"
        Me.TrackTraceNumber.Size = New System.Drawing.Size(114, 23)
        Me.TrackTraceNumber.TabIndex = 5
        '
        'TraceLookup
        '
        Me.TraceLookup.BackColor = System.Drawing.Color.Transparent
        Me.TraceLookup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TraceLookup.Image = Nothing
        Me.TraceLookup.Location = New System.Drawing.Point(182, 25)
        Me.TraceLookup.Name = "TraceLookup"
        Me.TraceLookup.Size = New System.Drawing.Size(22, 21)
        Me.TraceLookup.TabIndex = 6
        Me.TraceLookup.TabStop = False
        Me.TraceLookup.UseVisualStyleBackColor = False
        '
        'Document
        '
        Me.Document.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Document.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Document.Location = New System.Drawing.Point(70, 15)
        Me.Document.Name = "Document"
        Me.Document.Size = New System.Drawing.Size(136, 23)
        Me.Document.TabIndex = 7
        '
        'Reference
        '
        Me.Reference.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Reference.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Reference.Location = New System.Drawing.Point(70, 39)
        Me.Reference.Name = "Reference"
        Me.Reference.Size = New System.Drawing.Size(136, 23)
        Me.Reference.TabIndex = 9
        '
        'Tabs
        '
        Me.Tabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabs.Controls.Add(Me.ReportPage)
        Me.Tabs.Controls.Add(Me.NotesPage)
        Me.Tabs.Controls.Add(Me.EmailsPage)
        Me.Tabs.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.Tabs.Location = New System.Drawing.Point(0, 52)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(610, 369)
        Me.Tabs.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.Tabs.TabIndex = 10
        '
        'ReportPage
        '
        Me.ReportPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ReportPage.Controls.Add(Me.ParameterSplitContainer)
        Me.ReportPage.Location = New System.Drawing.Point(4, 25)
        Me.ReportPage.Name = "ReportPage"
        Me.ReportPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ReportPage.Size = New System.Drawing.Size(602, 340)
        Me.ReportPage.TabIndex = 0
        Me.ReportPage.Text = "Report"
        '
        'ParameterSplitContainer
        '
        Me.ParameterSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.ParameterSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.ParameterSplitContainer.Name = "ParameterSplitContainer"
        '
        'ParameterSplitContainer.Panel1
        '
        Me.ParameterSplitContainer.Panel1.Controls.Add(Me.ParameterPanel)
        Me.ParameterSplitContainer.Panel1MinSize = 0
        '
        'ParameterSplitContainer.Panel2
        '
        Me.ParameterSplitContainer.Panel2.Controls.Add(Me.GraphSplitContainer)
        Me.ParameterSplitContainer.Panel2MinSize = 0
        Me.ParameterSplitContainer.Size = New System.Drawing.Size(602, 340)
        Me.ParameterSplitContainer.SplitterDistance = 220
        Me.ParameterSplitContainer.TabIndex = 22
        Me.ParameterSplitContainer.TabStop = False
        '
        'ParameterPanel
        '
        Me.ParameterPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterPanel.AutoScroll = True
        Me.ParameterPanel.Controls.Add(Me.ParameterInnerPanel)
        Me.ParameterPanel.DoubleBuffered = False
        Me.ParameterPanel.DragScroll = False
        Me.ParameterPanel.Location = New System.Drawing.Point(0, 0)
        Me.ParameterPanel.Name = "ParameterPanel"
        Me.ParameterPanel.Size = New System.Drawing.Size(220, 340)
        Me.ParameterPanel.TabIndex = 11
        '
        'ParameterInnerPanel
        '
        Me.ParameterInnerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterInnerPanel.Controls.Add(Me.NoteBox)
        Me.ParameterInnerPanel.Controls.Add(Me.ReferencesGroup)
        Me.ParameterInnerPanel.Controls.Add(Me.ParameterBox)
        Me.ParameterInnerPanel.DoubleBuffered = False
        Me.ParameterInnerPanel.DragScroll = False
        Me.ParameterInnerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ParameterInnerPanel.MinimumSize = New System.Drawing.Size(200, 300)
        Me.ParameterInnerPanel.Name = "ParameterInnerPanel"
        Me.ParameterInnerPanel.Size = New System.Drawing.Size(219, 340)
        Me.ParameterInnerPanel.TabIndex = 12
        '
        'NoteBox
        '
        Me.NoteBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoteBox.Controls.Add(Me.Note)
        Me.NoteBox.Location = New System.Drawing.Point(4, 240)
        Me.NoteBox.Name = "NoteBox"
        Me.NoteBox.Size = New System.Drawing.Size(212, 96)
        Me.NoteBox.TabIndex = 15
        Me.NoteBox.TabStop = False
        Me.NoteBox.Text = "Note"
        '
        'Note
        '
        Me.Note.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Note.BackColor = System.Drawing.SystemColors.Window
        Me.Note.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Note.Location = New System.Drawing.Point(4, 18)
        Me.Note.Multiline = True
        Me.Note.Name = "Note"
        Me.Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Note.Size = New System.Drawing.Size(202, 72)
        Me.Note.TabIndex = 22
        '
        'ReferencesGroup
        '
        Me.ReferencesGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferencesGroup.Controls.Add(Me.Label5)
        Me.ReferencesGroup.Controls.Add(Me.Label4)
        Me.ReferencesGroup.Controls.Add(Me.Reference)
        Me.ReferencesGroup.Controls.Add(Me.Document)
        Me.ReferencesGroup.Location = New System.Drawing.Point(4, 170)
        Me.ReferencesGroup.Name = "ReferencesGroup"
        Me.ReferencesGroup.Size = New System.Drawing.Size(212, 66)
        Me.ReferencesGroup.TabIndex = 14
        Me.ReferencesGroup.TabStop = False
        Me.ReferencesGroup.Text = "Information"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Reference"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Document"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ParameterBox
        '
        Me.ParameterBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ParameterBox.Controls.Add(Me.Label9)
        Me.ParameterBox.Controls.Add(Me.Label8)
        Me.ParameterBox.Controls.Add(Me.Label7)
        Me.ParameterBox.Controls.Add(Me.EndDate)
        Me.ParameterBox.Controls.Add(Me.StartDate)
        Me.ParameterBox.Controls.Add(Me.TrackTraceCombo)
        Me.ParameterBox.Controls.Add(Me.WarehouseCombo)
        Me.ParameterBox.Controls.Add(Me.Label3)
        Me.ParameterBox.Controls.Add(Me.LotLookup)
        Me.ParameterBox.Controls.Add(Me.LotNumber)
        Me.ParameterBox.Controls.Add(Me.Label6)
        Me.ParameterBox.Controls.Add(Me.ProductLookup)
        Me.ParameterBox.Controls.Add(Me.ProductID)
        Me.ParameterBox.Controls.Add(Me.Label2)
        Me.ParameterBox.Location = New System.Drawing.Point(4, 2)
        Me.ParameterBox.Name = "ParameterBox"
        Me.ParameterBox.Size = New System.Drawing.Size(212, 164)
        Me.ParameterBox.TabIndex = 13
        Me.ParameterBox.TabStop = False
        Me.ParameterBox.Text = "Parameters"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(37, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(32, 15)
        Me.Label9.TabIndex = 43
        Me.Label9.Text = "Type"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(49, 140)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(20, 15)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "To"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(34, 114)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 15)
        Me.Label7.TabIndex = 41
        Me.Label7.Text = "From"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'EndDate
        '
        Me.EndDate.Checked = False
        Me.EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndDate.Location = New System.Drawing.Point(70, 136)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.ShowCheckBox = True
        Me.EndDate.Size = New System.Drawing.Size(104, 23)
        Me.EndDate.TabIndex = 20
        '
        'StartDate
        '
        Me.StartDate.Checked = False
        Me.StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.StartDate.Location = New System.Drawing.Point(70, 110)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.ShowCheckBox = True
        Me.StartDate.Size = New System.Drawing.Size(104, 23)
        Me.StartDate.TabIndex = 19
        '
        'TrackTraceCombo
        '
        Me.TrackTraceCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackTraceCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrackTraceCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TrackTraceCombo.FormattingEnabled = True
        Me.TrackTraceCombo.Items.AddRange(New Object() {"Track and Trace", "Track Usage", "Trace Source"})
        Me.TrackTraceCombo.Location = New System.Drawing.Point(70, 16)
        Me.TrackTraceCombo.Name = "TrackTraceCombo"
        Me.TrackTraceCombo.Size = New System.Drawing.Size(136, 23)
        Me.TrackTraceCombo.TabIndex = 13
        '
        'WarehouseCombo
        '
        Me.WarehouseCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarehouseCombo.Location = New System.Drawing.Point(70, 88)
        Me.WarehouseCombo.Name = "WarehouseCombo"
        Me.WarehouseCombo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.WarehouseCombo.Size = New System.Drawing.Size(136, 20)
        Me.WarehouseCombo.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 15)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Warehouse"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LotLookup
        '
        Me.LotLookup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LotLookup.BackColor = System.Drawing.Color.Transparent
        Me.LotLookup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LotLookup.Image = Nothing
        Me.LotLookup.Location = New System.Drawing.Point(184, 64)
        Me.LotLookup.Name = "LotLookup"
        Me.LotLookup.Size = New System.Drawing.Size(22, 21)
        Me.LotLookup.TabIndex = 17
        Me.LotLookup.TabStop = False
        Me.LotLookup.UseVisualStyleBackColor = False
        '
        'LotNumber
        '
        Me.LotNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LotNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LotNumber.Location = New System.Drawing.Point(70, 64)
        Me.LotNumber.Name = "LotNumber"
        Me.LotNumber.Size = New System.Drawing.Size(112, 23)
        Me.LotNumber.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 15)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Lot/Serial"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ProductLookup
        '
        Me.ProductLookup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProductLookup.BackColor = System.Drawing.Color.Transparent
        Me.ProductLookup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ProductLookup.Image = Nothing
        Me.ProductLookup.Location = New System.Drawing.Point(184, 40)
        Me.ProductLookup.Name = "ProductLookup"
        Me.ProductLookup.Size = New System.Drawing.Size(22, 21)
        Me.ProductLookup.TabIndex = 15
        Me.ProductLookup.TabStop = False
        Me.ProductLookup.UseVisualStyleBackColor = False
        '
        'ProductID
        '
        Me.ProductID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProductID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ProductID.Location = New System.Drawing.Point(70, 40)
        Me.ProductID.Name = "ProductID"
        Me.ProductID.Size = New System.Drawing.Size(112, 23)
        Me.ProductID.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 15)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Product"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GraphSplitContainer
        '
        Me.GraphSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GraphSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.GraphSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.GraphSplitContainer.Name = "GraphSplitContainer"
        Me.GraphSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'GraphSplitContainer.Panel1
        '
        Me.GraphSplitContainer.Panel1.Controls.Add(Me.GridPanel)
        '
        'GraphSplitContainer.Panel2
        '
        Me.GraphSplitContainer.Panel2.Controls.Add(Me.Graph)
        Me.GraphSplitContainer.Size = New System.Drawing.Size(378, 340)
        Me.GraphSplitContainer.SplitterDistance = 186
        Me.GraphSplitContainer.TabIndex = 22
        '
        'GridPanel
        '
        Me.GridPanel.BackColor = System.Drawing.SystemColors.ControlDark
        Me.GridPanel.Controls.Add(Me.TraceGridView)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 0)
        Me.GridPanel.Name = "GridPanel"
        Me.GridPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.GridPanel.Size = New System.Drawing.Size(378, 186)
        Me.GridPanel.TabIndex = 1
        '
        'TraceGridView
        '
        Me.TraceGridView.AllowUserToAddRows = False
        Me.TraceGridView.AllowUserToDeleteRows = False
        Me.TraceGridView.AllowUserToResizeRows = False
        Me.TraceGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TraceGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle41.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle41.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle41.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle41.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle41.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle41.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TraceGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle41
        Me.TraceGridView.ColumnHeadersHeight = 20
        Me.TraceGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TraceGridView.EnableHeadersVisualStyles = False
        Me.TraceGridView.Location = New System.Drawing.Point(1, 1)
        Me.TraceGridView.MultiSelect = False
        Me.TraceGridView.Name = "TraceGridView"
        Me.TraceGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle42.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle42.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle42.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle42.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TraceGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle42
        Me.TraceGridView.RowHeadersWidth = 20
        Me.TraceGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.TraceGridView.Size = New System.Drawing.Size(376, 184)
        Me.TraceGridView.TabIndex = 0
        '
        'Graph
        '
        Me.Graph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Graph.AutoScroll = True
        Me.Graph.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Graph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Graph.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Graph.Location = New System.Drawing.Point(0, 0)
        Me.Graph.Name = "Graph"
        Me.Graph.Size = New System.Drawing.Size(378, 150)
        Me.Graph.TabIndex = 25
        '
        'NotesPage
        '
        Me.NotesPage.BackColor = System.Drawing.SystemColors.Window
        Me.NotesPage.Controls.Add(Me.Notes)
        Me.NotesPage.Location = New System.Drawing.Point(4, 25)
        Me.NotesPage.Name = "NotesPage"
        Me.NotesPage.Padding = New System.Windows.Forms.Padding(3)
        Me.NotesPage.Size = New System.Drawing.Size(602, 340)
        Me.NotesPage.TabIndex = 1
        Me.NotesPage.Text = "Notes"
        Me.NotesPage.UseVisualStyleBackColor = True
        '
        'Notes
        '
        Me.Notes.AllowDrop = True
        Me.Notes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Notes.AssignedToVisible = True
        Me.Notes.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Notes.DeleteButtonEnabled = True
        Me.Notes.DocType = "N"
        Me.Notes.EditButtonEnabled = True
        Me.Notes.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Notes.GridCaption = "Notes"
        Me.Notes.Location = New System.Drawing.Point(0, 0)
        Me.Notes.Name = "Notes"
        Me.Notes.NewButtonEnabled = True
        Me.Notes.NoteTypeVisible = True
        Me.Notes.ReminderDateVisible = True
        Me.Notes.ShowHeader = True
        Me.Notes.Size = New System.Drawing.Size(602, 340)
        Me.Notes.TabIndex = 0
        '
        'EmailsPage
        '
        Me.EmailsPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.EmailsPage.Controls.Add(Me.Emails)
        Me.EmailsPage.Location = New System.Drawing.Point(4, 25)
        Me.EmailsPage.Name = "EmailsPage"
        Me.EmailsPage.Size = New System.Drawing.Size(602, 340)
        Me.EmailsPage.TabIndex = 2
        Me.EmailsPage.Text = "Emails"
        '
        'Emails
        '
        Me.Emails.AllowDrop = True
        Me.Emails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Emails.AssignedToVisible = True
        Me.Emails.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Emails.DeleteButtonEnabled = False
        Me.Emails.DocType = "E"
        Me.Emails.EditButtonEnabled = False
        Me.Emails.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Emails.GridCaption = "Notes"
        Me.Emails.Location = New System.Drawing.Point(0, 0)
        Me.Emails.Name = "Emails"
        Me.Emails.NewButtonEnabled = False
        Me.Emails.NoteTypeVisible = True
        Me.Emails.ReminderDateVisible = True
        Me.Emails.ShowHeader = False
        Me.Emails.Size = New System.Drawing.Size(602, 340)
        Me.Emails.TabIndex = 24
        '
        'AttachmentInfo
        '
        Me.AttachmentInfo.BackColor = System.Drawing.Color.Red
        Me.AttachmentInfo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AttachmentInfo.Location = New System.Drawing.Point(539, 28)
        Me.AttachmentInfo.Model = Nothing
        Me.AttachmentInfo.Name = "AttachmentInfo"
        Me.AttachmentInfo.Size = New System.Drawing.Size(22, 18)
        Me.AttachmentInfo.TabIndex = 11
        Me.AttachmentInfo.Visible = False
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.OpenLotNumberItem, Me.OpenProductItem, Me.FindInGridItem, Me.TraceItem, Me.PrintTraceGridItem, Me.ExportTraceGridItem, Me.SendToExcelGridItem, Me.ViewOpenLotNumberButtonItem, Me.ViewOpenProductButtonItem})
        Me.BarManager1.MaxItemId = 28
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(610, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 421)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(610, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 421)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(610, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 421)
        '
        'OpenLotNumberItem
        '
        Me.OpenLotNumberItem.Caption = "Open Lot Number..."
        Me.OpenLotNumberItem.Id = 16
        Me.OpenLotNumberItem.Name = "OpenLotNumberItem"
        '
        'OpenProductItem
        '
        Me.OpenProductItem.Caption = "Open Product..."
        Me.OpenProductItem.Id = 17
        Me.OpenProductItem.Name = "OpenProductItem"
        '
        'FindInGridItem
        '
        Me.FindInGridItem.Caption = "Find in Grid"
        Me.FindInGridItem.Id = 18
        Me.FindInGridItem.Name = "FindInGridItem"
        '
        'TraceItem
        '
        Me.TraceItem.Caption = "Track/Trace"
        Me.TraceItem.Id = 19
        Me.TraceItem.Name = "TraceItem"
        '
        'PrintTraceGridItem
        '
        Me.PrintTraceGridItem.Caption = "Print..."
        Me.PrintTraceGridItem.Id = 20
        Me.PrintTraceGridItem.Name = "PrintTraceGridItem"
        '
        'ExportTraceGridItem
        '
        Me.ExportTraceGridItem.Caption = "Export..."
        Me.ExportTraceGridItem.Id = 21
        Me.ExportTraceGridItem.Name = "ExportTraceGridItem"
        '
        'SendToExcelGridItem
        '
        Me.SendToExcelGridItem.Caption = "Send to Excel..."
        Me.SendToExcelGridItem.Id = 22
        Me.SendToExcelGridItem.Name = "SendToExcelGridItem"
        '
        'ViewOpenLotNumberButtonItem
        '
        Me.ViewOpenLotNumberButtonItem.Caption = "Open Lot Number..."
        Me.ViewOpenLotNumberButtonItem.Id = 23
        Me.ViewOpenLotNumberButtonItem.Name = "ViewOpenLotNumberButtonItem"
        '
        'ViewOpenProductButtonItem
        '
        Me.ViewOpenProductButtonItem.Caption = "Open Product..."
        Me.ViewOpenProductButtonItem.Id = 24
        Me.ViewOpenProductButtonItem.Name = "ViewOpenProductButtonItem"
        '
        'NodeMenu
        '
        Me.NodeMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.OpenLotNumberItem), New DevExpress.XtraBars.LinkPersistInfo(Me.OpenProductItem), New DevExpress.XtraBars.LinkPersistInfo(Me.FindInGridItem, True), New DevExpress.XtraBars.LinkPersistInfo(Me.TraceItem, True)})
        Me.NodeMenu.Manager = Me.BarManager1
        Me.NodeMenu.Name = "NodeMenu"
        '
        'TraceGridMenu
        '
        Me.TraceGridMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ViewOpenLotNumberButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ViewOpenProductButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.SendToExcelGridItem, True)})
        Me.TraceGridMenu.Manager = Me.BarManager1
        Me.TraceGridMenu.Name = "TraceGridMenu"
        '
        'ToolStrip
        '
        Me.ToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNew, Me.btnCopy, Me.btnDelete, Me.vbStripSep1, Me.btnEdit, Me.btnSave, Me.btnUndo, Me.vbStripSep2, Me.btnPrint, Me.btnActivity, Me.btnNote, Me.btnEmail, Me.btnAttachments, Me.vbStripSep3, Me.btnRefresh})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.ToolStrip.Size = New System.Drawing.Size(610, 25)
        Me.ToolStrip.TabIndex = 21
        Me.ToolStrip.Text = "vbStrip"
        '
        'btnNew
        '
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(35, 22)
        Me.btnNew.Text = "New"
        Me.btnNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ToolTipText = "Create New Trace (Ctrl+N)"
        '
        'btnCopy
        '
        Me.btnCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(39, 22)
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCopy.ToolTipText = "Copy Trace (Ctrl+Shift+N)"
        '
        'btnDelete
        '
        Me.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(23, 22)
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.ToolTipText = "Delete (Ctrl+D)"
        '
        'vbStripSep1
        '
        Me.vbStripSep1.Name = "vbStripSep1"
        Me.vbStripSep1.Size = New System.Drawing.Size(6, 25)
        '
        'btnEdit
        '
        Me.btnEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(31, 22)
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.ToolTipText = "Edit (Ctrl+E)"
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(23, 22)
        Me.btnSave.Text = "Save"
        Me.btnSave.ToolTipText = "Save (Ctrl+S)"
        '
        'btnUndo
        '
        Me.btnUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(23, 22)
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.ToolTipText = "Undo changes (Ctrl+U)"
        '
        'vbStripSep2
        '
        Me.vbStripSep2.Name = "vbStripSep2"
        Me.vbStripSep2.Size = New System.Drawing.Size(6, 25)
        '
        'btnPrint
        '
        Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(16, 22)
        Me.btnPrint.Text = "Print"
        Me.btnPrint.ToolTipText = "Print (Ctrl+Shift+P)"
        '
        'btnActivity
        '
        Me.btnActivity.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnActivity.Name = "btnActivity"
        Me.btnActivity.Size = New System.Drawing.Size(78, 22)
        Me.btnActivity.Text = "New Activity"
        Me.btnActivity.ToolTipText = "Create new Related Activity (Ctrl+Shift+A)"
        '
        'btnNote
        '
        Me.btnNote.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNote.Name = "btnNote"
        Me.btnNote.Size = New System.Drawing.Size(37, 22)
        Me.btnNote.Text = "Note"
        '
        'btnEmail
        '
        Me.btnEmail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEmail.Name = "btnEmail"
        Me.btnEmail.Size = New System.Drawing.Size(40, 22)
        Me.btnEmail.Text = "Email"
        Me.btnEmail.ToolTipText = "Send Email (Ctrl+Shift+E)"
        '
        'btnAttachments
        '
        Me.btnAttachments.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAttachments.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAttach, Me.btnView})
        Me.btnAttachments.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAttachments.Name = "btnAttachments"
        Me.btnAttachments.Size = New System.Drawing.Size(16, 22)
        Me.btnAttachments.Text = "Attachments"
        Me.btnAttachments.ToolTipText = "Attach (Ctrl+Shift+F)"
        '
        'btnAttach
        '
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.btnAttach.Size = New System.Drawing.Size(183, 22)
        Me.btnAttach.Text = "Attach"
        Me.btnAttach.ToolTipText = "Attach (Ctrl+Shift+F)"
        '
        'btnView
        '
        Me.btnView.Name = "btnView"
        Me.btnView.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.btnView.Size = New System.Drawing.Size(183, 22)
        Me.btnView.Text = "View"
        Me.btnView.ToolTipText = "Attach files (Ctrl+Shift+A)"
        '
        'vbStripSep3
        '
        Me.vbStripSep3.Name = "vbStripSep3"
        Me.vbStripSep3.Size = New System.Drawing.Size(6, 25)
        '
        'btnRefresh
        '
        Me.btnRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(23, 22)
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.ToolTipText = "Refresh (F5)"
        '
        'DPIPanel
        '
        Me.DPIPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DPIPanel.Location = New System.Drawing.Point(437, 28)
        Me.DPIPanel.Name = "DPIPanel"
        Me.DPIPanel.Size = New System.Drawing.Size(96, 96)
        Me.DPIPanel.TabIndex = 16
        Me.DPIPanel.Visible = False
        '
        'MainPanel
        '
        Me.MainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainPanel.Controls.Add(Me.lblTrace)
        Me.MainPanel.Controls.Add(Me.TrackTraceNumber)
        Me.MainPanel.Controls.Add(Me.TraceLookup)
        Me.MainPanel.Controls.Add(Me.Tabs)
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(610, 421)
        Me.MainPanel.TabIndex = 26
        '
        'TrackAndTrace
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.AttachmentInfo)
        Me.Controls.Add(Me.DPIPanel)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = AttachmentType
        Me.Size = New System.Drawing.Size(610, 421)
        Me.Tabs.ResumeLayout(False)
        Me.ReportPage.ResumeLayout(False)
        Me.ParameterSplitContainer.Panel1.ResumeLayout(False)
        Me.ParameterSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.ParameterSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ParameterSplitContainer.ResumeLayout(False)
        Me.ParameterPanel.ResumeLayout(False)
        Me.ParameterInnerPanel.ResumeLayout(False)
        Me.NoteBox.ResumeLayout(False)
        Me.NoteBox.PerformLayout()
        Me.ReferencesGroup.ResumeLayout(False)
        Me.ReferencesGroup.PerformLayout()
        Me.ParameterBox.ResumeLayout(False)
        Me.ParameterBox.PerformLayout()
        CType(Me.WarehouseCombo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GraphSplitContainer.Panel1.ResumeLayout(False)
        Me.GraphSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.GraphSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GraphSplitContainer.ResumeLayout(False)
        Me.GridPanel.ResumeLayout(False)
        CType(Me.TraceGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NotesPage.ResumeLayout(False)
        Me.EmailsPage.ResumeLayout(False)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NodeMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TraceGridMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
