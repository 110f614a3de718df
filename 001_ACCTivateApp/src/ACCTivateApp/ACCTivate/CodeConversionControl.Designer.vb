Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodeConversionControl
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
        Grid = New OurGrid
        View = New OurAdvBandedGridView
        Band = New DevExpress.XtraGrid.Views.BandedGrid.GridBand
        AcctivateIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
        WebIDColumn = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
        AcctivateIDLookupEdit = New RepositoryItemOurGridLookUpEdit
        AcctivateIDLookUpEditView = New DevExpress.XtraGrid.Views.Grid.GridView
        DescriptionColumn = New DevExpress.XtraGrid.Columns.GridColumn
        WebIDLookupEdit = New RepositoryItemOurGridLookUpEdit
        WebIDLookUpEditView = New DevExpress.XtraGrid.Views.Grid.GridView
        WebDescriptionColumn = New DevExpress.XtraGrid.Columns.GridColumn
        CType(Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(View, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(AcctivateIDLookupEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(AcctivateIDLookUpEditView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(WebIDLookupEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(WebIDLookUpEditView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Grid.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Grid.Location = New System.Drawing.Point(0, 0)
        Grid.MainView = View
        Grid.Name = "Grid"
        Grid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {AcctivateIDLookupEdit, WebIDLookupEdit})
        Grid.Size = New System.Drawing.Size(373, 218)
        Grid.TabIndex = 0
        Grid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {View})
        '
        'View
        '
        View.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Band})
        View.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {AcctivateIDColumn, WebIDColumn})
        View.DetailHeight = 404
        View.GridControl = Grid
        View.Name = "View"
        '
        'Band
        '
        Band.Columns.Add(AcctivateIDColumn)
        Band.Columns.Add(WebIDColumn)
        Band.MinWidth = 12
        Band.Name = "Band"
        Band.VisibleIndex = 0
        Band.Width = 174
        '
        'AcctivateIDColumn
        '
        AcctivateIDColumn.Caption = "Acctivate ID"
        AcctivateIDColumn.FieldName = "FullAcctivateID"
        AcctivateIDColumn.MinWidth = 23
        AcctivateIDColumn.Name = "AcctivateIDColumn"
        AcctivateIDColumn.UnboundType = DevExpress.Data.UnboundColumnType.String
        AcctivateIDColumn.Visible = True
        AcctivateIDColumn.Width = 87
        '
        'WebIDColumn
        '
        WebIDColumn.Caption = "Web ID"
        WebIDColumn.FieldName = "FullWebID"
        WebIDColumn.MinWidth = 23
        WebIDColumn.Name = "WebIDColumn"
        WebIDColumn.UnboundType = DevExpress.Data.UnboundColumnType.String
        WebIDColumn.Visible = True
        WebIDColumn.Width = 87
        '
        'AcctivateIDLookupEdit
        '
        Me.AcctivateIDLookupEdit.AutoHeight = False
        Me.AcctivateIDLookupEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AcctivateIDLookupEdit.DisplayMember = "Description"
        Me.AcctivateIDLookupEdit.Name = "AcctivateIDLookupEdit"
        Me.AcctivateIDLookupEdit.NullText = ""
        Me.AcctivateIDLookupEdit.PopupView = Me.AcctivateIDLookUpEditView
        Me.AcctivateIDLookupEdit.ValueMember = "FullAcctivateID"
        '
        'AcctivateIDLookUpEditView
        '
        Me.AcctivateIDLookUpEditView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.DescriptionColumn})
        Me.AcctivateIDLookUpEditView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.AcctivateIDLookUpEditView.Name = "AcctivateIDLookUpEditView"
        Me.AcctivateIDLookUpEditView.OptionsBehavior.AutoPopulateColumns = False
        Me.AcctivateIDLookUpEditView.OptionsCustomization.AllowColumnMoving = False
        Me.AcctivateIDLookUpEditView.OptionsCustomization.AllowColumnResizing = False
        Me.AcctivateIDLookUpEditView.OptionsCustomization.AllowFilter = False
        Me.AcctivateIDLookUpEditView.OptionsCustomization.AllowGroup = False
        Me.AcctivateIDLookUpEditView.OptionsFind.AllowFindPanel = False
        Me.AcctivateIDLookUpEditView.OptionsMenu.EnableColumnMenu = False
        Me.AcctivateIDLookUpEditView.OptionsMenu.ShowAutoFilterRowItem = False
        Me.AcctivateIDLookUpEditView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AcctivateIDLookUpEditView.OptionsView.ShowColumnHeaders = False
        Me.AcctivateIDLookUpEditView.OptionsView.ShowGroupPanel = False
        Me.AcctivateIDLookUpEditView.OptionsView.ShowIndicator = False
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.Caption = "Description"
        Me.DescriptionColumn.FieldName = "Description"
        Me.DescriptionColumn.Name = "DescriptionColumn"
        Me.DescriptionColumn.Visible = True
        Me.DescriptionColumn.VisibleIndex = 0
        '
        'WebIDLookupEdit
        '
        Me.WebIDLookupEdit.AutoHeight = False
        Me.WebIDLookupEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.WebIDLookupEdit.DisplayMember = "Description"
        Me.WebIDLookupEdit.Name = "WebIDLookupEdit"
        Me.WebIDLookupEdit.NullText = ""
        Me.WebIDLookupEdit.PopupView = Me.WebIDLookUpEditView
        Me.WebIDLookupEdit.ValueMember = "FullWebID"
        '
        'WebIDLookUpEditView
        '
        Me.WebIDLookUpEditView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.WebDescriptionColumn})
        Me.WebIDLookUpEditView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.WebIDLookUpEditView.Name = "WebIDLookUpEditView"
        Me.WebIDLookUpEditView.OptionsFind.AllowFindPanel = False
        Me.WebIDLookUpEditView.OptionsMenu.EnableColumnMenu = False
        Me.WebIDLookUpEditView.OptionsMenu.ShowAutoFilterRowItem = False
        Me.WebIDLookUpEditView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.WebIDLookUpEditView.OptionsView.ShowColumnHeaders = False
        Me.WebIDLookUpEditView.OptionsView.ShowGroupPanel = False
        Me.WebIDLookUpEditView.OptionsView.ShowIndicator = False
        '
        'WebDescriptionColumn
        '
        Me.WebDescriptionColumn.Caption = "Description"
        Me.WebDescriptionColumn.FieldName = "Description"
        Me.WebDescriptionColumn.Name = "WebDescriptionColumn"
        Me.WebDescriptionColumn.Visible = True
        Me.WebDescriptionColumn.VisibleIndex = 0
        '
        'CodeConversionControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Grid)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CodeConversionControl"
        Me.Size = New System.Drawing.Size(373, 218)
        CType(Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(View, System.ComponentModel.ISupportInitialize).EndInit()
        CType(AcctivateIDLookupEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(AcctivateIDLookUpEditView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(WebIDLookupEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(WebIDLookUpEditView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As OurGrid
    Friend WithEvents AcctivateIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents WebIDColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents Band As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents View As OurAdvBandedGridView
    Friend WithEvents AcctivateIDLookupEdit As RepositoryItemOurGridLookUpEdit
    Friend WithEvents AcctivateIDLookUpEditView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents DescriptionColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents WebIDLookupEdit As RepositoryItemOurGridLookUpEdit
    Friend WithEvents WebIDLookUpEditView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents WebDescriptionColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
