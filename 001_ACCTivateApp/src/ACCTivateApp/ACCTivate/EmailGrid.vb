' Shows the notes or emails linked to one parent record in one of three DevExpress grids (email,
' note or alert), with a matching preview pane beside it, and turns dropped emails or text into
' new note rows. LoadGrid stores the user, link, note type and SQL pieces. UpdateGridUI then picks
' the active Grid and View from the DocType and style. SetDataSet fills m_Table and m_Attachments,
' which feed the grid and DisplayPreview. LoadGrid has to run before Resync, UpdateDatabase,
' DeleteAll or any drop, because each of these reads the user, filter and link it sets. Drops
' build rows through AddNote or AddEmail and report failures later through PopupTimer.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' A user control that holds an email grid, a note grid and an alert grid stacked in
''' SplitContainer.Panel1, and an email preview and a note preview stacked in Panel2; at most one of
''' each set is visible at a time.
''' </summary>
Public Class EmailGrid
    Inherits UserControlAcct

    ''' <summary>
    ''' The user's OpenSession(15) provides the database session for every query and write here; the
    ''' field is Nothing until LoadGrid runs.
    ''' </summary>
    Private m_User As User
    Private m_Locked As Boolean
    Private m_Table As DataTable
    Private m_Attachments As DataTable
    ''' <summary>
    ''' A view over m_Attachments sorted by GUIDLink, handed to the preview so it can find the
    ''' documents of the focused note.
    ''' </summary>
    Private m_AttachmentsByGUIDLink As DataView
    ''' <summary>
    ''' The parent record the notes belong to; when it has no value, LoadGrid filters with "1 = 0",
    ''' the New button stays disabled and DragOver refuses drops.
    ''' </summary>
    Private m_GUIDLink As Guid?
    Private m_NoteType As String
    ''' <summary>
    ''' Counts from the current drop; it is created lazily by the drop handlers and detached again
    ''' by PopupTimer_Tick, so several handler calls before one tick add to the same totals.
    ''' </summary>
    Private m_DropStatistics As DropStatistics
    ''' <summary>
    ''' Declared WithEvents, so assigning another preview in DisplayPreview moves the OpenDocument
    ''' subscription to that preview.
    ''' </summary>
    Private WithEvents Preview As IPreviewNote
    Private m_Style As String
    Private m_SQLTable As String
    Private m_SQLWhere As String
    Private m_SQLOrderBy As String
    Private m_ShowHeader As Boolean
    Private m_NewButtonEnabled As Boolean
    Private m_DeleteButtonEnabled As Boolean
    Private m_EditButtonEnabled As Boolean

    ''' <summary>
    ''' Events that pass GUIDs as String carry them as ToAdodbGuid or ToStringGuid produces them;
    ''' the others carry Guid values.
    ''' </summary>
    Public Event RowDoubleClick(ByVal GUIDNotes As String)
    Public Event OpenDocument(ByVal GUIDDocument As Guid)
    Public Event NoteChanged(ByVal GUIDNotes As Guid, ByVal GUIDLink As Guid)
    Public Event FocusedRowChanged(ByVal GUIDNotes As Guid?)
    Public Event OpenLink(ByVal LinkType As String, ByVal GUIDLink As Guid)
    Public Event NewButtonClicked(ByVal GUIDLink As String)
    Public Event DeleteButtonClicked(ByVal GUIDNotes As String, ByVal GUIDLink As String)
    Public Event EditButtonClicked(ByVal GUIDNotes As String, ByVal GUIDLink As String)

    ''' <summary>
    ''' One-letter note type codes stored in the NoteType column; "E" and "N" are also used as
    ''' DocType values, where "N" marks a plain note (see AddNote) rather than an invoice.
    ''' </summary>
    Public Const ntCustomerAccount As String = "A"
    Public Const ntCustomerCredit As String = "C"
    Public Const ntCustomerShip As String = "L"
    Public Const ntSalesOrder As String = "O"
    Public Const ntPurchaseOrder As String = "P"
    Public Const ntProduct As String = "I"
    Public Const ntActivity As String = "S"
    Public Const ntEmail As String = "E"
    Public Const ntTrace As String = "T"
    Public Const ntInvoice As String = "N"
    Public Const ntNote As String = "M"

    ''' <summary>
    ''' Grid and View are WithEvents and are reassigned in UpdateGridUI, so every "Handles Grid." or
    ''' "Handles View." handler below follows whichever grid is currently shown.
    ''' </summary>
    Private WithEvents Grid As DevExpress.XtraGrid.GridControl
    Private WithEvents View As AdvBandedGridView
    Private WithEvents NoteCompletedCheck As RepositoryItemCheckEdit
    Private WithEvents AlertCompletedCheck As RepositoryItemCheckEdit

    ''' <summary>
    ''' Totals for one drag-and-drop import, shown once as a message box after the drop has
    ''' finished.
    ''' </summary>
    Private Class DropStatistics
        Public ItemCount As Integer
        Public EmailCount As Integer
        Public ConversationCount As Integer
        Public CouldNotImportCount As Integer

        ''' <summary>
        ''' Shows nothing when every item imported. Example: 5 items with 2 failures gives "Could
        ''' not import 2 items because they are not emails in a recognized format."; 3 items with 1
        ''' failure uses the singular "an item" wording.
        ''' </summary>
        Public Sub DisplayPopup()
            If CouldNotImportCount > 0 Then
                ' A single dropped item gets its own message, with a separate one for
                ' conversations, which the drop handlers count in both ConversationCount and
                ' CouldNotImportCount.
                If ItemCount = 1 Then
                    If ConversationCount > 0 Then
                        MsgBox("Cannot import conversations.", MsgBoxStyle.Information, Common.ProductName)
                    Else
                        MsgBox("Cannot import item because it wasn't an email in a recognized format.", MsgBoxStyle.Information, Common.ProductName)
                    End If
                Else
                    MsgBox("Could not import " & If(CouldNotImportCount > 1, CStr(CouldNotImportCount) & " items because they are not emails", "an item because it was not an email") & " in a recognized format.", MsgBoxStyle.Information, Common.ProductName)
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The parameterless constructor is the one the designer uses; it never turns on DPI scaling.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' Builds the in-code editors and images, stacks the grids and previews, and selects the email
    ''' grid. Setting Locked and DocType here runs UpdateGridUI before the first LoadGrid, so View
    ''' is already set when GUIDNotes is read.
    ''' </summary>
    Public Sub New(ByVal ScaleDPI As Boolean)
        Try
            SuspendLayout()
            InitializeComponent()

            If ScaleDPI Then
                Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
                Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
                ' Scales the splitter by the current DPI over 96 using integer division; for
                ' example, a width of 4 at 120 DPI becomes 4 * 120 \ 96 = 5.
                SplitContainer.SplitterWidth = SplitContainer.SplitterWidth * Me.CurrentAutoScaleDimensions.Width \ Me.AutoScaleDimensions.Width
            End If
            ResumeLayout(False)

            ' Add images to the repository
            Dim riComboBox As New RepositoryItemImageComboBox
            EmailGridControl.RepositoryItems.Add(riComboBox)
            Dim ImageCollection As New DevExpress.Utils.ImageCollection
            ImageCollection.AddImage(CommandBarUtilities.GetImage(23005, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            riComboBox.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            riComboBox.SmallImages = ImageCollection
            ' HasAttachment comes back from SQL as 0 or 1, so only value 1 matches an item and
            ' shows image 0; rows with 0 show nothing.
            riComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Has Attachments", 1, 0))
            AttachmentColumn.ColumnEdit = riComboBox
            AttachmentColumn.ShowButtonMode = ShowButtonModeEnum.ShowOnlyInEditor

            Dim riNoteHasAttachmentsComboBox As New RepositoryItemImageComboBox
            NoteGridControl.RepositoryItems.Add(riNoteHasAttachmentsComboBox)
            Dim NoteHasAttachmentsImageCollection As New DevExpress.Utils.ImageCollection
            NoteHasAttachmentsImageCollection.AddImage(CommandBarUtilities.GetImage(23005, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            riNoteHasAttachmentsComboBox.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            riNoteHasAttachmentsComboBox.SmallImages = NoteHasAttachmentsImageCollection
            riNoteHasAttachmentsComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Has Attachments", 1, 0))
            NoteHasAttachmentColumn.ColumnEdit = riNoteHasAttachmentsComboBox
            NoteHasAttachmentColumn.ShowButtonMode = ShowButtonModeEnum.ShowOnlyInEditor

            Dim riAlertHasAttachmentsComboBox As New RepositoryItemImageComboBox
            AlertGridControl.RepositoryItems.Add(riAlertHasAttachmentsComboBox)
            Dim AlertHasAttachmentsImageCollection As New DevExpress.Utils.ImageCollection
            AlertHasAttachmentsImageCollection.AddImage(CommandBarUtilities.GetImage(23005, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            riAlertHasAttachmentsComboBox.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            riAlertHasAttachmentsComboBox.SmallImages = AlertHasAttachmentsImageCollection
            riAlertHasAttachmentsComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Has Attachments", 1, 0))
            AlertHasAttachment.ColumnEdit = riAlertHasAttachmentsComboBox
            AlertHasAttachment.ShowButtonMode = ShowButtonModeEnum.ShowOnlyInEditor

            Dim riPriorityComboBox As New RepositoryItemImageComboBox
            EmailGridControl.RepositoryItems.Add(riPriorityComboBox)
            Dim PriorityImageCollection As New DevExpress.Utils.ImageCollection
            PriorityImageCollection.AddImage(CommandBarUtilities.GetImage(23008, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            riPriorityComboBox.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            riPriorityComboBox.SmallImages = PriorityImageCollection
            ' Only priority value 2, as a Byte, shows the image; any other priority renders blank.
            riPriorityComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("High Priority", CByte(2), 0))
            PriorityColumn.ColumnEdit = riPriorityComboBox
            PriorityColumn.ShowButtonMode = ShowButtonModeEnum.ShowOnlyInEditor

            ' Each item's third argument is an index into DocTypeImageCollection, so the AddImage
            ' order above must stay in step with these items; images 5 and 6 are added but no item
            ' uses them.
            Dim riDocTypeComboBox As New RepositoryItemImageComboBox
            EmailGridControl.RepositoryItems.Add(riDocTypeComboBox)
            Dim DocTypeImageCollection As New DevExpress.Utils.ImageCollection
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntActivity), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntCustomerAccount), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntCustomerCredit), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntCustomerShip), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntInvoice), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(10007, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(10007, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntSalesOrder), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntPurchaseOrder), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntProduct), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            DocTypeImageCollection.AddImage(CommandBarUtilities.GetImage(IconFromNoteType(ntTrace), 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            riDocTypeComboBox.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            riDocTypeComboBox.SmallImages = DocTypeImageCollection
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Activity", "S", 0))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Customer Account", "A", 1))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Customer Credit", "C", 2))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Customer Location", "L", 3))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Invoice", "N", 4))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Sales Order", "O", 7))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("PO", "P", 8))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Product", "I", 9))
            riDocTypeComboBox.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Track/Trace", "T", 10))
            AlertDocumentType.ColumnEdit = riDocTypeComboBox
            AlertDocumentType.ShowButtonMode = ShowButtonModeEnum.ShowOnlyInEditor

            ' These two check editors are kept in WithEvents fields so that
            ' NoteCompletedCheck_EditValueChanged can save a checkbox change the moment it
            ' happens.
            NoteCompletedCheck = New RepositoryItemCheckEdit
            NoteGridControl.RepositoryItems.Add(NoteCompletedCheck)
            NoteCompletedColumn.ColumnEdit = NoteCompletedCheck

            AlertCompletedCheck = New RepositoryItemCheckEdit
            AlertGridControl.RepositoryItems.Add(AlertCompletedCheck)
            AlertCompleted.ColumnEdit = AlertCompletedCheck

            ' All three grids and both previews sit at the top-left of their panel at full panel
            ' size; visibility alone decides which one shows.
            EmailGridControl.Location = Point.Empty
            EmailGridControl.Size = SplitContainer.Panel1.ClientSize
            NoteGridControl.Location = Point.Empty
            NoteGridControl.Size = SplitContainer.Panel1.ClientSize
            AlertGridControl.Location = Point.Empty
            AlertGridControl.Size = SplitContainer.Panel1.ClientSize
            EmailPreview.Location = Point.Empty
            NotePreview.Location = Point.Empty
            EmailPreview.Size = SplitContainer.Panel2.ClientSize
            NotePreview.Size = SplitContainer.Panel2.ClientSize

            Locked = True
            DocType = "E"

            NewButton.Image = CommandBarUtilities.GetImage(10021, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
            DeleteButton.Image = CommandBarUtilities.GetImage(10010, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
            EditButton.Image = CommandBarUtilities.GetImage(10011, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)

            LayoutUI()

            OnCreateControl()
        Catch ex As Exception
            ' Constructor failures are logged and then rethrown, so the control is never handed
            ' back half-built.
            ErrorLog.MsgLog("EmailGrid.New", ex, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The button panel's position depends on the caption's width, which is why GridCaption calls
    ''' this too; it finishes by rerunning the resize logic so the splitter fills the space under
    ''' the header.
    ''' </summary>
    Private Sub LayoutUI()
        ToolbarPanel.Visible = m_ShowHeader
        SplitContainer.Top = If(m_ShowHeader, ToolbarPanel.Height, 0)
        ButtonPanel.Left = NotesLabel.Left + NotesLabel.Width
        EmailGrid_Resize(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Only a real change triggers a relayout.
    ''' </summary>
    Public Property ShowHeader() As Boolean
        Get
            Return m_ShowHeader
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_ShowHeader Then
                m_ShowHeader = Value
                LayoutUI()
            End If
        End Set
    End Property

    ''' <summary>
    ''' These three flags only permit a button; UpdateGridUI also requires a parent link (New) or a
    ''' focused note (Delete, Edit) before it enables one.
    ''' </summary>
    Public Property NewButtonEnabled() As Boolean
        Get
            Return m_NewButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            If m_NewButtonEnabled <> Value Then
                m_NewButtonEnabled = Value
                UpdateGridUI()
            End If
        End Set
    End Property

    Public Property DeleteButtonEnabled() As Boolean
        Get
            Return m_DeleteButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            If m_DeleteButtonEnabled <> Value Then
                m_DeleteButtonEnabled = Value
                UpdateGridUI()
            End If
        End Set
    End Property

    Public Property EditButtonEnabled() As Boolean
        Get
            Return m_EditButtonEnabled
        End Get
        Set(ByVal Value As Boolean)
            If m_EditButtonEnabled <> Value Then
                m_EditButtonEnabled = Value
                UpdateGridUI()
            End If
        End Set
    End Property

    Public Property GridCaption() As String
        Get
            Return NotesLabel.Text
        End Get
        Set(value As String)
            NotesLabel.Text = value
            LayoutUI()
        End Set
    End Property

    ''' <summary>
    ''' Applies to all three views, including the hidden ones, so switching grids keeps the lock
    ''' state.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            m_Locked = Value
            EmailView.OptionsBehavior.Editable = Not m_Locked
            NoteView.OptionsBehavior.Editable = Not m_Locked
            AlertView.OptionsBehavior.Editable = Not m_Locked
        End Set
    End Property

    Private m_DocType As String
    ''' <summary>
    ''' Setting this reloads the grid only once LoadGrid has supplied a note type and link. The
    ''' reload passes just four arguments, so any custom style, table, filter or sort order is
    ''' replaced by LoadGrid's defaults.
    ''' </summary>
    Public Property DocType() As String
        Get
            Return m_DocType
        End Get
        Set(ByVal Value As String)
            m_DocType = Value

            UpdateGridUI()

            ' In the constructor m_NoteType is still Nothing, which VB compares equal to "", so no
            ' load is attempted.
            If m_NoteType <> "" And m_GUIDLink.HasValue Then
                LoadGrid(m_User, m_NoteType, m_GUIDLink, m_DocType)
            End If
        End Set
    End Property

    Public ReadOnly Property NoteType() As String
        Get
            Return m_NoteType
        End Get
    End Property

    ''' <summary>
    ''' Maps a note type code to an image id for CommandBarUtilities.GetImage; any code not listed,
    ''' including "E" and "M", gets 10007.
    ''' </summary>
    Public Shared Function IconFromNoteType(ByVal Value As String) As Integer
        Select Case Value
            Case ntActivity
                Return 13002
            Case ntCustomerAccount
                Return 14002
            Case ntCustomerCredit
                Return 14007
            Case ntCustomerShip
                Return 14013
            Case ntInvoice
                Return 14003
            Case ntSalesOrder
                Return 17005
            Case ntPurchaseOrder
                Return 16002
            Case ntProduct
                Return 15001
            Case ntTrace
                Return 15033
            Case Else
                Return 10007
        End Select
    End Function

    Public ReadOnly Property GUIDLink() As Guid?
        Get
            Return m_GUIDLink
        End Get
    End Property

    ''' <summary>
    ''' The focused data row of the active view; it is Nothing when no row is focused, and the
    ''' properties below rely on that.
    ''' </summary>
    Public ReadOnly Property Row() As DataRow
        Get
            Return View.GetFocusedDataRow
        End Get
    End Property

    ''' <summary>
    ''' Nothing when there is no focused row; otherwise the row's GUIDNotes value after
    ''' Common.ToNullableGuid.
    ''' </summary>
    Public ReadOnly Property GUIDNotes() As Guid?
        Get
            If Row Is Nothing Then
                Return Nothing
            Else
                Return Common.ToNullableGuid(Row("GUIDNotes"))
            End If
        End Get
    End Property

    Public ReadOnly Property RowGUIDLink() As Guid?
        Get
            If Row Is Nothing Then
                Return Nothing
            Else
                Return Common.ToNullableGuid(Row("GUIDLink"))
            End If
        End Get
    End Property

    ''' <summary>
    ''' With no focused row this returns "" while RowNoteTypeDescription returns Nothing, so callers
    ''' check the two differently.
    ''' </summary>
    Public ReadOnly Property RowNoteType() As String
        Get
            Return If(Row Is Nothing, "", Common.CStr2(Row("NoteType")))
        End Get
    End Property

    Public ReadOnly Property RowNoteTypeDescription() As String
        Get
            Return If(Row Is Nothing, Nothing, Common.CStr2(Row("NoteTypeDescription")))
        End Get
    End Property

    ''' <summary>
    ''' These three properties only affect columns of the alert view; the email and note views are
    ''' untouched.
    ''' </summary>
    Public Property AssignedToVisible() As Boolean
        Get
            Return AlertAssignedTo.Visible
        End Get
        Set(ByVal Value As Boolean)
            AlertAssignedTo.Visible = Value
        End Set
    End Property

    Public Property NoteTypeVisible() As Boolean
        Get
            Return AlertDocumentType.Visible
        End Get
        Set(ByVal Value As Boolean)
            AlertDocumentType.Visible = Value
        End Set
    End Property

    Public Property ReminderDateVisible() As Boolean
        Get
            Return AlertReminderDate.Visible
        End Get
        Set(ByVal Value As Boolean)
            AlertReminderDate.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' DocType "E" picks the email grid; "N" picks the alert grid when the style is "Alerts" and
    ''' the note grid otherwise. Any other DocType leaves NewGrid as Nothing, so every grid is
    ''' hidden and View keeps its previous value.
    ''' </summary>
    Private Sub UpdateGridUI()
        Dim NewGrid As DevExpress.XtraGrid.GridControl = Nothing

        Select Case m_DocType
            Case ntEmail
                NewGrid = EmailGridControl
                View = EmailView
            Case "N"
                Select Case m_Style
                    Case "Alerts"
                        NewGrid = AlertGridControl
                        View = AlertView
                    Case Else
                        NewGrid = NoteGridControl
                        View = NoteView
                End Select
        End Select

        ' Resizing and visibility only change when the grid actually changes, which keeps
        ' focus-change calls to this method cheap.
        If NewGrid IsNot Grid Then
            Grid = NewGrid
            If Grid IsNot Nothing Then Grid.Size = SplitContainer.Panel1.ClientSize

            For Each Control As Control In SplitContainer.Panel1.Controls
                Control.Visible = (Control Is Grid)
            Next
        End If

        ' Runs on every call, including focus changes, so Delete and Edit follow the currently
        ' focused row.
        NewButton.Enabled = (m_NewButtonEnabled AndAlso m_GUIDLink.HasValue)
        DeleteButton.Enabled = (m_DeleteButtonEnabled AndAlso GUIDNotes.HasValue)
        EditButton.Enabled = (m_EditButtonEnabled AndAlso GUIDNotes.HasValue)
    End Sub

    ''' <summary>
    ''' Reloads notes and attachments in one batch and rebinds the active grid. With Sync set it
    ''' keeps the old scroll and focus position where the new row count allows, then refreshes the
    ''' preview.
    ''' </summary>
    Private Sub SetDataSet(ByVal Sync As Boolean)
        Dim ds As DataSet
        Dim tb As DataTable
        ' Captured before the reload because rebinding resets the view's position.
        Dim FocusedRowHandle As Integer = View.FocusedRowHandle
        Dim TopRowIndex As Integer = View.TopRowIndex

        Using Session As Session = m_User.OpenSession(15)
            Dim SQL As String
            ' The first result set adds HasAttachment, which is 1 when any tbDocument row links to
            ' the note; the filter and ORDER BY come from LoadGrid.
            SQL = "SELECT *, [HasAttachment] = CASE (SELECT COUNT(*) FROM tbDocument WHERE GUIDLink = GUIDNotes) WHEN 0 THEN 0 ELSE 1 END FROM " & m_SQLTable _
                & If(m_SQLWhere = "", "", " WHERE " & m_SQLWhere) _
                & If(m_SQLOrderBy = "", "", " ORDER BY " & m_SQLOrderBy)
            ' The second result set holds the attachment rows for the same filter. It always
            ' selects from tbNotes, whatever m_SQLTable is, and is ordered by DateAdded and then
            ' FileSize.
            SQL &= " SELECT GUIDLink, GUIDDocument, FileName, FileSize, DateAdded FROM tbDocument WHERE GUIDLink IN (SELECT GUIDNotes FROM tbNotes" _
                & If(m_SQLWhere = "", "", " WHERE " & m_SQLWhere) _
                & ") ORDER BY DateAdded, FileSize"
            ' The two result sets are named "Notes" and "Attachments" in that order, and those
            ' names are how the tables are read back below.
            ds = Session.Connections.ReturnDataSet(SQL, New String() {"Notes", "Attachments"}, False)

            tb = ds.Tables("Notes")
            ' SortOrder exists only in the local table; it and the computed or display columns are
            ' marked with MarkNotInDatabase.
            tb.Columns.Add("SortOrder", GetType(Integer))
            tb.MarkNotInDatabase("SortOrder")
            tb.MarkNotInDatabase("HasAttachment")
            tb.MarkNotInDatabase("LinkedItemID")
            tb.MarkNotInDatabase("LinkedItemDescription")
            tb.MarkNotInDatabase("NoteTypeDescription")

            ' SortOrder keeps the database order even though the DataView below sorts on it; rows
            ' added later get negative values so they sort first.
            For i As Integer = 0 To tb.Rows.Count - 1 ' keep items in same order that database returned
                tb.Rows(i)("SortOrder") = i
            Next

            ' Clears the Modified state that the SortOrder writes just caused, so every loaded row
            ' starts out unchanged for UpdateDatabase.
            tb.AcceptChanges()
        End Using

        ' On a resync, the old and the new table go to Common.CopyChanges, matched on GUIDNotes,
        ' before the old one is replaced; a first load skips this.
        If Sync AndAlso m_Table IsNot Nothing Then
            Common.CopyChanges(m_Table, tb, "GUIDNotes")
        End If

        m_Table = tb
        m_Attachments = ds.Tables("Attachments")
        ' Rebuilt on every load so the preview never looks up attachments in a stale table.
        m_AttachmentsByGUIDLink = New DataView(m_Attachments, "", "GUIDLink", DataViewRowState.CurrentRows)

        Grid.BeginUpdate()
        Try
            ' Binding through a DataView sorted on SortOrder, rather than to the table, is what
            ' lets rows from AddNote and AddEmail appear at the top.
            Grid.DataSource = New DataView(m_Table, "", "SortOrder", DataViewRowState.CurrentRows)
            Grid.RefreshDataSource()
            View.RefreshData()
            ' Clamps the saved position to the new row count; for example, a focused handle of 12
            ' with 8 rows after reload becomes 7.
            If Sync AndAlso View.RowCount > 0 Then
                View.FocusedRowHandle = Math.Min(View.RowCount - 1, FocusedRowHandle)
                View.TopRowIndex = Math.Min(View.RowCount - 1, TopRowIndex)
            End If
        Finally
            Grid.EndUpdate()
        End Try

        DisplayPreview()
    End Sub

    ''' <summary>
    ''' Deletes every note matched by the current filter, and their attachments, then reloads.
    ''' Before LoadGrid m_SQLWhere is Nothing, which equals "", so the method does nothing.
    ''' </summary>
    Public Sub DeleteAll()
        If m_SQLWhere = "" Then Exit Sub

        Using Session As Session = m_User.OpenSession(15)
            Dim SQL As String
            ' Attachments are deleted first because their subquery finds them through the notes,
            ' which the second statement removes.
            SQL = "DELETE FROM tbDocument WHERE GUIDLink IN (SELECT GUIDNotes FROM tbNotes WHERE " & m_SQLWhere & ") " _
                & "DELETE FROM tbNotes WHERE " & m_SQLWhere

            Session.Connections.ExecuteADODotNetCommand(SQL)
        End Using

        Resync()
    End Sub

    ''' <summary>
    ''' Stores the query context and shows the matching grid. Empty optional arguments fall back to
    ''' defaults: style from DocType, table tbNotes, a filter built from link, DocType and NoteType,
    ''' and order "Completed, DateAdded DESC".
    ''' </summary>
    Public Sub LoadGrid(ByVal User As User, ByVal NoteType As String, ByVal GUIDLink As Guid?, ByVal DocType As String, Optional ByVal Style As String = "", Optional ByVal SQLTable As String = "", Optional ByVal SQLWhere As String = "", Optional ByVal SQLOrderBy As String = "")
        ' Only the value "Alerts" changes anything in UpdateGridUI; "Email" and "Notes" both fall
        ' to its default case.
        If Style = "" Then
            Style = If(DocType = ntEmail, "Email", "Notes")
        End If

        If SQLTable = "" Then
            SQLTable = "tbNotes"
        End If

        If SQLWhere = "" Then
            Dim sqlGuidLink As String = DBQuote(ToAdodbGuid(GUIDLink) & "", False)
            If GUIDLink.HasValue Then
                ' Sales-order notes also match notes linked to any invoice whose GUIDOrder is the
                ' order. Example: NoteType "O" and DocType "E" give "DocType=<E> AND
                ' (GUIDLink=<id> OR GUIDLink IN (SELECT GUIDInvoice FROM tbInvoice WHERE
                ' GUIDOrder=<id>))", with values quoted by DBQuote. Other types add "AND
                ' NoteType=..." only when NoteType is not empty.
                SQLWhere = "DocType={0}".FormatWith(DBQuote(DocType, True)) + If(NoteType.IsEqual(ntSalesOrder, True), " AND (GUIDLink={0} OR GUIDLink IN (SELECT GUIDInvoice FROM tbInvoice WHERE GUIDOrder={0}))".FormatWith(sqlGuidLink), " AND GUIDLink={0}".FormatWith(sqlGuidLink) + If(NoteType.IsEmpty, "", " AND NoteType={0}".FormatWith(DBQuote(NoteType, True))))
            Else
                ' With no parent link the query still runs but returns no rows, which gives an
                ' empty but bound grid.
                SQLWhere = "1 = 0"
            End If
        End If

        If SQLOrderBy = "" Then
            SQLOrderBy = "Completed, DateAdded DESC"
        End If

        m_User = User
        m_NoteType = NoteType
        m_GUIDLink = GUIDLink
        m_DocType = DocType
        m_Style = Style
        m_SQLTable = SQLTable
        m_SQLWhere = SQLWhere
        m_SQLOrderBy = SQLOrderBy

        ' UpdateGridUI must come before SetDataSet because SetDataSet binds whichever Grid and
        ' View it selects.
        UpdateGridUI()
        SetDataSet(False)
    End Sub

    ''' <summary>
    ''' Reloads in place, keeping position; before LoadGrid there is no user, and nothing happens.
    ''' </summary>
    Public Sub Resync()
        If m_User IsNot Nothing Then
            SetDataSet(True)
        End If
    End Sub

    ''' <summary>
    ''' Writes every changed row of m_Table through tbNotesDataRow update statements in one call,
    ''' then marks the table unchanged.
    ''' </summary>
    Public Sub UpdateDatabase()
        Dim SqlCommands As New List(Of SqlClient.SqlCommand)

        ' Pushes any open cell edit into the row first; a row that fails UpdateCurrentRow is
        ' rolled back instead, so it is not sent half-edited.
        View.CloseEditor()
        If Not View.UpdateCurrentRow Then
            View.CancelUpdateCurrentRow()
        End If

        If m_Table Is Nothing Then Exit Sub

        ' GenerateUpdateStatement returns Nothing for rows that need no statement, and those rows
        ' are skipped.
        For Each Row As DataRow In m_Table.Rows
            Dim RowEmail As New Tables.tbNotesDataRow(Row)
            Dim SqlCommand As SqlClient.SqlCommand = RowEmail.GenerateUpdateStatement(False)
            If SqlCommand IsNot Nothing Then
                SqlCommands.Add(SqlCommand)
            End If
        Next

        Using Session As Session = m_User.OpenSession(15)
            Session.Connections.ExecuteADODotNetCommands(SqlCommands, True)
        End Using

        ' Runs after the batch so the same edits are not sent again on the next call.
        m_Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Chooses the email or note preview from the focused row's DocType and loads it; with no row,
    ''' or any other DocType, every preview in Panel2 is hidden.
    ''' </summary>
    Private Sub DisplayPreview()
        Using Session As Session = m_User.OpenSession(15)
            Dim NewPreview As IPreviewNote = Nothing

            Dim Row As DataRow = View.GetFocusedDataRow
            If Row IsNot Nothing Then
                Select Case Common.CStr2(Row("DocType"))
                    Case ntEmail
                        NewPreview = EmailPreview
                    Case "N"
                        NewPreview = NotePreview
                End Select
            End If

            ' Visibility is only reset when the preview kind changes.
            If NewPreview IsNot Preview Then
                Preview = NewPreview

                For Each Control As Control In SplitContainer.Panel2.Controls
                    Control.Visible = (Control Is Preview)
                Next
            End If

            If Preview IsNot Nothing Then
                Preview.LoadFromRow(Session, View.GetFocusedDataRow, m_AttachmentsByGUIDLink)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the preview in step with edits made in the grid.
    ''' </summary>
    Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles View.CellValueChanged
        DisplayPreview()
    End Sub

    Private Sub View_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles View.DoubleClick
        OpenNote()
    End Sub

    ''' <summary>
    ''' Raises RowDoubleClick with the focused note's GUID as a string; it is reached by
    ''' double-click or Enter and does nothing without a focused row.
    ''' </summary>
    Public Sub OpenNote()
        Dim Row As DataRow = View.GetFocusedDataRow
        If Row IsNot Nothing Then
            RaiseEvent RowDoubleClick(ToAdodbGuid(Row("GUIDNotes")) & "")
        End If
    End Sub

    ''' <summary>
    ''' The preview comes first, the buttons next (they read GUIDNotes), and the outside event is
    ''' raised last, once this control is consistent.
    ''' </summary>
    Private Sub View_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles View.FocusedRowChanged
        DisplayPreview()
        UpdateGridUI()
        RaiseEvent FocusedRowChanged(GUIDNotes)
    End Sub

    ''' <summary>
    ''' Clipboard format names checked on dropped data; only fmtFileContents is also looked up by
    ''' id, in AddEmailsFileGroupDescriptor.
    ''' </summary>
    Private Const fmtInternetMessage As String = "Internet Message (rfc822/rfc1522)"
    Private Const fmtOutlookExpress As String = "Outlook Express Messages"
    Private Const fmtFileContents As String = "FileContents"
    Private Const fmtFileGroupDescriptor As String = "FileGroupDescriptor"
    Private Const fmtFileGroupDescriptorW As String = "FileGroupDescriptorW"
    Private Const fmtRenPrivateMessages As String = "RenPrivateMessages"
    Private Const fmtFileDrop As String = "FileDrop"

    ''' <summary>
    ''' Reinterprets the 16 bits as signed for FORMATETC.cfFormat. For example, 49315 (high bit set)
    ''' becomes 49315 - 65535 - 1 = -16221, while values below 32768 pass through unchanged.
    ''' </summary>
    Private Function ToShort(ByVal us As UShort) As Short
        If (us And &H8000) = 0 Then
            Return CShort(us)
        Else
            Return CShort(us - 65535 - 1)
        End If
    End Function

    ''' <summary>
    ''' Imports dropped file paths as Outlook .msg files; each opened message becomes a note with
    ''' the file itself stored as its attachment.
    ''' </summary>
    Private Sub AddEmailsFileDrop(Data As IDataObject, GUIDNotes As List(Of String))
        If m_DropStatistics Is Nothing Then
            m_DropStatistics = New DropStatistics
        End If

        Dim GUIDNote As String

        ' Every path counts as an item, whether or not it imports.
        For Each Filepath As String In DirectCast(Data.GetData(fmtFileDrop), System.Collections.IEnumerable)
            m_DropStatistics.ItemCount += 1

            Try
                Dim Message As New OutlookMessage
                Dim ErrorMessage As OutlookMessage.OpenResult
                ' A failure that reports Success adds to no count; any other result counts as not
                ' imported, and conversations are counted separately as well.
                If Message.OpenMsgFromFilepath(Filepath, ErrorMessage) Then
                    GUIDNote = Common.ToAdodbGuid(AddEmail(Message, Filepath, Common.Basename(Filepath))) & ""
                    GUIDNotes.Add(GUIDNote)
                    m_DropStatistics.EmailCount += 1
                ElseIf ErrorMessage <> OutlookMessage.OpenResult.Success Then
                    If ErrorMessage = OutlookMessage.OpenResult.Conversation Then
                        m_DropStatistics.ConversationCount += 1
                    End If
                    m_DropStatistics.CouldNotImportCount += 1
                End If
            Catch ex As Exception
                ErrorLog.MsgLog(m_User, "Could not create Outlook Message object.", ex, "")
            End Try
        Next

        ' The summary is shown later from PopupTimer_Tick instead of here, so it appears after the
        ' drop handler has returned.
        PopupTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Imports virtual files described by a FileGroupDescriptor, ANSI or Unicode by flag. Each
    ''' item's contents are fetched by index as FileContents; IStorage content is read as an Outlook
    ''' message and IStream content as MIME, each through a temp file.
    ''' </summary>
    Private Sub AddEmailsFileGroupDescriptor(Data As IDataObject, GUIDNotes As List(Of String), Unicode As Boolean)
        If m_DropStatistics Is Nothing Then
            m_DropStatistics = New DropStatistics
        End If

        Dim Bytes As Byte()
        ' The descriptor arrives as a MemoryStream; its bytes are copied to unmanaged memory so
        ' they can be marshalled into the native structures.
        Using Stream As IO.MemoryStream = DirectCast(Data.GetData(If(Unicode, fmtFileGroupDescriptorW, fmtFileGroupDescriptor)), IO.MemoryStream)
            Bytes = ReadAllBytes(Stream)
        End Using

        Dim Address As IntPtr = IntPtr.Zero
        Try
            Address = Runtime.InteropServices.Marshal.AllocHGlobal(Bytes.Length)
            Runtime.InteropServices.Marshal.Copy(Bytes, 0, Address, Bytes.Length)

            Dim Header As EmailMessage.NativeMethods.FILEGROUPDESCRIPTORHEADER = Runtime.InteropServices.Marshal.PtrToStructure(Address, GetType(EmailMessage.NativeMethods.FILEGROUPDESCRIPTORHEADER))
            ' The descriptor array starts right after the item count, so the first item sits at
            ' Address plus the size of cItems.
            Dim ItemAddress As IntPtr = IntPtrAdd(Address, Runtime.InteropServices.Marshal.SizeOf(Header.cItems))
            ' Example: a descriptor listing 3 messages adds 3 to ItemCount at once, before any of
            ' them is opened.
            m_DropStatistics.ItemCount += Header.cItems
            For i = 0 To Header.cItems - 1
                Dim Filename As String
                If Unicode Then
                    Dim Descriptor As EmailMessage.NativeMethods.FILEDESCRIPTORW = Runtime.InteropServices.Marshal.PtrToStructure(ItemAddress, GetType(EmailMessage.NativeMethods.FILEDESCRIPTORW))
                    Filename = Descriptor.cFileName
                Else
                    Dim Descriptor As EmailMessage.NativeMethods.FILEDESCRIPTORA = Runtime.InteropServices.Marshal.PtrToStructure(ItemAddress, GetType(EmailMessage.NativeMethods.FILEDESCRIPTORA))
                    Filename = Descriptor.cFileName
                End If

                ' A fresh temp path per item, cleared first in case a file already sits there; it
                ' is deleted again after the item.
                Dim TempFile As String = Common.MakeTempFileName
                If IO.File.Exists(TempFile) Then Kill(TempFile)

                Dim Format As New Runtime.InteropServices.ComTypes.FORMATETC
                Format.cfFormat = ToShort(DataFormats.GetFormat(fmtFileContents).Id)
                Format.dwAspect = System.Runtime.InteropServices.ComTypes.DVASPECT.DVASPECT_CONTENT
                ' lindex selects which virtual file to fetch; i matches the descriptor's position
                ' in the array.
                Format.lindex = i
                Format.ptd = IntPtr.Zero
                ' HGLOBAL, IStream and IStorage are all offered, but only the IStorage and IStream
                ' cases below act on the result.
                Format.tymed = Runtime.InteropServices.ComTypes.TYMED.TYMED_HGLOBAL Or Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTREAM Or Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTORAGE
                Dim Medium As New Runtime.InteropServices.ComTypes.STGMEDIUM
                Dim DataObject As Runtime.InteropServices.ComTypes.IDataObject = DirectCast(Data, Runtime.InteropServices.ComTypes.IDataObject)
                DataObject.GetData(Format, Medium)
                Select Case Medium.tymed
                    Case Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTORAGE
                        ' It thinks we want an IStorage.  Let's look like we're going to give it one, but then ... not.
                        Dim Storage As EmailMessage.NativeMethods.IStorage = Nothing
                        Dim MemStorage As EmailMessage.NativeMethods.IStorage = Nothing
                        Dim MemLockBytes As EmailMessage.NativeMethods.ILockBytes = Nothing
                        Try
                            ' The runtime wrapper holds its own reference, so the reference passed
                            ' in the STGMEDIUM is released at once to keep the count balanced.
                            Storage = Runtime.InteropServices.Marshal.GetObjectForIUnknown(Medium.unionmember)
                            Runtime.InteropServices.Marshal.Release(Medium.unionmember)

                            ' We go through the trouble of creating one of these because the one the system gives you is non-seekable.
                            MemLockBytes = EmailMessage.NativeMethods.CreateILockBytesOnHGlobal(IntPtr.Zero, True)
                            Const STGM_READWRITE As Integer = 2
                            Const STGM_SHARE_EXCLUSIVE As Integer = &H10
                            Const STGM_CREATE As Integer = &H1000
                            ' Create, exclusive share and read/write; these are the standard STGM
                            ' values.
                            MemStorage = EmailMessage.NativeMethods.StgCreateDocfileOnILockBytes(MemLockBytes, STGM_CREATE Or STGM_SHARE_EXCLUSIVE Or STGM_READWRITE, 0)
                            Storage.CopyTo(0, Nothing, IntPtr.Zero, MemStorage)
                            MemLockBytes.Flush()
                            MemStorage.Commit(0)

                            ' Let's copy it to a file already, but it's in OLE stream format, not just a file of the attachment.
                            Dim Stat As New Runtime.InteropServices.ComTypes.STATSTG
                            ' Flag 1 skips returning the name; only cbSize is used, to size the
                            ' read buffer.
                            MemLockBytes.Stat(Stat, 1)
                            Dim StreamSize As Integer = Stat.cbSize
                            Dim ReadBuffer(StreamSize - 1) As Byte
                            MemLockBytes.ReadAt(0, ReadBuffer, ReadBuffer.Length, Nothing)
                            Using FileStream As New IO.FileStream(TempFile, IO.FileMode.Create)
                                FileStream.Write(ReadBuffer, 0, ReadBuffer.Length)
                            End Using

                            ' Time to wrap it up, then import it as if we had a .msg file.
                            Dim Message As OutlookMessage = Nothing
                            Try
                                Message = New OutlookMessage
                                Dim ErrorMessage As OutlookMessage.OpenResult
                                ' The message is parsed from the storage the drop source supplied,
                                ' while the temp file holding the copied compound file is what
                                ' AddEmail stores as the attachment.
                                If Message.OpenMsgFromIStorage(Storage, ErrorMessage) Then
                                    Dim GUIDNote As String = Common.ToAdodbGuid(AddEmail(Message, TempFile, Filename)) & ""
                                    GUIDNotes.Add(GUIDNote)
                                    m_DropStatistics.EmailCount += 1
                                ElseIf ErrorMessage <> OutlookMessage.OpenResult.Success Then
                                    If ErrorMessage = OutlookMessage.OpenResult.Conversation Then
                                        m_DropStatistics.ConversationCount += 1
                                    End If
                                    m_DropStatistics.CouldNotImportCount += 1
                                End If
                            Catch ex As Exception
                                ErrorLog.MsgLog(m_User, "Could not create Outlook Message object.", ex, "")
                            End Try

                        Finally
                            ' Release the COM objects
                            Runtime.InteropServices.Marshal.ReleaseComObject(MemStorage)
                            Runtime.InteropServices.Marshal.ReleaseComObject(MemLockBytes)
                            Runtime.InteropServices.Marshal.ReleaseComObject(Storage)
                        End Try
                    Case Runtime.InteropServices.ComTypes.TYMED.TYMED_ISTREAM
                        ' An IStream.  Force it into bytes and go from there.
                        Dim Stream As Runtime.InteropServices.ComTypes.IStream = Nothing
                        Try
                            ' Same reference handling as the IStorage case.
                            Stream = Runtime.InteropServices.Marshal.GetObjectForIUnknown(Medium.unionmember)
                            Runtime.InteropServices.Marshal.Release(Medium.unionmember)

                            Dim Stat As New Runtime.InteropServices.ComTypes.STATSTG
                            ' The whole stream is read into one buffer sized from Stat, then
                            ' written to the temp file.
                            Stream.Stat(Stat, 0)
                            Dim StreamSize As Integer = Stat.cbSize
                            Dim StreamBytes(StreamSize - 1) As Byte
                            Stream.Read(StreamBytes, StreamBytes.Length, IntPtr.Zero)

                            Using FileStream As New IO.FileStream(TempFile, IO.FileMode.Create)
                                FileStream.Write(StreamBytes, 0, StreamBytes.Length)
                            End Using

                            Try
                                ' IStream content is read as MIME only; an exception is logged and
                                ' the item adds to no count.
                                Dim Message As New MimeMessage(TempFile)

                                Dim GUIDNote As String = Common.ToAdodbGuid(AddEmail(Message, TempFile, Filename)) & ""
                                GUIDNotes.Add(GUIDNote)
                                m_DropStatistics.EmailCount += 1
                            Catch ex As Exception
                                ErrorLog.MsgLog(m_User, "Could not create Mime Message object.", ex, "")
                            End Try

                        Finally
                            Runtime.InteropServices.Marshal.ReleaseComObject(Stream)
                        End Try
                End Select

                ' Deleted here for every item, whatever the import result.
                If IO.File.Exists(TempFile) Then Kill(TempFile)

                ' Steps to the next descriptor by the size of the variant in use (W or A),
                ' matching the read above.
                If Unicode Then
                    ItemAddress = IntPtrAdd(ItemAddress, Runtime.InteropServices.Marshal.SizeOf(GetType(EmailMessage.NativeMethods.FILEDESCRIPTORW)))
                Else
                    ItemAddress = IntPtrAdd(ItemAddress, Runtime.InteropServices.Marshal.SizeOf(GetType(EmailMessage.NativeMethods.FILEDESCRIPTORA)))
                End If
            Next
        Finally
            ' Frees the unmanaged copy even if an item throws part way through.
            Runtime.InteropServices.Marshal.FreeHGlobal(Address)
        End Try

        PopupTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Dispatches on DocType and returns the GUID strings of the notes it created; any DocType
    ''' other than "E" or "N" returns Nothing.
    ''' </summary>
    Private Function OLEDragDropHandler(ByVal Data As IDataObject, ByVal Effect As DragDropEffects) As List(Of String)
        Select Case DocType
            Case ntEmail
                Return EmailOLEDragDropHandler(Data, Effect)

            Case "N"
                Return NoteOLEDragDropHandler(Data, Effect)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Tries formats in a fixed order: a single Internet message first, then Unicode and ANSI file
    ''' group descriptors, then plain file paths; only the first one present is used.
    ''' </summary>
    Private Function EmailOLEDragDropHandler(ByVal Data As IDataObject, ByVal Effect As DragDropEffects) As List(Of String)
        Dim GUIDNotes As New List(Of String)

        If Data.GetDataPresent(fmtInternetMessage) Then
            Dim TempFile As String = MakeTempFileName()
            If IO.File.Exists(TempFile) Then Kill(TempFile)

            Using Stream As IO.MemoryStream = DirectCast(Data.GetData(fmtInternetMessage), IO.MemoryStream)
                Using FileStream As New IO.FileStream(TempFile, IO.FileMode.Create)
                    Dim Bytes() As Byte = ReadAllBytes(Stream)
                    FileStream.Write(Bytes, 0, Bytes.Length)
                End Using
            End Using

            ' The subject becomes the stored file name, with characters that Windows file names
            ' reject replaced by spaces. Example: "Re: Q1/Q2?" becomes "Re  Q1 Q2 .eml".
            Dim LogicalFilename As String 'get name of EML file from subject
            Try
                Dim Message As New MimeMessage(TempFile)
                LogicalFilename = Replace(Message.Subject, "\", " ")
                LogicalFilename = Replace(LogicalFilename, "/", " ")
                LogicalFilename = Replace(LogicalFilename, ":", " ")
                LogicalFilename = Replace(LogicalFilename, "*", " ")
                LogicalFilename = Replace(LogicalFilename, "?", " ")
                LogicalFilename = Replace(LogicalFilename, Chr(34), " ")
                LogicalFilename = Replace(LogicalFilename, "<", " ")
                LogicalFilename = Replace(LogicalFilename, ">", " ")
                LogicalFilename = Replace(LogicalFilename, "|", " ")
                LogicalFilename &= ".eml"

                Dim GUIDNote As String = Common.ToAdodbGuid(AddEmail(Message, TempFile, LogicalFilename)) & ""
                GUIDNotes.Add(GUIDNote)
                Kill(TempFile)
            Catch ex As Exception
                ErrorLog.MsgLog(m_User, "Could not create Mime Message object.", ex, "")
            End Try
        ElseIf Data.GetDataPresent(fmtFileGroupDescriptorW) Then
            AddEmailsFileGroupDescriptor(Data, GUIDNotes, True)
        ElseIf Data.GetDataPresent(fmtFileGroupDescriptor) Then
            AddEmailsFileGroupDescriptor(Data, GUIDNotes, False)
        ElseIf Data.GetDataPresent(fmtFileDrop) Then
            AddEmailsFileDrop(Data, GUIDNotes)
        Else
            Effect = DragDropEffects.None
        End If

        Return GUIDNotes
    End Function

    ''' <summary>
    ''' Text dropped onto a note grid becomes one new note whose body is that text.
    ''' </summary>
    Private Function NoteOLEDragDropHandler(ByVal Data As IDataObject, ByVal Effect As DragDropEffects) As List(Of String)
        Dim GUIDNotes As New List(Of String)

        If Data.GetDataPresent(DataFormats.Text) Then
            GUIDNotes.Add(ToStringGuid(AddNote(Data.GetData(DataFormats.Text))))
        End If

        Return GUIDNotes
    End Function

    ''' <summary>
    ''' Pointer arithmetic through Int64, so addresses are handled the same in 32- and 64-bit
    ''' processes.
    ''' </summary>
    Private Function IntPtrAdd(Ptr As IntPtr, Value As Integer) As IntPtr
        Return New IntPtr(Ptr.ToInt64 + Value)
    End Function

    ''' <summary>
    ''' Inserts a plain note (DocType "N", not completed) under the current link and adds it to the
    ''' grid as the focused top row. It needs m_GUIDLink to have a value, which DragOver ensures
    ''' before a drop.
    ''' </summary>
    Private Function AddNote(ByVal Text As String) As Guid
        Dim tbNotes As New Tables.tbNotesDataRow
        Dim Row As DataRow
        Dim GUIDNotes As Guid

        GUIDNotes = Guid.NewGuid
        tbNotes.GUIDNotes = GUIDNotes.ToAdodbGuid
        tbNotes.GUIDLink = m_GUIDLink.Value.ToAdodbGuid
        tbNotes.NoteType = m_NoteType
        tbNotes.DateAdded = Now()
        tbNotes.AddedBy = m_User.LogonID
        tbNotes.Completed = False
        tbNotes.Note = Text
        tbNotes.DocType = "N"

        Using Session As Session = m_User.OpenSession(15)
            ' The insert is committed before the row is added locally, so the grid shows only rows
            ' already in the database.
            Using Tran As Transaction = Session.Connections.BeginTransaction
                Session.Connections.ExecuteADODotNetCommand(tbNotes.GenerateUpdateStatement(False))
                Tran.Commit()
            End Using

            View.BeginDataUpdate()
            Row = m_Table.ImportRowEx(tbNotes.DataRow)
            ' Example: with 5 loaded rows the import makes 6, so SortOrder is -6 and the row sorts
            ' above every loaded row (0 to 4); a second drop gets -7 and goes above that.
            Row("SortOrder") = -m_Table.Rows.Count
            Row("HasAttachment") = False
            ' Marks the imported row unchanged so UpdateDatabase does not send it again.
            Row.AcceptChanges()
            View.EndDataUpdate()

            ' Finds the view handle of the new row by scanning, because the view's sort decides
            ' where it lands.
            For x As Integer = 0 To View.DataRowCount
                If View.GetDataRow(x) Is Row Then
                    View.FocusedRowHandle = x
                    View.MakeRowVisible(x)
                    Exit For
                End If
            Next

        End Using

        Return GUIDNotes
    End Function

    ''' <summary>
    ''' Saves one email as a completed note plus a tbDocument row holding the message file, in one
    ''' transaction, and then shows it as the focused top row. It returns the new note's GUID.
    ''' </summary>
    Private Function AddEmail(ByVal Message As IReadonlyEmailMessage, ByVal AttachmentPath As String, ByVal AttachmentName As String) As Guid
        Dim tbNotes As New Tables.tbNotesDataRow
        Dim tbDocument As New Tables.tbDocumentDataRow
        Dim Row As DataRow
        Dim GUIDNotes As Guid

        ' With no data loaded it returns Guid.Empty and saves nothing.
        If m_Table Is Nothing Then Exit Function

        GUIDNotes = Guid.NewGuid
        tbNotes.GUIDNotes = GUIDNotes.ToAdodbGuid
        tbNotes.GUIDLink = m_GUIDLink.Value.ToAdodbGuid
        tbNotes.NoteType = m_NoteType
        tbNotes.DateAdded = Now()
        tbNotes.AddedBy = m_User.LogonID
        ' Imported emails count as completed, and the date they were sent becomes the completion
        ' date.
        tbNotes.Completed = True
        tbNotes.DateCompleted = Message.DateSent
        tbNotes.Note = Message.Body
        tbNotes.EmailSubject = Message.Subject
        tbNotes.EmailTo = Message.ToLine
        tbNotes.EmailFrom = Message.FromLine
        tbNotes.EmailCc = Message.CcLine
        tbNotes.EmailBcc = Message.BccLine
        tbNotes.DocType = ntEmail
        ' The document links to the note, not to the parent record, which is what the
        ' HasAttachment subquery and the attachment query in SetDataSet look for.
        tbDocument.GUIDDocument = GetGUID()
        tbDocument.GUIDLink = GUIDNotes.ToAdodbGuid
        tbDocument.LinkType = ntEmail
        tbDocument.FileName = AttachmentName
        tbDocument.FileExtension = IO.Path.GetExtension(AttachmentName) & ""
        ' Stores the extension without its dot; for example, "Report.eml" gives ".eml" and then
        ' "eml"; a name with no extension gives "".
        If tbDocument.FileExtension.StartsWith(".") Then tbDocument.FileExtension = Mid(tbDocument.FileExtension, 2)
        ' The whole attachment file is read into memory, and FileSize is its byte count.
        Using stream As IO.Stream = New IO.FileStream(AttachmentPath, IO.FileMode.Open)
            tbDocument.DocumentData = ReadAllBytes(stream)
        End Using
        tbDocument.FileSize = tbDocument.DocumentData.Length
        tbDocument.AddedBy = m_User.LogonID
        tbDocument.DateAdded = Now()
        tbDocument.Description = ""

        Using Session As Session = m_User.OpenSession(15)

            ' Both inserts share one transaction, so a note is never saved without its document.
            Using Tran As Transaction = Session.Connections.BeginTransaction
                Session.Connections.ExecuteADODotNetCommand(tbNotes.GenerateUpdateStatement(False))
                Session.Connections.ExecuteADODotNetCommand(tbDocument.GenerateUpdateStatement(False))
                Tran.Commit()
            End Using

            View.BeginDataUpdate()
            Row = m_Table.ImportRowEx(tbNotes.DataRow)
            ' Same negative SortOrder rule as AddNote; HasAttachment is set to True by hand
            ' because the SQL that computes it does not run again.
            Row("SortOrder") = -m_Table.Rows.Count
            Row("HasAttachment") = True
            Row.AcceptChanges()
            View.EndDataUpdate()

            For x As Integer = 0 To View.DataRowCount
                If View.GetDataRow(x) Is Row Then
                    View.FocusedRowHandle = x
                    View.MakeRowVisible(x)
                    Exit For
                End If
            Next

        End Using

        Return GUIDNotes
    End Function

    'If it can be done, then return True.
    Private Function CanAcceptDrag(ByVal Obj As IDataObject) As Boolean
        Select Case DocType
            Case ntEmail
                Return CanAcceptEmailDrag(Obj)

            Case "N"
                Return CanAcceptNoteDrag(Obj)
        End Select

        ' Any other DocType falls through to Nothing, which converts to False and refuses the
        ' drag.
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks format presence only, without reading the content. Outlook Express and
    ''' RenPrivateMessages data count as acceptable here, although the drop handler only acts on the
    ''' Internet message, descriptor and file-drop formats.
    ''' </summary>
    Private Function CanAcceptEmailDrag(ByVal Obj As IDataObject) As Boolean
        If Obj.GetDataPresent(fmtInternetMessage) Or Obj.GetDataPresent(fmtOutlookExpress) Then
            Return True
        ElseIf Obj.GetDataPresent(fmtFileContents) Then
            Return True
        ElseIf Obj.GetDataPresent(fmtRenPrivateMessages) Then
            Return True
        ElseIf Obj.GetDataPresent(fmtFileDrop) Then
            ' A file drop is accepted only if every path ends in ".msg"; one other file rejects
            ' the whole drop.
            For Each Filepath As String In DirectCast(Obj.GetData(fmtFileDrop), System.Collections.IEnumerable)
                If Not Filepath.EndsWithThis(".msg", True) Then
                    Return False
                End If
            Next

            Return True
        Else
            Return False
        End If
    End Function

    Private Function CanAcceptNoteDrag(ByVal Obj As IDataObject) As Boolean
        Return Obj.GetDataPresent(DataFormats.Text)
    End Function

    ''' <summary>
    ''' Enter opens the focused note, the same as a double-click.
    ''' </summary>
    Private Sub Grid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenNote()
        End If
    End Sub

    ''' <summary>
    ''' Exceptions are passed to ComInterop.UnhandledEvent so a failed drop does not escape the
    ''' drag-and-drop callback.
    ''' </summary>
    Private Sub EmailGrid_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Try
            OLEDragDropHandler(e.Data, e.Effect)
        Catch ex As Exception
            ComInterop.UnhandledEvent(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drops need a parent link and a note type, because AddNote and AddEmail write both into the
    ''' new row.
    ''' </summary>
    Private Sub EmailGrid_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
        If Not m_GUIDLink.HasValue OrElse m_NoteType = "" Then
            e.Effect = DragDropEffects.None
        ElseIf (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy And CanAcceptDrag(e.Data) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Tab leaves the grid for the next control on the parent, or the previous one with Shift,
    ''' instead of moving between cells.
    ''' </summary>
    Private Sub View_KeyDown(sender As Object, e As KeyEventArgs) Handles View.KeyDown
        If e.KeyCode = Keys.Tab Then
            e.Handled = True
            e.SuppressKeyPress = True
            Parent.SelectNextControl(ActiveControl, Not e.Shift, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Takes a size in 96-DPI units; for example, 350 at 144 DPI becomes 525. The splitter is moved
    ''' out first if it sits closer than the new minimum.
    ''' </summary>
    Private Sub SetPanel1MinSize(ByVal Value As Integer)
        Using g As Graphics = CreateGraphics()
            Value = (Value * g.DpiX) \ 96
        End Using
        If SplitContainer.SplitterDistance < Value Then
            SplitContainer.SplitterDistance = Value
        End If
        SplitContainer.Panel1MinSize = Value
    End Sub

    ''' <summary>
    ''' Rescales the minimum grid width and the Sent column on every resize; the column's 70 becomes
    ''' 105 at 144 DPI. The splitter then fills the control below the header.
    ''' </summary>
    Private Sub EmailGrid_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetPanel1MinSize(350)
        Using g As Graphics = CreateGraphics()
            SentColumn.Width = (70 * g.DpiX) \ 96
        End Using

        SplitContainer.Width = Width
        SplitContainer.Height = Height - If(m_ShowHeader, SplitContainer.Top, 0)
    End Sub

    ''' <summary>
    ''' Passes the active preview's request on to this control's handlers; the WithEvents field ties
    ''' it to whichever preview is showing.
    ''' </summary>
    Private Sub Preview_OpenDocument(GUIDDocument As Guid) Handles Preview.OpenDocument
        RaiseEvent OpenDocument(GUIDDocument)
    End Sub

    ''' <summary>
    ''' A right-click anywhere on the active grid opens the context menu at the pointer.
    ''' </summary>
    Private Sub Grid_MouseUp(sender As Object, e As MouseEventArgs) Handles Grid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            GridMenu.Show(Grid.PointToScreen(e.Location))
        End If
    End Sub

    ''' <summary>
    ''' Exports the active view only.
    ''' </summary>
    Private Sub SendToExcelMenuItem_Click(sender As Object, e As EventArgs) Handles SendToExcelMenuItem.Click
        Excel.OpenExcel(View, "", Nothing)
    End Sub

    ''' <summary>
    ''' Turns itself off first so the popup appears once per drop. The statistics are detached
    ''' before the message box shows, so a new drop starts from zero.
    ''' </summary>
    Private Sub PopupTimer_Tick(sender As Object, e As EventArgs) Handles PopupTimer.Tick
        PopupTimer.Enabled = False

        Dim ds As DropStatistics = m_DropStatistics
        m_DropStatistics = Nothing
        If ds IsNot Nothing Then ds.DisplayPopup()
    End Sub

    ''' <summary>
    ''' Shared by both check editors. It commits the click to the row at once and writes just that
    ''' row to the database, so a completion toggle is saved without leaving the row or calling
    ''' UpdateDatabase.
    ''' </summary>
    Private Sub NoteCompletedCheck_EditValueChanged(sender As Object, e As EventArgs) Handles NoteCompletedCheck.EditValueChanged, AlertCompletedCheck.EditValueChanged
        ' Posting, updating the row and closing the editor move the new check value into the
        ' DataRow before the update statement is built from it.
        View.PostEditor()
        View.UpdateCurrentRow()
        View.CloseEditor()
        ' Only the note and alert views are saved here; the email view has no such editor.
        If View Is AlertView OrElse View Is NoteView Then
            Dim Row As DataRowView = CType(View.GetFocusedRow(), DataRowView)
            If Row IsNot Nothing Then
                Dim tbNotes As New Tables.tbNotesDataRow(Row.Row)
                Dim SqlCommand As SqlClient.SqlCommand = tbNotes.GenerateUpdateStatement(False)
                If SqlCommand IsNot Nothing Then
                    Using Session As Session = m_User.OpenSession(15)
                        Session.Connections.ExecuteADODotNetCommand(SqlCommand)
                    End Using
                End If

                ' Accepted after the write, so UpdateDatabase will not send the same change again.
                Row.Row.AcceptChanges()

                RaiseEvent NoteChanged(GUIDNotes.Value, RowGUIDLink.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the unbound note and alert summary columns from the row's Note text. Notes longer than
    ''' 1000 characters are cut to 1000 plus "...", line breaks become spaces, and the result goes
    ''' through NormalizeSpace.
    ''' </summary>
    Private Sub NoteView_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles NoteView.CustomUnboundColumnData, AlertView.CustomUnboundColumnData
        If (e.Column Is NoteColumn OrElse e.Column Is AlertSummary) AndAlso e.IsGetData Then
            Dim Note As String
            ' ListSourceRowIndex indexes the DataView bound in SetDataSet (sorted by SortOrder),
            ' so the row is read through that view rather than through m_Table.
            Dim DataView As DataView = CType(View.DataSource, DataView)
            Dim Row As DataRow = DataView(e.ListSourceRowIndex).Row
            Note = Common.CStr2(Row("Note"))
            Note = Strings.Left(Note, 1000) & If(Len(Note) > 1000, "...", "")
            e.Value = NormalizeSpace(Replace(Replace(Note, vbCr, " "), vbLf, " "))
        End If
    End Sub

    ''' <summary>
    ''' Opens the record the focused note belongs to, passing its note type so the handler knows
    ''' what kind of record that is.
    ''' </summary>
    Private Sub NotePreview_OpenLink() Handles NotePreview.OpenLink
        If RowGUIDLink.HasValue Then
            RaiseEvent OpenLink(RowNoteType, RowGUIDLink.Value)
        End If
    End Sub

    ''' <summary>
    ''' A second use of the menu item moves focus to the search box of the find panel that is
    ''' already open.
    ''' </summary>
    Private Sub FindMenuItem_Click(sender As Object, e As EventArgs) Handles FindMenuItem.Click
        If View.IsFindPanelVisible Then
            ' Finds the panel's editor by searching the grid's child controls for one named
            ' "FindControl".
            Dim FindControls() As Control = View.GridControl.Controls.Find("FindControl", True)
            Dim FindControl As FindControl = DirectCast(FindControls(0), FindControl)
            FindControl.FindEdit.Focus()
        Else
            View.ShowFindPanel()
        End If
    End Sub

    ''' <summary>
    ''' These buttons only raise events with string GUIDs; creating, deleting and editing notes are
    ''' left to the event handlers.
    ''' </summary>
    Private Sub NewButton_Click(sender As Object, e As EventArgs) Handles NewButton.Click
        If GUIDLink.HasValue Then
            RaiseEvent NewButtonClicked(ToStringGuid(GUIDLink.Value))
        End If
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        If GUIDLink.HasValue AndAlso GUIDNotes.HasValue Then
            RaiseEvent DeleteButtonClicked(ToStringGuid(GUIDNotes.Value), ToStringGuid(GUIDLink.Value))
        End If
    End Sub

    Private Sub EditButton_Click(sender As Object, e As EventArgs) Handles EditButton.Click
        If GUIDLink.HasValue AndAlso GUIDNotes.HasValue Then
            RaiseEvent EditButtonClicked(ToStringGuid(GUIDNotes.Value), ToStringGuid(GUIDLink.Value))
        End If
    End Sub

    ''' <summary>
    ''' Keeps the active grid filling Panel1 as the splitter moves.
    ''' </summary>
    Private Sub SplitContainer_Resize(sender As Object, e As EventArgs) Handles SplitContainer.Resize
        If Grid IsNot Nothing Then
            ' Only the grid in use is resized; hidden grids are resized when UpdateGridUI shows
            ' them, not here.
            Grid.Size = SplitContainer.Panel1.ClientSize
        End If
    End Sub
End Class
End Namespace
