Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports ACCTivate.UserControls.DocumentGraph

Namespace ACCTivateApp.ACCTivate

Partial Public Class TrackAndTrace
    Inherits UserControlAcct

    ''' <summary>
    ''' OpenProductLookup takes the product ID ByRef, so the handler can replace the local copy; a
    ''' different value afterwards means the user picked a new product.
    ''' </summary>
    Private Sub ProductLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductLookup.Click
        Dim ProductID As String = Me.ProductID.Text
        RaiseEvent OpenProductLookup(ProductID)
        ' If the user declines the rerun, the text box keeps its old product and nothing changes.
        If ProductID <> Me.ProductID.Text Then
            If ConfirmRun() Then
                ' The flag stops ProductID_TextChanged from marking this programmatic change as a
                ' user edit.
                m_IgnoreProductIDEvents = True
                Me.ProductID.Text = ProductID
                m_IgnoreProductIDEvents = False
                ' The previous lot belongs to the previous product, so it is cleared before the
                ' trace runs.
                LotNumber.Text = ""
                RunTrace(False)
            End If
        End If
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Called when [lot lookup click].
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    '''	Raises the Lot Lookup event to indicate to the ACCTivate Managed class that a
    '''	lookup has been requested.
    ''' </remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub LotLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LotLookup.Click
        Dim ProductID As String = Me.ProductID.Text
        Dim LotNumber As String = Me.LotNumber.Text
        ' Both arguments are ByRef, so the lookup can change the product as well as the lot.
        RaiseEvent OpenLotLookup(ProductID, LotNumber)
        ' Either value changing means a rerun is needed. Or evaluates both comparisons, which is
        ' harmless here.
        If ProductID <> Me.ProductID.Text Or LotNumber <> Me.LotNumber.Text Then
            If ConfirmRun() Then
                m_IgnoreProductIDEvents = True
                Me.ProductID.Text = ProductID
                m_IgnoreProductIDEvents = False
                Me.LotNumber.Text = LotNumber
                RunTrace(False)
            End If
        End If
    End Sub
    '===================================================================================================
    ' WarehouseCombo_SelectedIndexChanged
    '===================================================================================================
    Private Sub WarehouseCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WarehouseCombo.SelectedIndexChanged
        ' m_IgnoreHeaderEvents suppresses a rerun while the code itself is filling the header
        ' controls.
        If Not m_IgnoreHeaderEvents Then
            If ConfirmRun() Then
                RunTrace(False)
            Else
                ' If the rerun is declined, the controls are reset to the parameters of the trace
                ' already shown.
                DisplayTraceParameters()
            End If
            ' Focus returns to the changed control, since the confirmation or the rerun may have
            ' moved it.
            CType(sender, Control).Focus()
        End If
    End Sub
    '===================================================================================================
    ' StartDate_ValueChanged
    '===================================================================================================
    Private Sub StartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartDate.ValueChanged
        ' This handler also does nothing while the control is locked.
        If Not m_IgnoreHeaderEvents AndAlso Not m_Locked Then
            If ConfirmRun() Then
                RunTrace(False)
            Else
                DisplayTraceParameters()
            End If
            CType(sender, Control).Focus()
        End If
    End Sub
    '===================================================================================================
    ' EndDate_ValueChanged
    '===================================================================================================
    Private Sub EndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndDate.ValueChanged
        If Not m_IgnoreHeaderEvents Then
            If ConfirmRun() Then
                RunTrace(False)
            Else
                DisplayTraceParameters()
            End If
            CType(sender, Control).Focus()
        End If
    End Sub
    '===================================================================================================
    ' TrackTraceCombo_SelectedIndexChanged
    '===================================================================================================
    Private Sub TrackTraceCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackTraceCombo.SelectedIndexChanged
        If Not m_IgnoreHeaderEvents Then
            If ConfirmRun() Then
                RunTrace(False)
            Else
                DisplayTraceParameters()
            End If
            CType(sender, Control).Focus()
        End If
    End Sub
    Private Sub Emails_OpenDocument(ByVal GUIDDocument As System.Guid) Handles Emails.OpenDocument
        RaiseEvent OpenDocument(GUIDDocument.AsString)
    End Sub
    Private Sub Emails_RowDoubleClick(ByVal GUIDNotes As String) Handles Emails.RowDoubleClick
        RaiseEvent EmailDoubleClick(GUIDNotes)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	'User clicked the delete button on the note control - relay to ACCTivate
    ''' </summary>
    ''' <param name="GUIDNotes">The GUID notes.</param>
    ''' <param name="GUIDLink">The GUID link.</param>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub Notes_DeleteButtonClicked(ByVal GUIDNotes As String, ByVal GUIDLink As String) Handles Notes.DeleteButtonClicked
        RaiseEvent DeleteNoteButtonClicked(GUIDNotes, GUIDLink)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Raises the edit note button clicked event.
    ''' </summary>
    ''' <param name="GUIDNotes">The GUID notes.</param>
    ''' <param name="GUIDLink">The GUID link.</param>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub Notes_EditButtonClicked(ByVal GUIDNotes As String, ByVal GUIDLink As String) Handles Notes.EditButtonClicked
        RaiseEvent EditNoteButtonClicked(GUIDNotes, GUIDLink)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Raises the new note button click event.
    ''' </summary>
    ''' <param name="GUIDLink">The GUID link.</param>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub Notes_NewButtonClicked(ByVal GUIDLink As String) Handles Notes.NewButtonClicked
        RaiseEvent NewNoteButtonClicked(GUIDLink)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Notes controls has raised a double-click on a note row - edit that note.
    ''' </summary>
    ''' <param name="GUIDNotes">The GUIDNotes to edit, passed from ACCTivate.</param>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub Notes_RowDoubleClick(ByVal GUIDNotes As String) Handles Notes.RowDoubleClick
        RaiseEvent NoteDoubleClick(GUIDNotes)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Handles attachment Info changed event.
    ''' </summary>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub AttachmentInfo_Changed() Handles AttachmentInfo.Changed
        btnAttachments.Text = AttachmentCaption(AttachmentInfo)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Attachments the caption.
    ''' </summary>
    ''' <param name="AttachmentInfo">The attachment info.</param>
    ''' <returns>System.String.</returns>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Public Shared Function AttachmentCaption(ByVal AttachmentInfo As AttachmentsControl) As String
        ' Shows the attachment count on the button, or blank when there are none. For example, 3
        ' gives "3" and 0 gives "".
        Return CStr(IIf(AttachmentInfo.Model.AttachmentCount > 0, AttachmentInfo.Model.AttachmentCount, ""))
    End Function
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Handles the Click event of the ToolStrip control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    ''' <remarks>
    '''	Main click handler called from the toolstrip. Each button on the toolstrip calls
    '''	this routine with an argument that tells us what button was clicked.
    ''' </remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    ''' <summary>
    ''' Select Case True runs only the first case that matches, so the order of the cases matters.
    ''' </summary>
    Private Sub ToolStrip_ClickHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click, btnCopy.Click, btnRefresh.Click, btnDelete.Click, btnEdit.Click, btnSave.Click, _
     btnUndo.Click, btnPrint.Click, btnActivity.Click, btnEmail.Click, btnAttachments.Click, btnAttach.Click, btnView.Click, btnNote.Click
        Dim btn As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        Select Case True
            Case sender Is btnNew
                NewTrace()
            Case sender Is btnCopy
                CopyTrace()
            Case sender Is btnDelete
                DeleteTrace()
            Case sender Is btnEdit
                EditTrace()
            Case sender Is btnSave
                SaveTrace()
            Case sender Is btnUndo
                UndoTrace()
            Case sender Is btnPrint
                ' ButtonPressed is true only when the button part of the split button was clicked.
                ' A click on the drop-down arrow prints nothing here.
                If btnPrint.ButtonPressed Then
                    Dim SplitButton = TryCast(sender, ToolStripSplitButton)
                    If SplitButton IsNot Nothing Then
                        ' The split button's Tag holds the report ID for its default report.
                        RaiseEvent PrintReport(CStr2(SplitButton.Tag), Doc.TraceNumber, ToStringGuid(Doc.GUIDINVLotSerialTrace), False)
                    End If
                End If
            ' Menu items named "Print..." or "Email..." carry the report ID after the five-letter
            ' prefix. For example, "EmailXYZ" gives report ID "XYZ" with the email flag set.
            Case btn IsNot Nothing AndAlso btn.Name.VBLeft(5).IsIn(New String() {"Print", "Email"})
                Dim emailPrefix = btn.Name.StartsWithThis("Email", True)
                RaiseEvent PrintReport(btn.Name.VBRight(btn.Name.Length - 5), Doc.TraceNumber, ToStringGuid(Doc.GUIDINVLotSerialTrace), emailPrefix)
            Case sender Is btnActivity
                CreateActivity()
            Case sender Is btnNote
                CreateNote()
            Case sender Is btnEmail
                CreateEmail()
            Case sender Is btnAttachments
                ' Like Print, only a click on the button part opens the list; the list opens with
                ' the attach window.
                If btnAttachments.ButtonPressed Then
                    RaiseEvent OpenAttachmentList(TrackTraceCombo.Text, m_Doc.TraceNumber, AttachmentInfo.Model, True)
                End If
            Case sender Is btnAttach
                RaiseEvent OpenAttachmentList(TrackTraceCombo.Text, m_Doc.TraceNumber, AttachmentInfo.Model, True)
            Case sender Is btnView
                RaiseEvent OpenAttachmentList(TrackTraceCombo.Text, m_Doc.TraceNumber, AttachmentInfo.Model, False)
            Case sender Is btnRefresh
                ' A locked trace is reloaded from the database. An unlocked one is rerun with the
                ' current parameters, after confirmation.
                If Locked Then
                    RefreshTrace()
                Else
                    If ConfirmRun() Then
                        RunTrace(False)
                    End If
                End If
        End Select
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Prepare the control for the creation of a new trace.
    ''' </summary>
    ''' <remarks>
    '''	Create a new trace by loading an empty object and unlocking the controls
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub NewTrace()
        ' An empty trace number loads an empty trace.
        LoadTrace("", False, False)
        Locked = False
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Copies the and display for edit.
    ''' </summary>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub CopyTrace()
        ' The copy starts from the saved trace. If it cannot be loaded, nothing changes and the
        ' controls stay locked.
        If LoadTrace(TrackTraceNumber.Text, False, False) Then
            Doc.Copy()
            ' DocumentChanged runs after Copy, and the number shown is then taken from the copied
            ' document.
            DocumentChanged()
            TrackTraceNumber.Text = Doc.TraceNumber
            ' Enable controls to fields
            Locked = False
        End If
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Delete the current trace record from the database.
    ''' </summary>
    ''' <remarks>
    '''	Trace is deleted from the database.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub DeleteTrace()
        If MsgBox("Delete Trace?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, Common.ProductName) = MsgBoxResult.Ok Then

            Using Session = m_User.OpenSession(SessionSources.TrackAndTrace)
                ' A trace referenced from tbIssueXref with type 'IT' is linked to a Business
                ' Activity and must not be deleted.
                Dim sql As String = "SELECT COUNT(*) FROM tbIssueXref WHERE GUIDLink={0} AND XrefType='IT'".FormatWith(m_Doc.GUIDINVLotSerialTrace.ToAdodbGuid.DBQuote(False))
                ' The link check applies only to a trace that is already in the database.
                If m_Doc.InDatabase AndAlso CLng2(Session.Connections.ReturnValue(sql, Nothing)) > 0 Then
                    MsgBox("Cannot delete trace because it is linked to a Business Activity.", MsgBoxStyle.Exclamation, Common.ProductName)
                    ' Exit Sub inside Using still disposes the session.
                    Exit Sub
                End If

                ' The session is attached only for the delete and cleared afterwards, so Doc never
                ' keeps a disposed session.
                Doc.Session = Session
                Doc.Delete()
                Doc.Session = Nothing

            End Using
            ' After a delete the screen shows an empty trace.
            LoadTrace("", False, False)
        End If
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Prepare the control for the edit of a new trace.
    ''' </summary>
    ''' <remarks>
    '''	A trace previously in the database is allowed to be changed. The new values will become the currently
    '''	active parameters.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub EditTrace()
        If LoadTrace(TrackTraceNumber.Text, False, False) Then
            Locked = False
        End If
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Save the current trace record to the database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    '''	Current trace is saved to the database, controls are relocked.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Public Function SaveTrace() As Boolean
        Dim x As BindingManagerBase

        ' A pending edit in the grid is committed to the bound data first. Otherwise the value in
        ' the cell being edited would not be saved.
        If TraceGridView.IsCurrentCellDirty OrElse TraceGridView.IsCurrentRowDirty Then
            TraceGridView.EndEdit()
            x = TraceGridView.BindingContext(TraceGridView.DataSource, TraceGridView.DataMember)
            x.EndCurrentEdit()
        End If

        ' Update the database record
        Using m_Session = m_User.OpenSession(SessionSources.TrackAndTrace)
            ' SaveObject runs before Doc.Update, in the same session.
            SaveObject(m_Session)
            Doc.Session = m_Session
            Doc.Update()
            Doc.Session = Nothing
            ' Notes are written in the same session scope, after the trace itself.
            Notes.UpdateDatabase()

            TrackTraceNumber.Text = Doc.TraceNumber

        End Using

        ' The controls are relocked only after the whole save completes. If it throws, they stay
        ' unlocked. The return value is always True.
        Locked = True
        Return True
    End Function
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Cancel the edit or creation of a new trace.
    ''' </summary>
    ''' <remarks>
    '''	If current trace object has not been saved to database, delete everything that
    '''	was created in the edit/new of the trace. Previous trace is redisplayed. The
    '''	controls are relocked.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    ''' <summary>
    ''' Notes, emails and attachments linked to an unsaved trace are kept in the database. Undo
    ''' removes them so they are not left with no trace.
    ''' </summary>
    Private Sub UndoTrace()
        ' If object never saved to db then delete attachments
        If Not Doc.InDatabase Then
            ' Build sql to delete attachments if not in db
            Dim cmd As New SqlClient.SqlCommand
            Dim sql As String
            ' Documents are deleted before the notes because the subquery finds them through the
            ' tbNotes rows.
            sql = "DELETE FROM tbDocument " & _
                  "WHERE GUIDLink IN " & _
                  "(SELECT GUIDNotes " & _
                  "FROM tbNotes " & _
                  "WHERE GUIDLink = @GUIDLink) " & _
                  "DELETE FROM tbNotes " & _
                  "WHERE GUIDLink = @GUIDLink"

            With cmd
                .CommandText = sql
                .Parameters.Add("@GUIDLink", SqlDbType.UniqueIdentifier).Value = m_Doc.GUIDINVLotSerialTrace
            End With
            Using Session = m_User.OpenSession(SessionSources.TrackAndTrace)
                Session.Connections.ExecuteADODotNetCommand(cmd)
            End Using

        End If

        ' A new trace has no original to reload, so the fallback shows an empty trace.
        If Not LoadTrace(Doc.OriginalTraceNumber, False, False) Then
            LoadTrace("", False, False)
        End If
        Locked = True
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Create a new Activity.
    ''' </summary>
    ''' <remarks>
    '''	Use the current Trace's GUIDINVLotSerialTrace to create a link for the business
    '''	activity.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub CreateActivity()
        RaiseEvent NewActivity(ToStringGuid(m_Doc.GUIDINVLotSerialTrace))
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Create a new Note.
    ''' </summary>
    ''' <remarks>
    '''	Use the current Trace's GUIDINVLotSERIALTrace to create a link for the note.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub CreateNote()
        RaiseEvent OpenAddNoteWindow(ToStringGuid(m_Doc.GUIDINVLotSerialTrace))
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Create a new Email.
    ''' </summary>
    ''' <remarks>
    '''	Use the current Trace's GUIDINVLotSERIALTrace to create a link for the Email.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub CreateEmail()
        RaiseEvent OpenEmailWindow(ToStringGuid(m_Doc.GUIDINVLotSerialTrace))
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.
    ''' <summary>
    '''	Refresh the trace record in the database.
    ''' </summary>
    ''' <remarks>
    '''	Trace is refreshed in the database.
    '''	</remarks>
#Disable Warning BC42302 ' XML comment cannot appear within a method or a property.
    Private Sub RefreshTrace()
        LoadTrace(TrackTraceNumber.Text, False, True)
    End Sub

    Private Sub OpenLotNumberItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles OpenLotNumberItem.ItemClick
        ' m_NodeRow is the node last clicked in the graph, set in Graph_NodeClick.
        RaiseOpenLotNumberWindow(ToStringGuid(m_NodeRow.Item("GUIDINVLotSerial")), "")
    End Sub
    Private Sub OpenProductItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles OpenProductItem.ItemClick
        RaiseEvent OpenProductWindow(ToStringGuid(m_NodeRow.Item("GUIDProduct")))
    End Sub
    Private Shared Function GuidQ(ByVal O As Object) As Guid?
        Return ToNullableGuid(O)
    End Function
    Private Sub FindInGrid(ByVal Node As DataRow)
        Dim Row As DataRowView
        For I As Integer = 0 To TraceGridView.Rows.Count - 1
            Row = CType(TraceGridView.Rows(I).DataBoundItem, DataRowView)
            ' GUIDs are compared as nullable values, so two rows with no lot also count as a
            ' match. Only the first matching row is selected.
            If GuidQ(Row.Item("GUIDINVLotSerial")).Equals(GuidQ(Node.Item("GUIDINVLotSerial"))) Then
                ' The cell is placed in the product column so the row becomes current and scrolls
                ' into view.
                TraceGridView.CurrentCell = TraceGridView(m_ProductColumn.Index, I)
                Exit For
            End If
        Next
    End Sub
    Private Sub FindInGridItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles FindInGridItem.ItemClick
        FindInGrid(m_NodeRow)
    End Sub
    Private Sub TraceItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles TraceItem.ItemClick
        Trace(m_NodeRow)
    End Sub
    Private Sub Graph_NodeClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Graph.NodeClick
        Dim G As INodeControl = CType(sender, INodeControl)
        ' The row is stored so the node menu items act on this node after the popup closes.
        m_NodeRow = CType(sender, INodeControl).NodeRow
        If e.Button = Windows.Forms.MouseButtons.Left Then
            FindInGrid(m_NodeRow)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' Retracing from a node is allowed only when the trace is unlocked and the node has a
            ' lot.
            TraceItem.Enabled = Not m_Locked AndAlso Not IsDBNull(m_NodeRow.Item("GUIDINVLotSerial"))
            NodeMenu.ShowPopup(e.Location)
        End If
    End Sub

    Private Sub Graph_NodeDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Graph.NodeDoubleClick
        Dim NodeRow As DataRow = CType(sender, INodeControl).NodeRow
        ' A locked trace cannot change its parameters, so a double-click opens the lot instead of
        ' retracing.
        If m_Locked Then
            RaiseOpenLotNumberWindow(ToStringGuid(NodeRow.Item("GUIDINVLotSerial")), "")
        Else
            Trace(NodeRow)
        End If
    End Sub
    Private Sub Trace(ByVal Node As DataRow)
        If m_Locked Then Return
        ' The node's product and lot become the new trace parameters.
        m_Doc.GUIDProduct = GuidQ(Node.Item("GUIDProduct"))
        m_Doc.GUIDINVLotSerial = GuidQ(Node.Item("GUIDINVLotSerial"))
        Using Session = m_User.OpenSession(SessionSources.TrackAndTrace)
            ' Doc.ProductID and Doc.LotNumber are read while the session is attached.
            Doc.Session = Session
            m_IgnoreProductIDEvents = True
            ProductID.Text = Doc.ProductID
            m_IgnoreProductIDEvents = False
            LotNumber.Text = Doc.LotNumber
            Doc.Session = Nothing
        End Using
        RunTrace(False)
    End Sub
    Private Sub ParameterPanel_PreResize(sender As System.Object, e As System.EventArgs) Handles ParameterPanel.PreResize
        If Not m_Initialized Then Return
        Dim H As Integer
        Dim W As Integer
        Dim G As System.Drawing.Graphics = CreateGraphics()
        H = ParameterPanel.Height
        ' The inner panel never shrinks below its minimum size, and the outer panel scrolls
        ' instead.
        H = Math.Max(H, ParameterInnerPanel.MinimumSize.Height)
        W = ParameterPanel.Width
        ' When the inner panel is taller than the outer one, a vertical scroll bar appears and its
        ' width is taken off. The scroll bar width is scaled by DPIPanel.Width / DpiX and rounded
        ' up. For example, 17 * 144 / 96 = 25.5 gives 26.
        If H > ParameterPanel.Height Then W = CInt(W - CLng(SystemInformation.VerticalScrollBarWidth * DPIPanel.Width + (G.DpiX - 1)) \ CLng(G.DpiX))
        G.Dispose()
        W = Math.Max(W, ParameterInnerPanel.MinimumSize.Width)
        ParameterInnerPanel.Size = New Size(W, H)
    End Sub


    Private Sub NoteBox_Resize(sender As System.Object, e As System.EventArgs) Handles NoteBox.Resize
        If Not m_Initialized Then Return
        ' The 6-pixel bottom margin is scaled by DPIPanel.Height / 96. For example, 144 gives 9.
        Note.Height = NoteBox.Height - Note.Top - 6 * DPIPanel.Height \ 96
    End Sub
    Private Sub SendToExcelGridItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendToExcelGridItem.ItemClick
        ACCTivate.Excel.OpenExcel(TraceGridView, "", Nothing)
    End Sub

    Private Sub TraceGridView_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TraceGridView.CellEnter
        ' Editing starts as soon as a cell is entered, so a single click is enough to type in a
        ' cell.
        TraceGridView.BeginEdit(False)
        NoteGrid.TextBox_Click(TraceGridView.EditingControl)
    End Sub
    Private Sub m_NoteButton_ButtonClick(ByVal RowIndex As Integer) Handles m_NoteButton.ButtonClick
        Dim Note As String = CStr2(TraceGridView.Rows(RowIndex).Cells(m_NoteButton.Index).Value)
        ' The note is passed ByRef, so the text returned by the window is written back to the
        ' cell.
        RaiseEvent OpenNoteWindow(Note)
        TraceGridView.Rows(RowIndex).Cells(m_NoteButton.Index).Value = Note
    End Sub
    Private Sub TraceGridView_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TraceGridView.CellMouseDown
        ' A right-click first moves the current cell, so the grid menu acts on the clicked row.
        ' Header cells have index -1 and are skipped.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 Then TraceGridView.CurrentCell = TraceGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
    End Sub
    Private Sub TraceGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TraceGridView.DoubleClick
        If TraceGridView.CurrentRow Is Nothing Then Exit Sub
        Dim Row As DataRow = CType(TraceGridView.CurrentRow.DataBoundItem, DataRowView).Row
        Dim DocType As String = Row.AsString("DocType")
        Select Case DocType
            ' "O" opens an order by number and line.
            Case "O"
                RaiseEvent OpenOrder(CStr(Row.Item("DocID")), CInt(Row.Item("DocLineNumber")))
            Case "A", "R"
                ' For assemblies and receipts, DocID holds two numbers separated by a hyphen. For
                ' example, "12-345" gives 12 and 345.
                Dim Keys As String() = Split(CStr(Row.Item("DocID")), "-")
                If DocType = "A" Then
                    ' An assembly row with no line number is opened with line -1.
                    RaiseEvent OpenAssembly(CInt(Keys(0)), CInt(Keys(1)), CInt2(Row.Item("DocLineNumber"), -1).Value)
                Else
                    RaiseEvent OpenReceipt(CInt(Keys(0)), CInt(Keys(1)), CInt(Row.Item("DocLineNumber")))
                End If
        End Select


    End Sub
    Private Sub TraceGridView_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TraceGridView.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then TraceGridMenu.ShowPopup(TraceGridView.PointToScreen(e.Location))
    End Sub
    Private ReadOnly Property CurrentDataRow As DataRow
        Get
            If TraceGridView.CurrentRow Is Nothing Then Return Nothing
            Return CType(TraceGridView.CurrentRow.DataBoundItem, DataRowView).Row
        End Get
    End Property
    Private Sub ViewOpenLotNumberButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewOpenLotNumberButtonItem.ItemClick
        If TraceGridView.CurrentRow Is Nothing Then Exit Sub
        RaiseOpenLotNumberWindow(ToStringGuid(CurrentDataRow.Item("GUIDINVLotSerial")), ToStringGuid(CurrentDataRow.Item("GUIDWarehouse")))
    End Sub

    Private Sub ViewOpenProductButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ViewOpenProductButtonItem.ItemClick
        If TraceGridView.CurrentRow Is Nothing Then Exit Sub
        RaiseEvent OpenProductWindow(ToStringGuid(CurrentDataRow.Item("GUIDProduct")))
    End Sub
    Private Sub RaiseOpenLotNumberWindow(ByVal LotSerial As String, ByVal Warehouse As String)
        ' A row or node with no lot gives an empty string, and only a warning is shown.
        If LotSerial.IsEmpty Then
            MsgBox("Current item has no Lot/Serial defined.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        RaiseEvent OpenLotNumberWindow(LotSerial, Warehouse)
    End Sub

    Private Sub ProductID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductID.TextChanged
        ' This records that the user typed the product. Programmatic changes set
        ' m_IgnoreProductIDEvents first, so they are not counted.
        If Not m_IgnoreProductIDEvents Then m_ProductIDChangedByUser = True
    End Sub
    Private Sub Tabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabs.SelectedIndexChanged
        ' m_SelectedPage handles Resize events, so reassigning it moves the resize handling to the
        ' newly selected tab.
        m_SelectedPage = Tabs.TabPages(Tabs.SelectedIndex)
    End Sub

    Private Sub m_SelectedPage_Resize(sender As System.Object, e As System.EventArgs) Handles m_SelectedPage.Resize
        ' Sizes are managed here only after the scaler has run, so the resize events fired during
        ' scaling are ignored.
        If m_Scaler IsNot Nothing AndAlso m_Scaler.Scaled Then
            Dim Size As Size = Tabs.TabPages(Tabs.SelectedIndex).ClientSize
            ParameterSplitContainer.Size = Size
            Emails.Size = Size
            Notes.Size = Size
        End If
    End Sub
    Private Sub ParameterSplitContainer_Resize(sender As System.Object, e As System.EventArgs) Handles ParameterSplitContainer.Resize
        If m_Scaler IsNot Nothing AndAlso m_Scaler.Scaled Then
            ParameterPanel.Size = ParameterPanel.Parent.ClientSize
            GraphSplitContainer.Size = GraphSplitContainer.Parent.ClientSize
        End If
    End Sub

    Private Sub ParameterSplitContainer_SplitterMoved(sender As System.Object, e As System.Windows.Forms.SplitterEventArgs) Handles ParameterSplitContainer.SplitterMoved
        ' Moving the splitter resizes both panes the same way a resize of the container does.
        ParameterSplitContainer_Resize(Nothing, Nothing)
    End Sub
#Enable Warning BC42301 ' XML comment block must immediately precede the language element to which it applies.

    Public Delegate Sub ClickEventHandler()
    Public Delegate Sub DblClickEventHandler()
    Public Delegate Sub DeleteNoteButtonClickedEventHandler(ByVal GUIDNotes As String, ByVal GUIDLink As String)
    Public Delegate Sub EditNoteButtonClickedEventHandler(ByVal GUIDNotes As String, ByVal GUIDLink As String)
    Public Delegate Sub EmailDoubleClickEventHandler(ByVal GUIDNotes As String)
    ''' <summary>
    ''' ByRef parameters in these delegates let a handler pass a chosen value back to this control.
    ''' </summary>
    Public Delegate Sub LookupProductEventHandler(ByVal ProductID As String, ByRef ResultProductID As String)
    Public Delegate Sub NewActivityEventHandler(ByVal GUIDINVLotSerialTrace As String)
    Public Delegate Sub NewNoteButtonClickedEventHandler(ByVal GUIDLink As String)
    Public Delegate Sub NoteDoubleClickEventHandler(ByVal GUIDNotes As String)
    Public Delegate Sub OpenAddNoteWindowEventHandler(ByVal GUIDLink As String)
    Public Delegate Sub OpenAssemblyEventHandler(ByVal RegNumber As Integer, ByVal TransactionNumber As Integer, ByVal LineNumber As Integer)
    Public Delegate Sub OpenAttachmentListEventHandler(ByVal DocumentTitle As String, ByVal DocumentNumber As String, ByVal Model As ACCTivateApp.ACCTivateAppInterfaces.IAttachmentsModel, ByVal OpenAttachWindow As Boolean)
    Public Delegate Sub OpenDocumentEventHandler(ByVal GUIDDocument As String)
    Public Delegate Sub OpenEmailWindowEventHandler(ByVal GUIDLink As String)
    Public Delegate Sub OpenLotLookupEventHandler(ByRef ProductID As String, ByRef LotID As String)
    Public Delegate Sub OpenLotNumberWindowEventHandler(ByVal GUIDINVLotSerial As String, ByVal GUIDWarehouse As String)
    Public Delegate Sub OpenNoteWindowEventHandler(ByRef Note As String)
    Public Delegate Sub OpenOrderEventHandler(ByVal OrderNumber As String, ByVal LineNumber As Integer)
    Public Delegate Sub OpenProductLookupEventHandler(ByRef ProductID As String)
    Public Delegate Sub OpenProductWindowEventHandler(ByVal GUIDProduct As String)
    Public Delegate Sub OpenReceiptEventHandler(ByVal RegNumber As Integer, ByVal TransactionNumber As Integer, ByVal LineNumber As Integer)
    Public Delegate Sub OpenTraceLookupEventHandler(ByRef TraceNumber As String)
    Public Delegate Sub PrintReportEventHandler(ByVal ReportID As String, ByVal TraceNumber As String, ByVal GUIDINVLotSerialTrace As String, ByVal Email As Boolean)
    Public Delegate Sub UpdateAttachmentListEventHandler(ByVal AttachmentInfo As AttachmentsControl, ByVal DocumentName As String, ByVal ACCTivateID As String, ByVal QuickBooksID As String, ByVal DocumentTitle As String, ByVal DocumentNumber As String)
    Public Delegate Sub WindowCaptionChangedEventHandler(ByVal Caption As String)

End Class
End Namespace
