Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WarehouseLayoutControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                If Not (m_CurrentOp Is Nothing) Then
                    m_CurrentOp.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WarehouseLayoutControl))
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.Splitter = New System.Windows.Forms.SplitContainer()
        Me.DPIPanel = New System.Windows.Forms.Panel()
        Me.MinusLabel = New System.Windows.Forms.Label()
        Me.PlusLabel = New System.Windows.Forms.Label()
        Me.CanvasItemContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OneWayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwoWayMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineUpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RotateCounterclockwiseMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboveLengthSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.LengthMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoordinatesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocationListContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SortLocationsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WorkPanelToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ZoomAllStatusBarButton = New System.Windows.Forms.PictureBox()
        Me.MainToolStrip = New ACCTivateApp.ACCTivate.ToolStripAcct()
        Me.PointerButton = New System.Windows.Forms.ToolStripButton()
        Me.PanButton = New System.Windows.Forms.ToolStripButton()
        Me.ZoomRectangleButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.TwoWayArrowButton = New System.Windows.Forms.ToolStripButton()
        Me.ArrowButton = New System.Windows.Forms.ToolStripButton()
        Me.BoundaryButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.PlaceLocationsButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.UndoButton = New System.Windows.Forms.ToolStripButton()
        Me.RedoButton = New System.Windows.Forms.ToolStripButton()
        Me.AfterSaveSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.DebugButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ClipboardDropDownButton = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyXmlButton = New System.Windows.Forms.ToolStripButton()
        Me.PasteLayoutButton = New System.Windows.Forms.ToolStripButton()
        Me.ShowPointsOnPathButton = New System.Windows.Forms.ToolStripButton()
        Me.SortPathButton = New System.Windows.Forms.ToolStripButton()
        Me.HeatMapButton = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateLocationsButton = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocationList = New ACCTivateApp.ACCTivate.ListViewAcct()
        Me.LocationHeader = New System.Windows.Forms.ColumnHeader()
        Me.ZoomBar = New ACCTivateApp.ACCTivate.CustomTrackBarNoFocus()
        Me.WHScale = New ACCTivateApp.ACCTivate.WarehouseLayoutScale()
        Me.WorkPanel = New ACCTivateApp.ACCTivate.WarehouseLayoutPanel()
        Me.MainPanel.SuspendLayout()
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Splitter.Panel1.SuspendLayout()
        Me.Splitter.Panel2.SuspendLayout()
        Me.Splitter.SuspendLayout()
        Me.CanvasItemContext.SuspendLayout()
        Me.LocationListContext.SuspendLayout()
        CType(Me.ZoomAllStatusBarButton, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainPanel.Controls.Add(Me.Splitter)
        Me.MainPanel.Location = New System.Drawing.Point(0, 25)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(1083, 417)
        Me.MainPanel.TabIndex = 0
        '
        'Splitter
        '
        Me.Splitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Splitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.Splitter.Location = New System.Drawing.Point(0, 0)
        Me.Splitter.Margin = New System.Windows.Forms.Padding(0)
        Me.Splitter.Name = "Splitter"
        '
        'Splitter.Panel1
        '
        Me.Splitter.Panel1.Controls.Add(Me.DPIPanel)
        Me.Splitter.Panel1.Controls.Add(Me.LocationList)
        Me.Splitter.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        '
        'Splitter.Panel2
        '
        Me.Splitter.Panel2.BackColor = System.Drawing.Color.White
        Me.Splitter.Panel2.Controls.Add(Me.MinusLabel)
        Me.Splitter.Panel2.Controls.Add(Me.PlusLabel)
        Me.Splitter.Panel2.Controls.Add(Me.ZoomAllStatusBarButton)
        Me.Splitter.Panel2.Controls.Add(Me.ZoomBar)
        Me.Splitter.Panel2.Controls.Add(Me.WHScale)
        Me.Splitter.Panel2.Controls.Add(Me.WorkPanel)
        Me.Splitter.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Splitter.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Splitter.Size = New System.Drawing.Size(1083, 418)
        Me.Splitter.SplitterDistance = 160
        Me.Splitter.TabIndex = 0
        Me.Splitter.TabStop = False
        '
        'DPIPanel
        '
        Me.DPIPanel.Location = New System.Drawing.Point(0, 0)
        Me.DPIPanel.Name = "DPIPanel"
        Me.DPIPanel.Size = New System.Drawing.Size(96, 96)
        Me.DPIPanel.TabIndex = 1
        Me.DPIPanel.Visible = False
        '
        'MinusLabel
        '
        Me.MinusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MinusLabel.AutoSize = True
        Me.MinusLabel.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinusLabel.Location = New System.Drawing.Point(661, 382)
        Me.MinusLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.MinusLabel.Name = "MinusLabel"
        Me.MinusLabel.Size = New System.Drawing.Size(18, 21)
        Me.MinusLabel.TabIndex = 7
        Me.MinusLabel.Text = "–"
        Me.MinusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PlusLabel
        '
        Me.PlusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlusLabel.AutoSize = True
        Me.PlusLabel.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlusLabel.Location = New System.Drawing.Point(897, 382)
        Me.PlusLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.PlusLabel.Name = "PlusLabel"
        Me.PlusLabel.Size = New System.Drawing.Size(21, 21)
        Me.PlusLabel.TabIndex = 6
        Me.PlusLabel.Text = "+"
        Me.PlusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CanvasItemContext
        '
        Me.CanvasItemContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OneWayMenuItem, Me.TwoWayMenuItem, Me.SplitMenuItem, Me.DisconnectMenuItem, Me.DeleteMenuItem, Me.LineUpMenuItem, Me.RotateCounterclockwiseMenuItem, Me.AboveLengthSeparator, Me.LengthMenuItem, Me.CoordinatesMenuItem})
        Me.CanvasItemContext.Name = "CanvasItemContext"
        Me.CanvasItemContext.Size = New System.Drawing.Size(206, 208)
        '
        'OneWayMenuItem
        '
        Me.OneWayMenuItem.Name = "OneWayMenuItem"
        Me.OneWayMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.OneWayMenuItem.Text = "This way"
        '
        'TwoWayMenuItem
        '
        Me.TwoWayMenuItem.Name = "TwoWayMenuItem"
        Me.TwoWayMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.TwoWayMenuItem.Text = "Both ways"
        '
        'SplitMenuItem
        '
        Me.SplitMenuItem.Name = "SplitMenuItem"
        Me.SplitMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.SplitMenuItem.Text = "Split"
        '
        'DisconnectMenuItem
        '
        Me.DisconnectMenuItem.Name = "DisconnectMenuItem"
        Me.DisconnectMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.DisconnectMenuItem.Text = "Disconnect"
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "DeleteMenuItem"
        Me.DeleteMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.DeleteMenuItem.Text = "Delete"
        '
        'LineUpMenuItem
        '
        Me.LineUpMenuItem.Name = "LineUpMenuItem"
        Me.LineUpMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.LineUpMenuItem.Text = "Line Up"
        '
        'RotateCounterclockwiseMenuItem
        '
        Me.RotateCounterclockwiseMenuItem.Name = "RotateCounterclockwiseMenuItem"
        Me.RotateCounterclockwiseMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.RotateCounterclockwiseMenuItem.Text = "Rotate Counterclockwise"
        '
        'AboveLengthSeparator
        '
        Me.AboveLengthSeparator.Name = "AboveLengthSeparator"
        Me.AboveLengthSeparator.Size = New System.Drawing.Size(202, 6)
        '
        'LengthMenuItem
        '
        Me.LengthMenuItem.Enabled = False
        Me.LengthMenuItem.Name = "LengthMenuItem"
        Me.LengthMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.LengthMenuItem.Text = "Length"
        Me.LengthMenuItem.Visible = False
        '
        'CoordinatesMenuItem
        '
        Me.CoordinatesMenuItem.Enabled = False
        Me.CoordinatesMenuItem.Name = "CoordinatesMenuItem"
        Me.CoordinatesMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.CoordinatesMenuItem.Text = "Coordinates"
        '
        'LocationListContext
        '
        Me.LocationListContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SortLocationsMenuItem})
        Me.LocationListContext.Name = "LocationListContext"
        Me.LocationListContext.Size = New System.Drawing.Size(150, 26)
        '
        'SortLocationsMenuItem
        '
        Me.SortLocationsMenuItem.Name = "SortLocationsMenuItem"
        Me.SortLocationsMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.SortLocationsMenuItem.Text = "Sort Locations"
        '
        'ZoomAllStatusBarButton
        '
        Me.ZoomAllStatusBarButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomAllStatusBarButton.BackgroundImage = CType(resources.GetObject("ZoomAllStatusBarButton.BackgroundImage"), System.Drawing.Image)
        Me.ZoomAllStatusBarButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ZoomAllStatusBarButton.Location = New System.Drawing.Point(625, 384)
        Me.ZoomAllStatusBarButton.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ZoomAllStatusBarButton.Name = "ZoomAllStatusBarButton"
        Me.ZoomAllStatusBarButton.Size = New System.Drawing.Size(22, 22)
        Me.ZoomAllStatusBarButton.TabIndex = 3
        Me.ZoomAllStatusBarButton.TabStop = False
        Me.WorkPanelToolTip.SetToolTip(Me.ZoomAllStatusBarButton, "Zoom All")
        '
        'MainToolStrip
        '
        Me.MainToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PointerButton, Me.PanButton, Me.ZoomRectangleButton, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.TwoWayArrowButton, Me.ArrowButton, Me.BoundaryButton, Me.ToolStripSeparator3, Me.PlaceLocationsButton, Me.ToolStripSeparator1, Me.UndoButton, Me.RedoButton, Me.AfterSaveSeparator, Me.DebugButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.MainToolStrip.Size = New System.Drawing.Size(1083, 25)
        Me.MainToolStrip.TabIndex = 1
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'PointerButton
        '
        Me.PointerButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PointerButton.Image = CType(resources.GetObject("PointerButton.Image"), System.Drawing.Image)
        Me.PointerButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PointerButton.Name = "PointerButton"
        Me.PointerButton.Size = New System.Drawing.Size(23, 22)
        Me.PointerButton.Text = "Pointer"
        Me.PointerButton.ToolTipText = "Select and move objects"
        '
        'PanButton
        '
        Me.PanButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PanButton.Image = CType(resources.GetObject("PanButton.Image"), System.Drawing.Image)
        Me.PanButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PanButton.Name = "PanButton"
        Me.PanButton.Size = New System.Drawing.Size(23, 22)
        Me.PanButton.Text = "Pan"
        '
        'ZoomRectangleButton
        '
        Me.ZoomRectangleButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomRectangleButton.Image = CType(resources.GetObject("ZoomRectangleButton.Image"), System.Drawing.Image)
        Me.ZoomRectangleButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomRectangleButton.Name = "ZoomRectangleButton"
        Me.ZoomRectangleButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomRectangleButton.Text = "Zoom Rectangle"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripLabel1.Text = "Add:"
        '
        'TwoWayArrowButton
        '
        Me.TwoWayArrowButton.Image = CType(resources.GetObject("TwoWayArrowButton.Image"), System.Drawing.Image)
        Me.TwoWayArrowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TwoWayArrowButton.Name = "TwoWayArrowButton"
        Me.TwoWayArrowButton.Size = New System.Drawing.Size(72, 22)
        Me.TwoWayArrowButton.Text = "Pathway"
        Me.TwoWayArrowButton.ToolTipText = "Add pathway"
        '
        'ArrowButton
        '
        Me.ArrowButton.Image = CType(resources.GetObject("ArrowButton.Image"), System.Drawing.Image)
        Me.ArrowButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ArrowButton.Name = "ArrowButton"
        Me.ArrowButton.Size = New System.Drawing.Size(102, 22)
        Me.ArrowButton.Text = "One-way Path"
        Me.ArrowButton.ToolTipText = "Add one-way path"
        '
        'BoundaryButton
        '
        Me.BoundaryButton.Image = CType(resources.GetObject("BoundaryButton.Image"), System.Drawing.Image)
        Me.BoundaryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BoundaryButton.Name = "BoundaryButton"
        Me.BoundaryButton.Size = New System.Drawing.Size(78, 22)
        Me.BoundaryButton.Text = "Boundary"
        Me.BoundaryButton.ToolTipText = "Add boundary"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'PlaceLocationsButton
        '
        Me.PlaceLocationsButton.Image = CType(resources.GetObject("PlaceLocationsButton.Image"), System.Drawing.Image)
        Me.PlaceLocationsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PlaceLocationsButton.Name = "PlaceLocationsButton"
        Me.PlaceLocationsButton.Size = New System.Drawing.Size(109, 22)
        Me.PlaceLocationsButton.Text = "Place Locations"
        Me.PlaceLocationsButton.ToolTipText = "Place" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Locations"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'UndoButton
        '
        Me.UndoButton.Image = CType(resources.GetObject("UndoButton.Image"), System.Drawing.Image)
        Me.UndoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UndoButton.Name = "UndoButton"
        Me.UndoButton.Size = New System.Drawing.Size(56, 22)
        Me.UndoButton.Text = "Undo"
        Me.UndoButton.ToolTipText = "Undo"
        '
        'RedoButton
        '
        Me.RedoButton.Image = CType(resources.GetObject("RedoButton.Image"), System.Drawing.Image)
        Me.RedoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RedoButton.Name = "RedoButton"
        Me.RedoButton.Size = New System.Drawing.Size(54, 22)
        Me.RedoButton.Text = "Redo"
        Me.RedoButton.ToolTipText = "Redo"
        '
        'AfterSaveSeparator
        '
        Me.AfterSaveSeparator.Name = "AfterSaveSeparator"
        Me.AfterSaveSeparator.Size = New System.Drawing.Size(6, 25)
        Me.AfterSaveSeparator.Visible = False
        '
        'DebugButton
        '
        Me.DebugButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.DebugButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClipboardDropDownButton, Me.ShowPointsOnPathButton, Me.SortPathButton, Me.HeatMapButton, Me.CreateLocationsButton})
        Me.DebugButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DebugButton.Name = "DebugButton"
        Me.DebugButton.Size = New System.Drawing.Size(55, 22)
        Me.DebugButton.Text = "Debug"
        Me.DebugButton.ToolTipText = "Debug"
        Me.DebugButton.Visible = False
        '
        'ClipboardDropDownButton
        '
        Me.ClipboardDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyXmlButton, Me.PasteLayoutButton})
        Me.ClipboardDropDownButton.Name = "ClipboardDropDownButton"
        Me.ClipboardDropDownButton.Size = New System.Drawing.Size(222, 22)
        Me.ClipboardDropDownButton.Text = "Clipboard"
        '
        'CopyXmlButton
        '
        Me.CopyXmlButton.Image = CType(resources.GetObject("CopyXmlButton.Image"), System.Drawing.Image)
        Me.CopyXmlButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyXmlButton.Name = "CopyXmlButton"
        Me.CopyXmlButton.Size = New System.Drawing.Size(94, 20)
        Me.CopyXmlButton.Text = "Copy Layout"
        Me.CopyXmlButton.ToolTipText = "Copy Layout Xml to clipboard"
        '
        'PasteLayoutButton
        '
        Me.PasteLayoutButton.Image = CType(resources.GetObject("PasteLayoutButton.Image"), System.Drawing.Image)
        Me.PasteLayoutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteLayoutButton.Name = "PasteLayoutButton"
        Me.PasteLayoutButton.Size = New System.Drawing.Size(94, 20)
        Me.PasteLayoutButton.Text = "Paste Layout"
        '
        'ShowPointsOnPathButton
        '
        Me.ShowPointsOnPathButton.Image = CType(resources.GetObject("ShowPointsOnPathButton.Image"), System.Drawing.Image)
        Me.ShowPointsOnPathButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowPointsOnPathButton.Name = "ShowPointsOnPathButton"
        Me.ShowPointsOnPathButton.Size = New System.Drawing.Size(119, 20)
        Me.ShowPointsOnPathButton.Text = "Show path points"
        Me.ShowPointsOnPathButton.ToolTipText = "Show stops for locations along path"
        '
        'SortPathButton
        '
        Me.SortPathButton.Image = CType(resources.GetObject("SortPathButton.Image"), System.Drawing.Image)
        Me.SortPathButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SortPathButton.Name = "SortPathButton"
        Me.SortPathButton.Size = New System.Drawing.Size(162, 20)
        Me.SortPathButton.Text = "Generate Random Picklist"
        Me.SortPathButton.ToolTipText = "Generate list of random locations and create a route"
        '
        'HeatMapButton
        '
        Me.HeatMapButton.Name = "HeatMapButton"
        Me.HeatMapButton.Size = New System.Drawing.Size(222, 22)
        Me.HeatMapButton.Text = "Heat Map"
        '
        'CreateLocationsButton
        '
        Me.CreateLocationsButton.Name = "CreateLocationsButton"
        Me.CreateLocationsButton.Size = New System.Drawing.Size(222, 22)
        Me.CreateLocationsButton.Text = "Create Locations"
        '
        'LocationList
        '
        Me.LocationList.AllowDrop = True
        Me.LocationList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LocationList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LocationList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LocationHeader})
        Me.LocationList.FullRowSelect = True
        Me.LocationList.HideSelection = False
        Me.LocationList.Location = New System.Drawing.Point(0, 0)
        Me.LocationList.Margin = New System.Windows.Forms.Padding(0)
        Me.LocationList.Name = "LocationList"
        Me.LocationList.OwnerDraw = True
        Me.LocationList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LocationList.Size = New System.Drawing.Size(160, 417)
        Me.LocationList.TabIndex = 0
        Me.LocationList.UseCompatibleStateImageBehavior = False
        Me.LocationList.View = System.Windows.Forms.View.Details
        '
        'LocationHeader
        '
        Me.LocationHeader.Text = "Unmapped Locations"
        Me.LocationHeader.Width = 139
        '
        'ZoomBar
        '
        Me.ZoomBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomBar.BackColor = System.Drawing.Color.White
        Me.ZoomBar.Location = New System.Drawing.Point(682, 385)
        Me.ZoomBar.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.ZoomBar.Maximum = 1.0!
        Me.ZoomBar.Minimum = -1.0!
        Me.ZoomBar.Name = "ZoomBar"
        Me.ZoomBar.Size = New System.Drawing.Size(212, 18)
        Me.ZoomBar.TabIndex = 2
        Me.ZoomBar.Text = "CustomTrackBarNoFocus1"
        Me.WorkPanelToolTip.SetToolTip(Me.ZoomBar, "Zoom")
        Me.ZoomBar.Value = 0.0!
        '
        'WHScale
        '
        Me.WHScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WHScale.LayoutControl = Nothing
        Me.WHScale.Location = New System.Drawing.Point(0, 368)
        Me.WHScale.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.WHScale.Name = "WHScale"
        Me.WHScale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WHScale.Size = New System.Drawing.Size(352, 50)
        Me.WHScale.TabIndex = 5
        Me.WorkPanelToolTip.SetToolTip(Me.WHScale, "Scale")
        '
        'WorkPanel
        '
        Me.WorkPanel.AllowDrop = True
        Me.WorkPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorkPanel.BackColor = System.Drawing.Color.White
        Me.WorkPanel.Location = New System.Drawing.Point(0, 0)
        Me.WorkPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.WorkPanel.Name = "WorkPanel"
        Me.WorkPanel.Path = Nothing
        Me.WorkPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WorkPanel.ShowGrid = False
        Me.WorkPanel.ShowHeat = False
        Me.WorkPanel.ShowPointsOnPath = False
        Me.WorkPanel.Size = New System.Drawing.Size(919, 368)
        Me.WorkPanel.TabIndex = 0
        Me.WorkPanel.ZoomFactor = 1.0!
        '
        'WarehouseLayoutControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.MainPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WarehouseLayoutControl"
        Me.Size = New System.Drawing.Size(1083, 443)
        Me.MainPanel.ResumeLayout(False)
        Me.Splitter.Panel1.ResumeLayout(False)
        Me.Splitter.Panel2.ResumeLayout(False)
        Me.Splitter.Panel2.PerformLayout()
        CType(Me.Splitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter.ResumeLayout(False)
        Me.CanvasItemContext.ResumeLayout(False)
        Me.LocationListContext.ResumeLayout(False)
        CType(Me.ZoomAllStatusBarButton, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents Splitter As System.Windows.Forms.SplitContainer
    Friend WithEvents LocationList As ACCTivate.ListViewAcct
    Friend WithEvents LocationHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainToolStrip As ACCTivate.ToolStripAcct
    Friend WithEvents PointerButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ArrowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents BoundaryButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZoomRectangleButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TwoWayArrowButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CanvasItemContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OneWayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoWayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisconnectMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineUpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LocationListContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SortLocationsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LengthMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboveLengthSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WorkPanelToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RotateCounterclockwiseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoordinatesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlaceLocationsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents UndoButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedoButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AfterSaveSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DPIPanel As System.Windows.Forms.Panel
    Friend WithEvents DebugButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ClipboardDropDownButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowPointsOnPathButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SortPathButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyXmlButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteLayoutButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HeatMapButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateLocationsButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZoomBar As ACCTivate.CustomTrackBarNoFocus
    Friend WithEvents WorkPanel As ACCTivate.WarehouseLayoutPanel
    Friend WithEvents ZoomAllStatusBarButton As System.Windows.Forms.PictureBox
    Friend WithEvents WHScale As ACCTivate.WarehouseLayoutScale
    Friend WithEvents MinusLabel As System.Windows.Forms.Label
    Friend WithEvents PlusLabel As System.Windows.Forms.Label
End Class
End Namespace
