Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailGrid
    Inherits UserControlAcct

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailGrid))
        Me.EmailGridControl = New DevExpress.XtraGrid.GridControl()
        Me.EmailView = New DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView()
        Me.gridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.CheckboxColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.PriorityColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AttachmentColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.SubjectColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.UserColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.SentColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.FromColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.ToColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.SplitContainer = New ACCTivateApp.ACCTivate.SplitContainerEx()
        Me.AlertGridControl = New DevExpress.XtraGrid.GridControl()
        Me.AlertView = New DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.AlertCompleted = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertHasAttachment = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertSummary = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertDocumentType = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertID = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertDescription = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertAssignedTo = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.AlertReminderDate = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteGridControl = New DevExpress.XtraGrid.GridControl()
        Me.NoteView = New DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView()
        Me.NoteGridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.NoteCompletedColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteHasAttachmentColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteAddedByColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteAddedDateColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteFollowupByColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.NoteFollowupDateColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.EmailPreview = New ACCTivateApp.ACCTivate.EmailControl()
        Me.NotePreview = New ACCTivateApp.ACCTivate.NoteControl()
        Me.GridMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FindMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendToExcelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolbarPanel = New System.Windows.Forms.Panel()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ButtonToolstrip = New ACCTivateApp.ACCTivate.ToolStripAcct()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.EditButton = New System.Windows.Forms.ToolStripButton()
        Me.NotesLabel = New System.Windows.Forms.Label()
        CType(Me.EmailGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.AlertGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AlertView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoteGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoteView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridMenu.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.ButtonToolstrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'EmailGridControl
        '
        Me.EmailGridControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.EmailGridControl.Location = New System.Drawing.Point(0, 0)
        Me.EmailGridControl.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.EmailGridControl.MainView = Me.EmailView
        Me.EmailGridControl.Name = "EmailGridControl"
        Me.EmailGridControl.Size = New System.Drawing.Size(367, 97)
        Me.EmailGridControl.TabIndex = 1
        Me.EmailGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.EmailView})
        '
        'EmailView
        '
        Me.EmailView.Appearance.EvenRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EmailView.Appearance.EvenRow.Options.UseBackColor = True
        Me.EmailView.Appearance.Row.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailView.Appearance.Row.Options.UseFont = True
        Me.EmailView.Appearance.RowSeparator.BackColor = System.Drawing.SystemColors.ControlDark
        Me.EmailView.Appearance.RowSeparator.Options.UseBackColor = True
        Me.EmailView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.gridBand1})
        Me.EmailView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.CheckboxColumn, Me.PriorityColumn, Me.AttachmentColumn, Me.SubjectColumn, Me.UserColumn, Me.SentColumn, Me.FromColumn, Me.ToColumn})
        Me.EmailView.CustomizationFormBounds = New System.Drawing.Rectangle(304, 178, 224, 228)
        Me.EmailView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.EmailView.GridControl = Me.EmailGridControl
        Me.EmailView.Name = "EmailView"
        Me.EmailView.OptionsBehavior.AutoPopulateColumns = False
        Me.EmailView.OptionsCustomization.AllowColumnMoving = False
        Me.EmailView.OptionsCustomization.AllowFilter = False
        Me.EmailView.OptionsCustomization.AllowQuickHideColumns = False
        Me.EmailView.OptionsMenu.EnableColumnMenu = False
        Me.EmailView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.EmailView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.EmailView.OptionsView.ColumnAutoWidth = True
        Me.EmailView.OptionsView.ShowBands = False
        Me.EmailView.OptionsView.ShowGroupPanel = False
        Me.EmailView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.EmailView.OptionsView.ShowIndicator = False
        Me.EmailView.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.EmailView.RowSeparatorHeight = 1
        Me.EmailView.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        '
        'gridBand1
        '
        Me.gridBand1.Caption = "gridBand1"
        Me.gridBand1.Columns.Add(Me.CheckboxColumn)
        Me.gridBand1.Columns.Add(Me.PriorityColumn)
        Me.gridBand1.Columns.Add(Me.AttachmentColumn)
        Me.gridBand1.Columns.Add(Me.SubjectColumn)
        Me.gridBand1.Columns.Add(Me.UserColumn)
        Me.gridBand1.Columns.Add(Me.SentColumn)
        Me.gridBand1.Columns.Add(Me.FromColumn)
        Me.gridBand1.Columns.Add(Me.ToColumn)
        Me.gridBand1.Name = "gridBand1"
        Me.gridBand1.OptionsBand.FixedWidth = True
        Me.gridBand1.VisibleIndex = 0
        Me.gridBand1.Width = 355
        '
        'CheckboxColumn
        '
        Me.CheckboxColumn.Caption = " "
        Me.CheckboxColumn.FieldName = "Completed"
        Me.CheckboxColumn.MinWidth = 18
        Me.CheckboxColumn.Name = "CheckboxColumn"
        Me.CheckboxColumn.OptionsColumn.AllowEdit = False
        Me.CheckboxColumn.OptionsColumn.AllowSize = False
        Me.CheckboxColumn.OptionsColumn.FixedWidth = True
        Me.CheckboxColumn.Visible = True
        Me.CheckboxColumn.Width = 18
        '
        'PriorityColumn
        '
        Me.PriorityColumn.Caption = " "
        Me.PriorityColumn.FieldName = "Priority"
        Me.PriorityColumn.Name = "PriorityColumn"
        Me.PriorityColumn.OptionsColumn.AllowEdit = False
        Me.PriorityColumn.OptionsColumn.AllowFocus = False
        Me.PriorityColumn.OptionsColumn.AllowSize = False
        Me.PriorityColumn.OptionsColumn.FixedWidth = True
        Me.PriorityColumn.Visible = True
        Me.PriorityColumn.Width = 20
        '
        'AttachmentColumn
        '
        Me.AttachmentColumn.Caption = " "
        Me.AttachmentColumn.FieldName = "HasAttachment"
        Me.AttachmentColumn.Name = "AttachmentColumn"
        Me.AttachmentColumn.OptionsColumn.AllowEdit = False
        Me.AttachmentColumn.OptionsColumn.AllowFocus = False
        Me.AttachmentColumn.OptionsColumn.AllowSize = False
        Me.AttachmentColumn.OptionsColumn.FixedWidth = True
        Me.AttachmentColumn.Visible = True
        Me.AttachmentColumn.Width = 20
        '
        'SubjectColumn
        '
        Me.SubjectColumn.Caption = "Subject"
        Me.SubjectColumn.FieldName = "EmailSubject"
        Me.SubjectColumn.Name = "SubjectColumn"
        Me.SubjectColumn.OptionsColumn.AllowEdit = False
        Me.SubjectColumn.OptionsColumn.AllowFocus = False
        Me.SubjectColumn.Visible = True
        Me.SubjectColumn.Width = 288
        '
        'UserColumn
        '
        Me.UserColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.UserColumn.AppearanceCell.Options.UseForeColor = True
        Me.UserColumn.Caption = "User"
        Me.UserColumn.FieldName = "AddedBy"
        Me.UserColumn.Name = "UserColumn"
        Me.UserColumn.OptionsColumn.AllowEdit = False
        Me.UserColumn.OptionsColumn.AllowFocus = False
        Me.UserColumn.OptionsColumn.AllowSize = False
        Me.UserColumn.OptionsColumn.FixedWidth = True
        Me.UserColumn.RowIndex = 1
        Me.UserColumn.Visible = True
        Me.UserColumn.Width = 58
        '
        'SentColumn
        '
        Me.SentColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.SentColumn.AppearanceCell.Options.UseForeColor = True
        Me.SentColumn.Caption = "Sent"
        Me.SentColumn.FieldName = "DateCompleted"
        Me.SentColumn.Name = "SentColumn"
        Me.SentColumn.OptionsColumn.AllowEdit = False
        Me.SentColumn.OptionsColumn.AllowFocus = False
        Me.SentColumn.OptionsColumn.AllowSize = False
        Me.SentColumn.OptionsColumn.FixedWidth = True
        Me.SentColumn.RowIndex = 1
        Me.SentColumn.Visible = True
        Me.SentColumn.Width = 70
        '
        'FromColumn
        '
        Me.FromColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.FromColumn.AppearanceCell.Options.UseForeColor = True
        Me.FromColumn.Caption = "From"
        Me.FromColumn.FieldName = "EmailFrom"
        Me.FromColumn.Name = "FromColumn"
        Me.FromColumn.OptionsColumn.AllowEdit = False
        Me.FromColumn.OptionsColumn.AllowFocus = False
        Me.FromColumn.RowIndex = 1
        Me.FromColumn.Visible = True
        Me.FromColumn.Width = 106
        '
        'ToColumn
        '
        Me.ToColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.ToColumn.AppearanceCell.Options.UseForeColor = True
        Me.ToColumn.Caption = "To"
        Me.ToColumn.FieldName = "EmailTo"
        Me.ToColumn.Name = "ToColumn"
        Me.ToColumn.OptionsColumn.AllowEdit = False
        Me.ToColumn.OptionsColumn.AllowFocus = False
        Me.ToColumn.OptionsColumn.AllowSize = False
        Me.ToColumn.RowIndex = 1
        Me.ToColumn.Visible = True
        Me.ToColumn.Width = 121
        '
        'SplitContainer
        '
        Me.SplitContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.AlertGridControl)
        Me.SplitContainer.Panel1.Controls.Add(Me.NoteGridControl)
        Me.SplitContainer.Panel1.Controls.Add(Me.EmailGridControl)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.EmailPreview)
        Me.SplitContainer.Panel2.Controls.Add(Me.NotePreview)
        Me.SplitContainer.Size = New System.Drawing.Size(640, 295)
        Me.SplitContainer.SplitterDistance = 367
        Me.SplitContainer.TabIndex = 0
        '
        'AlertGridControl
        '
        Me.AlertGridControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.AlertGridControl.Location = New System.Drawing.Point(0, 203)
        Me.AlertGridControl.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.AlertGridControl.MainView = Me.AlertView
        Me.AlertGridControl.Name = "AlertGridControl"
        Me.AlertGridControl.Size = New System.Drawing.Size(367, 92)
        Me.AlertGridControl.TabIndex = 3
        Me.AlertGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AlertView})
        Me.AlertGridControl.Visible = False
        '
        'AlertView
        '
        Me.AlertView.Appearance.EvenRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AlertView.Appearance.EvenRow.Options.UseBackColor = True
        Me.AlertView.Appearance.Row.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlertView.Appearance.Row.Options.UseFont = True
        Me.AlertView.Appearance.RowSeparator.BackColor = System.Drawing.SystemColors.ControlDark
        Me.AlertView.Appearance.RowSeparator.Options.UseBackColor = True
        Me.AlertView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand2})
        Me.AlertView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.AlertCompleted, Me.AlertHasAttachment, Me.AlertSummary, Me.AlertReminderDate, Me.AlertAssignedTo, Me.AlertDocumentType, Me.AlertID, Me.AlertDescription})
        Me.AlertView.CustomizationFormBounds = New System.Drawing.Rectangle(304, 178, 224, 228)
        Me.AlertView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.AlertView.GridControl = Me.AlertGridControl
        Me.AlertView.Name = "AlertView"
        Me.AlertView.OptionsBehavior.AutoPopulateColumns = False
        Me.AlertView.OptionsCustomization.AllowColumnMoving = False
        Me.AlertView.OptionsCustomization.AllowFilter = False
        Me.AlertView.OptionsCustomization.AllowQuickHideColumns = False
        Me.AlertView.OptionsHint.ShowCellHints = False
        Me.AlertView.OptionsMenu.EnableColumnMenu = False
        Me.AlertView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AlertView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.AlertView.OptionsView.ColumnAutoWidth = True
        Me.AlertView.OptionsView.ShowBands = False
        Me.AlertView.OptionsView.ShowGroupPanel = False
        Me.AlertView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.AlertView.OptionsView.ShowIndicator = False
        Me.AlertView.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.AlertView.RowSeparatorHeight = 1
        Me.AlertView.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "Summary"
        Me.GridBand2.Columns.Add(Me.AlertCompleted)
        Me.GridBand2.Columns.Add(Me.AlertHasAttachment)
        Me.GridBand2.Columns.Add(Me.AlertSummary)
        Me.GridBand2.Columns.Add(Me.AlertDocumentType)
        Me.GridBand2.Columns.Add(Me.AlertID)
        Me.GridBand2.Columns.Add(Me.AlertDescription)
        Me.GridBand2.Columns.Add(Me.AlertAssignedTo)
        Me.GridBand2.Columns.Add(Me.AlertReminderDate)
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 0
        Me.GridBand2.Width = 695
        '
        'AlertCompleted
        '
        Me.AlertCompleted.Caption = " "
        Me.AlertCompleted.FieldName = "Completed"
        Me.AlertCompleted.Name = "AlertCompleted"
        Me.AlertCompleted.OptionsColumn.AllowSize = False
        Me.AlertCompleted.OptionsColumn.FixedWidth = True
        Me.AlertCompleted.Visible = True
        Me.AlertCompleted.Width = 20
        '
        'AlertHasAttachment
        '
        Me.AlertHasAttachment.Caption = " "
        Me.AlertHasAttachment.FieldName = "HasAttachment"
        Me.AlertHasAttachment.Name = "AlertHasAttachment"
        Me.AlertHasAttachment.OptionsColumn.AllowEdit = False
        Me.AlertHasAttachment.OptionsColumn.AllowFocus = False
        Me.AlertHasAttachment.OptionsColumn.AllowSize = False
        Me.AlertHasAttachment.OptionsColumn.FixedWidth = True
        Me.AlertHasAttachment.Visible = True
        Me.AlertHasAttachment.Width = 20
        '
        'AlertSummary
        '
        Me.AlertSummary.Caption = "Note"
        Me.AlertSummary.FieldName = "Summary"
        Me.AlertSummary.Name = "AlertSummary"
        Me.AlertSummary.OptionsColumn.AllowEdit = False
        Me.AlertSummary.OptionsColumn.AllowFocus = False
        Me.AlertSummary.OptionsColumn.AllowSize = False
        Me.AlertSummary.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        Me.AlertSummary.Visible = True
        Me.AlertSummary.Width = 655
        '
        'AlertDocumentType
        '
        Me.AlertDocumentType.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.AlertDocumentType.AppearanceCell.Options.UseForeColor = True
        Me.AlertDocumentType.Caption = " "
        Me.AlertDocumentType.FieldName = "NoteType"
        Me.AlertDocumentType.Name = "AlertDocumentType"
        Me.AlertDocumentType.OptionsColumn.AllowEdit = False
        Me.AlertDocumentType.OptionsColumn.AllowFocus = False
        Me.AlertDocumentType.OptionsColumn.AllowSize = False
        Me.AlertDocumentType.OptionsColumn.FixedWidth = True
        Me.AlertDocumentType.RowIndex = 1
        Me.AlertDocumentType.Visible = True
        Me.AlertDocumentType.Width = 20
        '
        'AlertID
        '
        Me.AlertID.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.AlertID.AppearanceCell.Options.UseForeColor = True
        Me.AlertID.Caption = "ID"
        Me.AlertID.FieldName = "LinkedItemID"
        Me.AlertID.Name = "AlertID"
        Me.AlertID.OptionsColumn.AllowEdit = False
        Me.AlertID.OptionsColumn.AllowFocus = False
        Me.AlertID.RowIndex = 1
        Me.AlertID.Visible = True
        Me.AlertID.Width = 157
        '
        'AlertDescription
        '
        Me.AlertDescription.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.AlertDescription.AppearanceCell.Options.UseForeColor = True
        Me.AlertDescription.Caption = "Description"
        Me.AlertDescription.FieldName = "LinkedItemDescription"
        Me.AlertDescription.Name = "AlertDescription"
        Me.AlertDescription.OptionsColumn.AllowEdit = False
        Me.AlertDescription.OptionsColumn.AllowFocus = False
        Me.AlertDescription.RowIndex = 1
        Me.AlertDescription.Visible = True
        Me.AlertDescription.Width = 404
        '
        'AlertAssignedTo
        '
        Me.AlertAssignedTo.Caption = "For"
        Me.AlertAssignedTo.FieldName = "AssignedTo"
        Me.AlertAssignedTo.Name = "AlertAssignedTo"
        Me.AlertAssignedTo.OptionsColumn.AllowEdit = False
        Me.AlertAssignedTo.OptionsColumn.AllowFocus = False
        Me.AlertAssignedTo.OptionsColumn.AllowSize = False
        Me.AlertAssignedTo.OptionsColumn.FixedWidth = True
        Me.AlertAssignedTo.RowIndex = 1
        Me.AlertAssignedTo.Visible = True
        Me.AlertAssignedTo.Width = 44
        '
        'AlertReminderDate
        '
        Me.AlertReminderDate.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.AlertReminderDate.AppearanceCell.Options.UseForeColor = True
        Me.AlertReminderDate.Caption = "Due"
        Me.AlertReminderDate.FieldName = "ReminderDate"
        Me.AlertReminderDate.Name = "AlertReminderDate"
        Me.AlertReminderDate.OptionsColumn.AllowEdit = False
        Me.AlertReminderDate.OptionsColumn.AllowFocus = False
        Me.AlertReminderDate.OptionsColumn.AllowSize = False
        Me.AlertReminderDate.OptionsColumn.FixedWidth = True
        Me.AlertReminderDate.RowIndex = 1
        Me.AlertReminderDate.Visible = True
        Me.AlertReminderDate.Width = 70
        '
        'NoteGridControl
        '
        Me.NoteGridControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.NoteGridControl.Location = New System.Drawing.Point(0, 128)
        Me.NoteGridControl.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.NoteGridControl.MainView = Me.NoteView
        Me.NoteGridControl.Name = "NoteGridControl"
        Me.NoteGridControl.Size = New System.Drawing.Size(367, 105)
        Me.NoteGridControl.TabIndex = 2
        Me.NoteGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.NoteView})
        '
        'NoteView
        '
        Me.NoteView.Appearance.EvenRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NoteView.Appearance.EvenRow.Options.UseBackColor = True
        Me.NoteView.Appearance.Row.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteView.Appearance.Row.Options.UseFont = True
        Me.NoteView.Appearance.RowSeparator.BackColor = System.Drawing.SystemColors.ControlDark
        Me.NoteView.Appearance.RowSeparator.Options.UseBackColor = True
        Me.NoteView.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.NoteGridBand2})
        Me.NoteView.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.NoteCompletedColumn, Me.NoteHasAttachmentColumn, Me.NoteColumn, Me.NoteAddedByColumn, Me.NoteAddedDateColumn, Me.NoteFollowupByColumn, Me.NoteFollowupDateColumn})
        Me.NoteView.CustomizationFormBounds = New System.Drawing.Rectangle(304, 178, 224, 228)
        Me.NoteView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.NoteView.GridControl = Me.NoteGridControl
        Me.NoteView.Name = "NoteView"
        Me.NoteView.OptionsBehavior.AutoPopulateColumns = False
        Me.NoteView.OptionsCustomization.AllowColumnMoving = False
        Me.NoteView.OptionsCustomization.AllowFilter = False
        Me.NoteView.OptionsCustomization.AllowQuickHideColumns = False
        Me.NoteView.OptionsHint.ShowCellHints = False
        Me.NoteView.OptionsMenu.EnableColumnMenu = False
        Me.NoteView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.NoteView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.NoteView.OptionsView.ColumnAutoWidth = True
        Me.NoteView.OptionsView.ShowBands = False
        Me.NoteView.OptionsView.ShowGroupPanel = False
        Me.NoteView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.NoteView.OptionsView.ShowIndicator = False
        Me.NoteView.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.NoteView.RowSeparatorHeight = 1
        Me.NoteView.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        '
        'NoteGridBand2
        '
        Me.NoteGridBand2.Caption = "Summary"
        Me.NoteGridBand2.Columns.Add(Me.NoteCompletedColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteHasAttachmentColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteAddedByColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteAddedDateColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteFollowupByColumn)
        Me.NoteGridBand2.Columns.Add(Me.NoteFollowupDateColumn)
        Me.NoteGridBand2.Name = "NoteGridBand2"
        Me.NoteGridBand2.VisibleIndex = 0
        Me.NoteGridBand2.Width = 348
        '
        'NoteCompletedColumn
        '
        Me.NoteCompletedColumn.Caption = " "
        Me.NoteCompletedColumn.FieldName = "Completed"
        Me.NoteCompletedColumn.MinWidth = 18
        Me.NoteCompletedColumn.Name = "NoteCompletedColumn"
        Me.NoteCompletedColumn.OptionsColumn.AllowSize = False
        Me.NoteCompletedColumn.OptionsColumn.FixedWidth = True
        Me.NoteCompletedColumn.Visible = True
        Me.NoteCompletedColumn.Width = 18
        '
        'NoteHasAttachmentColumn
        '
        Me.NoteHasAttachmentColumn.Caption = " "
        Me.NoteHasAttachmentColumn.FieldName = "HasAttachment"
        Me.NoteHasAttachmentColumn.Name = "NoteHasAttachmentColumn"
        Me.NoteHasAttachmentColumn.OptionsColumn.AllowEdit = False
        Me.NoteHasAttachmentColumn.OptionsColumn.AllowFocus = False
        Me.NoteHasAttachmentColumn.OptionsColumn.AllowSize = False
        Me.NoteHasAttachmentColumn.OptionsColumn.FixedWidth = True
        Me.NoteHasAttachmentColumn.Visible = True
        Me.NoteHasAttachmentColumn.Width = 20
        '
        'NoteColumn
        '
        Me.NoteColumn.Caption = "Note"
        Me.NoteColumn.FieldName = "Summary"
        Me.NoteColumn.Name = "NoteColumn"
        Me.NoteColumn.OptionsColumn.AllowEdit = False
        Me.NoteColumn.OptionsColumn.AllowFocus = False
        Me.NoteColumn.OptionsColumn.AllowSize = False
        Me.NoteColumn.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        Me.NoteColumn.Visible = True
        Me.NoteColumn.Width = 310
        '
        'NoteAddedByColumn
        '
        Me.NoteAddedByColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.NoteAddedByColumn.AppearanceCell.Options.UseForeColor = True
        Me.NoteAddedByColumn.Caption = "Added by"
        Me.NoteAddedByColumn.FieldName = "AddedBy"
        Me.NoteAddedByColumn.Name = "NoteAddedByColumn"
        Me.NoteAddedByColumn.OptionsColumn.AllowEdit = False
        Me.NoteAddedByColumn.OptionsColumn.AllowFocus = False
        Me.NoteAddedByColumn.OptionsColumn.AllowSize = False
        Me.NoteAddedByColumn.RowIndex = 1
        Me.NoteAddedByColumn.Visible = True
        Me.NoteAddedByColumn.Width = 104
        '
        'NoteAddedDateColumn
        '
        Me.NoteAddedDateColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.NoteAddedDateColumn.AppearanceCell.Options.UseForeColor = True
        Me.NoteAddedDateColumn.Caption = "Date"
        Me.NoteAddedDateColumn.FieldName = "DateAdded"
        Me.NoteAddedDateColumn.Name = "NoteAddedDateColumn"
        Me.NoteAddedDateColumn.OptionsColumn.AllowEdit = False
        Me.NoteAddedDateColumn.OptionsColumn.AllowFocus = False
        Me.NoteAddedDateColumn.OptionsColumn.AllowSize = False
        Me.NoteAddedDateColumn.OptionsColumn.FixedWidth = True
        Me.NoteAddedDateColumn.RowIndex = 1
        Me.NoteAddedDateColumn.Visible = True
        Me.NoteAddedDateColumn.Width = 70
        '
        'NoteFollowupByColumn
        '
        Me.NoteFollowupByColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.NoteFollowupByColumn.AppearanceCell.Options.UseForeColor = True
        Me.NoteFollowupByColumn.Caption = "Followup by"
        Me.NoteFollowupByColumn.FieldName = "AssignedTo"
        Me.NoteFollowupByColumn.Name = "NoteFollowupByColumn"
        Me.NoteFollowupByColumn.OptionsColumn.AllowEdit = False
        Me.NoteFollowupByColumn.OptionsColumn.AllowFocus = False
        Me.NoteFollowupByColumn.OptionsColumn.AllowSize = False
        Me.NoteFollowupByColumn.RowIndex = 1
        Me.NoteFollowupByColumn.Visible = True
        Me.NoteFollowupByColumn.Width = 104
        '
        'NoteFollowupDateColumn
        '
        Me.NoteFollowupDateColumn.AppearanceCell.ForeColor = System.Drawing.Color.Gray
        Me.NoteFollowupDateColumn.AppearanceCell.Options.UseForeColor = True
        Me.NoteFollowupDateColumn.Caption = "Date"
        Me.NoteFollowupDateColumn.FieldName = "ReminderDate"
        Me.NoteFollowupDateColumn.Name = "NoteFollowupDateColumn"
        Me.NoteFollowupDateColumn.OptionsColumn.AllowEdit = False
        Me.NoteFollowupDateColumn.OptionsColumn.AllowFocus = False
        Me.NoteFollowupDateColumn.OptionsColumn.AllowSize = False
        Me.NoteFollowupDateColumn.OptionsColumn.FixedWidth = True
        Me.NoteFollowupDateColumn.RowIndex = 1
        Me.NoteFollowupDateColumn.Visible = True
        Me.NoteFollowupDateColumn.Width = 70
        '
        'EmailPreview
        '
        Me.EmailPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.EmailPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.EmailPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EmailPreview.DrawBorder = True
        Me.EmailPreview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailPreview.Location = New System.Drawing.Point(0, 0)
        Me.EmailPreview.Margin = New System.Windows.Forms.Padding(0)
        Me.EmailPreview.Name = "EmailPreview"
        Me.EmailPreview.Size = New System.Drawing.Size(269, 133)
        Me.EmailPreview.TabIndex = 0
        Me.EmailPreview.User = Nothing
        Me.EmailPreview.Visible = False
        '
        'NotePreview
        '
        Me.NotePreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.NotePreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.NotePreview.DrawBorder = True
        Me.NotePreview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotePreview.Location = New System.Drawing.Point(0, 164)
        Me.NotePreview.Margin = New System.Windows.Forms.Padding(0)
        Me.NotePreview.Name = "NotePreview"
        Me.NotePreview.Size = New System.Drawing.Size(269, 131)
        Me.NotePreview.TabIndex = 1
        Me.NotePreview.Visible = False
        '
        'GridMenu
        '
        Me.GridMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FindMenuItem, Me.SendToExcelMenuItem})
        Me.GridMenu.Name = "GridMenu"
        Me.GridMenu.Size = New System.Drawing.Size(155, 48)
        '
        'FindMenuItem
        '
        Me.FindMenuItem.Name = "FindMenuItem"
        Me.FindMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.FindMenuItem.Text = "Find"
        '
        'SendToExcelMenuItem
        '
        Me.SendToExcelMenuItem.Name = "SendToExcelMenuItem"
        Me.SendToExcelMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SendToExcelMenuItem.Text = "Send To Excel..."
        '
        'PopupTimer
        '
        Me.PopupTimer.Interval = 10
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolbarPanel.Controls.Add(Me.ButtonPanel)
        Me.ToolbarPanel.Controls.Add(Me.NotesLabel)
        Me.ToolbarPanel.Location = New System.Drawing.Point(0, 0)
        Me.ToolbarPanel.Name = "ToolbarPanel"
        Me.ToolbarPanel.Size = New System.Drawing.Size(640, 25)
        Me.ToolbarPanel.TabIndex = 1
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ButtonToolstrip)
        Me.ButtonPanel.Location = New System.Drawing.Point(50, 0)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(217, 25)
        Me.ButtonPanel.TabIndex = 4
        '
        'ButtonToolstrip
        '
        Me.ButtonToolstrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ButtonToolstrip.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonToolstrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ButtonToolstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.DeleteButton, Me.EditButton})
        Me.ButtonToolstrip.Location = New System.Drawing.Point(0, 0)
        Me.ButtonToolstrip.Name = "ButtonToolstrip"
        Me.ButtonToolstrip.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.ButtonToolstrip.Size = New System.Drawing.Size(217, 25)
        Me.ButtonToolstrip.TabIndex = 1
        Me.ButtonToolstrip.Text = "Edit"
        '
        'NewButton
        '
        Me.NewButton.Image = CType(resources.GetObject("NewButton.Image"), System.Drawing.Image)
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(50, 22)
        Me.NewButton.Text = "New"
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(60, 22)
        Me.DeleteButton.Text = "Delete"
        '
        'EditButton
        '
        Me.EditButton.Image = CType(resources.GetObject("EditButton.Image"), System.Drawing.Image)
        Me.EditButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(47, 22)
        Me.EditButton.Text = "Edit"
        '
        'NotesLabel
        '
        Me.NotesLabel.AutoSize = True
        Me.NotesLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NotesLabel.Location = New System.Drawing.Point(3, 5)
        Me.NotesLabel.Name = "NotesLabel"
        Me.NotesLabel.Size = New System.Drawing.Size(40, 15)
        Me.NotesLabel.TabIndex = 1
        Me.NotesLabel.Text = "Notes"
        '
        'EmailGrid
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.SplitContainer)
        Me.Controls.Add(Me.ToolbarPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "EmailGrid"
        Me.Size = New System.Drawing.Size(640, 320)
        CType(Me.EmailGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.AlertGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AlertView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoteGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoteView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridMenu.ResumeLayout(False)
        Me.ToolbarPanel.ResumeLayout(False)
        Me.ToolbarPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.ButtonToolstrip.ResumeLayout(False)
        Me.ButtonToolstrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EmailGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents EmailView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Friend WithEvents gridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents CheckboxColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents PriorityColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AttachmentColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SubjectColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents UserColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SentColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents FromColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents ToColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents SplitContainer As ACCTivateApp.ACCTivate.SplitContainerEx
    Friend WithEvents GridMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SendToExcelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupTimer As System.Windows.Forms.Timer
    Friend WithEvents NoteGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents NoteView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Friend WithEvents NoteCompletedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteHasAttachmentColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteAddedByColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteAddedDateColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteFollowupByColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents NoteFollowupDateColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents EmailPreview As ACCTivateApp.ACCTivate.EmailControl
    Friend WithEvents NotePreview As ACCTivateApp.ACCTivate.NoteControl
    Friend WithEvents NoteGridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents AlertGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents AlertView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Friend WithEvents GridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents AlertCompleted As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertHasAttachment As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertSummary As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertDocumentType As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertReminderDate As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertDescription As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertID As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents AlertAssignedTo As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents FindMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents NotesLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonToolstrip As ACCTivateApp.ACCTivate.ToolStripAcct
    Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EditButton As System.Windows.Forms.ToolStripButton

End Class
End Namespace
