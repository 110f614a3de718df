' A user control that finds, edits, runs and shows an inventory lot/serial trace document. Setting
' User fills the warehouse combo and print menu. Locked switches between a view mode, where
' toolbar commands work, and an edit mode, where the trace inputs work. LoadTrace reads a stored
' trace by number or GUID and displays it. RunTrace copies the inputs into the document through
' SaveObject, runs it, and redraws the detail grid and graph. The document gets a Session only
' while one is open and has it cleared afterward. UpdateUI recomputes which controls are enabled
' after every state change.
Namespace ACCTivateApp.ACCTivate
Partial Public Class TrackAndTrace
    Inherits UserControlAcct

    Public Event NewNoteButtonClicked As NewNoteButtonClickedEventHandler
    Public Event DeleteNoteButtonClicked As DeleteNoteButtonClickedEventHandler
    Public Event EditNoteButtonClicked As EditNoteButtonClickedEventHandler

    Public Property User As User
        Set(value As User)
            ' The test compares references, so assigning the same User again does nothing. The
            ' calls below read m_Doc, so a document must exist before User is assigned.
            If (value IsNot m_User) Then
                m_User = value
                ' The current document's warehouse is passed in so the combo keeps its selection
                ' after it is refilled.
                PopulateWarehouses(m_Doc.GUIDWarehouse)
                PopulatePrintMenu()
                UpdateUI()
            End If
        End Set
        Get
            Return m_User
        End Get
    End Property

    Private ReadOnly Property Doc() As Documents.InventoryLotSerialTrace
        Get
            Return m_Doc
        End Get
    End Property
    ''' <summary>
    ''' True means view mode: UpdateUI enables the toolbar commands and disables the inputs. The
    ''' value is also passed to the Notes and Emails grids.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return m_Locked
        End Get
        Set(value As Boolean)
            If value <> m_Locked Then
                m_Locked = value
                Notes.Locked = value
                Emails.Locked = value
                UpdateUI()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the print drop-down from the report definitions for "InvTrace". Each report gets a
    ''' Print item and an Email item, named with that prefix plus the ReportID, and both use
    ''' ToolStrip_ClickHandler. btnPrint.Tag holds the default report ID.
    ''' </summary>
    Private Sub PopulatePrintMenu()
        ' Handlers on the old items are detached before Clear so the removed items do not keep
        ' delegates to this control.
        For Each item As ToolStripMenuItem In btnPrint.DropDownItems
            RemoveHandler item.Click, AddressOf ToolStrip_ClickHandler
        Next item

        btnPrint.DropDownItems.Clear()

        If m_User IsNot Nothing Then

            Using Session As Session = m_User.OpenSession(15)
                Dim DefaultReportID As String = Session.Company.GetOptionStr("Inventory", "TraceReport")
                Dim NewDefaultReportID As String = ""

                Dim ReportTable As DataTable = GetReportList(Session, "InvTrace")

                For Each row As DataRow In ReportTable.Rows
                    btnPrint.DropDownItems.AddRange(New ToolStripMenuItem() {
                        New ToolStripMenuItem("Print " & row.AsString("Description"), CommandBarUtilities.GetImage(10014, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), AddressOf ToolStrip_ClickHandler) With {
                            .Name = "Print" & row.AsString("ReportID")
                        },
                        New ToolStripMenuItem("Email " & row.AsString("Description"), CommandBarUtilities.GetImage(23001, 16, XtremeCommandBars.XTPImageState.xtpImageNormal), AddressOf ToolStrip_ClickHandler) With {
                            .Name = "Email" & row.AsString("ReportID")
                        }
                    })

                    ' When the company's "Inventory"/"TraceReport" option matches a listed report,
                    ' that report's ID becomes the default.
                    If row.AsString("ReportID").IsEqual(DefaultReportID, True) Then
                        NewDefaultReportID = row.AsString("ReportID")
                    End If
                Next
                ' Otherwise the first row wins, which is the first by Description. Example:
                ' reports "Alpha" (R2) and "Beta" (R1) with option R9 give a Tag of R2. With no
                ' reports, the Tag is the empty string.
                If ReportTable.Rows.Count > 0 AndAlso NewDefaultReportID.IsEmpty() Then
                    NewDefaultReportID = ReportTable.Rows(0).AsString("ReportID")
                End If
                btnPrint.Tag = NewDefaultReportID
            End Using
        End If
    End Sub

    Private Function GetReportList(Session As Session, DocumentType As String) As DataTable
        ' The query is parameterized, and ORDER BY Description sets both the menu order and the
        ' fallback default above.
        Dim Cmd As New SqlClient.SqlCommand("SELECT ReportID, Description FROM tbReportDefinition WHERE DocumentType = @DocumentType ORDER BY Description")
        Cmd.Parameters.AddWithValue("@DocumentType", DocumentType)
        Return Session.Connections.ReturnDataTable(Cmd, "tbReportDefinition")
    End Function

    Private Sub PopulateWarehouses(GUIDWarehouse As Guid?)
        ComboBoxUtilities.PopulateWarehouses(m_User, WarehouseCombo, True, GUIDWarehouse, "")
    End Sub
    ''' <summary>
    ''' Selects the combo item whose GUID equals the given one. The selection is cleared when no
    ''' GUID is given or none matches. DirectCast throws if an item is not a StandardItem.
    ''' </summary>
    Private Sub SetWarehouse(GUIDWarehouse As Guid?)
        If Not GUIDWarehouse.HasValue Then
            WarehouseCombo.SelectedItem = Nothing
        Else
            Dim list = WarehouseCombo.Properties.Items
            For Each item As Object In list
                If GUIDWarehouse.Value.Equals(DirectCast(item, ComboBoxUtilities.StandardItem).GUID) Then
                    WarehouseCombo.SelectedItem = item
                    Exit Sub
                End If
            Next
            WarehouseCombo.SelectedItem = Nothing
        End If
    End Sub
    Private Sub TrackAndTrace_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A Static local in an instance method is kept per instance, so the KeyDown handlers are
        ' attached only once even if Load runs again.
        Static Loaded As Boolean = False

        If Not Loaded Then
            Loaded = True
            TrackAndTrace_AddHandlers(Me)
        End If
    End Sub
    ''' <summary>
    ''' Walks the whole control tree recursively. Controls are matched by runtime type name, so a
    ''' control of any other type name gets no KeyDown handler.
    ''' </summary>
    Private Sub TrackAndTrace_AddHandlers(ctrl As Control)
        For Each ctrl2 As Control In ctrl.Controls
            If ctrl2.GetType().Name.IsIn("TextBoxAcct",
                                               "DateTimePickerAcct",
                                               "ComboBoxAcct",
                                               "ComboBoxEdit",
                                               "TextBoxMaskBox",
                                               "ButtonAcct",
                                               "DataGridViewAcct",
                                               "TrackTraceGraph",
                                               "NoteGrid",
                                               "DataGridViewAcct",
                                               "EmailGrid",
                                               "GridControl",
                                               "EmailControl",
                                               "ListView") Then
                AddHandler ctrl2.KeyDown, AddressOf ProcessKeyEvent
            End If
            If ctrl2.HasChildren Then TrackAndTrace_AddHandlers(ctrl2)
        Next
    End Sub

    ''' <summary>
    ''' Runs at most once per user edit because the flag is cleared first. If the LookupProduct
    ''' event leaves a non-empty Result, it replaces the typed text.
    ''' </summary>
    Private Sub ValidateProductID()
        If Not m_ProductIDChangedByUser Then Exit Sub
        m_ProductIDChangedByUser = False

        Dim Result As String = ""
        RaiseEvent LookupProduct(ProductID.Text, Result)
        If Result <> "" Then
            ' Suppresses ProductID handlers while the text is written in code.
            m_IgnoreProductIDEvents = True
            ProductID.Text = Result
            m_IgnoreProductIDEvents = False
        End If
    End Sub
    Private Sub ProductID_LostFocus(sender As Object, e As EventArgs) Handles ProductID.LostFocus
        If Not m_IgnoreProductIDEvents Then ValidateProductID()
    End Sub
    ''' <summary>
    ''' In view mode, Enter or Tab in the trace number loads that trace. A failed load sets
    ''' IsInputKey, so the key goes to the box instead of moving focus. In edit mode, Enter or Tab
    ''' in lot or product validates the product, runs the trace and returns focus to the sender.
    ''' </summary>
    Public Sub ProcessKeyPreviewEvent(sender As Object, e As PreviewKeyDownEventArgs) Handles TrackTraceNumber.PreviewKeyDown, LotNumber.PreviewKeyDown, ProductID.PreviewKeyDown
        Select Case True
            Case Common.IsIn(e.KeyCode, Keys.Enter, Keys.Tab)
                Select Case True
                    Case sender Is TrackTraceNumber
                        If m_Locked Then
                            If Not LoadTrace(TrackTraceNumber.Text) Then
                                e.IsInputKey = True
                            End If
                        End If
                    Case sender Is LotNumber OrElse sender Is ProductID
                        If m_Locked.IsFalse() Then
                            ValidateProductID()
                            ' This branch runs only when unlocked, and ConfirmRun is then True, so
                            ' the trace always runs here.
                            If ConfirmRun() Then
                                RunTrace()
                            Else
                                DisplayTraceParameters()
                            End If
                            DirectCast(sender, Control).Focus()
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Turns a key code plus a modifier bitmask into Keys flags and routes them through
    ''' ProcessKeyEvent. Example: the N key with the CtrlMask bit set becomes Keys.N Or
    ''' Keys.Control, which triggers NewTrace.
    ''' </summary>
    Public Function HandleKey(KeyCode As Integer, Shift As Integer) As Boolean
        Dim keyCode2 = CType(KeyCode, Keys)
        If (Shift And CtrlMask) <> 0 Then keyCode2 = keyCode2 Or Keys.Control
        If (Shift And AltMask) <> 0 Then keyCode2 = keyCode2 Or Keys.Alt
        If (Shift And ShiftMask) <> 0 Then keyCode2 = keyCode2 Or Keys.Shift
        Dim e As New KeyEventArgs(keyCode2)

        ' The sender is a new dummy control, so the sender-specific F4 and Enter/Tab cases match
        ' nothing.
        Return ProcessKeyEvent(New Control With {.Name = "VB6"}, e)
    End Function
    ''' <summary>
    ''' Select Case True takes the first matching case, so Alt combinations are left unhandled for
    ''' the toolstrip. Ctrl shortcuts report Handled even when their button is disabled, so the key
    ''' is still consumed. F4 and Enter/Tab leave Handled False.
    ''' </summary>
    Public Function ProcessKeyEvent(sender As Object, e As KeyEventArgs) As Boolean
        PrintKeyEvent(sender, e)

        Dim Handled As Boolean = False

        Select Case True
            Case e.Alt
                ' Leave Alt key shortcuts to the toolstrip
            Case e.Control AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.N
                If btnNew.Enabled Then NewTrace()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.C
                If btnCopy.Enabled Then CopyTrace()
                Handled = True
            Case e.Control AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.D
                If btnDelete.Enabled Then DeleteTrace()
                Handled = True
            Case e.Control AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.E
                If btnEdit.Enabled Then EditTrace()
                Handled = True
            Case e.Control AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.S
                If btnSave.Enabled Then SaveTrace()
                Handled = True
            Case e.Control AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.U
                If btnUndo.Enabled Then UndoTrace()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.P
                If btnPrint.Enabled Then btnPrint.PerformClick()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.A
                If btnActivity.Enabled Then btnActivity.PerformClick()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.E
                If btnEmail.Enabled Then CreateEmail()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.F
                If btnAttachments.Enabled Then btnAttachments.PerformClick()
                Handled = True
            Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.V
                If btnView.Enabled Then btnView.PerformClick()
                Handled = True
            Case e.Control.IsFalse() AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.F4
                Select Case True
                    Case sender Is TrackTraceNumber
                        If TraceLookup.Enabled Then TraceLookup_Click(Nothing, Nothing)
                    Case sender Is LotNumber
                        If LotLookup.Enabled Then LotLookup_Click(Nothing, Nothing)
                    Case sender Is ProductID
                        If ProductLookup.Enabled Then ProductLookup_Click(Nothing, Nothing)
                End Select
            ' Enter or Tab never reach the field as a keypress. In the lot field, the trace runs
            ' when lot or product has text, and focus then moves to the warehouse combo. The
            ' product field moves focus to the lot field.
            Case Common.IsIn(e.KeyCode, Keys.Enter, Keys.Tab)
                Select Case True
                    Case sender Is TrackTraceNumber
                        e.SuppressKeyPress = True
                    Case sender Is LotNumber
                        If ProductID.Text <> "" Or LotNumber.Text <> "" Then
                            If ConfirmRun() Then
                                m_IgnoreProductIDEvents = False
                                RunTrace()
                            End If
                        End If
                        WarehouseCombo.Select()
                        e.SuppressKeyPress = True

                    Case sender Is ProductID
                        LotNumber.Select()
                        e.SuppressKeyPress = True
                End Select
            Case e.Control.IsFalse() AndAlso e.Shift.IsFalse() AndAlso e.KeyCode = Keys.F5
                If btnRefresh.Enabled Then ToolStrip_ClickHandler(btnRefresh, Nothing)
                Handled = True
        End Select
        e.Handled = Handled
        Return Handled
    End Function

    Private Sub DocumentChanged()
        ' The document GUID is sent in upper case, along with the trace type text and the trace
        ' number.
        RaiseEvent UpdateAttachmentList(AttachmentInfo, AttachmentType, UCase(m_Doc.GUIDINVLotSerialTrace.ToString), "", TrackTraceCombo.Text, m_Doc.TraceNumber)
    End Sub

    ''' <summary>
    ''' An empty TraceID starts a new blank document. When no row is found, a message is shown and
    ''' False is returned with the current document unchanged. The message reads "Trace 'T100' is
    ''' not found." by number, or "Trace not found." by GUID. Refresh resyncs the note and email
    ''' grids instead of reloading them.
    ''' </summary>
    Public Function LoadTrace(TraceID As String, Optional ByGUID As Boolean = False, Optional Refresh As Boolean = False) As Boolean
        Using Session As Session = m_User.OpenSession(15)

            If TraceID <> "" Then
                Dim Row As Tables.tbINVLotSerialTraceDataRow
                If ByGUID Then
                    Row = Tables.tbINVLotSerialTraceDataRow.OpenByGUIDINVLotSerialTrace(Session.Connections, TraceID)
                Else
                    Row = Tables.tbINVLotSerialTraceDataRow.OpenByTraceNumber(Session.Connections, TraceID)
                End If
                If Row Is Nothing Then
                    MsgBox("Trace " & If(ByGUID, "", "'" & TraceID & "' is ") & "not found.", MsgBoxStyle.Exclamation, Common.ProductName)
                    Return False
                End If

                m_Doc = New Documents.InventoryLotSerialTrace(Session, Row)

            Else
                m_Doc = New Documents.InventoryLotSerialTrace()
            End If
            ' The session is disposed at End Using, so the document must not keep it.
            Doc.Session = Nothing
        End Using

        If Refresh Then
            ' Refresh attachment grids
            Notes.Resync()
            Emails.Resync()
        Else
            ' Populate attachment grids
            Notes.LoadGrid(m_User, "T", m_Doc.GUIDINVLotSerialTrace, "N", "", "", "", "")
            Emails.LoadGrid(m_User, "T", m_Doc.GUIDINVLotSerialTrace, "E", "", "", "", "")
        End If
        DisplayTrace()
        DocumentChanged()
        Return True
    End Function

    Private Function ConfirmRun() As Boolean
        If m_Locked Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns False when Locked, because the function ends without a value. SaveObject runs first
    ''' so the document holds the current inputs before Run.
    ''' </summary>
    Private Function RunTrace(Optional Confirm As Boolean = False) As Boolean
        If Not Locked Then
            If Confirm AndAlso Not ConfirmRun() Then
                Return False
            End If

            Using Session As Session = m_User.OpenSession(15)
                SaveObject(Session)
                m_Doc.Session = Session
                m_Doc.Run()
                m_Doc.Session = Nothing
            End Using

            DisplayTraceDetails()
            UpdateUI()
            Return True
        Else
            ' Do not run until we are saved
        End If
    End Function

    Public Sub DocumentUpdated(XrefDocumentType As String, GUIDDocument As String, Optional XrefParentType As String = "", Optional GUIDParent As String = "")
        ' Updates for any other parent document are ignored. Only notes ("N") and emails ("E")
        ' trigger a resync.
        If GUIDParent <> ToStringGuid(m_Doc.GUIDINVLotSerialTrace) Then Return

        If XrefDocumentType = "N" Then
            Notes.Resync()
        ElseIf XrefDocumentType = "E" Then
            Emails.Resync()
        End If
    End Sub

    Private Sub DisplayTrace()
        DisplayTraceHeader()
        DisplayTraceDetails()
    End Sub
    Private Sub DisplayTraceHeader()
        DisplayTraceParameters()

        ' Reference, document and note are shown only when a user is set.
        If m_User IsNot Nothing Then
            Reference.Text = Doc.Reference
            Document.Text = Doc.Document
            Note.Text = Doc.Note
        End If

        UpdateUI()
    End Sub
    Private Sub DisplayTraceParameters()
        If m_User IsNot Nothing Then
            Using Session As Session = m_User.OpenSession(15)
                Try
                    ' Try/Finally ensures the header-event flag is reset even if filling a field
                    ' throws.
                    m_IgnoreHeaderEvents = True
                    Doc.Session = Session
                    TrackTraceNumber.Text = Doc.TraceNumber
                    ' The two flags map to the combo text: both set gives "Track and Trace", Trace
                    ' only gives "Trace Source", Track only gives "Track Usage", and neither gives
                    ' "". SaveObject reverses this mapping.
                    TrackTraceCombo.Text = If(Doc.Trace,
                        If(Doc.Track,
                            "Track and Trace",
                            "Trace Source"
                        ),
                        If(Doc.Track,
                            "Track Usage",
                            ""
                        )
                    )

                    m_IgnoreProductIDEvents = True
                    ProductID.Text = Doc.ProductID
                    m_IgnoreProductIDEvents = False

                    LotNumber.Text = Doc.LotNumber
                    PopulateWarehouses(Doc.GUIDWarehouse)
                    ' An unchecked date picker stands for no date. Its Value is set only when the
                    ' document has one.
                    StartDate.Checked = Doc.StartDate.HasValue
                    If StartDate.Checked Then StartDate.Value = Doc.StartDate.Value
                    EndDate.Checked = Doc.EndDate.HasValue
                    If EndDate.Checked Then EndDate.Value = Doc.EndDate.Value
                    Doc.Session = Nothing
                Finally
                    m_IgnoreHeaderEvents = False
                End Try
            End Using
        End If
    End Sub

    Private ReadOnly Property HasAssemblyRecords As Boolean
        Get
            ' Scans DefaultView, so any filter on it also applies to this check. Returns True at
            ' the first "AC" record.
            For Each row As DataRowView In Doc.DetailTable.DefaultView
                If row.AsString("RecordType").IsEqual("AC", True) Then Return True
            Next
            Return False
        End Get
    End Property
    Private Sub DisplayTraceDetails()
        ' The graph panel is shown only when assembly records exist.
        GraphSplitContainer.Panel2Collapsed = Not HasAssemblyRecords

        TraceGridView.DataSource = Doc.DetailTable
        TraceGridView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        Graph.Build(New AssemblyTrackTraceSource(m_Doc))
    End Sub

    ''' <summary>
    ''' Copies every input into the document while the given session is attached. It always returns
    ''' True.
    ''' </summary>
    Private Function SaveObject(Session As Session) As Boolean
        Doc.Session = Session
        Doc.TraceNumber = TrackTraceNumber.Text
        Doc.Trace = Common.IsIn(TrackTraceCombo.Text, "Track and Trace", "Trace Source")
        Doc.Track = Common.IsIn(TrackTraceCombo.Text, "Track and Trace", "Track Usage")
        Doc.ProductID = ProductID.Text
        Doc.LotNumber = LotNumber.Text
        ' The warehouse is cleared when nothing is selected or the selection is not a
        ' StandardItem.
        If WarehouseCombo.SelectedItem Is Nothing Then
            Doc.GUIDWarehouse = Nothing
        ElseIf TypeOf WarehouseCombo.SelectedItem Is ComboBoxUtilities.StandardItem Then
            Doc.GUIDWarehouse = DirectCast(WarehouseCombo.SelectedItem, ComboBoxUtilities.StandardItem).GUID
        Else
            Doc.GUIDWarehouse = Nothing
        End If
        ' The typed Nothing makes the If result a nullable Date, so an unchecked picker stores no
        ' date instead of a default date.
        Doc.StartDate = If(StartDate.Checked, StartDate.Value, CType(Nothing, Date?))
        Doc.EndDate = If(EndDate.Checked, EndDate.Value, CType(Nothing, Date?))
        Doc.Reference = Reference.Text
        Doc.Document = Document.Text
        Doc.Note = Note.Text
        Doc.Session = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Locked enables the browsing commands and disables the inputs, and unlocked does the reverse.
    ''' Record commands also need a stored document, and Print also needs menu items. The note
    ''' button depends only on a stored document.
    ''' </summary>
    Private Sub UpdateUI()
        Me.Enabled = m_User IsNot Nothing
        Me.BackColor = AcctivateColors.Control()

        If m_NoteButton IsNot Nothing Then m_NoteButton.ReadOnly = m_Locked

        btnNew.Enabled = Locked
        btnCopy.Enabled = Locked And TrackTraceNumber.Text <> ""
        btnDelete.Enabled = Locked And (Doc IsNot Nothing AndAlso Doc.InDatabase)
        btnEdit.Enabled = Locked And TrackTraceNumber.Text <> ""
        btnSave.Enabled = Not Locked
        btnUndo.Enabled = Not Locked
        btnActivity.Enabled = Locked And (Doc IsNot Nothing AndAlso Doc.InDatabase)
        btnNote.Enabled = Doc IsNot Nothing AndAlso Doc.InDatabase
        btnEmail.Enabled = Locked And (Doc IsNot Nothing AndAlso Doc.InDatabase)
        btnAttachments.Enabled = Locked And (Doc IsNot Nothing AndAlso Doc.InDatabase)
        btnAttachments.DropDown.Enabled = btnAttachments.Enabled
        btnPrint.Enabled = Locked And (Doc IsNot Nothing AndAlso Doc.InDatabase) And btnPrint.DropDownItems.Count > 0
        btnPrint.DropDown.Enabled = btnPrint.Enabled

        TraceLookup.Enabled = Locked

        TrackTraceCombo.Enabled = Not Locked
        ProductID.Enabled = Not Locked
        ProductLookup.Enabled = Not Locked
        LotNumber.Enabled = Not Locked
        LotLookup.Enabled = Not Locked
        WarehouseCombo.Enabled = Not Locked
        StartDate.Enabled = Not Locked
        EndDate.Enabled = Not Locked
        Note.Enabled = Not Locked
        Document.Enabled = Not Locked
        Reference.Enabled = Not Locked

        ' Example captions: "New Trace" for an unsaved document in edit mode, "Trace T100" for a
        ' stored trace T100, and "Trace" for an unsaved document in view mode.
        RaiseEvent WindowCaptionChanged(If(m_Doc.InDatabase.IsFalse() And m_Locked.IsFalse(), "New ", "") & "Trace" & If(m_Doc.InDatabase, " " & TrackTraceNumber.Text, ""))
    End Sub

    Private Sub TrackTraceNumber_TextChanged(sender As Object, e As EventArgs) Handles TrackTraceNumber.TextChanged
        ' The Copy and Edit buttons depend on the trace number text, so the UI is refreshed on
        ' every change.
        UpdateUI()
    End Sub

    Private Sub TraceLookup_Click(sender As Object, e As EventArgs) Handles TraceLookup.Click
        Dim TraceNumber As String = TrackTraceNumber.Text
        ' When the lookup event leaves a different number in TraceNumber, that trace is loaded.
        RaiseEvent OpenTraceLookup(TraceNumber)
        If TraceNumber <> TrackTraceNumber.Text Then
            LoadTrace(TraceNumber)
        End If
    End Sub

End Class
End Namespace
