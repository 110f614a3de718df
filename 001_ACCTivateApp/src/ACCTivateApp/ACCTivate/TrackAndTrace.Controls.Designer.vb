Namespace ACCTivateApp.ACCTivate
Partial Public Class TrackAndTrace
    Inherits UserControlAcct

    Friend WithEvents lblTrace As System.Windows.Forms.Label
    Friend WithEvents TrackTraceNumber As TextBoxAcct
    Friend WithEvents TraceLookup As ButtonAcct
    Friend WithEvents Document As TextBoxAcct
    Friend WithEvents Reference As TextBoxAcct
    Friend WithEvents Tabs As TabControlAcct
    Friend WithEvents ReportPage As TabPageAcct
    Friend WithEvents NotesPage As TabPageAcct
    Friend WithEvents EmailsPage As TabPageAcct
    Friend WithEvents Emails As EmailGrid
    Friend WithEvents ParameterBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents EndDate As DateTimePickerAcct
    Friend WithEvents StartDate As DateTimePickerAcct
    Friend WithEvents TrackTraceCombo As ComboBoxAcct
    Friend WithEvents WarehouseCombo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LotLookup As ButtonAcct
    Friend WithEvents LotNumber As TextBoxAcct
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProductLookup As ButtonAcct
    Friend WithEvents ProductID As TextBoxAcct
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Note As TextBoxAcct
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AttachmentInfo As AttachmentsControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Graph As TrackTraceGraph
    Friend WithEvents OpenLotNumberItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NodeMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents OpenProductItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FindInGridItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TraceItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ParameterPanel As PanelEx
    Friend WithEvents ParameterInnerPanel As PanelEx
    Friend WithEvents DPIPanel As System.Windows.Forms.Panel
    Friend WithEvents ParameterSplitContainer As SplitContainerEx
    Friend WithEvents GraphSplitContainer As SplitContainerEx
    Friend WithEvents ReferencesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NoteBox As System.Windows.Forms.GroupBox
    Friend WithEvents PrintTraceGridItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportTraceGridItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TraceGridMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents ToolStrip As ToolStripAcct
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents vbStripSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton

End Class
End Namespace
