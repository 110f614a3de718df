' Backs the EDI partner settings screen: it handles partner selection, field edits, FTP tests,
' token menus for mailbox paths and masks, and the option grids for the partner and for each
' transaction. Edits flow one way, from the controls through Partner_FromScreen into
' m_CurrentPartner, and the grids write deletions straight into that partner's option Hashtables.
' Most handlers do nothing unless InEditMode() is true, and m_LoadingPartner and
' m_FillingOptionGrid keep loading from being taken as user edits. The option grids swap text
' cells for combo or check box cells through posted calls, and m_dgvChangingCellType must be set
' before each swap runs.
#Region "Imports"

Imports ACCTivateApp.ACCTivate.EDI

#End Region

Namespace ACCTivateApp.ACCTivate
Partial Public Class ConfigEDI
    Inherits ConfigControl

#Region "Constants & Variables"

#End Region

#Region "Events"

    ''' <summary>
    ''' One handler serves the five partner-editing buttons and tells them apart by comparing sender
    ''' against each button.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles btnAddAssignment.Click,
            btnAddTran.Click,
            btnRemoveAssignment.Click,
            btnRemoveTran.Click,
            btnRemovePartner.Click

        Dim Button = DirectCast(sender, Button)

        ' The system partner refuses every one of these actions. The note shows as a popup list
        ' anchored under the clicked button, and it has no callback, so picking it does nothing.
        If m_CurrentPartner.IsSystemPartner Then
            PopupMenu(
                sender,
                New String() {"This is not allowed on the system partner."},
                Button,
                0,
                Button.Size.Height,
                Nothing
                )
            Exit Sub
        End If

        Select Case True
            Case sender Is btnAddAssignment
                ' Adding and removing an assignment share Partner_Assignment, which receives the
                ' sender so it can tell the two apart.
                Partner_Assignment(sender, m_CurrentPartner)

            Case sender Is btnRemoveAssignment
                Partner_Assignment(sender, m_CurrentPartner)

            Case sender Is btnAddTran
                PopupMenu(sender,
                    Partner_TransactionList(m_CurrentPartner, False),
                    btnAddTran,
                    0,
                    btnAddTran.Size.Height,
                    AddressOf Partner_TransactionAdd)

            Case sender Is btnRemoveTran
                PopupMenu(sender,
                    Partner_TransactionList(m_CurrentPartner, True),
                    btnRemoveTran,
                    0,
                    btnRemoveTran.Size.Height,
                    AddressOf Partner_TransactionRemove)

            Case sender Is btnRemovePartner
                Partner_Remove()

        End Select


    End Sub

    ''' <summary>
    ''' Tests the current partner's FTP settings by sending a small file out or pulling waiting
    ''' files in. The results, or any error, are shown in a message box.
    ''' </summary>
    Private Sub ButtonFTP_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles btnFTPUpload.Click,
            btnFTPDownload.Click

        Try
            Select Case True

                Case sender Is btnFTPUpload
                    ' The test file goes to the partner's outgoing mailbox path, expanded against
                    ' the system partner record with an empty transaction.
                    Dim FullPath As String = m_CurrentPartner.MailBoxOutExpanded(m_EDI, "", m_EDI.PartnerRecord_System)
                    ' The file holds the text "1234567890" written as UTF-16 bytes, which is
                    ' enough to prove the upload.
                    System.IO.File.WriteAllBytes(FullPath, (New System.Text.UnicodeEncoding).GetBytes("1234567890"))
                    Dim FI As New IO.FileInfo(FullPath)


                    Dim FTPClient As New FTP(m_CurrentPartner.FTPUser,
                                             m_CurrentPartner.FTPPassword
                                             )

                    ' While the call runs, the client's Message events go to FTPMessage. They are
                    ' detached again once it returns.
                    AddHandler FTPClient.Message, AddressOf FTPMessage

                    ' The upload is given the file's name and its folder separately, plus the
                    ' partner's incoming server.
                    Dim Result = FTPClient.UploadFile(FI.Name,
                                                     FI.DirectoryName,
                                                     m_CurrentPartner.FTPServerIn
                                                     )
                    RemoveHandler FTPClient.Message, AddressOf FTPMessage

                    ' The result lines are joined one per line, and "nothing." is shown when there
                    ' are none.
                    MessageBox.Show(Result.ToArray.JoinWith(vbNewLine).IfEmpty("nothing."))

                Case sender Is btnFTPDownload
                    Dim FTPClient As New FTP(m_CurrentPartner.FTPUser,
                                             m_CurrentPartner.FTPPassword
                                             )

                    AddHandler FTPClient.Message, AddressOf FTPMessage

                    ' Files are fetched from the partner's outgoing server into its incoming
                    ' mailbox path. The empty string and False are passed through to RetrieveFiles
                    ' unchanged.
                    Dim Result = FTPClient.RetrieveFiles(m_CurrentPartner.MailBoxInPath,
                                                       m_CurrentPartner.FTPServerOut,
                                                       "",
                                                       False)
                    RemoveHandler FTPClient.Message, AddressOf FTPMessage

                    MessageBox.Show(Result.ToArray.JoinWith(vbNewLine).IfEmpty("No files found on server."))

            End Select

        Catch ex As Exception
            ' Any failure in either branch ends up here, and its stack text is shown under the EDI
            ' configuration title.
            MessageBox.Show(ex.SimpleStack, TITLE_EDI_CONFIG)

        End Try

    End Sub

    Private Sub cboTradingPartnerType_SetEnabled()
        ' The type can be changed only in edit mode, and then only for a partner that has not been
        ' saved yet (empty GUID) or for the system partner.
        cboTradingPartnerType.Enabled = InEditMode() And (m_CurrentPartner IsNot Nothing AndAlso (m_CurrentPartner.GUIDPartner.Equals(Guid.Empty) Or m_CurrentPartner.IsSystemPartner))
    End Sub

    Private Sub chkFTPEnabled_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkFTPEnabled.Click

        ' On the system partner the box acts as a master switch, so the user is warned and the
        ' flag is set straight from the box.
        If m_CurrentPartner.IsSystemPartner Then
            MessageBox.Show(Me, "Checking/UnChecking this option will Enable or Disable all" & vbNewLine _
                                & "partner profiles that also have this check box checked.",
                                TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            m_CurrentPartner.FTPEnabled = DirectCast(sender, CheckBox).Checked

        ElseIf chkFTPEnabled.Checked AndAlso m_System.FTPEnabled.IsFalse Then
            If DialogResult.Yes = MessageBox.Show(Me, "The <system> record does not have FTP Enabled.  This partner will" & vbNewLine _
                            & "not be completely enabled until the <system? record is also enabled." & vbNewLine _
                            & "Would you like to enable the <system> FTP now?",
                            TITLE_EDI_CONFIG, MessageBoxButtons.YesNo, MessageBoxIcon.Warning
                            ) Then m_System.FTPEnabled = True
        End If

        ' Whatever branch ran, the partner's flag ends up equal to the check box state.
        m_CurrentPartner.FTPEnabled = DirectCast(sender, CheckBox).Checked

    End Sub

    Private Sub ConfigEDI_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The advanced settings start folded away; the two labels act as links.
        pnlAdvanced.Visible = False
        ' Only the Show label is visible at first. The Hide label is reached through the panel
        ' once it is open.
        lblAdvancedShow.Visible = True
        lblAdvancedShow.Cursor = Cursors.Hand
        lblAdvancedHide.Cursor = Cursors.Hand
    End Sub

    Private Sub lblAdvanced_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblAdvancedShow.Click, lblAdvancedHide.Click
        ' Clicking Show opens the panel and clicking Hide closes it. The Show label is visible
        ' exactly when the panel is closed.
        pnlAdvanced.Visible = (sender Is lblAdvancedShow)
        lblAdvancedShow.Visible = Not pnlAdvanced.Visible
    End Sub

    Private Sub lblAdvanced_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblAdvancedShow.MouseEnter, lblAdvancedHide.MouseEnter
        Dim Link = DirectCast(sender, Label)
        ' A new underlined Font replaces the old one on hover, and MouseLeave puts back a regular
        ' one, so the labels look like links.
        Link.Font = New Font(Link.Font, FontStyle.Underline)
    End Sub

    Private Sub lblAdvanced_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblAdvancedShow.MouseLeave, lblAdvancedHide.MouseLeave
        Dim Link = DirectCast(sender, Label)
        Link.Font = New Font(Link.Font, FontStyle.Regular)
    End Sub

    Private Sub lstPartners_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstPartners.SelectedIndexChanged
        Dim Selected = TryCast(lstPartners.SelectedItem, EDIPartner)
        ' Choosing the same partner again, or a list entry that is not an EDIPartner, changes
        ' nothing.
        If Selected Is Nothing OrElse Selected Is m_CurrentPartner Then Exit Sub
        ' The partner being left keeps what was entered for it; all are written on Save.
        If InEditMode() Then Partner_FromScreen(m_CurrentPartner)
        ' The new partner becomes current before Partner_Load fills the screen from it.
        m_CurrentPartner = Selected
        Partner_Load(m_CurrentPartner)
    End Sub

    Private Sub txtPartner_TextChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles txtPartnerID.TextChanged, txtPartnerName.TextChanged
        ' While a partner is being loaded, the header is not rebuilt field by field.
        If m_LoadingPartner Then Exit Sub
        ' The header reads "ID - Name", for example "ACME - Acme Supply" when the boxes hold those
        ' values.
        txtSelectedPartner.Text = txtPartnerID.Text & " - " & txtPartnerName.Text
    End Sub

    ''' <summary>
    ''' A partner ID must be given and be unique.
    ''' </summary>
    Private Sub txtPartnerID_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPartnerID.Validating
        ' Nothing is checked while validation is switched off, outside edit mode, or when no
        ' partner is current.
        If m_SkipPartnerValidation OrElse Not InEditMode() OrElse m_CurrentPartner Is Nothing Then Exit Sub
        Dim ID As String = txtPartnerID.Text.Trim
        Dim Message As String = ""
        If ID.IsEmpty Then
            Message = "A Partner ID is required."
        ElseIf m_PartnerList.Any(Function(p) p IsNot m_CurrentPartner AndAlso p.PartnerID.IsEqual(ID, True)) Then
            Message = "The Partner ID {0} is already in use.".FormatWith(ID.QuotedText)
        End If
        If Message.IsNotEmpty Then
            MessageBox.Show(Message, TITLE_EDI_CONFIG, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Cancelling keeps focus in the box until the ID is fixed.
            e.Cancel = True
        Else
            ' A valid ID is saved like any other field.
            Field_Validating(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' An edited field goes into the current partner at once, so the samples and the list show it.
    ''' </summary>
    Private Sub Field_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles chkFTPEnabled.Validating, txtPartnerName.Validating,
            txtFTPPassword.Validating, txtFTPServerIn.Validating, txtFTPServerOut.Validating, txtFTPServiceProvider.Validating, txtFTPUser.Validating,
            txtPartnerMailBoxInExt.Validating, txtPartnerMailBoxInMask.Validating, txtPartnerMailBoxInPath.Validating,
            txtPartnerMailBoxOutExt.Validating, txtPartnerMailBoxOutMask.Validating, txtPartnerMailBoxOutPath.Validating,
            txtCustOrdersMailBoxExt.Validating, txtCustOrdersMailBoxMask.Validating, txtCustOrdersMailBoxPath.Validating,
            txtCustFAMailBoxExt.Validating, txtCustFAMailBoxMask.Validating, txtCustFAMailBoxPath.Validating,
            txtASNMailBoxEXT.Validating, txtASNMailBoxMask.Validating, txtASNMailBoxPath.Validating,
            txtCustInvoiceMailBoxExt.Validating, txtCustInvoiceMailBoxMask.Validating, txtCustInvoiceMailBoxPath.Validating,
            txtCustReceivingAdviceExt.Validating, txtCustReceivingAdviceMask.Validating, txtCustReceivingAdvicePath.Validating,
            txtWarehouseOrderMailboxExt.Validating, txtWarehouseOrderMailboxMask.Validating, txtWarehouseOrderMailboxPath.Validating,
            txtWHShipmentMailBoxExt.Validating, txtWHShipmentMailBoxMask.Validating, txtWHShipmentMailBoxPath.Validating
        ' Nothing is copied during a load or outside edit mode, so filling the screen does not
        ' write back into the partner.
        If m_LoadingPartner OrElse Not InEditMode() OrElse m_CurrentPartner Is Nothing Then Exit Sub
        Partner_FromScreen(m_CurrentPartner)
        Partner_ShowSamples(m_CurrentPartner)
        FTP_ShowGhosts()
        ' The list entry is assigned again with the same object so that the list redraws its text,
        ' for example after the name changes.
        If lstPartners.SelectedIndex >= 0 Then lstPartners.Items(lstPartners.SelectedIndex) = m_CurrentPartner
    End Sub

    Private Sub txtFTP_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) _
    Handles txtFTPPassword.KeyUp, txtFTPServerIn.KeyUp, txtFTPServerOut.KeyUp, txtFTPServiceProvider.KeyUp, txtFTPUser.KeyUp
        ' The hints are refreshed on every key, not only when the field is left.
        FTP_ShowGhosts()
    End Sub

    ''' <summary>
    ''' Holds the box that opened the token menu. The menu callback receives only the chosen item,
    ''' so this is how it knows where to insert.
    ''' </summary>
    Private m_TokenTarget As TextBoxBase

    ''' <summary>
    ''' A double-click on a mailbox path or mask offers the tokens it may hold.
    ''' </summary>
    Private Sub MailBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) _
    Handles txtPartnerMailBoxInMask.MouseDown, txtPartnerMailBoxInPath.MouseDown, txtPartnerMailBoxOutMask.MouseDown, txtPartnerMailBoxOutPath.MouseDown,
            txtCustOrdersMailBoxMask.MouseDown, txtCustOrdersMailBoxPath.MouseDown, txtCustFAMailBoxMask.MouseDown, txtCustFAMailBoxPath.MouseDown,
            txtCustOrderAckMask.MouseDown, txtCustOrderAckPath.MouseDown, txtASNMailBoxMask.MouseDown, txtASNMailBoxPath.MouseDown,
            txtCustInvoiceMailBoxMask.MouseDown, txtCustInvoiceMailBoxPath.MouseDown, txtCustReceivingAdviceMask.MouseDown, txtCustReceivingAdvicePath.MouseDown,
            txtWarehouseOrderMailboxMask.MouseDown, txtWarehouseOrderMailboxPath.MouseDown, txtWHShipmentMailBoxMask.MouseDown, txtWHShipmentMailBoxPath.MouseDown
        ' e.Clicks is 2 only for the second click of a double-click.
        If e.Clicks = 2 Then MailBox_TokenMenu(DirectCast(sender, TextBoxBase))
    End Sub

    ''' <summary>
    ''' F4 offers the same tokens from the keyboard.
    ''' </summary>
    Private Sub MailBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) _
    Handles txtPartnerMailBoxInMask.KeyDown, txtPartnerMailBoxInPath.KeyDown, txtPartnerMailBoxOutMask.KeyDown, txtPartnerMailBoxOutPath.KeyDown,
            txtCustOrdersMailBoxMask.KeyDown, txtCustOrdersMailBoxPath.KeyDown, txtCustFAMailBoxMask.KeyDown, txtCustFAMailBoxPath.KeyDown,
            txtCustOrderAckMask.KeyDown, txtCustOrderAckPath.KeyDown, txtASNMailBoxMask.KeyDown, txtASNMailBoxPath.KeyDown,
            txtCustInvoiceMailBoxMask.KeyDown, txtCustInvoiceMailBoxPath.KeyDown, txtCustReceivingAdviceMask.KeyDown, txtCustReceivingAdvicePath.KeyDown,
            txtWarehouseOrderMailboxMask.KeyDown, txtWarehouseOrderMailboxPath.KeyDown, txtWHShipmentMailBoxMask.KeyDown, txtWHShipmentMailBoxPath.KeyDown
        If e.KeyCode = Keys.F4 Then
            MailBox_TokenMenu(DirectCast(sender, TextBoxBase))
            ' Marking the key handled keeps F4 from being processed any further by the box.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Paths take the system paths; masks the partner, transaction and branch, and outgoing masks
    ''' also the file and time stamps, as their tips list.
    ''' </summary>
    Private Sub MailBox_TokenMenu(ByVal Field As TextBoxBase)
        ' No menu is offered outside edit mode or on a read-only box.
        If Not InEditMode() OrElse Field.ReadOnly Then Exit Sub
        Dim Tokens As New List(Of String)
        ' The choice rests on the control's name ending in "Path" and on its tooltip text.
        ' Renaming a control or changing its tip changes which tokens it is offered.
        If Field.Name.EndsWith("Path") Then
            Tokens.AddRange({FileMaskDef.SystemInPath, FileMaskDef.SystemOutPath})
        Else
            Tokens.AddRange({FileMaskDef.PartnerID, FileMaskDef.TransactionID, FileMaskDef.BranchID})
            If Tip.GetToolTip(Field) = TIP_MAILBOXOUTMASK Then Tokens.AddRange({FileMaskDef.FileStamp, FileMaskDef.TimeStamp})
        End If
        m_TokenTarget = Field
        ' The menu opens just below the box, and choosing an item calls MailBox_TokenSelect.
        PopupMenu(Field, Tokens.ToArray, Field, 0, Field.Height, AddressOf MailBox_TokenSelect)
    End Sub

    Private Sub MailBox_TokenSelect(ByVal sender As Object, ByVal e As EventArgs)
        Dim ToolItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If ToolItem Is Nothing OrElse m_TokenTarget Is Nothing Then Exit Sub
        ' The token comes from the item's Tag. Assigning SelectedText replaces any selection, or
        ' inserts at the caret when nothing is selected, and focus returns to the box to keep
        ' typing.
        m_TokenTarget.SelectedText = CStr(ToolItem.Tag)
        m_TokenTarget.Focus()
    End Sub

#Region "Grid-View Events"

    ''' <summary>
    ''' In an option grid, column 0 holds the option name and column 1 its setting. Row -1 is the
    ''' header row and is ignored.
    ''' </summary>
    Private Sub dgv_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
        Handles dgv861.CellDoubleClick, dgv855.CellDoubleClick, dgv997.CellDoubleClick, dgvPartner.CellDoubleClick, dgv945.CellDoubleClick, dgv940.CellDoubleClick, dgv810.CellDoubleClick, dgv856.CellDoubleClick, dgv850.CellDoubleClick
        If Not InEditMode() OrElse e.RowIndex = -1 Then Exit Sub
        Dim Grid = DirectCast(sender, DataGridView)
        Select Case e.ColumnIndex
            Case 0
                ' The name cell becomes a choice list only while the setting is still empty. Once
                ' a setting exists, the name is kept as it is.
                If CStr2(Grid(1, e.RowIndex).Value).IsEmpty Then
                    Dim DoMe As New dgv_ColumnChangeDelegate(AddressOf dgv_CheckKeyColumn)
                    ' The cell swap is posted to run after this event finishes, because the grid
                    ' cannot swap cells while it is handling its own cell event. The flag set on
                    ' the next line is already true when the posted call runs.
                    Grid.BeginInvoke(DoMe, Grid, e.RowIndex, 0, "")
                    m_dgvChangingCellType = True
                    ' The grid then starts editing the current cell.
                    Grid.BeginEdit(True)
                End If
            Case 1
                ' The setting editor is offered only after an option name is present, because the
                ' kind of editor depends on that name.
                If CStr2(Grid(0, e.RowIndex).Value).IsNotEmpty Then
                    Dim DoMe As New dgv_ColumnChangeDelegate(AddressOf dgv_CheckValueColumn)
                    Grid.BeginInvoke(DoMe, Grid, e.RowIndex, 1, "")
                    m_dgvChangingCellType = True
                    Grid.BeginEdit(True)
                End If
        End Select

    End Sub

    Private Sub dgv_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
     Handles dgv861.CellEnter, dgv855.CellEnter, dgv997.CellEnter, dgvPartner.CellEnter, dgv945.CellEnter, dgv940.CellEnter, dgv810.CellEnter, dgv856.CellEnter, dgv850.CellEnter
        ' Entering a cell acts like double-clicking it, but only for text cells, and not for the
        ' name cell of the blank new row.
        Dim Grid As DataGridView = sender
        If Not InEditMode() OrElse
            Not Grid(e.ColumnIndex, e.RowIndex).GetType Is GetType(DataGridViewTextBoxCell) OrElse
            e.ColumnIndex = 0 AndAlso Grid.Rows(e.RowIndex).IsNewRow Then Exit Sub

        dgv_CellDoubleClick(sender, e)

    End Sub

    ''' <summary>
    ''' Turns a combo cell back into a plain text cell holding DefaultValue. This happens only in
    ''' edit mode and while a swap is pending, and the flag is cleared afterwards.
    ''' </summary>
    Private Sub dgv_KeyColumnLeave(ByVal Grid As DataGridView,
                                       ByVal Column As Integer,
                                       ByVal Row As Integer,
                                       ByVal DefaultValue As String
                                       )
        Try
            If Not InEditMode() OrElse Not Grid(Column, Row).GetType Is GetType(DataGridViewComboBoxCell) Then Exit Sub
            If m_dgvChangingCellType Then
                ' The old cell is disposed before a new one takes its place in the grid.
                Grid(Column, Row).Dispose()
                Grid(Column, Row) = New DataGridViewTextBoxCell
                Grid(Column, Row).Value = DefaultValue

                m_dgvChangingCellType = False
            End If

        Catch ex As Exception
            DebugPrint(ex.SimpleStack)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Gives the name cell of Row a list of option names that this grid accepts and that are not
    ''' already used in it. The flag set by the caller is what lets the swap run, and it is cleared
    ''' on the way out.
    ''' </summary>
    Private Sub dgv_CheckKeyColumn(ByVal Grid As DataGridView,
                                   ByVal Row As Integer,
                                   ByVal Column As Integer,
                                   ByVal DefaultValue As String
                                   )
        Try
            If m_dgvChangingCellType Then
                Dim KeysArray() As String = Nothing


                Select Case True
                    Case Grid Is dgvPartner
                        KeysArray = {"PackagingOption",
                                       "StoreAsAlternateCustID"
                                       }

                    Case Grid Is dgv810
                        KeysArray = {"InvoiceSelection"
                                       }

                    Case Grid Is dgv850
                        ' For the 850 grid, IsTeamOne chooses between two different option sets.
                        If m_CurrentPartner.IsTeamOne Then
                            'Import
                            KeysArray = {
                                       "EDIOrderWarehouse",
                                       "NewProductClassID",
                                       "NewProductControlType",
                                       "NewProductCostMethod",
                                       "NewProductDescription",
                                       "NewProductID",
                                       "NewProductType",
                                       "OrderType",
                                       "OrderTypeWhenError",
                                       "ProductSearchOrder",
                                       "ShipToDistributionCenter"
                                      }
                        Else
                            'Import
                            KeysArray = {
                                       "IgnoreUOM",
                                       "SetPriceUnit",
                                       "ProductSearchOrder",
                                       "ShipToDistributionCenter"
                                      }
                        End If

                    ' The 855 and 945 grids, and the 997 grid when IsTeamOne is false, leave
                    ' KeysArray as Nothing, so their name cells stay as free text.
                    Case Grid Is dgv855
                                            'NO OPTIONS?
                    Case Grid Is dgv856
                        KeysArray = {
                                        "IncludeSSCCAI",
                                        "ShipmentStructure"
                                        }
                    Case Grid Is dgv861
                        KeysArray = {
                                        "IssueType",
                                        "IssueStatusCodeBefore",
                                        "IssueStatusCodeAfter"
                                        }
                    Case Grid Is dgv997
                        If m_CurrentPartner.IsTeamOne Then
                            KeysArray = {
                                        "InterchangeVersion",
                                        "UseParentTransactionID"
                                        }
                        End If

                    Case Grid Is dgv940
                        KeysArray = {
                                        "FilterOrdersByWorkFlow",
                                        "OrderWorkflowStatus",
                                        "SendKitComponents"
                                        }

                    Case Grid Is dgv945

                End Select

                If KeysArray IsNot Nothing Then
                    Dim KeysArrayList As List(Of String) = KeysArray.ToList()

                    Dim i As Integer
                    For i = 0 To Grid.Rows.Count - 1
                        ' Names already present in any row are removed, so each option can appear
                        ' only once. For example, if dgv856 already has ShipmentStructure, only
                        ' IncludeSSCCAI is left to choose from.
                        KeysArrayList.Remove(CStr2(Grid(0, i).Value))
                    Next

                    ' When every allowed name is taken, the cell stays as text and no list is
                    ' shown.
                    If KeysArrayList.ToArray.Length > 0 Then
                        Grid(0, Row).Dispose()
                        Grid(0, Row) = dgv_ComboCell(KeysArrayList.ToArray, DefaultValue)

                        Dim X = Grid(0, Row).OwningRow
                        ' The owning row is hidden and shown again so that the grid redraws it
                        ' with the new cell.
                        X.Visible = False
                        X.Visible = True
                        X = Nothing

                    End If
                End If

                m_dgvChangingCellType = False
            End If


        Catch ex As Exception
            DebugPrint(ex.SimpleStack)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Gives the setting cell of Row an editor that suits the option named in column 0. Names are
    ''' compared in lower case, so any capitalisation matches. An unrecognised name leaves the plain
    ''' text cell in place.
    ''' </summary>
    Private Sub dgv_CheckValueColumn(ByVal Grid As DataGridView,
                                       ByVal Row As Integer,
                                       ByVal Column As Integer,
                                       ByVal DefaultValue As String
                                       )
        Try
            If m_dgvChangingCellType Then
                Select Case CStr2(Grid(0, Row).Value).ToLower
                    Case "shipmentstructure"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_ShipmentStructure, DefaultValue)
                    Case "invoiceselection"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_InvoiceSelection, DefaultValue)

                    Case "ordertype", "ordertypewhenerror"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_OrderStatus, DefaultValue)
                    Case "filterordersbyworkflow", "orderworkflowstatus"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_OrderWorkFlowStatus, DefaultValue)

                    ' These options are yes/no settings. They get a check box that starts at False
                    ' when no value is given.
                    Case "storeasalternatecustid",
                            "consolidateshipments",
                            "shiptodistributioncenter",
                            "includessccai",
                            "ncr",
                            "useparenttransactionid",
                            "ignoreuom",
                            "setpriceunit",
                            "sendkitcomponents"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_CheckBoxCell(DefaultValue.IfEmpty("False"))

                    Case "ediorderwarehouse"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_WarehouseKV, DefaultValue)
                    Case "newproductclassid"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_ProductClassKV, DefaultValue)
                    Case "newproductcontroltype"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_ProductControlType, DefaultValue)
                    Case "newproductcostmethod"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_ProductCostMethod, DefaultValue)
                    Case "newproducttype"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_ProductTypeKV, DefaultValue)
                    Case "packagingoption"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(KVList_PackagingOption, DefaultValue)
                    Case "defaultcarrier"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_CarrierKV, DefaultValue)
                    Case "issuetype"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_IssueTypeKV, DefaultValue)
                    Case "issuestatuscodebefore", "issuestatuscodeafter"
                        Grid(1, Row).Dispose()
                        Grid(1, Row) = dgv_ComboCell(m_IssueStatusKV, DefaultValue)
                End Select

                ' Only combo cells need the row redrawn. Check box and text cells are left as they
                ' are.
                If Grid(1, Row).GetType Is GetType(DataGridViewComboBoxCell) Then
                    Dim X = Grid(1, Row).OwningRow
                    X.Visible = False
                    X.Visible = True
                    X = Nothing
                End If

                m_dgvChangingCellType = False
            End If

        Catch ex As Exception
            DebugPrint(ex.SimpleStack)
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the grid from the current partner's options, or from the options of the transaction
    ''' TransactionID when one is given. m_FillingOptionGrid stops row events from editing the
    ''' Hashtable while the grid is refilled.
    ''' </summary>
    Private Sub dgv_Fill(ByVal Grid As DataGridViewAcct, Optional ByVal TransactionID As String = "")
        m_FillingOptionGrid = True

        Try
            With Grid
                .EndEdit()
                ' Clearing the columns also drops all rows, so the grid starts empty.
                .Columns.Clear() 'remove any existing rows from the grid and start over
                .Columns.Add("Key", "Option Name")
                .Columns("Key").ValueType = GetType(String)
                .Columns.Add("Value", "Setting")
                .Columns("Value").ValueType = GetType(String)

                Dim HT As Hashtable = Nothing
                If TransactionID.IsEmpty Then
                    ' The system partner has no partner options, so its grid is hidden. Both flags
                    ' are reset here because this early exit skips the resets at the end.
                    If m_CurrentPartner.IsSystemPartner Then
                        .Visible = False
                        m_dgvChangingCellType = False
                        m_FillingOptionGrid = False
                        Exit Sub
                    End If
                    HT = m_CurrentPartner.Options
                Else
                    HT = m_CurrentPartner.TransactionInfo.Item(TransactionID).Options
                End If

                .Visible = True

                If HT.Count = 0 Then
                Else
                    For Each x In HT
                        Dim de = CType(x, DictionaryEntry)
                        Grid.Rows.Add(de.Key, de.Value)
                        m_dgvChangingCellType = True
                        ' Count - 2 picks the row just added, assuming the blank new row stays
                        ' last. After the first option, Count is 2 and the index is 0. Each row's
                        ' setting gets its proper editor, filled with the stored value.
                        dgv_CheckValueColumn(Grid, Grid.Rows.Count - 2, 1, de.Value.ToString)
                    Next
                    ' The 861 options are sorted from Z to A by name, and every other grid from A
                    ' to Z.
                    .Sort(.Columns("Key"),
                    If(TransactionID.IsEqual("861", True), System.ComponentModel.ListSortDirection.Descending, System.ComponentModel.ListSortDirection.Ascending)
                    )
                End If

                dgv_Resize(Grid, Nothing)

            End With

        Catch ex As Exception
            DebugPrint(ex.SimpleStack)
            Throw

        End Try

        ' Both flags are cleared after a normal fill, so later user edits are handled again.
        m_dgvChangingCellType = False
        m_FillingOptionGrid = False

    End Sub

    Private Function dgv_CheckBoxCell(ByVal SelectedValue As String) As DataGridViewCheckBoxCell
        Dim Cell As New DataGridViewCheckBoxCell

        With Cell
            .Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .FlatStyle = FlatStyle.Flat
            ' The stored string is turned into a Boolean by CBoolean, which is given False as its
            ' fallback.
            .Value = CBoolean(SelectedValue, False, False)
        End With

        Return Cell

    End Function

    ''' <summary>
    ''' Each entry in Pairs is a "Key=Value" string. The key is shown in the list and the value is
    ''' stored in the cell.
    ''' </summary>
    Private Function dgv_ComboCell(ByVal Pairs() As String,
                                   ByVal SelectedValue As String
                                   ) As DataGridViewComboBoxCell

        Dim Cell As New DataGridViewComboBoxCell

        Try
            With Cell
                .FlatStyle = FlatStyle.Flat
                .DataSource = (New DataTable).FromKeyValues(Pairs, "="c)
                .DisplayMember = "Key"
                .ValueMember = "Value"
                If Pairs.Length = 0 Then
                    .Value = ""
                Else
                    ' An empty SelectedValue falls back to the right half of the first pair split
                    ' at "=". With no pairs at all, the cell value is set to "".
                    SelectedValue = SelectedValue.IfEmpty(Pairs(0).SplitAt("=", False, False, True).RightHalf)
                    .Value = SelectedValue
                End If
            End With


        Catch ex As Exception
            DebugPrint(ex.SimpleStack)
            Throw
        End Try


        Return Cell

    End Function

    Private Sub dgv_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
        Handles dgv861.EditingControlShowing, dgv855.EditingControlShowing, dgv997.EditingControlShowing, dgvPartner.EditingControlShowing, dgv945.EditingControlShowing, dgv940.EditingControlShowing, dgv810.EditingControlShowing, dgv856.EditingControlShowing, dgv850.EditingControlShowing
        Select Case (DirectCast(sender, DataGridView).CurrentCell.ColumnIndex)
            Case 0
                Dim Combo = TryCast(e.Control, ComboBox)
                If Combo IsNot Nothing Then
                    ' The DropDown style lets the user type an option name that is not in the
                    ' list, not just pick one.
                    Combo.DropDownStyle = ComboBoxStyle.DropDown
                End If
            Case 1


        End Select

    End Sub

    Private Sub dgv_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) _
    Handles dgv861.DataError, dgv855.DataError, dgv997.DataError, dgvPartner.DataError, dgv945.DataError, dgv940.DataError, dgv810.DataError, dgv856.DataError, dgv850.DataError

        Dim Grid As DataGridView = sender

        ' The grid, cell, option name, setting and message are written to debug output.
        Debug.Print(("dgv_DataError: The grid {0} had an error in column {1}, row {2} (key={3}, value={4}): {5}"
                  ).FormatWith(
                  Grid.Name,
                  e.ColumnIndex,
                  e.RowIndex,
                  CStr2(Grid(0, e.RowIndex).Value),
                  CStr2(Grid(1, e.RowIndex).Value),
                  e.Exception.Message
                  ))
        ' Handling this event stops the grid from showing its default error dialog, and the bad
        ' value is not taken.
        e.Cancel = True
    End Sub

    Private Sub dgv_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs) _
        Handles dgv861.UserDeletingRow, dgv855.UserDeletingRow, dgv997.UserDeletingRow, dgvPartner.UserDeletingRow, dgv945.UserDeletingRow, dgv940.UserDeletingRow, dgv810.UserDeletingRow, dgv856.UserDeletingRow, dgv850.UserDeletingRow
        Dim Grid As DataGridView = sender

        ' Rows cannot be deleted from a read-only grid.
        If Grid.ReadOnly Then e.Cancel = True
        Grid = Nothing
    End Sub

    Private Sub dgv_UserDeletedRow(ByVal sender As Object,
                                  ByVal e As DataGridViewRowEventArgs
                                  ) Handles dgv861.UserDeletedRow, dgv855.UserDeletedRow, dgv997.UserDeletedRow, dgvPartner.UserDeletedRow, dgv945.UserDeletedRow, dgv940.UserDeletedRow, dgv810.UserDeletedRow, dgv856.UserDeletedRow, dgv850.UserDeletedRow
        ' Rows removed while the grid is being refilled are not user deletions, so the options are
        ' left alone.
        If m_FillingOptionGrid Then Exit Sub
        Dim HT As Hashtable = Nothing
        Dim Grid As DataGridView = sender

        Select Case True
            ' Each grid maps to its own options table.
            Case sender Is dgvPartner
                HT = m_CurrentPartner.Options
            Case sender Is dgv810
                HT = m_CurrentPartner.TransactionInfo.Item("810").Options
            Case sender Is dgv850
                HT = m_CurrentPartner.TransactionInfo.Item("850").Options
            Case sender Is dgv855
                HT = m_CurrentPartner.TransactionInfo.Item("855").Options
            Case sender Is dgv856
                HT = m_CurrentPartner.TransactionInfo.Item("856").Options
            Case sender Is dgv861
                HT = m_CurrentPartner.TransactionInfo.Item("861").Options
            Case sender Is dgv940
                HT = m_CurrentPartner.TransactionInfo.Item("940").Options
            Case sender Is dgv945
                HT = m_CurrentPartner.TransactionInfo.Item("945").Options
            Case sender Is dgv997
                HT = m_CurrentPartner.TransactionInfo.Item("997").Options
        End Select

        ' The deleted row's option name is removed from the matching options table. Rows without a
        ' name have nothing stored. Removing a key that is not in a Hashtable does nothing.
        If HT IsNot Nothing Then
            Dim strKey As String = CStr2(e.Row.Cells(0).Value)
            If strKey.IsNotEmpty Then
                HT.Remove(strKey)
            End If
        End If

        Grid = Nothing
    End Sub

    Private Sub dgv_Resize(ByVal sender As Object, ByVal e As EventArgs) _
        Handles dgv861.Resize, dgv855.Resize, dgv997.Resize, dgvPartner.Resize, dgv945.Resize, dgv940.Resize, dgv810.Resize, dgv856.Resize, dgv850.Resize
        Dim Grid As DataGridView = sender

        ' Before dgv_Fill has added the columns, resizing does nothing.
        If Grid.Columns.Count > 0 Then
            ' w is the width left after the row headers, a vertical scroll bar and four border
            ' widths. For example, with a 500 grid width, 40 row header, 17 scroll bar and border
            ' 1, w is 439, so the setting column gets 439 - 180 = 259.
            Dim w = Grid.Width - Grid.RowHeadersWidth - SystemInformation.VerticalScrollBarWidth - (4 * SystemInformation.BorderSize.Width)
            Grid.Columns(0).Width = 180
            Grid.Columns(1).Width = w - Grid.Columns(0).Width
        End If

        Grid = Nothing


    End Sub
#End Region


#End Region


End Class


End Namespace
